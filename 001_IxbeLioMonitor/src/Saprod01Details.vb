''' <summary>
''' Holds one record as plain read/write properties, the code and number fields plus FecTrn, Evento
''' and the Deposito-through-Puesto fields, each storing and returning its value through a private
''' field with no checks or conversion, so FecTrn stays the string it was given, any string property
''' not yet set returns Nothing, and NroUnico returns 0 until assigned.
''' </summary>
Public Class Saprod01Details

    Private m_codprod As String
    Private m_nrounico As Integer

    Private m_FecTrn As String
    Private m_Deposito As String
    Private m_Piso As String
    Private m_Pasillo As String
    Private m_Estante As String
    Private m_Entrepano As String
    Private m_Puesto As String
    Private m_evento As String

    Public Property CodProd() As String
        Get
            Return m_codprod
        End Get
        Set(ByVal Value As String)
            m_codprod = Value
        End Set
    End Property

    Public Property NroUnico() As Integer
        Get
            Return m_nrounico
        End Get
        Set(ByVal Value As Integer)
            m_nrounico = Value
        End Set
    End Property


    Public Property FecTrn() As String
        Get
            Return m_FecTrn
        End Get
        Set(ByVal Value As String)
            m_FecTrn = Value
        End Set
    End Property

    Public Property Deposito() As String
        Get
            Return m_Deposito
        End Get
        Set(ByVal Value As String)
            m_Deposito = Value
        End Set
    End Property

    Public Property Piso() As String
        Get
            Return m_Piso
        End Get
        Set(ByVal Value As String)
            m_Piso = Value
        End Set
    End Property

    Public Property Pasillo() As String
        Get
            Return m_Pasillo
        End Get
        Set(ByVal Value As String)
            m_Pasillo = Value
        End Set
    End Property

    Public Property Estante() As String
        Get
            Return m_Estante
        End Get
        Set(ByVal Value As String)
            m_Estante = Value
        End Set
    End Property

    Public Property Entrepano() As String
        Get
            Return m_Entrepano
        End Get
        Set(ByVal Value As String)
            m_Entrepano = Value
        End Set
    End Property

    Public Property Puesto() As String
        Get
            Return m_Puesto
        End Get
        Set(ByVal Value As String)
            m_Puesto = Value
        End Set
    End Property

    Public Property Evento() As String
        Get
            Return m_evento
        End Get
        Set(ByVal Value As String)
            m_evento = Value
        End Set
    End Property

End Class
