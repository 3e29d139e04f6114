''' <summary>
''' Holds String, numeric and image values as public properties that store and return exactly what
''' was assigned. Serial has the same name and type as the Serial properties of SapartDetails,
''' SavendDetails and SsusrsDetails; no code here relates them.
''' </summary>
Public Class SaconfDetails

    Private m_serial As String
    Private m_descrip As String
    Private m_direc1 As String
    Private m_direc2 As String
    Private m_email As String
    Private m_telef As String
    Private m_rif As String
    ''' <summary>
    ''' Starts at 0. In .NET, dividing a Double by 0 yields Infinity or NaN rather than raising an
    ''' error, so a caller dividing by an unset Factor sees no exception.
    ''' </summary>
    Private m_factor As Double
    Private m_idversion As Int32
    ''' <summary>
    ''' A plain String kept next to Serial; this class never compares or checks the two against each
    ''' other.
    ''' </summary>
    Private m_keyserial As String
    Private m_mescurso As String
    ''' <summary>
    ''' Arrays are reference types, so the getter hands back the same array the setter stored.
    ''' Changing an element through one reference changes it for every holder, and the value is
    ''' Nothing until assigned.
    ''' </summary>
    Private m_imagen As Byte()
    Private m_evento As String

    Property Serial() As String
        Get
            Return Me.m_serial
        End Get
        Set(value As String)
            Me.m_serial = value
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

    ''' <summary>
    ''' Spelled RIF here but Rif in SaclieDetails. VB resolves either casing at compile time, while
    ''' case-sensitive reflection or name matching sees the difference.
    ''' </summary>
    Property RIF() As String
        Get
            Return Me.m_rif
        End Get
        Set(value As String)
            Me.m_rif = value
        End Set
    End Property

    Property Factor() As Double
        Get
            Return Me.m_factor
        End Get
        Set(value As Double)
            Me.m_factor = value
        End Set
    End Property

    Property IdVersion() As Int32
        Get
            Return Me.m_idversion
        End Get
        Set(value As Int32)
            Me.m_idversion = value
        End Set
    End Property

    Property KeySerial() As String
        Get
            Return Me.m_keyserial
        End Get
        Set(value As String)
            Me.m_keyserial = value
        End Set
    End Property

    Property MesCurso() As String
        Get
            Return Me.m_mescurso
        End Get
        Set(value As String)
            Me.m_mescurso = value
        End Set
    End Property

    Property Imagen() As Byte()
        Get
            Return Me.m_imagen
        End Get
        Set(value As Byte())
            Me.m_imagen = value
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
