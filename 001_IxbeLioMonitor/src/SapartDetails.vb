''' <summary>
''' Stores String keys, a Decimal Cantidad and three Int32 values as public properties with no logic
''' between them. Serial, CodProd and CodAlte match by name and type properties of SaconfDetails,
''' SaprodDetails and SacodbarDetails, and no link between them is enforced here.
''' </summary>
Public Class SapartDetails

    Private m_serial As String
    Private m_codprod As String
    Private m_nrounico As Int32
    Private m_codalte As String
    ''' <summary>
    ''' Decimal, unlike the Double amounts elsewhere in the document, keeps base-10 fractions exact,
    ''' so 0.1D + 0.2D equals 0.3D. Assigning it to a Double widens implicitly, but putting a Double
    ''' into it needs CDec under Option Strict On.
    ''' </summary>
    Private m_cantidad As Decimal
    ''' <summary>
    ''' EsUnid, EsServ and EsFijo are Int32, not Boolean, so any integer is accepted. Nothing limits
    ''' them to 0 and 1, and a caller testing one with If gets True for every non-zero value.
    ''' </summary>
    Private m_esunid As Int32
    Private m_esserv As Int32
    Private m_esfijo As Int32
    Private m_evento As String

    Property Serial() As String
        Get
            Return Me.m_serial
        End Get
        Set(value As String)
            Me.m_serial = value
        End Set
    End Property

    Property CodProd() As String
        Get
            Return Me.m_codprod
        End Get
        Set(value As String)
            Me.m_codprod = value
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

    Property CodAlte() As String
        Get
            Return Me.m_codalte
        End Get
        Set(value As String)
            Me.m_codalte = value
        End Set
    End Property

    Property Cantidad() As Decimal
        Get
            Return Me.m_cantidad
        End Get
        Set(value As Decimal)
            Me.m_cantidad = value
        End Set
    End Property

    Property EsUnid() As Int32
        Get
            Return Me.m_esunid
        End Get
        Set(value As Int32)
            Me.m_esunid = value
        End Set
    End Property

    Property EsServ() As Int32
        Get
            Return Me.m_esserv
        End Get
        Set(value As Int32)
            Me.m_esserv = value
        End Set
    End Property

    Property EsFijo() As Int32
        Get
            Return Me.m_esfijo
        End Get
        Set(value As Int32)
            Me.m_esfijo = value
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
