Imports IxbeLioMonitor

''' <summary>
''' Job 6, the monitor's manual sync: the branch's licence check against the refusing licence
''' stand-in, and the 17 uploads behind it, called as cmdSincronizar_Click calls them.
''' </summary>
Public Class SincronizacionTests

    ''' <summary>
    ''' The tests open the main window and then point the monitor module's connection, branch
    ''' connection, web URL and licence URL at the one test database and web service. They then call
    ''' the window's private licence and upload methods by name. Subidas lists the 17 upload
    ''' suffixes in calling order. The upload test pairs each suffix by index with its table name,
    ''' so both arrays must keep the same order.
    ''' </summary>
    Private Shared ReadOnly Subidas As String() = {"Saconf", "Ssusrs", "Saclie", "Saclie10", "Sadepo", "Sainsta", "Saexis", "Saprod", "Saprod01", "Saserv", "Savend", "Saacxc", "Sataxprd", "Sataxsrv", "Saseri", "Sapart", "Sazona"}

    ''' <summary>
    ''' The module state as cmdSincronizar_Click leaves it for the database's only branch.
    ''' </summary>
    Private Shared Function Preparar(ByVal cadena As String, ByVal url As String) As frmPrincipal
        CarpetaDeTrabajo(cadena)
        PrepararSucursales(cadena)
        Dim f As frmPrincipal = AbrirPrincipal()
        ModulePrincipal.CadenaConex = cadena
        ModulePrincipal.CadenaConexSucursal = cadena
        ModulePrincipal.varUrl = url
        ModulePrincipal.UrlWeb = ModulePrincipal.BuscarUrlConex()
        ModulePrincipal.BuscarDatosSaintSuc(cadena)
        CType(Campo(f, "_NotifyIcon1"), NotifyIcon).Visible = False
        Return f
    End Function

    Private Shared Sub Subir(ByVal f As frmPrincipal, ByVal tabla As String, ByVal cadena As String)
        ' Only Saconf and Ssusrs take the connection string as an argument. The other uploads take
        ' none.
        If tabla = "Saconf" OrElse tabla = "Ssusrs" Then Invocar(f, "Upload_" & tabla, cadena) Else Invocar(f, "Upload_" & tabla)
    End Sub

    <Fact>
    Public Sub LaLicenciaDeLaSucursalSeRechazaYNoDaDias()
        Dim cadena As String = NuevaBase()
        Dim carpetaWeb As String = ""
        Using f As frmPrincipal = Preparar(cadena, NuevaWeb(carpetaWeb))
            ' The days are preset to 5, so the 0 read afterwards can only come from the refused
            ' check.
            ModulePrincipal.DiasDisponiblesSuc = 5
            Invocar(f, "VerificarSerialSuc", ModulePrincipal.LicSucursal)
        End Using
        Assert.Equal(0, ModulePrincipal.DiasDisponiblesSuc)
        ' The refusal must be the only entry written.
        Assert.Equal({"The remote server returned an error: (403) Forbidden."}, Log(cadena))
    End Sub

    <Fact>
    Public Sub LasDiecisieteSubidasLleganAlServicioWeb()
        Dim cadena As String = NuevaBase()
        Dim carpetaWeb As String = ""
        Dim url As String = NuevaWeb(carpetaWeb)
        Using f As frmPrincipal = Preparar(cadena, url)
            For Each tabla As String In Subidas
                Subir(f, tabla, cadena)
            Next
        End Using
        Dim tablas As String() = {"SACONF", "SSUSRS", "SACLIE", "SACLIE_10", "SADEPO", "SAINSTA", "SAEXIS", "SAPROD", "SAPROD_01", "SASERV", "SAVEND", "SAACXC", "SATAXPRD", "SATAXSRV", "SASERI", "SAPART", "SAZONA"}
        For i As Integer = 0 To Subidas.Length - 1
            Dim filas = Recibido(carpetaWeb, Subidas(i) & "Ws")
            Assert.Equal(IxbeLioMonitor.BaseDatos.HacerQuery("SELECT * FROM " & tablas(i), cadena).Rows.Count, filas.Count)
            Assert.Contains("UPLOAD TABLA " & tablas(i), Log(cadena))
        Next
        Assert.Equal("SN-0001", ModulePrincipal.LicSucursal)
        ' Every user row sent carries the branch serial.
        Assert.All(Recibido(carpetaWeb, "SsusrsWs"), Sub(u) Assert.Equal("SN-0001", CStr(u("Serial"))))
        Assert.Equal("ARROZ 1KG", CStr(Recibido(carpetaWeb, "SaprodWs")(0)("Descrip")))
        Assert.Equal("2026-11-20 11:00:00", CStr(Recibido(carpetaWeb, "SaacxcWs")(0)("FechaE")))
        Assert.True(ConexionesLiberadas(url))
    End Sub

    <Fact>
    Public Sub RespuestasDeErrorYSerialEnBlanco()
        Dim cadena As String = NuevaBase()
        Dim carpetaWeb As String = ""
        Using f As frmPrincipal = Preparar(cadena, NuevaWeb(carpetaWeb))
            ' The web stand-in cannot keep these rows: it answers CODE_000 with its reason, which is
            ' what the log shows.
            For Each tabla As String In {"Saexis", "Saconf", "Ssusrs", "Sadepo", "Sapart", "Saseri"}
                Directory.CreateDirectory(Path.Combine(carpetaWeb, tabla & "Ws.json"))
                Subir(f, tabla, cadena)
                Assert.StartsWith("No se recibió " & tabla & "Ws", Log(cadena).Last())
            Next

            ' Removing the directory lets the endpoint store rows again. With the serial blanked,
            ' though, nothing is sent and LicSucursal ends empty.
            Directory.Delete(Path.Combine(carpetaWeb, "SaconfWs.json"))
            IxbeLioMonitor.BaseDatos.NonQuery("UPDATE SACONF SET NroSerialDsPed = ''", cadena)
            Invocar(f, "Upload_Saconf", cadena)
            Assert.Empty(Recibido(carpetaWeb, "SaconfWs"))
            Assert.Equal("", ModulePrincipal.LicSucursal)

            ' An unreachable port makes the upload log a connection refusal.
            ModulePrincipal.varUrl = "http://127.0.0.1:1/"
            Invocar(f, "Upload_Savend")
            Assert.Contains("refused", Log(cadena).Last(), StringComparison.OrdinalIgnoreCase)
        End Using
    End Sub

End Class
