' Uploads three local tables (SATAXSRV, SAACXC, SAZONA) as JSON to REST endpoints under varUrl,
' and restyles the main form into a header, an actions section, a service link and a
' recent-activity grid. Each Upload_ method reads its table through BaseDatos.HacerQuery, maps
' every row to a Details object and POSTs the serialized list. It then writes the outcome or the
' exception message to IxbeLio_Log and ends with dataRefresh, which reloads the grid from that
' same log table. AplicarTemaModerno builds the layout from one vertical offset below the menu,
' using the helper methods below to create or reuse labels and to restyle buttons. The helpers
' detach handlers before attaching them, so they can be called again without duplicating labels or
' handlers.
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region " Campos de tema "

#End Region

#Region " Controles "

#End Region

#Region " Envío JSON (Upload) "

    ''' <summary>
    ''' Sends every SATAXSRV row with Evento fixed to 'I'. Unlike the other two uploads, it reads
    ''' the reply as an ordered list of property values rather than by property name. dataRefresh
    ''' runs even when the table is empty or the upload fails, so the grid always shows the latest
    ''' log.
    ''' </summary>
    Private Sub Upload_Sataxsrv()
        Dim dt As DataTable
        dt = BaseDatos.HacerQuery("SELECT *,'I' As Evento from SATAXSRV", CadenaConex)
        If dt.Rows.Count > 0 Then

            ' Row-to-object mapping relies on implicit conversion of each column value to the
            ' property type. SELECT * passes database NULLs through unchanged.
            Dim lista As New List(Of SataxsrvDetails)

            For i As Integer = 0 To dt.Rows.Count - 1

                Dim DataListObj As New SataxsrvDetails()
                DataListObj.CodServ = dt.Rows(i)("CodServ")
                DataListObj.CodTaxs = dt.Rows(i)("CodTaxs")
                DataListObj.Monto = dt.Rows(i)("Monto")
                DataListObj.EsPorct = dt.Rows(i)("EsPorct")
                DataListObj.Evento = dt.Rows(i)("Evento")

                lista.Add(DataListObj)
            Next

            ' Serialization runs outside the Try, so a failure here is not written to
            ' IxbeLio_Log.
            Dim json As String = JsonConvert.SerializeObject(lista)

            Try
                ' Habilito Tls1.2 por encima de las demas opciones habilitadas
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

                Dim strUrlReq As String = varUrl + "SataxsrvWs"
                Dim data As Byte() = New UTF8Encoding().GetBytes(json)

                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(strUrlReq), HttpWebRequest)
                request.Method = "POST"
                request.KeepAlive = True
                ' HttpWebRequest.Timeout is in milliseconds, and it covers GetResponse and
                ' GetRequestStream.
                request.Timeout = 1000000 '1000 segundos
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                ' Length is the UTF-8 byte count, not the character count. For example, "Año" is 3
                ' characters but 4 bytes, and a length shorter than the bytes written makes Write
                ' fail.
                request.ContentLength = data.Length

                Dim stream As Stream = request.GetRequestStream()
                stream.Write(data, 0, data.Length)
                stream.Close()

                Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)

                Dim reader As New StreamReader(response.GetResponseStream())

                ' Only the first line of the reply is parsed, so the JSON object must arrive on a
                ' single line.
                Dim respuestaTexto As String = reader.ReadLine()
                response.Close()

                ' Holds up to 111 values, indexes 0 to 110. A reply with more top-level properties
                ' raises an index exception, which the Catch writes to the log.
                Dim campos(110) As Object

                ' Children come back in document order, so campos(0) is the reply's first property
                ' and campos(1) its second, whatever their names.
                Dim totalFields = JObject.Parse(respuestaTexto).Children.ToList

                Dim j As Integer = 0
                For Each item As JProperty In totalFields
                    campos(j) = item.Value
                    j += 1
                Next

                ' Only two codes are recognized. COD_000 logs the upload and CODE_000 logs the
                ' text of the second property. Any other first value, including an empty reply
                ' object, writes nothing.
                Select Case CStr(campos(0))
                    Case "COD_000"
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SATAXSRV','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Case "CODE_000"
                        ' Apostrophes are doubled so the server's message cannot end the SQL
                        ' string literal early.
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SATAXSRV - " & campos(1).ToString().Replace("'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Select

            Catch ex As Exception
                ' Each failure is recorded in three places: the log table (message only), and
                ' RegistrarLog with the message and with the full exception text including the
                ' stack trace.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                RegistrarLog(ex.Message)
                RegistrarLog(ex.ToString())
            End Try
        End If
        dataRefresh()
    End Sub

    ''' <summary>
    ''' Uploads SAACXC receivables to the SaacxcWs endpoint and checks the reply by property name
    ''' ("success", "mensaje") instead of by position.
    ''' </summary>
    Private Sub Upload_Saacxc()
        Dim dt As New DataTable()
        ' IsNull gives every column a non-null default, so the mapping below never receives
        ' DBNull. CONVERT style 20 sends FechaE as text in the form yyyy-mm-dd hh:mi:ss, with the
        ' current server time standing in when FechaE is NULL.
        dt = BaseDatos.HacerQuery("SELECT IsNull(CodClie,'') As CodClie,IsNull(NroUnico,0) As NroUnico,CONVERT(varchar,IsNull(FechaE,GETDATE()),20) as FechaE,IsNull(NumeroD,'') As NumeroD,IsNull(TipoCxc,'') As TipoCxc,IsNull(Factor,0) As Factor,IsNull(MontoMEx,0) As MontoMEx,IsNull(SaldoMEx,0) As SaldoMEx,IsNull(Document,'') As Document,IsNull(Monto,0) As Monto,IsNull(MontoNeto,0) As MontoNeto,IsNull(MtoTax,0) As MtoTax,IsNull(RetenIva,0) As RetenIva,IsNull(OrgTax,0) As OrgTax,IsNull(Saldo,0) As Saldo,IsNull(SaldoOrg,0) As SaldoOrg,IsNull(SaldoAct,0) As SaldoAct,'I' As Evento FROM SAACXC ", CadenaConex)
        If dt.Rows.Count > 0 Then

            Dim lista As New List(Of SaacxcDetails)

            For i As Integer = 0 To dt.Rows.Count - 1

                Dim DataListObj As New SaacxcDetails()
                DataListObj.CodClie = dt.Rows(i)("CodClie")
                DataListObj.NroUnico = dt.Rows(i)("NroUnico")
                DataListObj.FechaE = dt.Rows(i)("FechaE")
                DataListObj.NumeroD = dt.Rows(i)("NumeroD")
                DataListObj.TipoCxc = dt.Rows(i)("TipoCxc")
                DataListObj.Factor = dt.Rows(i)("Factor")
                DataListObj.MontoMEx = dt.Rows(i)("MontoMEx")
                DataListObj.SaldoMEx = dt.Rows(i)("SaldoMEx")
                DataListObj.Document = dt.Rows(i)("Document")
                DataListObj.Monto = dt.Rows(i)("Monto")
                DataListObj.MontoNeto = dt.Rows(i)("MontoNeto")
                DataListObj.MtoTax = dt.Rows(i)("MtoTax")
                DataListObj.RetenIva = dt.Rows(i)("RetenIva")
                DataListObj.OrgTax = dt.Rows(i)("OrgTax")
                DataListObj.Saldo = dt.Rows(i)("Saldo")
                DataListObj.SaldoOrg = dt.Rows(i)("SaldoOrg")
                DataListObj.SaldoAct = dt.Rows(i)("SaldoAct")
                DataListObj.Evento = dt.Rows(i)("Evento")

                lista.Add(DataListObj)
            Next

            Dim json As String = JsonConvert.SerializeObject(lista)

            Try
                ' Habilito Tls1.2 por encima de las demas opciones habilitadas
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

                Dim strUrlReq As String = varUrl + "SaacxcWs"
                Dim data As Byte() = New UTF8Encoding().GetBytes(json)

                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(strUrlReq), HttpWebRequest)
                request.Method = "POST"
                request.KeepAlive = True
                request.Timeout = 1000000 '1000 segundos
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = data.Length

                Dim stream As Stream = request.GetRequestStream()
                stream.Write(data, 0, data.Length)
                stream.Close()

                Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)

                Dim respuestaDataWs As JObject
                ' ReadToEnd accepts a multi-line reply, unlike the single ReadLine in
                ' Upload_Sataxsrv.
                respuestaDataWs = JObject.Parse(New StreamReader(response.GetResponseStream()).ReadToEnd())
                response.Close()

                ' Success is determined by the "success" property alone. Any other value logs the
                ' server's "mensaje" text.
                If respuestaDataWs.Item("success") = "COD_000" Then
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAACXC' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & respuestaDataWs.Item("mensaje").ToString().Replace("'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

            Catch ex As Exception
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                RegistrarLog(ex.Message)
                RegistrarLog(ex.ToString())
            End Try
        End If
        dataRefresh()
    End Sub

    ''' <summary>
    ''' Uploads SAZONA zones to the SazonaWs endpoint and uses the same name-based reply check as
    ''' Upload_Saacxc. It reads the table with ModulePrincipal.CadenaConex but logs with
    ''' CadenaConex.
    ''' </summary>
    Private Sub Upload_Sazona()
        Dim dt As New DataTable()
        dt = BaseDatos.HacerQuery("SELECT CodZona, Descrip, Activo,'I' As Evento FROM SAZONA ", ModulePrincipal.CadenaConex)
        If dt.Rows.Count > 0 Then

            Dim lista As New List(Of SazonaDetails)

            For i As Integer = 0 To dt.Rows.Count - 1

                Dim DataListObj As New SazonaDetails()
                DataListObj.CodZona = dt.Rows(i)("CodZona")
                DataListObj.Descrip = dt.Rows(i)("Descrip")
                DataListObj.Activo = dt.Rows(i)("Activo")
                DataListObj.Evento = dt.Rows(i)("Evento")

                lista.Add(DataListObj)
            Next

            Dim json As String = JsonConvert.SerializeObject(lista)

            Try
                ' Habilito Tls1.2 por encima de las demas opciones habilitadas
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

                Dim strUrlReq As String = varUrl + "SazonaWs"
                Dim data As Byte() = New UTF8Encoding().GetBytes(json)

                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(strUrlReq), HttpWebRequest)
                request.Method = "POST"
                request.KeepAlive = True
                request.Timeout = 1000000 '1000 segundos
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = data.Length

                Dim stream As Stream = request.GetRequestStream()
                stream.Write(data, 0, data.Length)
                stream.Close()

                Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)

                Dim respuestaDataWs As JObject
                respuestaDataWs = JObject.Parse(New StreamReader(response.GetResponseStream()).ReadToEnd())
                response.Close()

                If respuestaDataWs.Item("success") = "COD_000" Then
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAZONA' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & respuestaDataWs.Item("mensaje").ToString().Replace("'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

            Catch ex As Exception
                ' Here exceptions go only to IxbeLio_Log; RegistrarLog is not called.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
        dataRefresh()
    End Sub

#End Region

#Region " Log "

    ''' <summary>
    ''' Rebuilds the grid from the 50 newest log entries. Id descending puts the most recent first,
    ''' and each row is appended to the bottom, so the grid shows newest at the top. Columns 0, 1
    ''' and 2 receive Id, Descripcion and Fecha.
    ''' </summary>
    Private Sub dataRefresh()
        DataGridView1.Rows.Clear()
        Dim dt As DataTable
        dt = BaseDatos.HacerQuery("SELECT TOP 50 * from IxbeLio_Log order by Id Desc", CadenaConex)
        If dt.Rows.Count > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                ' Both branches append a row and fill the last one. The first-row branch selects a
                ' cell so that CurrentRow points to the new row before filling it through
                ' CurrentRow.
                If DataGridView1.Rows.Count > 0 Then
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0).Value = dt.Rows(i).Item("Id")
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Value = dt.Rows(i).Item("Descripcion")
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(2).Value = dt.Rows(i).Item("Fecha")
                Else
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(1).Selected = True
                    Me.DataGridView1.CurrentRow.Cells(0).Value = dt.Rows(i).Item("Id")
                    Me.DataGridView1.CurrentRow.Cells(1).Value = dt.Rows(i).Item("Descripcion")
                    Me.DataGridView1.CurrentRow.Cells(2).Value = dt.Rows(i).Item("Fecha")
                End If
            Next
        End If
        ' Forces a repaint after the bulk row changes.
        DataGridView1.Refresh()
    End Sub

    Private Sub lblDominio_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lblDominio.LinkClicked
        ' Marks the link as visited so the label switches to its visited color.
        lblDominio.LinkVisited = True
        ' Opens varUrl with the shell's default handler for that address; where the runtime
        ' finds none (Mono on Linux), with xdg-open.
        Try
            Process.Start(varUrl)
        Catch ex As System.ComponentModel.Win32Exception
            Process.Start("xdg-open", varUrl)
        End Try
    End Sub

#End Region

#Region " Tema moderno "

    ''' <summary>
    ''' Applies the modern layout. The whole body is inside a Try with an empty Catch, so an error
    ''' partway through leaves the earlier changes in place and reports nothing.
    ''' </summary>
    Private Sub AplicarTemaModerno()
        Try
            SuspendLayout()

            ' Icono de aplicación (TaskBar) desde favicon.ico + NotifyIcon
            Try
                ' The icon is optional. A missing file skips this block, and a load error is
                ' swallowed by the inner Try so the rest of the theme still applies.
                Dim icoPath As String = System.IO.Path.Combine(Application.StartupPath, "favicon.ico")
                If System.IO.File.Exists(icoPath) Then
                    Dim ic As New System.Drawing.Icon(icoPath)
                    Me.Icon = ic
                    ' The form and the tray icon share one Icon instance.
                    If NotifyIcon1 IsNot Nothing Then NotifyIcon1.Icon = ic
                End If
            Catch
            End Try

            Me.BackColor = Color.White
            ' Fixed client size. The header width and grid layout below are derived from it.
            Me.ClientSize = New Size(884, 600)

            ' --- Ocultar controles que se reemplazan ---
            GroupBox2.Visible = False
            ' These controls are hidden rather than removed, so existing code that refers to them
            ' keeps working.
            PictureBox1.Visible = False
            Label1.Visible = False
            Label5.Visible = False

            ' --- Header navy ---
            If pnlHeader Is Nothing Then
                ' Created only on the first call, so repeated calls neither stack panels nor
                ' attach PintarCabecera twice.
                pnlHeader = New Panel()
                Me.Controls.Add(pnlHeader)
                AddHandler pnlHeader.Paint, AddressOf PintarCabecera
            End If
            pnlHeader.BackColor = clrNavy
            ' The header sits directly under the menu strip and spans the full client width at 72
            ' pixels tall.
            pnlHeader.Location = New Point(0, MenuStrip1.Height)
            pnlHeader.Size = New Size(Me.ClientSize.Width, 72)
            pnlHeader.BringToFront()

            ' Every later vertical position is an offset from here. With a 24-pixel menu,
            ' topContenido is 96, the action buttons sit at 128 and the grid starts at 282.
            Dim topContenido As Integer = MenuStrip1.Height + 72

            ' --- Sección: ACCIONES ---
            CrearEtiquetaSeccion("lblSecAcciones", "ACCIONES", 24, topContenido + 12)
            ReubicarBotones(topContenido + 32)

            ' --- Estado (media columna derecha) ---
            Me.Controls.Add(lblEstado)
            lblEstado.AutoSize = True
            lblEstado.Font = New Font("Segoe UI", 10.0!, FontStyle.Regular)
            lblEstado.ForeColor = ColorTranslator.FromHtml("#4a4a4a")
            lblEstado.TextAlign = ContentAlignment.MiddleLeft
            lblEstado.Location = New Point(430, topContenido + 44)
            lblEstado.BringToFront()

            ' --- Sección: SERVICIO EN LÍNEA ---
            CrearEtiquetaSeccion("lblSecServicio", "SERVICIO EN LÍNEA", 24, topContenido + 108)

            ' --- LinkLabel de dominio (con URL REST clara) ---
            Me.Controls.Add(lblDominio)
            lblDominio.AutoSize = True
            lblDominio.Font = New Font("Segoe UI", 12.0!, FontStyle.Bold)
            lblDominio.LinkColor = clrNavy
            lblDominio.ActiveLinkColor = clrNaranja
            lblDominio.TextAlign = ContentAlignment.MiddleLeft
            lblDominio.Location = New Point(24, topContenido + 130)
            lblDominio.BringToFront()

            ' --- Sección: ACTIVIDAD RECIENTE ---
            CrearEtiquetaSeccion("lblSecActividad", "ACTIVIDAD RECIENTE", 24, topContenido + 168)

            ' --- DataGridView estilizado ---
            EstilizarGrid(topContenido + 186)

            ' --- ProgressBar en barra inferior (StatusStrip) ---
            EstilizarStatusStrip()

            ResumeLayout(False)
            PerformLayout()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds a label by name among the form's direct children or creates it, so calling twice with
    ''' the same name restyles one label instead of adding a second. A non-Label control with that
    ''' name makes DirectCast throw.
    ''' </summary>
    Private Sub CrearEtiquetaSeccion(ByVal nombre As String, ByVal texto As String, ByVal px As Integer, ByVal py As Integer)
        Dim lbl As Label = Nothing
        For Each ctrl As Control In Me.Controls
            If ctrl.Name = nombre Then
                lbl = DirectCast(ctrl, Label)
                Exit For
            End If
        Next
        If lbl Is Nothing Then
            lbl = New Label()
            lbl.Name = nombre
            lbl.AutoSize = True
            Me.Controls.Add(lbl)
        End If
        lbl.Text = texto
        ' A new Font object is assigned on every call, even when the label is reused.
        lbl.Font = New Font("Segoe UI", 8.25!, FontStyle.Bold)
        lbl.ForeColor = clrSeccion
        lbl.BackColor = Color.Transparent
        lbl.Location = New Point(px, py)
        lbl.BringToFront()
    End Sub

    ''' <summary>
    ''' Moves the action buttons, cmdSincronizar and ProgressBar1 onto the form itself, so hiding
    ''' GroupBox3 does not hide them. It then lays them out in a row starting at py.
    ''' </summary>
    Private Sub ReubicarBotones(ByVal py As Integer)
        Dim btns() As Button = {cmdPlay, cmdStop, cmdLimpiar}
        For Each b As Button In btns
            Me.Controls.Add(b)
        Next
        Me.Controls.Add(cmdSincronizar)
        Me.Controls.Add(ProgressBar1)
        GroupBox3.Visible = False

        Dim colorIcono As Color = Color.White
        Dim x0 As Integer = 26
        ' Each circular button is 38 pixels wide, so a 48-pixel step leaves a 10-pixel gap. The
        ' buttons land at x = 26, 74 and 122.
        Dim paso As Integer = 48

        ConfigurarBotonCircular(cmdPlay, x0 + paso * 0, py, colorIcono, "Arrancar sincronización")
        ConfigurarBotonCircular(cmdStop, x0 + paso * 1, py, colorIcono, "Detener sincronización")
        ConfigurarBotonCircular(cmdLimpiar, x0 + paso * 2, py, colorIcono, "Limpiar log")

        ' Placed 16 pixels after the third slot, at x = 26 + 144 + 16 = 186.
        ConfigurarBotonSincronizar(x0 + paso * 3 + 16, py)

        ProgressBar1.Location = New Point(x0, py + 46)
        ' The width is 48*3 + 192 = 336, running from x = 26 to 362. That matches the right edge
        ' of cmdSincronizar (186 + 176), so the bar spans the whole row beneath the buttons.
        ProgressBar1.Size = New Size(paso * 3 + 192, 6)
        ProgressBar1.BringToFront()
    End Sub

    ''' <summary>
    ''' Turns cmdSincronizar into a wide text button. Detaching PintarBotonCircular means it is
    ''' drawn as a normal flat button even if it was styled as circular before.
    ''' </summary>
    Private Sub ConfigurarBotonSincronizar(ByVal px As Integer, ByVal py As Integer)
        Dim b As Button = cmdSincronizar
        RemoveHandler b.Paint, AddressOf PintarBotonCircular
        b.Text = "Sincronizar Maestros"
        b.Image = Nothing
        b.Size = New Size(176, 38)
        b.Location = New Point(px, py)
        b.FlatStyle = FlatStyle.Flat
        b.FlatAppearance.BorderSize = 0
        b.Font = New Font("Segoe UI", 9.0!, FontStyle.Bold)
        b.TextAlign = ContentAlignment.MiddleCenter
        b.UseVisualStyleBackColor = False
        b.Cursor = Cursors.Hand
        b.FlatAppearance.MouseOverBackColor = ColorTranslator.FromHtml("#ff6a2f")
        b.FlatAppearance.MouseDownBackColor = ColorTranslator.FromHtml("#d64e15")

        ' The tooltip component is created lazily and shared by all buttons configured here.
        If ttBotones Is Nothing Then ttBotones = New ToolTip()
        ttBotones.SetToolTip(b, "Sincronizar tablas maestras")

        ' Removing before adding keeps exactly one handler however many times the theme is
        ' applied.
        RemoveHandler b.EnabledChanged, AddressOf SincronizarEnabledChanged
        AddHandler b.EnabledChanged, AddressOf SincronizarEnabledChanged
        ' Called directly so the colors match the button's current Enabled state without waiting
        ' for a change event.
        SincronizarEnabledChanged(b, EventArgs.Empty)
        b.BringToFront()
    End Sub

    ''' <summary>
    ''' Sets the colors from the Enabled state: orange background with white text when enabled, and
    ''' the disabled palette otherwise. The sender must be a Button.
    ''' </summary>
    Private Sub SincronizarEnabledChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim b As Button = DirectCast(sender, Button)
        If b.Enabled Then
            b.BackColor = clrNaranja
            b.ForeColor = Color.White
        Else
            b.BackColor = clrDisabledBg
            b.ForeColor = clrDisabledIco
        End If
    End Sub

    ''' <summary>
    ''' Restyles a button as an icon-only flat button drawn by PintarBotonCircular. Text and Image
    ''' are cleared so the custom painting is all that shows.
    ''' </summary>
    Private Sub ConfigurarBotonCircular(ByVal btn As Button, ByVal px As Integer, ByVal py As Integer, ByVal fondo As Color, ByVal tip As String)
        If ttBotones Is Nothing Then ttBotones = New ToolTip()
        btn.Text = ""
        btn.Image = Nothing
        btn.Size = New Size(38, 38)
        btn.Location = New Point(px, py)
        btn.FlatStyle = FlatStyle.Flat
        btn.FlatAppearance.BorderSize = 0
        btn.BackColor = fondo
        ' Hover and pressed colors equal the background, so the flat style shows no color change
        ' on mouse-over or click.
        btn.FlatAppearance.MouseOverBackColor = fondo
        btn.FlatAppearance.MouseDownBackColor = fondo
        btn.UseVisualStyleBackColor = False
        btn.Cursor = Cursors.Hand
        btn.BringToFront()
        ttBotones.SetToolTip(btn, tip)

        ' The remove-then-add pairs keep one Paint handler and one EnabledChanged handler on each
        ' button across repeated calls.
        RemoveHandler btn.Paint, AddressOf PintarBotonCircular
        AddHandler btn.Paint, AddressOf PintarBotonCircular
        RemoveHandler btn.EnabledChanged, AddressOf BotonEnabledChanged
        AddHandler btn.EnabledChanged, AddressOf BotonEnabledChanged
        ' Requests an immediate repaint so the new styling appears without waiting for another
        ' invalidation.
        btn.Invalidate()
    End Sub

    Private Sub BotonEnabledChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Invalidating makes the Paint handler run again, so the drawing reflects the new Enabled
        ' value.
        DirectCast(sender, Button).Invalidate()
    End Sub

#End Region

End Class
