''' <summary>
''' Holds String values for one CodUsua, including three SData strings and a CodVend, as properties
''' that return exactly what was last assigned. CodVend has the same name and type as in
''' SavendDetails and SaclieDetails, and Serial as in SaconfDetails; no lookup happens here.
''' </summary>
Public Class SsusrsDetails

    Private m_serial As String
    Private m_codusua As String
    Private m_descrip As String
    ''' <summary>
    ''' SData1, SData2 and SData3 are opaque Strings to this class: it never reads, splits or
    ''' combines them, and each is Nothing until set.
    ''' </summary>
    Private m_sdata1 As String
    Private m_sdata2 As String
    Private m_sdata3 As String
    Private m_codvend As String
    Private m_evento As String

    Property Serial() As String
        Get
            Return Me.m_serial
        End Get
        Set(value As String)
            Me.m_serial = value
        End Set
    End Property

    Property CodUsua() As String
        Get
            Return Me.m_codusua
        End Get
        Set(value As String)
            Me.m_codusua = value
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

    Property SData1() As String
        Get
            Return Me.m_sdata1
        End Get
        Set(value As String)
            Me.m_sdata1 = value
        End Set
    End Property

    Property SData2() As String
        Get
            Return Me.m_sdata2
        End Get
        Set(value As String)
            Me.m_sdata2 = value
        End Set
    End Property

    Property SData3() As String
        Get
            Return Me.m_sdata3
        End Get
        Set(value As String)
            Me.m_sdata3 = value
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

    Property Evento() As String
        Get
            Return Me.m_evento
        End Get
        Set(value As String)
            Me.m_evento = value
        End Set
    End Property


End Class
