''' <summary>
''' Holds one record's values as public read-write properties, each backed by a private field that
''' the getter returns and the setter overwrites with no validation, conversion or event. Nothing
''' computes one property from another. Monto, MontoNeto, MtoTax, RetenIva and OrgTax agree with
''' each other only if the code that fills the object makes them agree. The same holds for Saldo,
''' SaldoOrg and SaldoAct. A new instance has Nothing in its String properties and 0 in its numeric
''' ones until a caller sets them.
''' </summary>
Public Class SaacxcDetails

    ''' <summary>
    ''' CodClie has the same name and String type as the CodClie properties of SaclieDetails and
    ''' Saclie10Details, so callers can match these objects by comparing the strings; no such
    ''' matching happens here.
    ''' </summary>
    Private m_codclie As String
    ''' <summary>
    ''' Int32 range is -2,147,483,648 to 2,147,483,647; converting a larger Long or Double into it
    ''' raises OverflowException at the caller's conversion, not inside this class.
    ''' </summary>
    Private m_nrounico As Int32
    ''' <summary>
    ''' Kept as a String with no parsing or format check, so ordinal sorting compares characters:
    ''' "9" sorts after "10".
    ''' </summary>
    Private m_fechae As String
    Private m_numerod As String
    Private m_tipocxc As String
    ''' <summary>
    ''' Factor is never applied to any amount here. MontoMEx and SaldoMEx are stored as given and
    ''' are not derived by multiplying or dividing Monto or Saldo by it.
    ''' </summary>
    Private m_factor As Double
    Private m_montomex As Double
    Private m_saldomex As Double
    Private m_document As String
    ''' <summary>
    ''' These amounts are binary Doubles: 0.1 + 0.2 evaluates to 0.30000000000000004, so equality
    ''' tests on them need rounding or a tolerance. Negative values and NaN are stored unchanged.
    ''' </summary>
    Private m_monto As Double
    Private m_montoneto As Double
    Private m_mtotax As Double
    Private m_reteniva As Double
    Private m_orgtax As Double
    Private m_saldo As Double
    Private m_saldoorg As Double
    Private m_saldoact As Double
    ''' <summary>
    ''' Free-form String; no code here limits which values it takes.
    ''' </summary>
    Private m_evento As String

    Property CodClie() As String
        Get
            Return Me.m_codclie
        End Get
        Set(value As String)
            Me.m_codclie = value
        End Set
    End Property

    Property NroUnico() As Int32
        Get
            Return Me.m_nrounico
        End Get
        Set(value As Int32)
            Me.m_nrounico = value
        End Set
    End Property

    Property FechaE() As String
        Get
            Return Me.m_fechae
        End Get
        Set(value As String)
            Me.m_fechae = value
        End Set
    End Property

    Property NumeroD() As String
        Get
            Return Me.m_numerod
        End Get
        Set(value As String)
            Me.m_numerod = value
        End Set
    End Property

    Property TipoCxc() As String
        Get
            Return Me.m_tipocxc
        End Get
        Set(value As String)
            Me.m_tipocxc = value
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

    Property MontoMEx() As Double
        Get
            Return Me.m_montomex
        End Get
        Set(value As Double)
            Me.m_montomex = value
        End Set
    End Property

    Property SaldoMEx() As Double
        Get
            Return Me.m_saldomex
        End Get
        Set(value As Double)
            Me.m_saldomex = value
        End Set
    End Property

    Property Document() As String
        Get
            Return Me.m_document
        End Get
        Set(value As String)
            Me.m_document = value
        End Set
    End Property

    Property Monto() As Double
        Get
            Return Me.m_monto
        End Get
        Set(value As Double)
            Me.m_monto = value
        End Set
    End Property

    Property MontoNeto() As Double
        Get
            Return Me.m_montoneto
        End Get
        Set(value As Double)
            Me.m_montoneto = value
        End Set
    End Property

    Property MtoTax() As Double
        Get
            Return Me.m_mtotax
        End Get
        Set(value As Double)
            Me.m_mtotax = value
        End Set
    End Property

    Property RetenIva() As Double
        Get
            Return Me.m_reteniva
        End Get
        Set(value As Double)
            Me.m_reteniva = value
        End Set
    End Property

    Property OrgTax() As Double
        Get
            Return Me.m_orgtax
        End Get
        Set(value As Double)
            Me.m_orgtax = value
        End Set
    End Property

    Property Saldo() As Double
        Get
            Return Me.m_saldo
        End Get
        Set(value As Double)
            Me.m_saldo = value
        End Set
    End Property

    Property SaldoOrg() As Double
        Get
            Return Me.m_saldoorg
        End Get
        Set(value As Double)
            Me.m_saldoorg = value
        End Set
    End Property

    Property SaldoAct() As Double
        Get
            Return Me.m_saldoact
        End Get
        Set(value As Double)
            Me.m_saldoact = value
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
