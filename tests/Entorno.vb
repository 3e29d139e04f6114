Imports System.Data.SqlClient
Imports Stubs

''' <summary>
''' The stand-ins run inside the test process: SQL Server, the web service and the licence server
''' (which refuses). Each test works on a database of its own, made from the project's schema
''' script and the ERP stand-in data, and in a working folder of its own.
''' </summary>
Friend Module Entorno

    Public Const PuertoSql As Integer = 14330
    Public Const PuertoWeb As Integer = 18080
    Public Const PuertoLicencia As Integer = 18081
    Public ReadOnly Carpeta As String = Path.Combine(Path.GetTempPath(), "ixbelio-tests-" & Process.GetCurrentProcess().Id)
    Public ReadOnly CarpetaWeb As String = Path.Combine(Carpeta, "web")
    Private Servidor As ServidorSql

    Public Function Datos(ByVal archivo As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(Entorno).Assembly.Location), "datos", archivo)
    End Function

    ''' <summary>
    ''' A new database with IxbeLio.sql and erp.sql loaded, whose only active branch is itself and
    ''' whose licence URL is the licence stand-in; returns its connection string.
    ''' </summary>
    Public Function NuevaBase() As String
        SyncLock Carpeta
            If Servidor Is Nothing Then
                Servidor = New ServidorSql(PuertoSql, Path.Combine(Carpeta, "sql"), "sa", "clave")
                Servidor.Iniciar()
                Call New ServidorWeb(PuertoWeb, CarpetaWeb, False).Iniciar()
                Call New ServidorWeb(PuertoLicencia, Path.Combine(Carpeta, "licencia"), True).Iniciar()
            End If
        End SyncLock
        Dim nombre As String = "B" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Servidor.CargarScript(nombre, Datos("IxbeLio.sql"))
        Servidor.CargarScript(nombre, Datos("erp.sql"))
        Dim cadena As String = "Data Source=127.0.0.1," & PuertoSql & ";Initial Catalog=" & nombre & ";User ID =sa;Password=clave"
        IxbeLioMonitor.BaseDatos.NonQuery("INSERT INTO IxbeLio_Suc (Servidor,BaseDatos,Usuario,Clave,Sucursal,Activo) VALUES (@s,@b,'sa','clave','PRINCIPAL',1)", cadena,
                                          New SqlParameter("@s", "127.0.0.1," & PuertoSql), New SqlParameter("@b", nombre))
        IxbeLioMonitor.BaseDatos.NonQuery("INSERT INTO IxbeLio_Conex (url,Activo) VALUES (@u,1)", cadena, New SqlParameter("@u", "http://127.0.0.1:" & PuertoLicencia & "/"))
        Return cadena
    End Function

    ''' <summary>
    ''' A web service stand-in of the test's own, with an empty data folder; returns its URL.
    ''' </summary>
    Public Function NuevaWeb(ByRef carpetaWeb As String) As String
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim puerto As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        carpetaWeb = Path.Combine(Carpeta, "web-" & puerto)
        Call New ServidorWeb(puerto, carpetaWeb, False).Iniciar()
        Return "http://127.0.0.1:" & puerto & "/"
    End Function

    ''' <summary>
    ''' The rows the web stand-in in carpetaWeb has received for servicio.
    ''' </summary>
    Public Function Recibido(ByVal carpetaWeb As String, ByVal servicio As String) As Newtonsoft.Json.Linq.JArray
        Dim archivo As String = Path.Combine(carpetaWeb, servicio & ".json")
        Return If(File.Exists(archivo), Newtonsoft.Json.Linq.JArray.Parse(File.ReadAllText(archivo)), New Newtonsoft.Json.Linq.JArray())
    End Function

    ''' <summary>
    ''' Whether the programs closed every response they got from the web stand-in at url: with one
    ''' connection left to that host, a request of the test's own still goes through.
    ''' </summary>
    Public Function ConexionesLiberadas(ByVal url As String) As Boolean
        Net.ServicePointManager.FindServicePoint(New Uri(url)).ConnectionLimit = 1
        Dim r As Net.WebRequest = Net.WebRequest.Create(url & "DownloadPedidosWs")
        r.Timeout = 5000
        Try
            r.GetResponse().Close()
            Return True
        Catch ex As Net.WebException When ex.Status = Net.WebExceptionStatus.Timeout
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Makes a new working folder the current one, with configuracion.ini for the database of
    ''' cadena and the web stand-in, and the folder RegistrarLog writes to.
    ''' </summary>
    Public Sub CarpetaDeTrabajo(ByVal cadena As String)
        Dim c As New SqlConnectionStringBuilder(cadena)
        Dim carpetaTrabajo As String = Path.Combine(Carpeta, "trabajo-" & c.InitialCatalog)
        Directory.CreateDirectory(Path.Combine(carpetaTrabajo, "C:", "IxbeLio"))
        Environment.CurrentDirectory = carpetaTrabajo
        IxbeLioMonitor.ModulePrincipal.CrearArchivoConfiguracionBD(c.DataSource, c.InitialCatalog, c.UserID, c.Password, "http://127.0.0.1:" & PuertoWeb & "/")
    End Sub

    ''' <summary>
    ''' The main window after its Load, with the customer number and the expired dates as
    ''' activation leaves them, plain.
    ''' </summary>
    Public Function AbrirPrincipal() As IxbeLioMonitor.frmPrincipal
        SaveSetting("Garrarix_IxbeLio", "Counts", "CodUsuarioWEB", "1001")
        SaveSetting("Garrarix_IxbeLio", "Counts", "FechaActivacionWEB", "2024-01-01")
        SaveSetting("Garrarix_IxbeLio", "Counts", "FechaVencimientoWEB", "2025-01-01")
        Dim f As New IxbeLioMonitor.frmPrincipal
        f.Show()
        Return f
    End Function

    Public Function Invocar(ByVal objeto As Object, ByVal metodo As String, ByVal ParamArray args() As Object) As Object
        Return objeto.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objeto, args)
    End Function

    Public Function Campo(ByVal objeto As Object, ByVal nombre As String) As Object
        Return objeto.GetType().GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objeto)
    End Function

    Public Function Log(ByVal cadena As String) As List(Of String)
        Return IxbeLioMonitor.BaseDatos.HacerQuery("SELECT Descripcion FROM IxbeLio_Log ORDER BY Id", cadena).Rows.Cast(Of DataRow)().Select(Function(f) CStr(f(0))).ToList()
    End Function

    ''' <summary>
    ''' The splash's schema set-up on the branches of the monitor's database, as at start. Its
    ''' customer number is the one activation leaves; it gives no licence days.
    ''' </summary>
    Public Sub PrepararSucursales(ByVal cadena As String)
        SaveSetting("Garrarix_IxbeLio", "Counts", "CodUsuarioWEB", "1001")
        IxbeLioMonitor.ModulePrincipal.CadenaConex = cadena
        Using splash As New IxbeLioMonitor.SplashIxbeLio
            Invocar(splash, "Timer1_Tick", Nothing, EventArgs.Empty)
        End Using
    End Sub

End Module
