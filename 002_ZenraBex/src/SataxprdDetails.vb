''' <summary>
''' Carries one record of five values (CodProd, CodTaxs, Monto, EsPorct and Evento) as a plain
''' mutable object. Each property passes straight through to its private field, with no validation
''' or conversion.
''' </summary>
Public Class SataxprdDetails

    Private m_codprod As String
    Public Property CodProd() As String
        Get
            Return m_codprod
        End Get
        Set(ByVal value As String)
            m_codprod = value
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
    ''' Starts at 0 until assigned, and any Double is stored as given, including negative values and
    ''' NaN.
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

    ''' <summary>
    ''' Is False when it has never been set.
    ''' </summary>
    Private m_esporct As Boolean
    Public Property EsPorct() As Boolean
        Get
            Return m_esporct
        End Get
        Set(ByVal value As Boolean)
            m_esporct = value
        End Set
    End Property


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
