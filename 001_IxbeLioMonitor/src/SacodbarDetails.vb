''' <summary>
''' Pairs a CodProd with a CodAlte as two plain String properties and, unlike most classes in this
''' document, carries no Evento property.
''' </summary>
Public Class SacodbarDetails

    Private m_codprod As String
    Private m_codalte As String

    Property CodProd() As String
        Get
            Return Me.m_codprod
        End Get
        Set(value As String)
            Me.m_codprod = value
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


End Class
