''' <summary>
''' Groups String values, an Activo flag and Evento under a CodClie key as public get/set properties
''' with no logic behind them. CodVend and CodZona share their names and String type with the keys
''' of SavendDetails and SazonaDetails, so values can be matched directly. No code here checks that
''' a matching record exists.
''' </summary>
Public Class SaclieDetails

    Private m_codclie As String
    Private m_descrip As String
    ''' <summary>
    ''' A new instance reads False here until set.
    ''' </summary>
    Private m_activo As Boolean
    ''' <summary>
    ''' Direc1 and Direc2 are independent fields; no code splits or joins text between them.
    ''' </summary>
    Private m_direc1 As String
    Private m_direc2 As String
    ''' <summary>
    ''' Rif, Email and Telef are stored verbatim with no trimming, case folding or format check. Two
    ''' values that differ only in spaces or case compare as different under ordinal comparison.
    ''' </summary>
    Private m_rif As String
    Private m_email As String
    Private m_telef As String
    Private m_codvend As String
    Private m_codzona As String
    Private m_evento As String

    Property CodClie() As String
        Get
            Return Me.m_codclie
        End Get
        Set(value As String)
            Me.m_codclie = value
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

    Property Direc1() As String
        Get
            Return Me.m_direc1
        End Get
        Set(value As String)
            Me.m_direc1 = value
        End Set
    End Property

    Property Direc2() As String
        Get
            Return Me.m_direc2
        End Get
        Set(value As String)
            Me.m_direc2 = value
        End Set
    End Property

    Property Rif() As String
        Get
            Return Me.m_rif
        End Get
        Set(value As String)
            Me.m_rif = value
        End Set
    End Property

    Property Email() As String
        Get
            Return Me.m_email
        End Get
        Set(value As String)
            Me.m_email = value
        End Set
    End Property

    Property Telef() As String
        Get
            Return Me.m_telef
        End Get
        Set(value As String)
            Me.m_telef = value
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

    Property CodZona() As String
        Get
            Return Me.m_codzona
        End Get
        Set(value As String)
            Me.m_codzona = value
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
