' A tray-resident monitor for the Windows service "ZenraBex" and its log table IxbeLio_Log. Load
' runs a fixed sequence: it reads the configuration, tests the database connection, shows a
' splash, and works out the remaining license days from dates kept doubly encrypted in the
' registry settings. It then fills the log grid, builds the tray menu and reads the service's
' state. The form hides itself on first activation, on minimize and on close, and the tray icon
' brings it back. The play and stop buttons drive the service and switch Timer1, which reloads the
' newest 50 log rows while the service runs. cmdSincronizar ends up enabled only when the service
' is not running and varDiasActivos is positive.
Imports System.Drawing.Color
Imports System.ServiceProcess

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Restaurar_Click handle the icon's DoubleClick; the same handler is also
    ''' attached to the "&amp;Restaurar" menu item in Load.
    ''' </summary>
    Private WithEvents NotifyIcon1 As New NotifyIcon
    Public ContextMenu1 As New ContextMenu
    Dim varId As Integer = 0
    Dim iteraciones As Integer = 0

    ''' <summary>
    ''' A fixed palette parsed once from hex strings; clrNaranja and clrSync hold the same hex
    ''' value.
    ''' </summary>
    Private ReadOnly clrNavy As Color = ColorTranslator.FromHtml("#0c4d8b")
    Private ReadOnly clrNaranja As Color = ColorTranslator.FromHtml("#ee591f")
    Private ReadOnly clrPlay As Color = ColorTranslator.FromHtml("#639922")
    Private ReadOnly clrStop As Color = ColorTranslator.FromHtml("#3a3a3a")
    Private ReadOnly clrSync As Color = ColorTranslator.FromHtml("#ee591f")
    Private ReadOnly clrLimpiarBg As Color = ColorTranslator.FromHtml("#eef0f2")
    Private ReadOnly clrLimpiarIco As Color = ColorTranslator.FromHtml("#5f5e5a")
    Private ReadOnly clrDisabledBg As Color = ColorTranslator.FromHtml("#dfdcd2")
    Private ReadOnly clrDisabledIco As Color = ColorTranslator.FromHtml("#8a8880")
    Private ReadOnly clrSeccion As Color = ColorTranslator.FromHtml("#8a8a8a")

    Private ttBotones As ToolTip
    Private pnlHeader As Panel

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Show alone would leave a window that was hidden while minimized still minimized, so
    ''' WindowState is reset to Normal and Activate brings the window to the front.
    ''' </summary>
    Private Sub Restaurar_Click(sender As Object, e As EventArgs) Handles NotifyIcon1.DoubleClick
        Show()
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub
    Private Sub AcercaDe_Click(sender As Object, e As EventArgs)
        MessageBox.Show(Application.ProductName & " v" & Application.ProductVersion, "Informe de Sistema")
    End Sub
    ''' <summary>
    ''' A Static local keeps its value across calls, so only the first Activated event, right after
    ''' startup, hides the form; later activations from the tray leave it visible.
    ''' </summary>
    Private Sub frmPrincipal_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Static banderaActivo As Boolean = True

        If banderaActivo Then
            banderaActivo = False
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The close button only hides the form. The process ends through the End statements, such as
    ''' the one in Salir_Click, or when Windows shuts down or the user logs off.
    ''' </summary>
    Private Sub frmPrincipal_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only WindowsShutDown is let through; every other reason, including the task manager, is
        ' cancelled below.
        If e.CloseReason = CloseReason.WindowsShutDown Then Exit Sub
        ' Cancelar el cierre del formulario al presionar el botón X y ocultar la aplicación.
        e.Cancel = True
        Me.Visible = False ' Ocultar
    End Sub
    Private Sub frmPrincipal_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimizing hides the form entirely, so the tray icon is the only way back to it.
        If Me.WindowState = FormWindowState.Minimized Then ' Verificar si la ventana se ha minimizado
            Me.Visible = False ' Ocultar la aplicación
        End If
    End Sub
    ''' <summary>
    ''' Run just before End in Salir_Click so the icon is hidden from the notification area as the
    ''' process stops.
    ''' </summary>
    Sub QuitarIconoBarraTarea()

        NotifyIcon1.Visible = False ' Ocultar el icono del área de notificación
        ' Liberar recursos asociados al icono
        NotifyIcon1 = Nothing
        ContextMenu1 = Nothing
    End Sub
    ''' <summary>
    ''' The order matters: the connection must pass before the splash, BuscarDatosSaint and
    ''' VerificarSerial touch the database, and the license days must be known before the service
    ''' block decides on cmdSincronizar.
    ''' </summary>
    Private Sub frmPrincipal_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Verificamos si ya existe el archivo de configuración.
        LeerArchivoConfiguracionBD()

        'Cargamos el Código de Cliente.
        CodUsuarioWEB = CInt(GetSetting("Garrarix_IxbeLio", "Counts", "CodUsuarioWEB", ""))
        ' End stops the whole process at once, so nothing below runs without a working connection:
        ' the splash and BuscarDatosSaint already query the database.
        If Not BaseDatos.ProbarConexion(CadenaConex) Then
            MessageBox.Show("Problemas de Comunicación con la BD. Verifique.", "Informe de Sistemas", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        Else
            Dim Fsplash As New SplashIxbeLio
            Fsplash.ShowDialog()
            ' Under Mono the window stays disabled after the splash's modal loop run inside Load.
            Me.Enabled = True
            BuscarDatosSaint()
            VerificarSerial()
        End If

        ' The same Simple3Des instance is used for every setting below; values are stored as
        ' EncryptData applied twice and read back with DecryptData applied twice.
        Dim D3es As New Simple3Des("<ENCRYPTION_KEY>")

        'Guardar la Fecha Dia
        FechaDiaWEB = Format(BuscarFechaLocal(), "yyyy-MM-dd")

        ' Today's date as yyyy-MM-dd is saved on each start, replacing the previous value, so the
        ' read on the next lines returns it already encrypted.
        SaveSetting("Garrarix_IxbeLio", "Counts", "FechaDiaWEB", D3es.EncryptData(D3es.EncryptData(FechaDiaWEB)))

        'Guardar La Fecha de Vencimiento y Fecha Activacion
        FechaActivacionWEB2 = GetSetting("Garrarix_IxbeLio", "Counts", "FechaActivacionWEB", "")
        FechaVencimientoWEB2 = GetSetting("Garrarix_IxbeLio", "Counts", "FechaVencimientoWEB", "")
        FechaDiaWEB2 = GetSetting("Garrarix_IxbeLio", "Counts", "FechaDiaWEB", "")

        ' A value longer than the 10 characters of a yyyy-MM-dd date is taken as already encrypted
        ' and decrypted directly; a shorter or empty value is first encrypted twice and saved,
        ' then read back and decrypted, so after Load each of the three settings is stored in
        ' encrypted form.
        If FechaDiaWEB2.Length > 10 Then
            FechaDiaWEB = D3es.DecryptData(D3es.DecryptData(FechaDiaWEB2))
        Else
            SaveSetting("Garrarix_IxbeLio", "Counts", "FechaDiaWEB", D3es.EncryptData(D3es.EncryptData(FechaDiaWEB2)))
            FechaDiaWEB = D3es.DecryptData(D3es.DecryptData(GetSetting("Garrarix_IxbeLio", "Counts", "FechaDiaWEB", "")))
        End If

        ' Same length test as for FechaDiaWEB, applied to the activation date.
        If FechaActivacionWEB2.Length > 10 Then
            FechaActivacionWEB = D3es.DecryptData(D3es.DecryptData(FechaActivacionWEB2))
        Else
            SaveSetting("Garrarix_IxbeLio", "Counts", "FechaActivacionWEB", D3es.EncryptData(D3es.EncryptData(FechaActivacionWEB2)))
            FechaActivacionWEB = D3es.DecryptData(D3es.DecryptData(GetSetting("Garrarix_IxbeLio", "Counts", "FechaActivacionWEB", "")))
        End If

        ' Same length test again, for the expiry date that drives varDiasActivos.
        If FechaVencimientoWEB2.Length > 10 Then
            FechaVencimientoWEB = D3es.DecryptData(D3es.DecryptData(FechaVencimientoWEB2))
        Else
            SaveSetting("Garrarix_IxbeLio", "Counts", "FechaVencimientoWEB", D3es.EncryptData(D3es.EncryptData(FechaVencimientoWEB2)))
            FechaVencimientoWEB = D3es.DecryptData(D3es.DecryptData(GetSetting("Garrarix_IxbeLio", "Counts", "FechaVencimientoWEB", "")))
        End If

        If CStr(CodUsuarioWEB) = "" Then
            MessageBox.Show("No puede copiar el software, contactenos para activar.", "SAINT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If

        'Determinar los días activos del sistema.
        varDiasActivos = DateDiff(DateInterval.Day, CDate(FechaDiaWEB), CDate(FechaVencimientoWEB))

        'Verificamos los días que faltan para el vencimiento.
        If varDiasActivos <= 0 Then
            ToolStripDiasName.ForeColor = Color.Red

            ToolStripStatusLabel3.Visible = True
            ToolStripStatusLabel3.BackColor = Color.Red
            ToolStripStatusLabel3.Text = "Licencia Vencida"
            ' The service block further down sets this button again, but it only enables it when
            ' varDiasActivos is positive, so an expired license keeps it disabled.
            Me.cmdSincronizar.Enabled = False
        Else
            Me.cmdSincronizar.Enabled = True
            If varDiasActivos > 0 And varDiasActivos <= 30 Then
                ToolStripDiasName.ForeColor = Color.Orange
                ToolStripStatusLabel3.Visible = True
                ToolStripStatusLabel3.BackColor = Color.Orange
                ToolStripStatusLabel3.Text = "Licencia por Vencer"
                ToolStripStatusLabel3.ForeColor = Color.Black


            Else
                ToolStripDiasName.ForeColor = Color.Green

                ToolStripStatusLabel3.Visible = True
                ToolStripStatusLabel3.BackColor = ColorTranslator.FromHtml("#38a169")
                ToolStripStatusLabel3.ForeColor = Color.White

                ToolStripStatusLabel3.Text = "Licencia Activa"
                ToolStripStatusLabel3.ForeColor = Color.White

            End If

        End If

        ToolStripBdName.Text = BDName
        ToolStripSerialName.Text = LicSaint
        ' The integer day count is converted implicitly to the label's text.
        ToolStripDiasName.Text = varDiasActivos
        ToolStripServerName.Text = BDServer

        lblDominio.Text = varUrl

        'Cargar el Log.
        Dim dtLog As DataTable
        ' The newest 50 entries, highest Id first; the grid shows them in that order.
        dtLog = BaseDatos.HacerQuery("SELECT TOP 50 * from IxbeLio_Log order by Id Desc", CadenaConex)
        DataGridView1.Rows.Clear()

        If dtLog.Rows.Count > 0 Then
            For i = 0 To dtLog.Rows.Count - 1
                ' Both branches add one grid row per data row in the same order. The first row is
                ' written through CurrentRow after its second cell is selected, and later rows
                ' through the last row index.
                If DataGridView1.Rows.Count > 0 Then
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = dtLog.Rows(i)("Id")
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = dtLog.Rows(i)("Descripcion")
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = dtLog.Rows(i)("Fecha")

                Else
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Selected = True
                    DataGridView1.CurrentRow.Cells(0).Value = dtLog.Rows(i)("Id")
                    DataGridView1.CurrentRow.Cells(1).Value = dtLog.Rows(i)("Descripcion")
                    DataGridView1.CurrentRow.Cells(2).Value = dtLog.Rows(i)("Fecha")

                End If
            Next
        End If

        DataGridView1.Refresh()

        ' In a WinForms ContextMenu, an item whose text is "-" is drawn as a separator.
        ContextMenu1.MenuItems.Add("&Restaurar", AddressOf Restaurar_Click)
        ContextMenu1.MenuItems.Add("-")
        ContextMenu1.MenuItems.Add("&Acerca de...", AddressOf AcercaDe_Click)
        ContextMenu1.MenuItems.Add("-")
        ContextMenu1.MenuItems.Add("&Salir", AddressOf Salir_Click)

        ' The tray icon reuses the form's icon, and its hover text is the product name.
        With NotifyIcon1
            .Icon = Me.Icon
            .ContextMenu = ContextMenu1
            .Text = Application.ProductName
            .Visible = True
        End With

        ' Constructing a ServiceController does not contact the service; reading Status does, and
        ' it throws for a service that is not installed, which lands in the catch with the
        ' disconnected state.
        Dim theController As New ServiceController("ZenraBex") ' Modificar esto por el nombre del servicio
        Try
            ' Any status other than Running, including pending states, is shown as DESCONECTADO
            ' with the log timer off.
            If theController IsNot Nothing AndAlso theController.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                cmdPlay.Enabled = True
                cmdStop.Enabled = False
                lblEstado.Text = "DESCONECTADO"
                lblEstado.ForeColor = Color.Red
                Timer1.Enabled = False
                If varDiasActivos > 0 Then
                    cmdSincronizar.Enabled = True
                Else
                    cmdSincronizar.Enabled = False
                End If
            Else
                cmdPlay.Enabled = False
                cmdStop.Enabled = True
                lblEstado.Text = "CONECTADO"
                lblEstado.Refresh()
                lblEstado.ForeColor = Color.Green
                Timer1.Enabled = True
                cmdSincronizar.Enabled = False
            End If
        Catch ex As Exception
            cmdPlay.Enabled = True
            cmdStop.Enabled = False
            lblEstado.Text = "DESCONECTADO"
            lblEstado.ForeColor = Color.Red
            Timer1.Enabled = False
            If varDiasActivos > 0 Then
                cmdSincronizar.Enabled = True
            Else
                cmdSincronizar.Enabled = False
            End If
        End Try

        ' The theme is applied last, after every control's state and color has been set.
        AplicarTemaModerno()
    End Sub

    ''' <summary>
    ''' The timer is switched off for the duration of the query and grid refill and switched back on
    ''' at the end, so each tick finishes before the next interval starts.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False

        Dim dtLog As DataTable
        DataGridView1.Rows.Clear()
        dtLog = BaseDatos.HacerQuery("SELECT TOP 50 * from IxbeLio_Log order by Id Desc", CadenaConex)

        If dtLog.Rows.Count > 0 Then
            For i = 0 To dtLog.Rows.Count - 1
                If DataGridView1.Rows.Count > 0 Then
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = dtLog.Rows(i)("Id")
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = dtLog.Rows(i)("Descripcion")
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = dtLog.Rows(i)("Fecha")

                Else
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Selected = True
                    DataGridView1.CurrentRow.Cells(0).Value = dtLog.Rows(i)("Id")
                    DataGridView1.CurrentRow.Cells(1).Value = dtLog.Rows(i)("Descripcion")
                    DataGridView1.CurrentRow.Cells(2).Value = dtLog.Rows(i)("Fecha")

                End If
            Next
        End If

        ' Unlike Load, each tick colors rows by their Descripcion text, looked up by column name;
        ' rows with no value there are left as they are.
        For Each fila As DataGridViewRow In DataGridView1.Rows
            If fila.Cells("Descripcion").Value IsNot Nothing Then
                ColorearFilaLog(fila, fila.Cells("Descripcion").Value.ToString())
            End If
        Next
        DataGridView1.Refresh()

        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Bound both to mnuSalir and to the tray menu. End stops the process without raising
    ''' FormClosing, so the cancel in that handler does not block the exit.
    ''' </summary>
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles mnuSalir.Click
        If (MsgBox("Esta seguro cerrar la aplicación?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question) = MsgBoxResult.Ok) Then
            QuitarIconoBarraTarea()
            End
        End If
    End Sub

    Private Sub cmdPlay_Click(sender As Object, e As EventArgs) Handles cmdPlay.Click

        Cursor.Current = Cursors.WaitCursor

        Dim theController As New ServiceController("ZenraBex") ' Modificar esto por el nombre del servicio
        Try
            ' If the service is not running it is simply started; otherwise it is restarted with a
            ' 5 second pause between stop and start, during which the UI thread is blocked.
            If theController IsNot Nothing AndAlso theController.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                theController.Start()
            Else
                theController.Stop()
                System.Threading.Thread.Sleep(5000)
                theController.Start()
            End If

            ' This blocks the UI until the service reports Running, for at most the 30 seconds
            ' the service manager gives a start. A failed start ends in the catch, which shows the
            ' stopped state.
            theController.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
            ' The handle is released here; each button click builds a new controller.
            theController.Close()

            lblEstado.Text = "CONECTADO"
            lblEstado.Refresh()
            lblEstado.ForeColor = Color.Green
            cmdStop.Enabled = True
            cmdPlay.Enabled = False
            ' While the service runs, the timer keeps the log grid refreshing, and synchronizing
            ' is disabled.
            Timer1.Enabled = True
            cmdSincronizar.Enabled = False
        Catch ex As Exception
            cmdPlay.Enabled = True
            cmdStop.Enabled = False
            lblEstado.Text = "DESCONECTADO"
            lblEstado.ForeColor = Color.Red
            Timer1.Enabled = False
            If varDiasActivos > 0 Then
                cmdSincronizar.Enabled = True
            Else
                cmdSincronizar.Enabled = False
            End If
        End Try

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub cmdStop_Click(sender As Object, e As EventArgs) Handles cmdStop.Click
        ' The timer is stopped first so no refresh runs against the log while the service is
        ' stopping.
        Timer1.Enabled = False

        Cursor.Current = Cursors.WaitCursor
        Dim theController As New ServiceController("ZenraBex") ' Modificar esto por el nombre del servicio
        Try
            ' Stop only sends the request and does not wait for Stopped, so the disconnected state
            ' is shown as soon as the request is accepted. If the request throws, the catch
            ' restores the connected state and the timer.
            theController.Stop()
            cmdPlay.Enabled = True
            cmdStop.Enabled = False
            lblEstado.Text = "DESCONECTADO"
            lblEstado.ForeColor = Color.Red
            cmdPlay.Focus()
            If varDiasActivos > 0 Then
                cmdSincronizar.Enabled = True
            Else
                cmdSincronizar.Enabled = False
            End If
        Catch ex As Exception
            lblEstado.Text = "CONECTADO"
            lblEstado.Refresh()
            lblEstado.ForeColor = Color.Green
            cmdStop.Enabled = True
            cmdPlay.Enabled = False
            Timer1.Enabled = True
            cmdSincronizar.Enabled = False
        End Try
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub cmdLimpiar_Click(sender As Object, e As EventArgs) Handles cmdLimpiar.Click
        ' TRUNCATE empties the whole IxbeLio_Log table on the server, not only the 50 rows shown,
        ' and no confirmation is asked; the grid is then cleared to match.
        BaseDatos.NonQuery("TRUNCATE TABLE IxbeLio_Log", CadenaConex)
        DataGridView1.Rows.Clear()
    End Sub


End Class
