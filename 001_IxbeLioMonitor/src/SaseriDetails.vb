''' <summary>
''' Holds three String values, CodProd, CodUbic and NroSerial, as plain properties. Like
''' SacodbarDetails it has no Evento, and each value is Nothing until set.
''' </summary>
Public Class SaseriDetails

    Private m_codprod As String
    Private m_codubic As String
    Private m_nroserial As String

    Property CodProd() As String
        Get
            Return Me.m_codprod
        End Get
        Set(value As String)
            Me.m_codprod = value
        End Set
    End Property

    Property CodUbic() As String
        Get
            Return Me.m_codubic
        End Get
        Set(value As String)
            Me.m_codubic = value
        End Set
    End Property

    Property NroSerial() As String
        Get
            Return Me.m_nroserial
        End Get
        Set(value As String)
            Me.m_nroserial = value
        End Set
    End Property


End Class
