''' <summary>
''' Product record made of plain get/set properties over private fields, with no validation. Every
''' value is stored as given. Strings default to Nothing, numbers to 0 and Booleans to False until
''' set.
''' </summary>
Public Class SaprodDetails
    ''' <summary>
    ''' No constructor is declared, so the compiler-supplied parameterless one leaves this code
    ''' Nothing until it is set. The setter keeps Nothing, an empty string, surrounding spaces and
    ''' mixed case exactly as given, so " A1" and "a1" stay different values here.
    ''' </summary>
    Private m_codprod As String
    ''' <summary>
    ''' The class overrides neither Equals nor GetHashCode, so two instances with the same CodProd
    ''' and every other property equal still compare unequal and land under separate keys of a
    ''' dictionary or set; match records by CodProd instead.
    ''' </summary>
    Public Property CodProd() As String
        Get
            Return m_codprod
        End Get
        Set(ByVal value As String)
            m_codprod = value
        End Set
    End Property

    ''' <summary>
    ''' Descrip, Descrip2 and Descrip3 are independent; nothing here fills one from another.
    ''' </summary>
    Private m_descrip As String
    ''' <summary>
    ''' Each accessor in this class passes its field straight through, so reading right after
    ''' writing returns exactly the value written, and no getter or setter raises events or touches
    ''' another field.
    ''' </summary>
    Public Property Descrip() As String
        Get
            Return m_descrip
        End Get
        Set(ByVal value As String)
            m_descrip = value
        End Set
    End Property

    ''' <summary>
    ''' CodInst is an Integer, so only whole numbers fit, unlike the Double quantities below.
    ''' </summary>
    Private m_codinst As Integer
    ''' <summary>
    ''' Where implicit conversion from Double is allowed, a value assigned here is rounded to the
    ''' nearest even whole number, so 2.5 becomes 2 and 3.5 becomes 4. Anything outside the Integer
    ''' range of -2,147,483,648 to 2,147,483,647 raises an OverflowException before the setter runs.
    ''' </summary>
    Public Property CodInst() As Integer
        Get
            Return m_codinst
        End Get
        Set(ByVal value As Integer)
            m_codinst = value
        End Set
    End Property

    ''' <summary>
    ''' A new instance reads as inactive, since this field starts False and nothing here sets it.
    ''' </summary>
    Private m_activo As Boolean
    ''' <summary>
    ''' When mapping from numeric columns, Visual Basic converts 0 to False and any other number to
    ''' True, while converting True back gives -1 rather than 1, so a round trip through an integer
    ''' column turns 1 into -1.
    ''' </summary>
    Public Property Activo() As Boolean
        Get
            Return m_activo
        End Get
        Set(ByVal value As Boolean)
            m_activo = value
        End Set
    End Property

    Private m_descrip2 As String
    Public Property Descrip2() As String
        Get
            Return m_descrip2
        End Get
        Set(ByVal value As String)
            m_descrip2 = value
        End Set
    End Property

    Private m_descrip3 As String
    Public Property Descrip3() As String
        Get
            Return m_descrip3
        End Get
        Set(ByVal value As String)
            m_descrip3 = value
        End Set
    End Property

    ''' <summary>
    ''' No string field here is trimmed or length-checked, so any length limit of the store these
    ''' values go to must be enforced before assignment.
    ''' </summary>
    Private m_refere As String
    Public Property Refere() As String
        Get
            Return m_refere
        End Get
        Set(ByVal value As String)
            m_refere = value
        End Set
    End Property

    Private m_marca As String
    Public Property Marca() As String
        Get
            Return m_marca
        End Get
        Set(ByVal value As String)
            m_marca = value
        End Set
    End Property

    Private m_unidad As String
    Public Property Unidad() As String
        Get
            Return m_unidad
        End Get
        Set(ByVal value As String)
            m_unidad = value
        End Set
    End Property

    ''' <summary>
    ''' UndEmpaq, CantEmpaq and EsEmpaque are separate fields; setting one never updates or checks
    ''' the others.
    ''' </summary>
    Private m_undempaq As String
    Public Property UndEmpaq() As String
        Get
            Return m_undempaq
        End Get
        Set(ByVal value As String)
            m_undempaq = value
        End Set
    End Property

    ''' <summary>
    ''' CantEmpaq accepts 0 and negative values; nothing here guards a later division by it.
    ''' </summary>
    Private m_cantempaq As Double
    Public Property CantEmpaq() As Double
        Get
            Return m_cantempaq
        End Get
        Set(ByVal value As Double)
            m_cantempaq = value
        End Set
    End Property

    ''' <summary>
    ''' Prices are binary Double. For example, 0.1 + 0.2 gives 0.30000000000000004, so sums may need
    ''' rounding before comparison or display.
    ''' </summary>
    Private m_precio1 As Double
    ''' <summary>
    ''' Negative values, NaN and infinity are all accepted. Every ordering comparison with NaN is
    ''' False, so with NaN stored, Precio1 &gt; 0 and Precio1 &lt;= 0 are both False.
    ''' </summary>
    Public Property Precio1() As Double
        Get
            Return m_precio1
        End Get
        Set(ByVal value As Double)
            m_precio1 = value
        End Set
    End Property

    Private m_precio2 As Double
    Public Property Precio2() As Double
        Get
            Return m_precio2
        End Get
        Set(ByVal value As Double)
            m_precio2 = value
        End Set
    End Property

    Private m_preciou2 As Double
    ''' <summary>
    ''' PrecioU, PrecioU2 and PrecioU3 are not derived from Precio1, Precio2, Precio3 or CantEmpaq;
    ''' code that needs one computed from another must compute it and set each property itself.
    ''' </summary>
    Public Property PrecioU2() As Double
        Get
            Return m_preciou2
        End Get
        Set(ByVal value As Double)
            m_preciou2 = value
        End Set
    End Property

    Private m_precio3 As Double
    Public Property Precio3() As Double
        Get
            Return m_precio3
        End Get
        Set(ByVal value As Double)
            m_precio3 = value
        End Set
    End Property

    Private m_preciou3 As Double
    Public Property PrecioU3() As Double
        Get
            Return m_preciou3
        End Get
        Set(ByVal value As Double)
            m_preciou3 = value
        End Set
    End Property

    Private m_preciou As Double
    Public Property PrecioU() As Double
        Get
            Return m_preciou
        End Get
        Set(ByVal value As Double)
            m_preciou = value
        End Set
    End Property

    ''' <summary>
    ''' The three cost properties are stored separately; no relation between them is enforced.
    ''' </summary>
    Private m_costact As Double
    Public Property CostAct() As Double
        Get
            Return m_costact
        End Get
        Set(ByVal value As Double)
            m_costact = value
        End Set
    End Property

    ''' <summary>
    ''' Whole amounts are exact in a Double only up to 9,007,199,254,740,992; beyond that,
    ''' neighbouring integers round together, and fractional parts lose precision well before that
    ''' point.
    ''' </summary>
    Private m_costpro As Double
    Public Property CostPro() As Double
        Get
            Return m_costpro
        End Get
        Set(ByVal value As Double)
            m_costpro = value
        End Set
    End Property

    Private m_costant As Double
    Public Property CostAnt() As Double
        Get
            Return m_costant
        End Get
        Set(ByVal value As Double)
            m_costant = value
        End Set
    End Property

    ''' <summary>
    ''' Stock quantities are Double, so fractional amounts are stored as given.
    ''' </summary>
    Private m_existen As Double
    ''' <summary>
    ''' Existen accepts fractional values whatever ExDecimal holds, so 2.5 is stored even with
    ''' ExDecimal False; any whole-number rule tied to that flag has to be applied by the caller.
    ''' </summary>
    Public Property Existen() As Double
        Get
            Return m_existen
        End Get
        Set(ByVal value As Double)
            m_existen = value
        End Set
    End Property

    Private m_exunidad As Double
    Public Property ExUnidad() As Double
        Get
            Return m_exunidad
        End Get
        Set(ByVal value As Double)
            m_exunidad = value
        End Set
    End Property

    Private m_existencon As Double
    Public Property ExistenCon() As Double
        Get
            Return m_existencon
        End Get
        Set(ByVal value As Double)
            m_existencon = value
        End Set
    End Property

    Private m_exunidadcon As Double
    Public Property ExUnidadCon() As Double
        Get
            Return m_exunidadcon
        End Get
        Set(ByVal value As Double)
            m_exunidadcon = value
        End Set
    End Property

    ''' <summary>
    ''' Compro and Pedido are stored apart from Existen, and nothing here computes an available
    ''' amount. A caller subtracting them gets, for example, 10 - 12 = -2, with no floor at zero.
    ''' </summary>
    Private m_compro As Double
    Public Property Compro() As Double
        Get
            Return m_compro
        End Get
        Set(ByVal value As Double)
            m_compro = value
        End Set
    End Property

    Private m_pedido As Double
    Public Property Pedido() As Double
        Get
            Return m_pedido
        End Get
        Set(ByVal value As Double)
            m_pedido = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing checks that Minimo stays at or below Maximo.
    ''' </summary>
    Private m_minimo As Double
    Public Property Minimo() As Double
        Get
            Return m_minimo
        End Get
        Set(ByVal value As Double)
            m_minimo = value
        End Set
    End Property

    Private m_maximo As Double
    ''' <summary>
    ''' With NaN in Minimo or Maximo every ordering comparison is False, so a range test such as x
    ''' &gt;= Minimo AndAlso x &lt;= Maximo rejects every x.
    ''' </summary>
    Public Property Maximo() As Double
        Get
            Return m_maximo
        End Get
        Set(ByVal value As Double)
            m_maximo = value
        End Set
    End Property

    ''' <summary>
    ''' Tara, Peso and Volumen carry no unit here, and EsPesa neither requires nor fills any of
    ''' them.
    ''' </summary>
    Private m_tara As Double
    Public Property Tara() As Double
        Get
            Return m_tara
        End Get
        Set(ByVal value As Double)
            m_tara = value
        End Set
    End Property

    ''' <summary>
    ''' Flag properties default to False, so an unset flag cannot be told apart from an explicit
    ''' False.
    ''' </summary>
    Private m_descomp As Boolean
    Public Property DEsComp() As Boolean
        Get
            Return m_descomp
        End Get
        Set(ByVal value As Boolean)
            m_descomp = value
        End Set
    End Property

    Private m_descomi As Boolean
    Public Property DEsComi() As Boolean
        Get
            Return m_descomi
        End Get
        Set(ByVal value As Boolean)
            m_descomi = value
        End Set
    End Property

    Private m_desseri As Boolean
    Public Property DEsSeri() As Boolean
        Get
            Return m_desseri
        End Get
        Set(ByVal value As Boolean)
            m_desseri = value
        End Set
    End Property

    Private m_deslote As Boolean
    Public Property DEsLote() As Boolean
        Get
            Return m_deslote
        End Get
        Set(ByVal value As Boolean)
            m_deslote = value
        End Set
    End Property

    Private m_desvence As Boolean
    Public Property DEsVence() As Boolean
        Get
            Return m_desvence
        End Get
        Set(ByVal value As Boolean)
            m_desvence = value
        End Set
    End Property

    ''' <summary>
    ''' EdoABP is free text; no allowed set of values is enforced here.
    ''' </summary>
    Private m_edoabp As String
    Public Property EdoABP() As String
        Get
            Return m_edoabp
        End Get
        Set(ByVal value As String)
            m_edoabp = value
        End Set
    End Property

    Private m_espublish As Boolean
    Public Property EsPublish() As Boolean
        Get
            Return m_espublish
        End Get
        Set(ByVal value As Boolean)
            m_espublish = value
        End Set
    End Property

    Private m_esimport As Boolean
    Public Property EsImport() As Boolean
        Get
            Return m_esimport
        End Get
        Set(ByVal value As Boolean)
            m_esimport = value
        End Set
    End Property

    Private m_esexento As Boolean
    Public Property EsExento() As Boolean
        Get
            Return m_esexento
        End Get
        Set(ByVal value As Boolean)
            m_esexento = value
        End Set
    End Property

    Private m_esenser As Boolean
    Public Property EsEnser() As Boolean
        Get
            Return m_esenser
        End Get
        Set(ByVal value As Boolean)
            m_esenser = value
        End Set
    End Property

    Private m_esoferta As Boolean
    Public Property EsOferta() As Boolean
        Get
            Return m_esoferta
        End Get
        Set(ByVal value As Boolean)
            m_esoferta = value
        End Set
    End Property

    Private m_espesa As Boolean
    Public Property EsPesa() As Boolean
        Get
            Return m_espesa
        End Get
        Set(ByVal value As Boolean)
            m_espesa = value
        End Set
    End Property

    Private m_esempaque As Boolean
    Public Property EsEmpaque() As Boolean
        Get
            Return m_esempaque
        End Get
        Set(ByVal value As Boolean)
            m_esempaque = value
        End Set
    End Property

    Private m_exdecimal As Boolean
    Public Property ExDecimal() As Boolean
        Get
            Return m_exdecimal
        End Get
        Set(ByVal value As Boolean)
            m_exdecimal = value
        End Set
    End Property

    ''' <summary>
    ''' DiasEntr is a Boolean while DiasTole is an Integer; keep the types as they are when mapping
    ''' columns.
    ''' </summary>
    Private m_diasentr As Boolean
    Public Property DiasEntr() As Boolean
        Get
            Return m_diasentr
        End Get
        Set(ByVal value As Boolean)
            m_diasentr = value
        End Set
    End Property

    ''' <summary>
    ''' Dates are held as text, so no format is checked or parsed here.
    ''' </summary>
    Private m_fechauv As String
    ''' <summary>
    ''' Because dates are strings, comparing or sorting them goes character by character, so text
    ''' starting with 9 sorts after text starting with 10. Only a fixed-width layout with the
    ''' largest unit first sorts in time order.
    ''' </summary>
    Public Property FechaUV() As String
        Get
            Return m_fechauv
        End Get
        Set(ByVal value As String)
            m_fechauv = value
        End Set
    End Property

    Private m_fechauc As String
    Public Property FechaUC() As String
        Get
            Return m_fechauc
        End Get
        Set(ByVal value As String)
            m_fechauc = value
        End Set
    End Property

    Private m_peso As Double
    Public Property Peso() As Double
        Get
            Return m_peso
        End Get
        Set(ByVal value As Double)
            m_peso = value
        End Set
    End Property


    Private m_volumen As Double
    Public Property Volumen() As Double
        Get
            Return m_volumen
        End Get
        Set(ByVal value As Double)
            m_volumen = value
        End Set
    End Property

    ''' <summary>
    ''' UndVol is free text, unrelated to Volumen by any code here.
    ''' </summary>
    Private m_undvol As String
    Public Property UndVol() As String
        Get
            Return m_undvol
        End Get
        Set(ByVal value As String)
            m_undvol = value
        End Set
    End Property

    ''' <summary>
    ''' The property name EsReten differs from its field m_reten.
    ''' </summary>
    Private m_reten As Boolean
    Public Property EsReten() As Boolean
        Get
            Return m_reten
        End Get
        Set(ByVal value As Boolean)
            m_reten = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted for DiasTole, including zero and negative counts; the same overflow
    ''' and rounding rules as CodInst apply on conversion.
    ''' </summary>
    Private m_diastole As Integer
    Public Property DiasTole() As Integer
        Get
            Return m_diastole
        End Get
        Set(ByVal value As Integer)
            m_diastole = value
        End Set
    End Property


    ''' <summary>
    ''' Evento is free text with no allowed set of values enforced here.
    ''' </summary>
    Private m_evento As String
    Public Property Evento() As String
        Get
            Return m_evento
        End Get
        Set(ByVal value As String)
            m_evento = value
        End Set
    End Property
End Class
