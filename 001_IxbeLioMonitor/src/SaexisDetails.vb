''' <summary>
''' Stores Double values for one CodProd and CodUbic pair with no arithmetic between them. Existen
''' and ExUnidad, CantPed and UnidPed, and CantCom and UnidCom each change only when set directly.
''' The backing fields use mixed-case names such as m_CodProd, which VB treats alike whatever the
''' casing.
''' </summary>
Public Class SaexisDetails

    Private m_CodProd As String
    Private m_CodUbic As String
    ''' <summary>
    ''' Any Double is accepted: -2.5 is stored as -2.5, and nothing rounds or clamps it.
    ''' </summary>
    Private m_Existen As Double
    Private m_ExUnidad As Double
    Private m_CantPed As Double
    Private m_UnidPed As Double
    Private m_CantCom As Double
    Private m_UnidCom As Double
    Private m_evento As String

    ''' <summary>
    ''' The class does not override Equals or GetHashCode. Two instances with the same CodProd and
    ''' CodUbic are therefore unequal under Equals, and both can be added to a HashSet.
    ''' </summary>
    Property CodProd() As String
        Get
            Return Me.m_CodProd
        End Get
        Set(value As String)
            Me.m_CodProd = value
        End Set
    End Property

    Property CodUbic() As String
        Get
            Return Me.m_CodUbic
        End Get
        Set(value As String)
            Me.m_CodUbic = value
        End Set
    End Property

    Property Existen() As Double
        Get
            Return Me.m_Existen
        End Get
        Set(value As Double)
            Me.m_Existen = value
        End Set
    End Property

    Property ExUnidad() As Double
        Get
            Return Me.m_ExUnidad
        End Get
        Set(value As Double)
            Me.m_ExUnidad = value
        End Set
    End Property

    Property CantPed() As Double
        Get
            Return Me.m_CantPed
        End Get
        Set(value As Double)
            Me.m_CantPed = value
        End Set
    End Property

    Property UnidPed() As Double
        Get
            Return Me.m_UnidPed
        End Get
        Set(value As Double)
            Me.m_UnidPed = value
        End Set
    End Property

    Property CantCom() As Double
        Get
            Return Me.m_CantCom
        End Get
        Set(value As Double)
            Me.m_CantCom = value
        End Set
    End Property

    Property UnidCom() As Double
        Get
            Return Me.m_UnidCom
        End Get
        Set(value As Double)
            Me.m_UnidCom = value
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
