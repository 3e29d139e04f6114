''' <summary>
''' Holds two string values, CodProd and CodAlte, as a mutable object with no logic; each property
''' reads and writes its own private field, and neither is checked.
''' </summary>
Public Class SacodbarDetails
    Private m_codprod As String
    Public Property CodProd() As String
        Get
            Return m_codprod
        End Get
        Set(ByVal value As String)
            m_codprod = value
        End Set
    End Property

    Private m_codalte As String
    Public Property CodAlte() As String
        Get
            Return m_codalte
        End Get
        Set(ByVal value As String)
            m_codalte = value
        End Set
    End Property
End Class
