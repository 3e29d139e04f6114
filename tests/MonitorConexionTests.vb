Imports IxbeLioMonitor

''' <summary>
''' Job 1: the connection dialog that the start opens, answered as a person does, and what it
''' saves is what the start goes on with.
''' </summary>
Public Class MonitorConexionTests

    ''' <summary>
    ''' Whether configuracion.ini was there when the dialog was first seen open.
    ''' </summary>
    Private iniAlAbrir As Boolean?

    ''' <summary>
    ''' Once the dialog has been open for espera milliseconds, fills it in for cadena and saves.
    ''' </summary>
    Private Sub Responder(ByVal cadena As String, ByVal espera As Integer)
        Dim c As New SqlClient.SqlConnectionStringBuilder(cadena)
        Dim visto As Date
        Dim t As New Timer With {.Interval = 250, .Enabled = True}
        AddHandler t.Tick, Sub()
                               Dim dialogo As frmBdConex = Application.OpenForms.OfType(Of frmBdConex)().FirstOrDefault()
                               If dialogo Is Nothing Then Return
                               If iniAlAbrir Is Nothing Then
                                   iniAlAbrir = File.Exists("configuracion.ini")
                                   visto = Now
                               End If
                               If Now < visto.AddMilliseconds(espera) Then Return
                               t.Stop()
                               Campo(dialogo, "_txtServidor").Text = c.DataSource
                               Campo(dialogo, "_txtBaseDatos").Text = c.InitialCatalog
                               Campo(dialogo, "_txtUsuario").Text = c.UserID
                               Campo(dialogo, "_txtClave").Text = c.Password
                               Campo(dialogo, "_txtUrl").Text = "http://127.0.0.1:" & PuertoWeb & "/"
                               Invocar(dialogo, "cmdGuardar_Click", Nothing, EventArgs.Empty)
                           End Sub
    End Sub

    <Fact>
    Public Sub ElPrimerInicioPideLaConexionYSigueConElla()
        Dim cadena As String = NuevaBase()
        CarpetaDeTrabajo(cadena)
        File.Delete("configuracion.ini")
        ' Open past the main window's 5-second timer.
        Responder(cadena, 6000)
        Using f As frmPrincipal = AbrirPrincipal()
            Assert.False(iniAlAbrir)
            Assert.DoesNotContain("clave", File.ReadAllText("configuracion.ini"))
            Assert.Equal(cadena, ModulePrincipal.CadenaConex)
            Assert.Equal("127.0.0.1," & PuertoSql, CType(Campo(f, "_ToolStripServerName"), ToolStripStatusLabel).Text)
            Assert.Equal("SN-0001", CType(Campo(f, "_ToolStripSerialName"), ToolStripStatusLabel).Text)
            Assert.True(CType(Campo(f, "_NotifyIcon1"), NotifyIcon).Visible)
            CType(Campo(f, "_NotifyIcon1"), NotifyIcon).Visible = False
        End Using
    End Sub

    <Fact>
    Public Sub UnArchivoIlegibleSeBorraYElDialogoLoReemplaza()
        Dim cadena As String = NuevaBase()
        CarpetaDeTrabajo(cadena)
        ' The 4th line is the password as typed, not encrypted.
        File.WriteAllLines("configuracion.ini", {"127.0.0.1", "Empresa", "sa", "clave", "http://127.0.0.1:8080/"})
        Responder(cadena, 0)
        ModulePrincipal.LeerArchivoConfiguracionBD()
        Assert.False(iniAlAbrir)
        Assert.Equal(cadena, ModulePrincipal.CadenaConex)
    End Sub

End Class
