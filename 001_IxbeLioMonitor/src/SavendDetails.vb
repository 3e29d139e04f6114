''' <summary>
''' Holds a CodVend key with Serial, Descrip, Activo and Evento as plain properties. CodVend matches
''' by name and type the CodVend of SaclieDetails and SsusrsDetails, and Serial matches that of
''' SaconfDetails, with no check here that any match exists.
''' </summary>
Public Class SavendDetails

    Private m_serial As String
    Private m_codvend As String
    Private m_descrip As String
    ''' <summary>
    ''' Starts False on a new instance and reads False until set.
    ''' </summary>
    Private m_activo As Boolean
    Private m_evento As String

    Property Serial() As String
        Get
            Return Me.m_serial
        End Get
        Set(value As String)
            Me.m_serial = value
        End Set
    End Property

    Property CodVend() As String
        Get
            Return Me.m_codvend
        End Get
        Set(value As String)
            Me.m_codvend = value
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
