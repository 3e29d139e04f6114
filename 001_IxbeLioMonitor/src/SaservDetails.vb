''' <summary>
''' Holds values for one CodServ as public read-write properties with no behaviour beyond storing
''' and returning them. CodServ shares its name and String type with SataxsrvDetails, and CodInst
''' its name and Int32 type with SainstaDetails, but nothing here looks either up. A new instance
''' reads Nothing, 0 or False for each property until set.
''' </summary>
Public Class SaservDetails

    Private m_codserv As String
    ''' <summary>
    ''' Defaults to 0, which callers cannot tell apart from an explicitly assigned 0.
    ''' </summary>
    Private m_codinst As Int32
    Private m_descrip As String
    Private m_descrip2 As String
    Private m_descrip3 As String
    ''' <summary>
    ''' Clase is free text with no set of allowed values, so two spellings that differ only in case
    ''' are distinct under ordinal comparison.
    ''' </summary>
    Private m_clase As String
    Private m_activo As Boolean
    ''' <summary>
    ''' Same name as Unidad in SaprodDetails; the two are unrelated values.
    ''' </summary>
    Private m_unidad As String
    ''' <summary>
    ''' Precio1, Precio2, Precio3 and Costo are independent Doubles; no margin or total is derived
    ''' from them, and negative values are kept as given.
    ''' </summary>
    Private m_precio1 As Double
    Private m_precio2 As Double
    Private m_precio3 As Double
    Private m_costo As Double
    ''' <summary>
    ''' EsExento, UsaServ and EsVenta are independent and start False, so a new object reports False
    ''' for each until set.
    ''' </summary>
    Private m_esexento As Boolean
    Private m_usaserv As Boolean
    Private m_esventa As Boolean
    Private m_evento As String

    Property CodServ() As String
        Get
            Return Me.m_codserv
        End Get
        Set(value As String)
            Me.m_codserv = value
        End Set
    End Property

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

    Property Descrip2() As String
        Get
            Return Me.m_descrip2
        End Get
        Set(value As String)
            Me.m_descrip2 = value
        End Set
    End Property

    Property Descrip3() As String
        Get
            Return Me.m_descrip3
        End Get
        Set(value As String)
            Me.m_descrip3 = value
        End Set
    End Property

    Property Clase() As String
        Get
            Return Me.m_clase
        End Get
        Set(value As String)
            Me.m_clase = value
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

    Property Unidad() As String
        Get
            Return Me.m_unidad
        End Get
        Set(value As String)
            Me.m_unidad = value
        End Set
    End Property

    Property Precio1() As Double
        Get
            Return Me.m_precio1
        End Get
        Set(value As Double)
            Me.m_precio1 = value
        End Set
    End Property

    Property Precio2() As Double
        Get
            Return Me.m_precio2
        End Get
        Set(value As Double)
            Me.m_precio2 = value
        End Set
    End Property

    Property Precio3() As Double
        Get
            Return Me.m_precio3
        End Get
        Set(value As Double)
            Me.m_precio3 = value
        End Set
    End Property

    Property Costo() As Double
        Get
            Return Me.m_costo
        End Get
        Set(value As Double)
            Me.m_costo = value
        End Set
    End Property

    Property EsExento() As Boolean
        Get
            Return Me.m_esexento
        End Get
        Set(value As Boolean)
            Me.m_esexento = value
        End Set
    End Property

    Property UsaServ() As Boolean
        Get
            Return Me.m_usaserv
        End Get
        Set(value As Boolean)
            Me.m_usaserv = value
        End Set
    End Property

    Property EsVenta() As Boolean
        Get
            Return Me.m_esventa
        End Get
        Set(value As Boolean)
            Me.m_esventa = value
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
