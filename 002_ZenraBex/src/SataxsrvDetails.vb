''' <summary>
''' Has the same shape as SataxprdDetails, except that CodServ takes the place of CodProd. Its
''' properties are unchecked pass-throughs, so nothing ties Monto to EsPorct and nothing requires
''' any string to be set.
''' </summary>
Public Class SataxsrvDetails
    Private m_codserv As String
    Public Property CodServ() As String
        Get
            Return m_codserv
        End Get
        Set(ByVal value As String)
            m_codserv = value
        End Set
    End Property

    Private m_codtaxs As String
    Public Property CodTaxs() As String
        Get
            Return m_codtaxs
        End Get
        Set(ByVal value As String)
            m_codtaxs = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0, and the setter keeps any Double it is given.
    ''' </summary>
    Private m_monto As Double
    Public Property Monto() As Double
        Get
            Return m_monto
        End Get
        Set(ByVal value As Double)
            m_monto = value
        End Set
    End Property

    Private m_esporct As Boolean
    Public Property EsPorct() As Boolean
        Get
            Return m_esporct
        End Get
        Set(ByVal value As Boolean)
            m_esporct = value
        End Set
    End Property


    ''' <summary>
    ''' Stays Nothing until assigned, like the other string fields here, so callers must handle a
    ''' missing value.
    ''' </summary>
    Private m_evento As String
    Public Property Evento() As String
        Get
            Return m_evento
        End Get
        Set(ByVal value As String)
            m_evento = value
        End Set
    End Property
End Class
