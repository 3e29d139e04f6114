Imports IxbeLioMonitor

''' <summary>
''' Trabajo 1: la conexión que guarda el diálogo se vuelve a leer igual al iniciar.
''' </summary>
Public Class MonitorConexionTests

    <Fact>
    Public Sub GuardarYLeerConfiguracion()
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(carpeta)
        Dim anterior As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = carpeta
        Try
            ModulePrincipal.CrearArchivoConfiguracionBD("127.0.0.1,1433", "Empresa", "sa", "Clave'Secreta", "http://127.0.0.1:8080/")
            Dim texto As String = File.ReadAllText(Path.Combine(carpeta, "configuracion.ini"))
            Assert.DoesNotContain("Clave'Secreta", texto)

            ModulePrincipal.LeerArchivoConfiguracionBD()
            Assert.Equal("127.0.0.1,1433", ModulePrincipal.BDServer)
            Assert.Equal("Empresa", ModulePrincipal.BDName)
            Assert.Equal("sa", ModulePrincipal.BDUser)
            Assert.Equal("Clave'Secreta", ModulePrincipal.BDpass)
            Assert.Equal("http://127.0.0.1:8080/", ModulePrincipal.varUrl)
            Assert.Equal("Data Source=127.0.0.1,1433;Initial Catalog=Empresa;User ID =sa;Password=Clave'Secreta", ModulePrincipal.CadenaConex)
        Finally
            Environment.CurrentDirectory = anterior
        End Try
    End Sub

End Class
