' Draws the main form's custom visuals, styles its log grid and status strip, and pushes three SQL
' tables to a web service. The paint handlers pick colours from shared clr* fields and use
' RectRedondeado for rounded shapes. Each caller of RectRedondeado disposes the path it gets back.
' The three Upload_ methods share one pipeline: query a table through BaseDatos with CadenaConex,
' map rows to a *Details list, serialize to JSON, POST to varUrl plus an endpoint suffix, then
' read the JSON reply. Every outcome, success, service message or exception, becomes a row in
' IxbeLio_Log, which ColorearFilaLog later tints by keyword.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Windows
Imports Newtonsoft.Json
Imports System.Drawing.Drawing2D

Imports System.Security.Cryptography
Imports System.Collections.Generic
Imports System.ComponentModel


Imports System.Net
Imports System.Threading
Imports System.ServiceProcess

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    Private Sub PintarBotonCircular(sender As Object, e As PaintEventArgs)
        ' DirectCast throws if the handler is attached to anything but a Button. Clearing with
        ' BackColor erases the standard button face, so only the circle and icon show.
        Dim btn As Button = DirectCast(sender, Button)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.Clear(btn.BackColor)

        Dim habilitado As Boolean = btn.Enabled

        Dim colorFondo As Color
        Dim colorIco As Color
        ' Colours are chosen by control name, so renaming a button changes its look. Any unlisted
        ' name falls into the Else branch and gets the clear-style colours. Every disabled button
        ' shares the same two disabled colours.
        Select Case btn.Name
            Case "cmdPlay"
                colorFondo = If(habilitado, clrPlay, clrDisabledBg)
                colorIco = If(habilitado, Color.White, clrDisabledIco)
            Case "cmdStop"
                colorFondo = If(habilitado, clrStop, clrDisabledBg)
                colorIco = If(habilitado, Color.White, clrDisabledIco)
            Case "cmdSincronizar"
                colorFondo = If(habilitado, clrSync, clrDisabledBg)
                colorIco = If(habilitado, Color.White, clrDisabledIco)
            Case Else
                colorFondo = If(habilitado, clrLimpiarBg, clrDisabledBg)
                colorIco = If(habilitado, clrLimpiarIco, clrDisabledIco)
        End Select

        ' The diameter is the shorter side minus 2, and the circle is centred on both axes. For a
        ' 40x36 button, diam is 34 and the rectangle starts at (3,1).
        Dim diam As Integer = Math.Min(btn.Width, btn.Height) - 2
        Dim rect As New Rectangle((btn.Width - diam) \ 2, (btn.Height - diam) \ 2, diam, diam)
        Using b As New SolidBrush(colorFondo)
            g.FillEllipse(b, rect)
        End Using

        Dim cx As Single = btn.Width / 2.0F
        Dim cy As Single = btn.Height / 2.0F

        ' The brush fills solid icons (triangle, square, arrowhead). The pen, 2.4 wide with round
        ' caps and joins, strokes the line icons.
        Using b As New SolidBrush(colorIco), p As New Pen(colorIco, 2.4F)
            p.StartCap = LineCap.Round
            p.EndCap = LineCap.Round
            p.LineJoin = LineJoin.Round

            Select Case btn.Name
                Case "cmdPlay"
                    ' The triangle spans cx-4 to cx+7 and is 12 high. Its centroid lands at
                    ' cx-1/3, so a play arrow that points right still looks centred.
                    Dim pts(2) As PointF
                    pts(0) = New PointF(cx - 4, cy - 6)
                    pts(1) = New PointF(cx - 4, cy + 6)
                    pts(2) = New PointF(cx + 7, cy)
                    g.FillPolygon(b, pts)

                Case "cmdStop"
                    ' A 10x10 square centred on the button's midpoint.
                    g.FillRectangle(b, cx - 5, cy - 5, 10, 10)

                Case "cmdSincronizar"
                    Dim rad As Single = 7.0F
                    ' GDI+ angles run clockwise from the positive x-axis. The arc starts at 40°
                    ' and sweeps 280°, ending at 320° and leaving a 40° gap on the right.
                    g.DrawArc(p, cx - rad, cy - rad, rad * 2, rad * 2, 40, 280)
                    ' This finds the arc's end point at 320° so the arrowhead sits where the
                    ' stroke stops. With rad 7, cos is about 0.766 and sin about -0.643, so the
                    ' point is near (cx+5.4, cy-4.5), up and right of centre.
                    Dim ang As Double = (40 + 280) * Math.PI / 180.0
                    Dim px As Single = cx + CSng(rad * Math.Cos(ang))
                    Dim py As Single = cy + CSng(rad * Math.Sin(ang))
                    Dim a(2) As PointF
                    a(0) = New PointF(px + 4, py - 1)
                    a(1) = New PointF(px - 4, py - 3)
                    a(2) = New PointF(px - 1, py + 5)
                    g.FillPolygon(b, a)

                Case Else
                    ' A bin is drawn from nine lines: a lid at cy-5, a handle from cy-7 with two
                    ' short uprights, sides that narrow toward the bottom, a base at cy+7, and two
                    ' inner stripes.
                    g.DrawLine(p, cx - 6, cy - 5, cx + 6, cy - 5)
                    g.DrawLine(p, cx - 2, cy - 7, cx + 2, cy - 7)
                    g.DrawLine(p, cx - 2, cy - 7, cx - 2, cy - 5)
                    g.DrawLine(p, cx + 2, cy - 7, cx + 2, cy - 5)
                    g.DrawLine(p, cx - 5, cy - 3, cx - 4, cy + 7)
                    g.DrawLine(p, cx + 5, cy - 3, cx + 4, cy + 7)
                    g.DrawLine(p, cx - 4, cy + 7, cx + 4, cy + 7)
                    g.DrawLine(p, cx - 2, cy - 1, cx - 2, cy + 5)
                    g.DrawLine(p, cx + 2, cy - 1, cx + 2, cy + 5)
            End Select
        End Using
    End Sub

    ''' <summary>
    ''' Paints the header from fixed pixel coordinates: a gradient logo tile at (22,14) sized 44,
    ''' white glyphs inside it, a two-colour brand word, a divider, the product title, and a version
    ''' badge pinned to the panel's right edge.
    ''' </summary>
    Private Sub PintarCabecera(sender As Object, e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

        Dim bx As Integer = 22
        Dim by As Integer = 14
        Dim tam As Integer = 44
        ' RectRedondeado returns a new GraphicsPath, so this Using releases it. The gradient
        ' rectangle matches the path bounds, and the 45° angle runs the colours diagonally across
        ' the tile.
        Using rnd = RectRedondeado(bx, by, tam, tam, 12)
            Using br As New LinearGradientBrush(New Rectangle(bx, by, tam, tam),
                                                ColorTranslator.FromHtml("#FF7A3C"), clrNaranja, 45.0F)
                g.FillPath(br, rnd)
            End Using
        End Using

        Using b As New SolidBrush(Color.White), lin As New Pen(clrNavy, 2F), rng As New Pen(ColorTranslator.FromHtml("#C9D6E5"), 1.3F), bsTapa As New SolidBrush(clrNavy)
            lin.StartCap = LineCap.Round : lin.EndCap = LineCap.Round : lin.LineJoin = LineJoin.Round
            rng.StartCap = LineCap.Round : rng.EndCap = LineCap.Round

            ' Clipboard glyph: a white 15x20 sheet, a navy clip over its top edge, three text
            ' lines with the last one shorter, and a tick drawn with the navy pen.
            g.FillRectangle(b, bx + 22, by + 12, 15, 20)
            g.FillRectangle(bsTapa, bx + 27, by + 10, 6, 3)
            g.DrawLine(rng, bx + 25, by + 17, bx + 34, by + 17)
            g.DrawLine(rng, bx + 25, by + 21, bx + 34, by + 21)
            g.DrawLine(rng, bx + 25, by + 25, bx + 31, by + 25)
            g.DrawLines(lin, New Point() {New Point(bx + 25, by + 28), New Point(bx + 27, by + 30), New Point(bx + 31, by + 25)})

            ' Person glyph: a 12px head, and shoulders drawn as a pie from 180° sweeping 180°,
            ' which is the upper half of a 20x20 ellipse.
            g.FillEllipse(b, bx + 8, by + 12, 12, 12)
            g.FillPie(b, bx + 4, by + 26, 20, 20, 180, 180)
        End Using

        Using fT As New Font("Segoe UI", 15, FontStyle.Bold),
               fNT As New Font("Segoe UI", 11, FontStyle.Bold),
               fS As New Font("Segoe UI", 9, FontStyle.Regular),
               fMini As New Font("Segoe UI", 9, FontStyle.Bold),
               bNar As New SolidBrush(clrNaranja),
               bBco As New SolidBrush(Color.White),
               bGriAz As New SolidBrush(ColorTranslator.FromHtml("#a9c4e0")),
               p As New Pen(ColorTranslator.FromHtml("#2f6bab"), 1.5F)

            g.DrawString("DS", fT, bNar, 80, 22)
            ' The measured width of "DS" places "APPS" right after it in another colour.
            ' MeasureString adds some padding, so a small gap remains.
            Dim aDS As Single = g.MeasureString("DS", fT).Width
            g.DrawString("APPS", fT, bBco, 80 + aDS, 22)

            g.DrawLine(p, 200, 16, 200, 56)
            g.DrawString("IxbeLio", fNT, bBco, 214, 16)
            g.DrawString("Monitor de procesos", fS, bGriAz, 214, 40)

            Using badgeBg As New SolidBrush(ColorTranslator.FromHtml("#d64545"))
                ' The badge is anchored 170px from pnlHeader's right edge and is 74 wide, so it
                ' ends 96px short of that edge. For an 884-wide header, X is 714.
                Dim bR As New Rectangle(pnlHeader.Width - 170, 24, 74, 22)
                Using rrb = RectRedondeado(bR.X, bR.Y, bR.Width, bR.Height, 4)
                    g.FillPath(badgeBg, rrb)
                End Using
                ' The text is centred on both axes inside the badge rectangle.
                Dim sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString("v9.0.0.0", fMini, bBco, New RectangleF(bR.X, bR.Y, bR.Width, bR.Height), sf)
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Builds a rounded rectangle from four corner arcs, clockwise from the top-left at 180°. Each
    ''' arc sits in a 2r square, and CloseFigure joins them with straight edges. For the 74x22 badge
    ''' with r=4, each corner box is 8x8. If r exceeds half of w or h, the corner arcs overlap. The
    ''' caller owns and must dispose the returned path.
    ''' </summary>
    Private Function RectRedondeado(x As Integer, y As Integer, w As Integer, h As Integer, r As Integer) As GraphicsPath
        Dim gp As New GraphicsPath()
        gp.AddArc(x, y, r * 2, r * 2, 180, 90)
        gp.AddArc(x + w - r * 2, y, r * 2, r * 2, 270, 90)
        gp.AddArc(x + w - r * 2, y + h - r * 2, r * 2, r * 2, 0, 90)
        gp.AddArc(x, y + h - r * 2, r * 2, r * 2, 90, 90)
        gp.CloseFigure()
        Return gp
    End Function
    ''' <summary>
    ''' Controls.Add moves DataGridView1 out of whatever container held it and onto the form itself,
    ''' then hides GroupBox1. py sets the grid's top edge.
    ''' </summary>
    Private Sub EstilizarGrid(py As Integer)
        Me.Controls.Add(DataGridView1)
        GroupBox1.Visible = False

        With DataGridView1
            .Location = New Point(24, py)
            .Size = New Size(836, 250)
            .BorderStyle = BorderStyle.FixedSingle
            .BackgroundColor = Color.White
            .GridColor = ColorTranslator.FromHtml("#eef0f2")
            .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            ' With header visual styles on, WinForms ignores the custom header colours and font
            ' set below.
            .EnableHeadersVisualStyles = False
            .ColumnHeadersHeight = 28
            .RowTemplate.Height = 26
            .AllowUserToResizeRows = False
            .RowHeadersVisible = False

            .ColumnHeadersDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#f5f6f8")
            .ColumnHeadersDefaultCellStyle.ForeColor = ColorTranslator.FromHtml("#6b6b6b")
            .ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 9, FontStyle.Bold)

            .DefaultCellStyle.BackColor = Color.White
            .DefaultCellStyle.ForeColor = ColorTranslator.FromHtml("#333333")
            .DefaultCellStyle.SelectionBackColor = ColorTranslator.FromHtml("#e6f1fb")
            .DefaultCellStyle.SelectionForeColor = ColorTranslator.FromHtml("#333333")
            .DefaultCellStyle.Font = New Font("Segoe UI", 9, FontStyle.Regular)

            ' These columns must already exist by name, or Columns(name) yields Nothing and the
            ' next member access throws. The widths 55+150+600 = 805 fit inside the 836-wide grid.
            .Columns("Id").DisplayIndex = 0
            .Columns("Fecha").DisplayIndex = 1
            .Columns("Descripcion").DisplayIndex = 2

            .Columns("Id").Width = 55
            .Columns("Fecha").Width = 150
            .Columns("Descripcion").Width = 600

            ' Per-column styles override the grid defaults. Fecha uses a lighter grey than the
            ' other two columns.
            .Columns("Id").DefaultCellStyle.BackColor = Color.White
            .Columns("Id").DefaultCellStyle.ForeColor = ColorTranslator.FromHtml("#333333")
            .Columns("Descripcion").DefaultCellStyle.BackColor = Color.White
            .Columns("Descripcion").DefaultCellStyle.ForeColor = ColorTranslator.FromHtml("#333333")
            .Columns("Fecha").DefaultCellStyle.BackColor = Color.White
            .Columns("Fecha").DefaultCellStyle.ForeColor = ColorTranslator.FromHtml("#555555")
        End With
        ' Brings the re-parented grid in front of any control sharing its area.
        DataGridView1.BringToFront()
    End Sub
    ''' <summary>
    ''' Only the Descripcion cell's text colour changes. Error keywords are tested first, so "ERROR
    ''' AL SINCRONIZAR" turns red, not green. "TRY" also matches words such as "RETRY". "XITO"
    ''' catches an accented ÉXITO that "EXITO" would miss. A text matching neither list keeps its
    ''' current colour. A Nothing description throws at ToUpper.
    ''' </summary>
    Sub ColorearFilaLog(fila As DataGridViewRow, descripcion As String)
        Dim desc As String = descripcion.ToUpper()
        If desc.Contains("ERROR") OrElse desc.Contains("TRY") OrElse desc.Contains("VENCIDA") OrElse desc.Contains("SIN CONEXION") Then
            fila.Cells("Descripcion").Style.ForeColor = ColorTranslator.FromHtml("#c0392b")
        ElseIf desc.Contains("EXITO") OrElse desc.Contains("XITO") OrElse desc.Contains("SINCRONIZ") OrElse desc.Contains("DESCARG") OrElse desc.Contains("UPLOAD") OrElse desc.Contains("DOWNLOAD") Then
            fila.Cells("Descripcion").Style.ForeColor = ColorTranslator.FromHtml("#2e7d32")
        End If
    End Sub
    ''' <summary>
    ''' AutoSize must be off or the strip ignores Height = 30. Only items present at call time get
    ''' white text; items added later keep their own colour.
    ''' </summary>
    Private Sub EstilizarStatusStrip()
        With StatusStrip
            .AutoSize = False
            .Height = 30
            .BackColor = clrNavy
            .ForeColor = Color.White
            .Font = New Font("Segoe UI", 9.5F, FontStyle.Regular)
            .SizingGrip = False
            For Each item As ToolStripItem In StatusStrip.Items
                item.ForeColor = Color.White
            Next
        End With
    End Sub
    ''' <summary>
    ''' Sends the whole SAPART table. Each row is tagged with LicSucursal as Serial and Evento 'I'
    ''' from the query. IsNull turns a null CodAlte into an empty string. An empty table sends
    ''' nothing and logs nothing.
    ''' </summary>
    Private Sub Upload_Sapart()
        ' Preparar envio masivo Sapart 17/12/2022

        Dim dtSapart As DataTable
        dtSapart = BaseDatos.HacerQuery("SELECT CodProd,NroUnico,IsNull(CodAlte,'') As CodAlte,Cantidad,EsUnid,EsServ,EsFijo,'I' As Evento FROM SAPART ", CadenaConex)
        If dtSapart.Rows.Count > 0 Then
            Dim Lista_Sapart As List(Of SapartDetails) = New List(Of SapartDetails)()
            ' The query and this mapping run before the Try, so a failure here, such as a value
            ' that won't convert to a SapartDetails property, reaches the caller and is not
            ' logged.
            For i = 0 To dtSapart.Rows.Count - 1
                Lista_Sapart.Add(New SapartDetails With
                            {.Serial = LicSucursal,
                            .CodProd = dtSapart.Rows(i)("CodProd"),
                            .NroUnico = dtSapart.Rows(i)("NroUnico"),
                            .CodAlte = dtSapart.Rows(i)("CodAlte"),
                            .Cantidad = dtSapart.Rows(i)("Cantidad"),
                            .EsUnid = dtSapart.Rows(i)("EsUnid"),
                            .EsServ = dtSapart.Rows(i)("EsServ"),
                            .EsFijo = dtSapart.Rows(i)("EsFijo"),
                            .Evento = dtSapart.Rows(i)("Evento")
                        })
            Next
            Dim json As String = JsonConvert.SerializeObject(Lista_Sapart)
            Try
                ' This sets a process-wide flag, so it also affects every later web request in the
                ' application.
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                ' varUrl is joined to the endpoint name without a separator, so it must already
                ' end with a slash.
                Dim URL As String = String.Concat(varUrl, "SapartWs")
                Dim request = TryCast(WebRequest.Create(URL), HttpWebRequest)
                Dim data As Byte() = Encoding.UTF8.GetBytes(json)
                request.Method = "POST"
                request.KeepAlive = True
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                ' ContentLength uses the UTF-8 byte count, not the string length, since non-ASCII
                ' characters take several bytes.
                request.ContentLength = data.Length

                ' The body must be written and the stream closed before GetResponse, which
                ' completes the request. An HTTP error status raises WebException inside
                ' GetResponse and goes to the Catch.
                Dim st As Stream = request.GetRequestStream()
                st.Write(data, 0, data.Length)
                st.Close()
                Dim response = TryCast(request.GetResponse(), HttpWebResponse)
                ' The body carries the service's own code: COD_000 logs the upload, any other
                ' code the service's "mensaje".
                Dim Resp = New StreamReader(response.GetResponseStream()).ReadToEnd()
                response.Close()
                ' A reply that isn't a JSON object throws here and is logged by the Catch.
                Dim Respuesta As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(Resp)
                If CStr(Respuesta("success")) = "COD_000" Then
                    ' Fecha is stored as text in day/month/year 24-hour form, so reading it back
                    ' depends on that format.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAPART','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    BaseDatos.InsertarLog(CStr(Respuesta("mensaje")), CadenaConex)
                End If
            Catch ex As Exception
                ' Doubling apostrophes keeps an exception message from ending the SQL string
                ' literal early.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Sends SACODBAR as CodAlte/CodProd pairs with no Serial. It selects all columns, but only
    ''' those two go into the JSON. An empty table sends nothing.
    ''' </summary>
    Private Sub Upload_Sacodbar()
        ' Preparar envio masivo Sacodbar 12/11/2022
        Dim codigoBarras As DataTable
        codigoBarras = New DataTable
        ' The DataTable created just above is replaced at once by the query result.
        codigoBarras = BaseDatos.HacerQuery("SELECT * from SACODBAR ", CadenaConex)
        If codigoBarras.Rows.Count > 0 Then
            Dim Lista_Sacodbar As List(Of SacodbarDetails) = New List(Of SacodbarDetails)()
            For i = 0 To codigoBarras.Rows.Count - 1
                Lista_Sacodbar.Add(New SacodbarDetails With
                        {.CodAlte = codigoBarras.Rows(i)("CodAlte"),
                        .CodProd = codigoBarras.Rows(i)("CodProd")
                        })
            Next
            Dim json As String = JsonConvert.SerializeObject(Lista_Sacodbar)
            Try
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim URL As String = String.Concat(varUrl, "SacodbarWs")
                Dim request = TryCast(WebRequest.Create(URL), HttpWebRequest)

                Dim data As Byte() = Encoding.UTF8.GetBytes(json)
                request.Method = "POST"
                request.KeepAlive = True
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = data.Length

                Dim st As Stream = request.GetRequestStream()
                st.Write(data, 0, data.Length)
                st.Close()
                Dim response = TryCast(request.GetResponse(), HttpWebResponse)
                Dim Resp = New StreamReader(response.GetResponseStream()).ReadToEnd()
                response.Close()
                Dim Respuesta As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(Resp)
                ' Success and failure are handled as in Upload_Sapart; only the logged table name
                ' differs.
                If CStr(Respuesta("success")) = "COD_000" Then
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SACODBAR','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    BaseDatos.InsertarLog(CStr(Respuesta("mensaje")), CadenaConex)
                End If
            Catch ex As Exception
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Sends SASERI as CodProd, CodUbic and NroSerial per row, with no Serial tag. An empty table
    ''' sends nothing.
    ''' </summary>
    Private Sub Upload_Saseri()
        ' Preparar envio masivo Saseri 15/11/2023
        Dim Saseri As DataTable = New DataTable()
        Saseri = BaseDatos.HacerQuery("SELECT CodProd,CodUbic,NroSerial FROM SASERI", CadenaConex)
        If Saseri.Rows.Count > 0 Then
            Dim Lista_Saseri As List(Of SaseriDetails) = New List(Of SaseriDetails)()
            For i = 0 To Saseri.Rows.Count - 1
                Lista_Saseri.Add(New SaseriDetails With {
                            .CodProd = Saseri.Rows(i)("CodProd"),
                            .CodUbic = Saseri.Rows(i)("CodUbic"),
                            .NroSerial = Saseri.Rows(i)("NroSerial")
                        })
            Next

            Dim json As String = JsonConvert.SerializeObject(Lista_Saseri)
            Try
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim URL As String = String.Concat(varUrl, "SaseriWs")
                Dim request = TryCast(WebRequest.Create(URL), HttpWebRequest)

                Dim data As Byte() = Encoding.UTF8.GetBytes(json)
                request.Method = "POST"
                request.KeepAlive = True
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = data.Length

                Dim st As Stream = request.GetRequestStream()
                st.Write(data, 0, data.Length)
                st.Close()
                Dim response = TryCast(request.GetResponse(), HttpWebResponse)
                Dim Resp = New StreamReader(response.GetResponseStream()).ReadToEnd()
                response.Close()
                Dim Respuesta As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(Resp)
                ' On COD_000 it writes a fixed upload text; any other code logs the service's
                ' "mensaje".
                If CStr(Respuesta("success")) = "COD_000" Then
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SASERI','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    BaseDatos.InsertarLog(CStr(Respuesta("mensaje")), CadenaConex)
                End If
            Catch ex As Exception
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
