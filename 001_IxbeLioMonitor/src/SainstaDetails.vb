''' <summary>
''' Holds Int32, String, Double and Boolean values under an Int32 CodInst as independent read-write
''' properties. CodInst shares its name and Int32 type with CodInst in SaprodDetails and
''' SaservDetails, and InsPadre and Nivel are Int32 as well. No code here checks that InsPadre names
''' an existing CodInst, that it differs from CodInst, or that Nivel agrees with either.
''' </summary>
Public Class SainstaDetails

    Private m_codinst As Int32
    Private m_descrip As String
    Private m_codalte As String
    Private m_nivel As Int32
    Private m_inspadre As Int32
    ''' <summary>
    ''' Any Double, including negative values and NaN, is stored as given.
    ''' </summary>
    Private m_descto As Double
    ''' <summary>
    ''' The Boolean properties from DEsComp through TipoIns are independent: setting one never
    ''' changes another, and all start False on a new instance.
    ''' </summary>
    Private m_descomp As Boolean
    Private m_desseri As Boolean
    Private m_deslote As Boolean
    Private m_descomi As Boolean
    Private m_descorrel As Boolean
    ''' <summary>
    ''' Field m_digitoc backs the property DigitosC; the names differ by an s, so a text search for
    ''' one does not find the other.
    ''' </summary>
    Private m_digitoc As Boolean
    Private m_destabla As Boolean
    ''' <summary>
    ''' Converting a number into this Boolean in VB gives True for any non-zero value, so CBool(2)
    ''' and CBool(-1) both read back as True.
    ''' </summary>
    Private m_tipoins As Boolean
    Private m_evento As String

    Property CodInst() As Int32
        Get
            Return Me.m_codinst
        End Get
        Set(value As Int32)
            Me.m_codinst = value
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

    Property CodAlte() As String
        Get
            Return Me.m_codalte
        End Get
        Set(value As String)
            Me.m_codalte = value
        End Set
    End Property

    Property Nivel() As Int32
        Get
            Return Me.m_nivel
        End Get
        Set(value As Int32)
            Me.m_nivel = value
        End Set
    End Property

    Property InsPadre() As Int32
        Get
            Return Me.m_inspadre
        End Get
        Set(value As Int32)
            Me.m_inspadre = value
        End Set
    End Property

    Property Descto() As Double
        Get
            Return Me.m_descto
        End Get
        Set(value As Double)
            Me.m_descto = value
        End Set
    End Property

    Property DEsComp() As Boolean
        Get
            Return Me.m_descomp
        End Get
        Set(value As Boolean)
            Me.m_descomp = value
        End Set
    End Property

    Property DEsSeri() As Boolean
        Get
            Return Me.m_desseri
        End Get
        Set(value As Boolean)
            Me.m_desseri = value
        End Set
    End Property

    Property DEsLote() As Boolean
        Get
            Return Me.m_deslote
        End Get
        Set(value As Boolean)
            Me.m_deslote = value
        End Set
    End Property

    Property DEsComi() As Boolean
        Get
            Return Me.m_descomi
        End Get
        Set(value As Boolean)
            Me.m_descomi = value
        End Set
    End Property

    Property DEsCorrel() As Boolean
        Get
            Return Me.m_descorrel
        End Get
        Set(value As Boolean)
            Me.m_descorrel = value
        End Set
    End Property

    Property DigitosC() As Boolean
        Get
            Return Me.m_digitoc
        End Get
        Set(value As Boolean)
            Me.m_digitoc = value
        End Set
    End Property

    Property DEsTabla() As Boolean
        Get
            Return Me.m_destabla
        End Get
        Set(value As Boolean)
            Me.m_destabla = value
        End Set
    End Property

    Property TipoIns() As Boolean
        Get
            Return Me.m_tipoins
        End Get
        Set(value As Boolean)
            Me.m_tipoins = value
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
