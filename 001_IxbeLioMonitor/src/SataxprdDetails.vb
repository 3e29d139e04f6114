''' <summary>
''' Pairs a CodProd with a CodTaxs and keeps Monto and EsPorct side by side. Nothing here reads
''' EsPorct to interpret Monto, so how Monto is used when EsPorct is True or False is decided by the
''' code that consumes the object.
''' </summary>
Public Class SataxprdDetails

    Private m_codprod As String
    Private m_codtaxs As String
    ''' <summary>
    ''' Double, 0 on a new instance; negative values and NaN are stored unchanged.
    ''' </summary>
    Private m_monto As Double
    Private m_esporct As Boolean
    Private m_evento As String

    Property CodProd() As String
        Get
            Return Me.m_codprod
        End Get
        Set(value As String)
            Me.m_codprod = value
        End Set
    End Property

    Property CodTaxs() As String
        Get
            Return Me.m_codtaxs
        End Get
        Set(value As String)
            Me.m_codtaxs = value
        End Set
    End Property

    Property Monto() As Double
        Get
            Return Me.m_monto
        End Get
        Set(value As Double)
            Me.m_monto = value
        End Set
    End Property

    Property EsPorct() As Boolean
        Get
            Return Me.m_esporct
        End Get
        Set(value As Boolean)
            Me.m_esporct = value
        End Set
    End Property

    Property Evento() As String
        Get
            Return Me.m_evento
        End Get
        Set(value As String)
            Me.m_evento = value
        End Set
    End Property


End Class
