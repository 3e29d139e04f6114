Imports IxbeLioMonitor

''' <summary>
''' Jobs 2-5 and 7-9 of the monitor, on a real SplashIxbeLio and frmPrincipal against the
''' stand-ins; the licence stand-in refuses, so the stored dates are expired ones.
''' </summary>
Public Class MonitorTests

    ''' <summary>
    ''' Each test builds a new database, prepares its branch tables and drives the monitor's splash
    ''' or main window. Private controls are read by field name through Campo and private handlers
    ''' are fired through Invocar. The tests then check database rows, the log table and what the
    ''' window shows. Grid turns the log grid into the texts of its second column, in display order,
    ''' so a test can compare the log as the window lists it. Each test that opens the main window
    ''' sets its tray icon hidden before the window is disposed.
    ''' </summary>
    Private Shared Function Grid(ByVal f As frmPrincipal) As List(Of String)
        ' Cells(1) is read by position, so a change in the grid's column order changes what every
        ' log assertion here sees.
        Return CType(Campo(f, "_DataGridView1"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)).ToList()
    End Function

    <Fact>
    Public Sub ElSplashPreparaLaSucursalYUnaSegundaVueltaConservaLasColas()
        Dim cadena As String = NuevaBase()
        PrepararSucursales(cadena)
        ' After the first preparation, the configuration must carry the serial, SACLIE_10 must
        ' hold two client rows and the log table must be empty.
        Assert.Equal("SN-0001", BaseDatos.HacerQuery("SELECT NroSerialDsPed FROM SACONF", cadena).Rows(0)(0))
        Assert.Equal(2, BaseDatos.HacerQuery("SELECT * FROM SACLIE_10", cadena).Rows.Count)
        Assert.Equal(0, BaseDatos.HacerQuery("SELECT * FROM IxbeLio_Log", cadena).Rows.Count)
        ' The insert, update and delete on SAEXIS run in that order, and each one must leave its
        ' own queued row through the trigger.
        BaseDatos.NonQuery("INSERT INTO SAEXIS (CodProd,CodUbic,Existen) VALUES ('P002','02',5)", cadena)
        BaseDatos.NonQuery("UPDATE SAEXIS SET Existen = 9 WHERE CodProd = 'P001'", cadena)
        BaseDatos.NonQuery("DELETE FROM SAEXIS WHERE CodProd = 'P002' AND CodUbic = '02'", cadena)
        ' This log row is written before the second preparation, so it shows whether re-preparing
        ' keeps the log.
        BaseDatos.NonQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('antes','')", cadena)

        ' The same preparation runs a second time, and the asserts below check that it leaves the
        ' queue, the log and SAAGRUPOS as they were.
        PrepararSucursales(cadena)
        Dim cola As DataTable = BaseDatos.HacerQuery("SELECT CodProd,Existen,Evento FROM DsPedSaExis ORDER BY Id", cadena)
        ' Ordered by Id, the rows read "P002 5 I" from the insert, "P001 9 U" from the update and
        ' "P002 5 D" from the delete. The deleted row still carries its last Existen of 5.
        Assert.Equal({"P002 5 I", "P001 9 U", "P002 5 D"}, cola.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1) & " " & r(2)))
        Assert.Equal({"antes"}, Log(cadena))
        ' The second run must leave exactly two rows in SAAGRUPOS.
        Assert.Equal(2, BaseDatos.HacerQuery("SELECT * FROM SAAGRUPOS", cadena).Rows.Count)
    End Sub

    <Fact>
    Public Sub LaVentanaPrincipalMuestraLicenciaVencidaYElLog()
        Dim cadena As String = NuevaBase()
        CarpetaDeTrabajo(cadena)
        PrepararSucursales(cadena)
        BaseDatos.NonQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('primero','')", cadena)
        BaseDatos.NonQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('segundo','')", cadena)
        Using f As frmPrincipal = AbrirPrincipal()
            ' The refused licence must end in the expired text, and the manual sync button must be
            ' disabled.
            Assert.Equal("Licencia Vencida", CType(Campo(f, "_ToolStripStatusLabel3"), ToolStripStatusLabel).Text)
            Assert.False(CType(Campo(f, "_cmdSincronizar"), Button).Enabled)
            ' The days label is DateDiff in days from today to the fixed expiry the test stores,
            ' printed as a string. Once that day has passed the count is negative: ten days after
            ' it, the label reads -10.
            Assert.Equal(CStr(DateDiff(DateInterval.Day, Today, #1/1/2025#)), CType(Campo(f, "_ToolStripDiasName"), ToolStripStatusLabel).Text)
            Assert.Equal("SN-0001", CType(Campo(f, "_ToolStripSerialName"), ToolStripStatusLabel).Text)
            Assert.Equal("127.0.0.1," & PuertoSql, CType(Campo(f, "_ToolStripServerName"), ToolStripStatusLabel).Text)
            Assert.Equal("http://127.0.0.1:" & PuertoWeb & "/", CType(Campo(f, "_lblDominio"), LinkLabel).Text)
            ' The newest entry comes first, because "segundo" was inserted after "primero".
            Assert.Equal({"segundo", "primero"}, Grid(f))
            Assert.Equal("DESCONECTADO", CType(Campo(f, "_lblEstado"), Label).Text)
            Assert.True(CType(Campo(f, "_NotifyIcon1"), NotifyIcon).Visible)
            Assert.Equal(5, f.ContextMenu1.MenuItems.Count)
            Assert.Equal(ColorTranslator.FromHtml("#0c4d8b"), CType(Campo(f, "_StatusStrip"), StatusStrip).BackColor)
            ' The plain dates were stored back encrypted, twice.
            Dim d3 As New Simple3Des("<ENCRYPTION_KEY>")
            ' The two DecryptData calls undo the two encryptions. Comparing against year-month-day
            ' text pins the stored format as well as the day.
            Assert.Equal("2025-01-01", d3.DecryptData(d3.DecryptData(GetSetting("Garrarix_IxbeLio", "Counts", "FechaVencimientoWEB", ""))))
            CType(Campo(f, "_NotifyIcon1"), NotifyIcon).Visible = False
        End Using
    End Sub

    <Fact>
    Public Sub ElTemporizadorRecargaYColoreaYLimpiarVaciaElLog()
        Dim cadena As String = NuevaBase()
        CarpetaDeTrabajo(cadena)
        PrepararSucursales(cadena)
        Using f As frmPrincipal = AbrirPrincipal()
            ' These rows are written after the window has loaded, so only a reload from the timer
            ' can bring them into the grid.
            BaseDatos.NonQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAEXIS','')", cadena)
            BaseDatos.NonQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('LICENCIA VENCIDA o SIN CONEXION: ','')", cadena)
            ' The Tick handler is called directly, so the reload happens at once instead of after
            ' the timer's interval.
            Invocar(f, "Timer1_Tick", Nothing, EventArgs.Empty)
            Dim filas = CType(Campo(f, "_DataGridView1"), DataGridView).Rows
            Assert.Equal({"LICENCIA VENCIDA o SIN CONEXION: ", "UPLOAD TABLA SAEXIS"}, Grid(f))
            ' The row colour follows the Descripcion text. Row 0 is the licence-or-connection
            ' failure, inserted last, and it is red. Row 1 is the upload entry, and it is green.
            Assert.Equal(ColorTranslator.FromHtml("#c0392b"), filas(0).Cells("Descripcion").Style.ForeColor)
            Assert.Equal(ColorTranslator.FromHtml("#2e7d32"), filas(1).Cells("Descripcion").Style.ForeColor)
            ' Handling a tick must leave the timer enabled.
            Assert.True(CType(Campo(f, "_Timer1"), Timer).Enabled)

            Invocar(f, "cmdLimpiar_Click", Nothing, EventArgs.Empty)
            ' Clearing must empty both the log table and the grid.
            Assert.Empty(Log(cadena))
            Assert.Empty(Grid(f))
            CType(Campo(f, "_NotifyIcon1"), NotifyIcon).Visible = False
        End Using
    End Sub

    <Fact>
    Public Sub ElEnlaceAbreLaUrlConElManejadorDelSistema()
        Dim cadena As String = NuevaBase()
        CarpetaDeTrabajo(cadena)
        PrepararSucursales(cadena)
        ' The system's handler: an xdg-open of the test's own that writes what it is given.
        Dim bin As String = Path.Combine(Environment.CurrentDirectory, "bin")
        Directory.CreateDirectory(bin)
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & Path.Combine(bin, "abierto.txt") & vbLf)
        ' chmod makes the script executable, and WaitForExit makes sure the bit is set before the
        ' link is clicked.
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim ruta As String = Environment.GetEnvironmentVariable("PATH")
        ' The colon separator is the Unix PATH form.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & ruta)
        Try
            Using f As frmPrincipal = AbrirPrincipal()
                Invocar(f, "lblDominio_LinkClicked", Nothing, Nothing)
                Dim abierto As String = Path.Combine(bin, "abierto.txt")
                ' The launch runs in another process, so the test polls up to 50 times at 100 ms,
                ' about five seconds, until the file has content. The read below happens either
                ' way, so a timeout fails in the read or in the compare.
                For i As Integer = 1 To 50
                    If File.Exists(abierto) AndAlso File.ReadAllText(abierto).Length > 0 Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                ' Trim drops the newline that echo adds after the URL.
                Assert.Equal("http://127.0.0.1:" & PuertoWeb & "/", File.ReadAllText(abierto).Trim())
                CType(Campo(f, "_NotifyIcon1"), NotifyIcon).Visible = False
            End Using
        Finally
            ' PATH belongs to the whole process, so it is restored in Finally even when an assert
            ' fails. Otherwise later launches in the run would still find the script.
            Environment.SetEnvironmentVariable("PATH", ruta)
        End Try
    End Sub

    <Fact>
    Public Sub ServicioYBandeja()
        Dim cadena As String = NuevaBase()
        CarpetaDeTrabajo(cadena)
        PrepararSucursales(cadena)
        Using f As frmPrincipal = AbrirPrincipal()
            Dim estado As Label = CType(Campo(f, "_lblEstado"), Label)
            ' Under Mono ServiceController throws: Play ends stopped, Stop ends as running.
            Invocar(f, "cmdPlay_Click", Nothing, EventArgs.Empty)
            Assert.Equal("DESCONECTADO", estado.Text)
            Assert.True(CType(Campo(f, "_cmdPlay"), Button).Enabled)
            Invocar(f, "cmdStop_Click", Nothing, EventArgs.Empty)
            Assert.Equal("CONECTADO", estado.Text)
            Assert.False(CType(Campo(f, "_cmdPlay"), Button).Enabled)

            ' A user close is cancelled and the window is only hidden, leaving the program in the
            ' tray. Restaurar_Click makes the window visible again.
            Dim cierre As New FormClosingEventArgs(CloseReason.UserClosing, False)
            Invocar(f, "frmPrincipal_FormClosing", f, cierre)
            Assert.True(cierre.Cancel)
            Assert.False(f.Visible)
            Invocar(f, "Restaurar_Click", Nothing, EventArgs.Empty)
            Assert.True(f.Visible)
            ' Shutting Windows down or logging off is not held up.
            cierre = New FormClosingEventArgs(CloseReason.WindowsShutDown, False)
            Invocar(f, "frmPrincipal_FormClosing", f, cierre)
            Assert.False(cierre.Cancel)

            CType(Campo(f, "_NotifyIcon1"), NotifyIcon).Visible = False
        End Using
    End Sub

End Class
