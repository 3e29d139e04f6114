''' <summary>
''' Holds a CodClie key with a Boolean, a Double and an Evento string as plain read-write
''' properties. The CodClie name and String type match SaclieDetails and SaacxcDetails, but nothing
''' here links the objects.
''' </summary>
Public Class Saclie10Details

    Private m_codclie As String
    Private m_addpedido As Boolean
    Private m_limite As Double
    Private m_evento As String

    Property CodClie() As String
        Get
            Return Me.m_codclie
        End Get
        Set(value As String)
            Me.m_codclie = value
        End Set
    End Property

    ''' <summary>
    ''' The lower-case first letter is unlike the other properties. VB callers may write any casing,
    ''' but reflection lookups that compare names case-sensitively see addPedido.
    ''' </summary>
    Property addPedido() As Boolean
        Get
            Return Me.m_addpedido
        End Get
        Set(value As Boolean)
            Me.m_addpedido = value
        End Set
    End Property

    Property Limite() As Double
        Get
            Return Me.m_limite
        End Get
        Set(value As Double)
            Me.m_limite = value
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
