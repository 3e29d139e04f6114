''' <summary>
''' Holds a CodUbic key with Descrip, Activo and Evento as plain properties. CodUbic matches by name
''' and type the CodUbic properties of SaexisDetails and SaseriDetails, with no check here that such
''' records exist.
''' </summary>
Public Class SadepoDetails

    Private m_codubic As String
    Private m_descrip As String
    Private m_activo As Boolean
    Private m_evento As String

    Property CodUbic() As String
        Get
            Return Me.m_codubic
        End Get
        Set(value As String)
            Me.m_codubic = value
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
