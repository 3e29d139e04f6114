Imports IxbeLioMonitor

''' <summary>
''' BaseDatos, which every job of both parts goes through, against the SQL Server stand-in.
''' </summary>
Public Class BaseDatosTests

    <Fact>
    Public Sub ConsultaDevuelveLasFilasConSusValores()
        Dim dt As DataTable = BaseDatos.HacerQuery("SELECT CodProd,Descrip,Precio1,Existen,IsNull(Marca,'') As Marca FROM SAPROD ORDER BY CodProd", NuevaBase())
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("P001", dt.Rows(0)("CodProd"))
        Assert.Equal("ARROZ 1KG", dt.Rows(0)("Descrip"))
        Assert.Equal(2.5, CDbl(dt.Rows(0)("Precio1")))
        Assert.Equal(120.0, CDbl(dt.Rows(0)("Existen")))
        ' The IsNull(Marca,'') default makes the second product's Marca come back as an empty
        ' string.
        Assert.Equal("", dt.Rows(1)("Marca"))
    End Sub

    <Fact>
    Public Sub NonQueryFallidaDevuelveFalseYGuardaElMensaje()
        Dim cadena As String = NuevaBase()
        Assert.True(BaseDatos.NonQuery("UPDATE SAPROD SET Existen = 5 WHERE CodProd = 'P001'", cadena))
        ' A failing NonQuery returns False and keeps the server's message in UltimoErrorSQL.
        Assert.False(BaseDatos.NonQuery("INSERT INTO NOEXISTE (a) VALUES (1)", cadena))
        Assert.Contains("NOEXISTE", BaseDatos.UltimoErrorSQL)
        ' HacerQuery does not return False on failure; it lets the SqlException through.
        Assert.Throws(Of SqlClient.SqlException)(Function() BaseDatos.HacerQuery("SELECT * FROM NOEXISTE", cadena))
    End Sub

    <Fact>
    Public Sub ProbarConexion()
        Dim cadena As String = NuevaBase()
        Assert.True(BaseDatos.ProbarConexion(cadena))
        ' Same server but wrong password, so the login fails.
        Assert.False(BaseDatos.ProbarConexion(cadena.Replace("Password=clave", "Password=otra")))
        Assert.False(BaseDatos.ProbarConexion("Data Source=127.0.0.1,1;Initial Catalog=Empresa;User ID =sa;Password=clave;Connect Timeout=2"))
    End Sub

End Class
