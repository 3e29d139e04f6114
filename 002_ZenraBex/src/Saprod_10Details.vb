''' <summary>
''' Dollar price record made of plain properties without validation. Unset Doubles read as 0,
''' indistinguishable from an explicit zero price.
''' </summary>
Public Class Saprod_10Details

    ''' <summary>
    ''' CodProd is the only field shared with SaprodDetails, and neither class holds a reference to
    ''' the other, so linking a dollar record to a product means matching these strings. Under the
    ''' default Option Compare Binary, = treats "a1" and "A1" as different.
    ''' </summary>
    Private m_codprod As String
    Public Property CodProd() As String
        Get
            Return m_codprod
        End Get
        Set(ByVal value As String)
            m_codprod = value
        End Set
    End Property

    ''' <summary>
    ''' Dolar is stored independently; nothing here derives the Pvpdolar values from it.
    ''' </summary>
    Private m_dolar As Double
    Public Property Dolar() As Double
        Get
            Return m_dolar
        End Get
        Set(ByVal value As Double)
            m_dolar = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here derives Pvpdolar1 to Pvpdolar3 from Costodolar or from the PvpdolarU values
    ''' either; each of these seven Double amounts is set on its own.
    ''' </summary>
    Private m_pvpdolar1 As Double
    Public Property Pvpdolar1() As Double
        Get
            Return m_pvpdolar1
        End Get
        Set(ByVal value As Double)
            m_pvpdolar1 = value
        End Set
    End Property

    Private m_pvpdolar2 As Double
    Public Property Pvpdolar2() As Double
        Get
            Return m_pvpdolar2
        End Get
        Set(ByVal value As Double)
            m_pvpdolar2 = value
        End Set
    End Property

    Private m_pvpdolar3 As Double
    Public Property Pvpdolar3() As Double
        Get
            Return m_pvpdolar3
        End Get
        Set(ByVal value As Double)
            m_pvpdolar3 = value
        End Set
    End Property

    Private m_costodolar As Double
    Public Property Costodolar() As Double
        Get
            Return m_costodolar
        End Get
        Set(ByVal value As Double)
            m_costodolar = value
        End Set
    End Property

    ''' <summary>
    ''' Fecha is text, so its format is whatever the caller assigns.
    ''' </summary>
    Private m_fecha As String
    Public Property Fecha() As String
        Get
            Return m_fecha
        End Get
        Set(ByVal value As String)
            m_fecha = value
        End Set
    End Property

    ''' <summary>
    ''' CodUsua is free text that stays Nothing until set; no check here ties it to any user list.
    ''' </summary>
    Private m_codusua As String
    Public Property CodUsua() As String
        Get
            Return m_codusua
        End Get
        Set(ByVal value As String)
            m_codusua = value
        End Set
    End Property

    ''' <summary>
    ''' PvpdolarU1 to PvpdolarU3 accept negatives, NaN and infinity like every other Double here,
    ''' and a NaN makes every ordering comparison on it False.
    ''' </summary>
    Private m_pvpdolaru1 As Double
    Public Property PvpdolarU1() As Double
        Get
            Return m_pvpdolaru1
        End Get
        Set(ByVal value As Double)
            m_pvpdolaru1 = value
        End Set
    End Property

    Private m_pvpdolaru2 As Double
    Public Property PvpdolarU2() As Double
        Get
            Return m_pvpdolaru2
        End Get
        Set(ByVal value As Double)
            m_pvpdolaru2 = value
        End Set
    End Property

    Private m_pvpdolaru3 As Double
    Public Property PvpdolarU3() As Double
        Get
            Return m_pvpdolaru3
        End Get
        Set(ByVal value As Double)
            m_pvpdolaru3 = value
        End Set
    End Property
End Class
