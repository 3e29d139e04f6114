' Runs as a Windows service that keeps seven independent System.Timers timers: one re-checks the
' license about once a minute, and six each run a fixed group of download and upload routines
' about every 15 seconds. OnStart calls LeerArchivoConfiguracionBD, BuscarDatosSaint,
' BuscarUrlConex and VerificarSerial in that order before arming any timer. Every Elapsed handler
' follows one pattern: it turns its own timer off, works only inside the daily time window (and,
' for the workers, only while BuscarDiasLic reports days left), then re-arms itself if activo is
' still "1". The handlers share module-level state such as DiasDisponibles and CadenaConex, and
' their ticks can run at the same time on separate threads.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Service1
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Built with a 50 ms interval, but OnStart replaces it with 60000 ms before enabling it; this
    ''' timer drives the license checks.
    ''' </summary>
    Private WithEvents tim_Reg_Syncher As New System.Timers.Timer(50)
    ''' <summary>
    ''' The six numbered timers each get 15000 ms in OnStart and each run their own upload group, so
    ''' their ticks are independent and may overlap.
    ''' </summary>
    Private WithEvents tim_Reg_Syncher_1 As New System.Timers.Timer(50)
    Private WithEvents tim_Reg_Syncher_2 As New System.Timers.Timer(50)
    Private WithEvents tim_Reg_Syncher_3 As New System.Timers.Timer(50)
    Private WithEvents tim_Reg_Syncher_4 As New System.Timers.Timer(50)
    Private WithEvents tim_Reg_Syncher_5 As New System.Timers.Timer(50)
    Private WithEvents tim_Reg_Syncher_6 As New System.Timers.Timer(50)
    ''' <summary>
    ''' Run flag: "1" from OnStart until OnStop clears it. Each handler reads it at the end of its
    ''' tick to decide whether to re-enable its own timer.
    ''' </summary>
    Dim activo As String = ""
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Only calls InitializeComponent. The timers stay disabled until OnStart enables them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

    Protected Overrides Sub OnStart(ByVal args() As String)
        ' These calls run in order on the start thread, so an exception in any of them leaves
        ' OnStart before any timer is armed.
        LeerArchivoConfiguracionBD()
        BuscarDatosSaint()


        UrlWeb = BuscarUrlConex()
        VerificarSerial()

        ' Intervals are set before Enabled, so the first tick already uses the real period rather
        ' than the 50 ms given at construction.
        Me.tim_Reg_Syncher.Interval = 60000
        Me.tim_Reg_Syncher_1.Interval = 15000
        Me.tim_Reg_Syncher_2.Interval = 15000
        Me.tim_Reg_Syncher_3.Interval = 15000
        Me.tim_Reg_Syncher_4.Interval = 15000
        Me.tim_Reg_Syncher_5.Interval = 15000
        Me.tim_Reg_Syncher_6.Interval = 15000
        ' activo must be "1" before the timers start. Otherwise a handler that finished its first
        ' tick quickly would read an empty flag and leave its timer off.
        activo = "1"
        Me.tim_Reg_Syncher.Enabled = True
        Me.tim_Reg_Syncher_1.Enabled = True
        Me.tim_Reg_Syncher_2.Enabled = True
        Me.tim_Reg_Syncher_3.Enabled = True
        Me.tim_Reg_Syncher_4.Enabled = True
        Me.tim_Reg_Syncher_5.Enabled = True
        Me.tim_Reg_Syncher_6.Enabled = True
    End Sub
    ''' <summary>
    ''' Disabling only stops future ticks. A handler already running still completes, and then
    ''' leaves its timer off, since activo is no longer set.
    ''' </summary>
    Protected Overrides Sub OnStop()
        ' The flag is cleared before the timers are disabled, so a handler that finishes between
        ' these lines already sees it empty and does not re-arm.
        activo = ""
        Me.tim_Reg_Syncher.Enabled = False
        Me.tim_Reg_Syncher_1.Enabled = False
        Me.tim_Reg_Syncher_2.Enabled = False
        Me.tim_Reg_Syncher_3.Enabled = False
        Me.tim_Reg_Syncher_4.Enabled = False
        Me.tim_Reg_Syncher_5.Enabled = False
        Me.tim_Reg_Syncher_6.Enabled = False
    End Sub

    Private Sub tim_Reg_Syncher_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tim_Reg_Syncher.Elapsed
        Try
            Dim HORA_INICIO, HORA_FIN As Date
            ' Disabling first keeps ticks from stacking: a check slower than the interval won't
            ' start a second run. Re-enabling at the end restarts the full interval from that
            ' point.
            Me.tim_Reg_Syncher.Enabled = False

            ' The bounds are time-only values, formatted to short time and converted back to Date.
            ' With TimeOfDay, the test passes for ticks after 00:00 and before 23:59, so a tick at
            ' 23:59:30 skips the work but still re-arms the timer.
            HORA_INICIO = FormatDateTime(CDate("00:00"), DateFormat.ShortTime)
            HORA_FIN = FormatDateTime(CDate("23:59"), DateFormat.ShortTime)

            If TimeOfDay > HORA_INICIO And TimeOfDay < HORA_FIN Then
                BuscarDatosSaint()
                'VALIDAR FECHA ACTUAL SISTEMA
                FechaDiaActual = BuscarFechaLocal()
                Dim _Fecha As String
                _Fecha = BuscarFechaLic()
                DiasDisponibles = BuscarDiasLic()
                ' Re-verifies when BuscarFechaLic returns nothing or a value different from
                ' FechaDiaActual. The two are compared as strings, so both must use the same
                ' format to count as equal.
                If _Fecha = "" Then
                    VerificarSerial()
                ElseIf _Fecha <> FechaDiaActual Then
                    VerificarSerial()
                End If

                ' The equality holds only on a tick whose time of day is exactly 12:00, giving one
                ' extra VerificarSerial call then.
                If TimeOfDay = FormatDateTime(CDate("12:00"), DateFormat.ShortTime) Then
                    VerificarSerial()
                End If
            End If
            ' Re-arms only while the service is running; after OnStop this leaves the timer
            ' disabled.
            Me.tim_Reg_Syncher.Enabled = (activo = "1")
        Catch ex As Exception
            ' The failure path also re-arms before logging, so one exception does not end the
            ' cycle.
            Me.tim_Reg_Syncher.Enabled = (activo = "1")
            RegistrarLog("TRY LICENCIA: " + ex.Message.ToString)
        End Try
    End Sub

    Private Sub tim_Reg_Syncher_1_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tim_Reg_Syncher_1.Elapsed
        Try
            Dim HORA_INICIO, HORA_FIN As Date
            ' Same self-disabling pattern as the license timer, so a slow upload pass never
            ' overlaps the next tick of this timer.
            Me.tim_Reg_Syncher_1.Enabled = False

            HORA_INICIO = FormatDateTime(CDate("00:00"), DateFormat.ShortTime)
            HORA_FIN = FormatDateTime(CDate("23:59"), DateFormat.ShortTime)

            If TimeOfDay > HORA_INICIO And TimeOfDay < HORA_FIN Then
                BuscarDatosSaint()
                ' DiasDisponibles is refreshed here and is also written by every other handler. A
                ' count of 0 or less skips the work and logs the expired-license row instead.
                DiasDisponibles = BuscarDiasLic()
                If DiasDisponibles > 0 Then


                    ' The routines run one after another on this timer's thread. An exception in
                    ' any of them skips the rest and the log trim, and goes to the Catch.
                    DownloadPedidosWs()
                    Upload_Saexis()
                    Dim ds As DataTable
                    ds = BaseDatos.HacerQuery("SELECT * FROM IxbeLio_Log", CadenaConex)
                    ' The whole log is read, and past 1000 rows it is emptied at once: 1001 rows
                    ' become 0, while exactly 1000 are kept. The trim only follows a licensed
                    ' pass.
                    If ds.Rows.Count > 1000 Then
                        BaseDatos.NonQuery("DELETE FROM IxbeLio_Log", CadenaConex)
                    End If
                Else
                    ' Inserts a fixed message with the current time as dd/MM/yyyy HH:mm:ss. It
                    ' runs on every tick while no days remain, so this timer alone adds up to four
                    ' rows a minute.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES (" + "'" + "LICENCIA VENCIDA o SIN CONEXION: " + "'" + " ," + "'" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "'" + ")", CadenaConex)
                End If

            End If
            Me.tim_Reg_Syncher_1.Enabled = (activo = "1")
        Catch ex As Exception
            Me.tim_Reg_Syncher_1.Enabled = (activo = "1")
            ' All worker timers use the same TRY GENERAL prefix, so the message alone does not
            ' show which timer failed.
            RegistrarLog("TRY GENERAL: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as tim_Reg_Syncher_1_Elapsed, with its own upload group and its own 15 s timer.
    ''' </summary>
    Private Sub tim_Reg_Syncher_2_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tim_Reg_Syncher_2.Elapsed
        Try
            Dim HORA_INICIO, HORA_FIN As Date
            Me.tim_Reg_Syncher_2.Enabled = False

            HORA_INICIO = FormatDateTime(CDate("00:00"), DateFormat.ShortTime)
            HORA_FIN = FormatDateTime(CDate("23:59"), DateFormat.ShortTime)

            If TimeOfDay > HORA_INICIO And TimeOfDay < HORA_FIN Then
                BuscarDatosSaint()
                DiasDisponibles = BuscarDiasLic()
                If DiasDisponibles > 0 Then
                    ' Within a licensed tick these four uploads always run in this order.
                    Upload_Saprod()
                    Upload_Saprod01()
                    Upload_Sapart()
                    Upload_Saserv()

                    Dim ds As DataTable
                    ds = BaseDatos.HacerQuery("SELECT * FROM IxbeLio_Log", CadenaConex)
                    If ds.Rows.Count > 1000 Then
                        BaseDatos.NonQuery("DELETE FROM IxbeLio_Log", CadenaConex)
                    End If
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES (" + "'" + "LICENCIA VENCIDA o SIN CONEXION: " + "'" + " ," + "'" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "'" + ")", CadenaConex)
                End If

            End If
            Me.tim_Reg_Syncher_2.Enabled = (activo = "1")
        Catch ex As Exception
            Me.tim_Reg_Syncher_2.Enabled = (activo = "1")
            RegistrarLog("TRY GENERAL: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the other workers, covering the Saconf, Ssusrs, Sadepo and Sainsta uploads.
    ''' </summary>
    Private Sub tim_Reg_Syncher_3_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tim_Reg_Syncher_3.Elapsed
        Try
            Dim HORA_INICIO, HORA_FIN As Date
            Me.tim_Reg_Syncher_3.Enabled = False

            HORA_INICIO = FormatDateTime(CDate("00:00"), DateFormat.ShortTime)
            HORA_FIN = FormatDateTime(CDate("23:59"), DateFormat.ShortTime)

            If TimeOfDay > HORA_INICIO And TimeOfDay < HORA_FIN Then
                BuscarDatosSaint()
                DiasDisponibles = BuscarDiasLic()
                If DiasDisponibles > 0 Then
                    Upload_Saconf()
                    Upload_Ssusrs()
                    Upload_Sadepo()
                    Upload_Sainsta()


                    Dim ds As DataTable
                    ds = BaseDatos.HacerQuery("SELECT * FROM IxbeLio_Log", CadenaConex)
                    If ds.Rows.Count > 1000 Then
                        BaseDatos.NonQuery("DELETE FROM IxbeLio_Log", CadenaConex)
                    End If
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES (" + "'" + "LICENCIA VENCIDA o SIN CONEXION: " + "'" + " ," + "'" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "'" + ")", CadenaConex)
                End If


            End If
            Me.tim_Reg_Syncher_3.Enabled = (activo = "1")
        Catch ex As Exception
            Me.tim_Reg_Syncher_3.Enabled = (activo = "1")
            RegistrarLog("TRY GENERAL: " + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the other workers, covering the client and seller uploads.
    ''' </summary>
    Private Sub tim_Reg_Syncher_4_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tim_Reg_Syncher_4.Elapsed
        Try
            Dim HORA_INICIO, HORA_FIN As Date
            Me.tim_Reg_Syncher_4.Enabled = False

            HORA_INICIO = FormatDateTime(CDate("00:00"), DateFormat.ShortTime)
            HORA_FIN = FormatDateTime(CDate("23:59"), DateFormat.ShortTime)

            If TimeOfDay > HORA_INICIO And TimeOfDay < HORA_FIN Then
                BuscarDatosSaint()
                DiasDisponibles = BuscarDiasLic()
                If DiasDisponibles > 0 Then

                    ' Upload_Saclie runs before Upload_Saclie10 on each tick; an exception in the
                    ' first prevents the second and Upload_Savend.
                    Upload_Saclie()
                    Upload_Saclie10()

                    Upload_Savend()

                    Dim ds As DataTable
                    ds = BaseDatos.HacerQuery("SELECT * FROM IxbeLio_Log", CadenaConex)
                    If ds.Rows.Count > 1000 Then
                        BaseDatos.NonQuery("DELETE FROM IxbeLio_Log", CadenaConex)
                    End If
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES (" + "'" + "LICENCIA VENCIDA o SIN CONEXION: " + "'" + " ," + "'" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "'" + ")", CadenaConex)
                End If


            End If
            Me.tim_Reg_Syncher_4.Enabled = (activo = "1")
        Catch ex As Exception
            Me.tim_Reg_Syncher_4.Enabled = (activo = "1")
            RegistrarLog("TRY GENERAL: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the other workers, covering the two tax uploads.
    ''' </summary>
    Private Sub tim_Reg_Syncher_5_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tim_Reg_Syncher_5.Elapsed
        Try
            Dim HORA_INICIO, HORA_FIN As Date
            Me.tim_Reg_Syncher_5.Enabled = False

            HORA_INICIO = FormatDateTime(CDate("00:00"), DateFormat.ShortTime)
            HORA_FIN = FormatDateTime(CDate("23:59"), DateFormat.ShortTime)

            If TimeOfDay > HORA_INICIO And TimeOfDay < HORA_FIN Then
                BuscarDatosSaint()
                DiasDisponibles = BuscarDiasLic()
                If DiasDisponibles > 0 Then
                    Upload_Sataxprd()
                    Upload_Sataxsrv()
                    Dim ds As DataTable
                    ds = BaseDatos.HacerQuery("SELECT * FROM IxbeLio_Log", CadenaConex)
                    If ds.Rows.Count > 1000 Then
                        BaseDatos.NonQuery("DELETE FROM IxbeLio_Log", CadenaConex)
                    End If
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES (" + "'" + "LICENCIA VENCIDA o SIN CONEXION: " + "'" + " ," + "'" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "'" + ")", CadenaConex)
                End If


            End If
            Me.tim_Reg_Syncher_5.Enabled = (activo = "1")
        Catch ex As Exception
            Me.tim_Reg_Syncher_5.Enabled = (activo = "1")
            RegistrarLog("TRY GENERAL: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the other workers, with a single upload, Upload_Saacxc.
    ''' </summary>
    Private Sub tim_Reg_Syncher_6_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tim_Reg_Syncher_6.Elapsed
        Try
            Dim HORA_INICIO, HORA_FIN As Date
            Me.tim_Reg_Syncher_6.Enabled = False

            HORA_INICIO = FormatDateTime(CDate("00:00"), DateFormat.ShortTime)
            HORA_FIN = FormatDateTime(CDate("23:59"), DateFormat.ShortTime)

            If TimeOfDay > HORA_INICIO And TimeOfDay < HORA_FIN Then
                BuscarDatosSaint()
                DiasDisponibles = BuscarDiasLic()
                If DiasDisponibles > 0 Then
                    Upload_Saacxc()
                    Dim ds As DataTable
                    ds = BaseDatos.HacerQuery("SELECT * FROM IxbeLio_Log", CadenaConex)
                    ' Every worker runs the same trim, so whichever timer first finds more than
                    ' 1000 rows empties the shared log for all of them.
                    If ds.Rows.Count > 1000 Then
                        BaseDatos.NonQuery("DELETE FROM IxbeLio_Log", CadenaConex)
                    End If
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES (" + "'" + "LICENCIA VENCIDA o SIN CONEXION: " + "'" + " ," + "'" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "'" + ")", CadenaConex)
                End If


            End If
            ' As in every handler, this timer restarts only while activo is still "1", so after
            ' OnStop it stays off.
            Me.tim_Reg_Syncher_6.Enabled = (activo = "1")
        Catch ex As Exception
            Me.tim_Reg_Syncher_6.Enabled = (activo = "1")
            RegistrarLog("TRY GENERAL: " + ex.Message)
        End Try
    End Sub
End Class
