''' <summary>
''' Carries values for one CodProd as public properties, each a private field returned and replaced
''' as is, with no validation, derived value or change notification. Several groups sit side by side
''' without arithmetic linking them: Precio1 through PrecioU3, CostAct through CostAnt, Existen
''' through Pedido, and Minimo with Maximo. Any consistency among them is up to the code that fills
''' and reads the object. New instances start with Nothing in String properties, 0 in numeric ones
''' and False in Boolean ones.
''' </summary>
Public Class SaprodDetails

    Private m_codprod As String
    Private m_descrip As String
    ''' <summary>
    ''' Int32 CodInst matches by name and type the key of SainstaDetails. Nothing here checks that
    ''' such a row exists, and 0 is its value on a new instance.
    ''' </summary>
    Private m_codinst As Int32
    Private m_activo As Boolean
    ''' <summary>
    ''' Descrip, Descrip2 and Descrip3 are independent Strings; no text is split or carried across
    ''' them, and each may stay Nothing.
    ''' </summary>
    Private m_descrip2 As String
    Private m_descrip3 As String
    Private m_refere As String
    Private m_marca As String
    Private m_unidad As String
    Private m_undempaq As String
    ''' <summary>
    ''' Nothing here multiplies or divides another property by CantEmpaq. Callers that use it see 0
    ''' when it was never set.
    ''' </summary>
    Private m_cantempaq As Double
    ''' <summary>
    ''' Precio1, Precio2, Precio3, PrecioU, PrecioU2 and PrecioU3 are stored independently: changing
    ''' one updates no other, and each may be negative, zero or NaN. As binary Doubles, 0.1 * 3
    ''' evaluates to 0.30000000000000004, so compare these values after rounding.
    ''' </summary>
    Private m_precio1 As Double
    Private m_precio2 As Double
    Private m_preciou2 As Double
    Private m_precio3 As Double
    Private m_preciou3 As Double
    Private m_preciou As Double
    ''' <summary>
    ''' CostAct, CostPro and CostAnt are three separate Doubles; none is recomputed from the others
    ''' when one is set.
    ''' </summary>
    Private m_costact As Double
    Private m_costpro As Double
    Private m_costant As Double
    ''' <summary>
    ''' Existen, ExUnidad, ExistenCon and ExUnidadCon are independent Doubles, and the class keeps
    ''' no sum or difference of them. Existen and ExUnidad also appear in SaexisDetails, with no
    ''' link to these.
    ''' </summary>
    Private m_existen As Double
    Private m_exunidad As Double
    Private m_existencon As Double
    Private m_exunidadcon As Double
    ''' <summary>
    ''' Compro and Pedido are plain Doubles that no other property reads or adjusts.
    ''' </summary>
    Private m_compro As Double
    Private m_pedido As Double
    ''' <summary>
    ''' Minimo and Maximo are stored separately and never compared here, so an object can hold a
    ''' Minimo greater than its Maximo.
    ''' </summary>
    Private m_minimo As Double
    Private m_maximo As Double
    Private m_tara As Double
    ''' <summary>
    ''' DEsComp, DEsComi, DEsSeri and DEsLote share their names with properties of SainstaDetails
    ''' but are separate values. Setting one here does not read or change the one on a
    ''' SainstaDetails object.
    ''' </summary>
    Private m_descomp As Boolean
    Private m_descomi As Boolean
    Private m_desseri As Boolean
    Private m_deslote As Boolean
    Private m_desvence As Boolean
    ''' <summary>
    ''' EdoABP is a String, not a Boolean like the flags around it, so it carries whatever text the
    ''' caller assigns and starts as Nothing.
    ''' </summary>
    Private m_edoabp As String
    ''' <summary>
    ''' EsPublish through ExDecimal each default to False and depend on no other property.
    ''' </summary>
    Private m_espublish As Boolean
    Private m_esimport As Boolean
    ''' <summary>
    ''' EsExento has the same name as EsExento in SaservDetails; the two objects share no state.
    ''' </summary>
    Private m_esexento As Boolean
    Private m_esenser As Boolean
    Private m_esoferta As Boolean
    Private m_espesa As Boolean
    Private m_esempaque As Boolean
    Private m_exdecimal As Boolean
    ''' <summary>
    ''' DiasEntr is Boolean while DiasTole is Int32. Under Option Strict Off, assigning 5 here reads
    ''' back as True and 0 as False; under Option Strict On, an integer needs CBool.
    ''' </summary>
    Private m_diasentr As Boolean
    ''' <summary>
    ''' FechaUV and FechaUC are Strings with no parsing, so any text is accepted, and ordinal
    ''' ordering compares characters rather than parsed values.
    ''' </summary>
    Private m_fechauv As String
    Private m_fechauc As String
    ''' <summary>
    ''' Peso, Volumen and Tara are plain Doubles. UndVol is a separate String that this class never
    ''' applies to Volumen.
    ''' </summary>
    Private m_peso As Double
    Private m_volumen As Double
    Private m_undvol As String
    ''' <summary>
    ''' The field is m_reten while the property is EsReten, so a search for m_esreten finds nothing.
    ''' </summary>
    Private m_reten As Boolean
    ''' <summary>
    ''' Int32 accepts negative numbers as well as positive ones; nothing here narrows the range
    ''' beyond Int32 bounds.
    ''' </summary>
    Private m_diastole As Int32
    Private m_evento As String

    ''' <summary>
    ''' CodProd has the same name and String type as in SacodbarDetails, SaexisDetails,
    ''' SapartDetails, SaseriDetails and SataxprdDetails, so callers can match those objects to this
    ''' one by comparing strings. No such matching happens inside this class.
    ''' </summary>
    Property CodProd() As String
        Get
            Return Me.m_codprod
        End Get
        Set(value As String)
            Me.m_codprod = value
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

    Property CodInst() As Int32
        Get
            Return Me.m_codinst
        End Get
        Set(value As Int32)
            Me.m_codinst = value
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

    Property Refere() As String
        Get
            Return Me.m_refere
        End Get
        Set(value As String)
            Me.m_refere = value
        End Set
    End Property

    Property Marca() As String
        Get
            Return Me.m_marca
        End Get
        Set(value As String)
            Me.m_marca = value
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

    Property UndEmpaq() As String
        Get
            Return Me.m_undempaq
        End Get
        Set(value As String)
            Me.m_undempaq = value
        End Set
    End Property

    Property CantEmpaq() As Double
        Get
            Return Me.m_cantempaq
        End Get
        Set(value As Double)
            Me.m_cantempaq = value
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

    Property PrecioU2() As Double
        Get
            Return Me.m_preciou2
        End Get
        Set(value As Double)
            Me.m_preciou2 = value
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

    Property PrecioU3() As Double
        Get
            Return Me.m_preciou3
        End Get
        Set(value As Double)
            Me.m_preciou3 = value
        End Set
    End Property

    Property PrecioU() As Double
        Get
            Return Me.m_preciou
        End Get
        Set(value As Double)
            Me.m_preciou = value
        End Set
    End Property

    Property CostAct() As Double
        Get
            Return Me.m_costact
        End Get
        Set(value As Double)
            Me.m_costact = value
        End Set
    End Property

    Property CostPro() As Double
        Get
            Return Me.m_costpro
        End Get
        Set(value As Double)
            Me.m_costpro = value
        End Set
    End Property

    Property CostAnt() As Double
        Get
            Return Me.m_costant
        End Get
        Set(value As Double)
            Me.m_costant = value
        End Set
    End Property

    Property Existen() As Double
        Get
            Return Me.m_existen
        End Get
        Set(value As Double)
            Me.m_existen = value
        End Set
    End Property

    Property ExUnidad() As Double
        Get
            Return Me.m_exunidad
        End Get
        Set(value As Double)
            Me.m_exunidad = value
        End Set
    End Property

    Property ExistenCon() As Double
        Get
            Return Me.m_existencon
        End Get
        Set(value As Double)
            Me.m_existencon = value
        End Set
    End Property

    Property ExUnidadCon() As Double
        Get
            Return Me.m_exunidadcon
        End Get
        Set(value As Double)
            Me.m_exunidadcon = value
        End Set
    End Property

    Property Compro() As Double
        Get
            Return Me.m_compro
        End Get
        Set(value As Double)
            Me.m_compro = value
        End Set
    End Property

    Property Pedido() As Double
        Get
            Return Me.m_pedido
        End Get
        Set(value As Double)
            Me.m_pedido = value
        End Set
    End Property

    Property Minimo() As Double
        Get
            Return Me.m_minimo
        End Get
        Set(value As Double)
            Me.m_minimo = value
        End Set
    End Property

    Property Maximo() As Double
        Get
            Return Me.m_maximo
        End Get
        Set(value As Double)
            Me.m_maximo = value
        End Set
    End Property

    Property Tara() As Double
        Get
            Return Me.m_tara
        End Get
        Set(value As Double)
            Me.m_tara = value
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

    Property DEsComi() As Boolean
        Get
            Return Me.m_descomi
        End Get
        Set(value As Boolean)
            Me.m_descomi = value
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

    Property DEsVence() As Boolean
        Get
            Return Me.m_desvence
        End Get
        Set(value As Boolean)
            Me.m_desvence = value
        End Set
    End Property

    Property EdoABP() As String
        Get
            Return Me.m_edoabp
        End Get
        Set(value As String)
            Me.m_edoabp = value
        End Set
    End Property

    Property EsPublish() As Boolean
        Get
            Return Me.m_espublish
        End Get
        Set(value As Boolean)
            Me.m_espublish = value
        End Set
    End Property

    Property EsImport() As Boolean
        Get
            Return Me.m_esimport
        End Get
        Set(value As Boolean)
            Me.m_esimport = value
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

    Property EsEnser() As Boolean
        Get
            Return Me.m_esenser
        End Get
        Set(value As Boolean)
            Me.m_esenser = value
        End Set
    End Property

    Property EsOferta() As Boolean
        Get
            Return Me.m_esoferta
        End Get
        Set(value As Boolean)
            Me.m_esoferta = value
        End Set
    End Property

    Property EsPesa() As Boolean
        Get
            Return Me.m_espesa
        End Get
        Set(value As Boolean)
            Me.m_espesa = value
        End Set
    End Property

    Property EsEmpaque() As Boolean
        Get
            Return Me.m_esempaque
        End Get
        Set(value As Boolean)
            Me.m_esempaque = value
        End Set
    End Property

    Property ExDecimal() As Boolean
        Get
            Return Me.m_exdecimal
        End Get
        Set(value As Boolean)
            Me.m_exdecimal = value
        End Set
    End Property

    Property DiasEntr() As Boolean
        Get
            Return Me.m_diasentr
        End Get
        Set(value As Boolean)
            Me.m_diasentr = value
        End Set
    End Property

    Property FechaUV() As String
        Get
            Return Me.m_fechauv
        End Get
        Set(value As String)
            Me.m_fechauv = value
        End Set
    End Property

    Property FechaUC() As String
        Get
            Return Me.m_fechauc
        End Get
        Set(value As String)
            Me.m_fechauc = value
        End Set
    End Property

    Property Peso() As Double
        Get
            Return Me.m_peso
        End Get
        Set(value As Double)
            Me.m_peso = value
        End Set
    End Property

    Property Volumen() As Double
        Get
            Return Me.m_volumen
        End Get
        Set(value As Double)
            Me.m_volumen = value
        End Set
    End Property

    Property UndVol() As String
        Get
            Return Me.m_undvol
        End Get
        Set(value As String)
            Me.m_undvol = value
        End Set
    End Property

    Property EsReten() As Boolean
        Get
            Return Me.m_reten
        End Get
        Set(value As Boolean)
            Me.m_reten = value
        End Set
    End Property

    Property DiasTole() As Int32
        Get
            Return Me.m_diastole
        End Get
        Set(value As Int32)
            Me.m_diastole = value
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
