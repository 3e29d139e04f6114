Imports IxbeLioMonitor

''' <summary>
''' Job 1: what the connection dialog saves is what the start reads back.
''' </summary>
Public Class MonitorConexionTests

    <Fact>
    Public Sub ElDialogoGuardaYLaConexionSeLee()
        Directory.CreateDirectory(Carpeta)
        Environment.CurrentDirectory = Carpeta
        Using dialogo As New frmBdConex
            Campo(dialogo, "_txtServidor").Text = "127.0.0.1,1433"
            Campo(dialogo, "_txtBaseDatos").Text = "Empresa"
            Campo(dialogo, "_txtUsuario").Text = "sa"
            Campo(dialogo, "_txtClave").Text = "Clave'Secreta"
            Campo(dialogo, "_txtUrl").Text = "http://127.0.0.1:8080/"
            Invocar(dialogo, "cmdGuardar_Click", Nothing, EventArgs.Empty)
        End Using
        Assert.DoesNotContain("Clave'Secreta", File.ReadAllText(Path.Combine(Carpeta, "configuracion.ini")))
        Assert.Equal("127.0.0.1,1433", ModulePrincipal.BDServer)
        Assert.Equal("Empresa", ModulePrincipal.BDName)
        Assert.Equal("sa", ModulePrincipal.BDUser)
        Assert.Equal("Clave'Secreta", ModulePrincipal.BDpass)
        Assert.Equal("http://127.0.0.1:8080/", ModulePrincipal.varUrl)
        Assert.Equal("Data Source=127.0.0.1,1433;Initial Catalog=Empresa;User ID =sa;Password=Clave'Secreta", ModulePrincipal.CadenaConex)
    End Sub

End Class
