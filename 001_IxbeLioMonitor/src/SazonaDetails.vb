''' <summary>
''' Holds a CodZona key with Descrip, Activo and Evento as plain properties. CodZona matches by name
''' and type the CodZona of SaclieDetails, though no code here looks up or validates that link.
''' </summary>
Public Class SazonaDetails

    Private m_codzona As String
    Private m_descrip As String
    Private m_activo As Boolean
    Private m_evento As String

    Property CodZona() As String
        Get
            Return Me.m_codzona
        End Get
        Set(value As String)
            Me.m_codzona = value
        End Set
    End Property

    Property Descrip() As String
        Get
            Return Me.m_descrip
        End Get
        Set(value As String)
            Me.m_descrip = value
        End Set
    End Property

    Property Activo() As Boolean
        Get
            Return Me.m_activo
        End Get
        Set(value As Boolean)
            Me.m_activo = value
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
