' Pushes master data from each active branch's Saint database to a remote web service. The click
' handler reads branches from IxbeLio_Suc, builds a SQL Server connection string for each one and
' checks that branch's licence against a web endpoint. Only when days remain does it run the table
' uploads in a fixed order while advancing the progress bar. Each upload reads one table into a
' list of detail objects, serialises it to JSON, POSTs it to varUrl plus a table-specific suffix
' and records the outcome in IxbeLio_Log on the main connection. The shared fields LicSucursal,
' varDiasActivosSuc and CadenaConexSucursal carry state between these steps, so Upload_Saconf must
' run before Upload_Ssusrs.
Imports System.IO
Imports System.Net
Imports System.Data
Imports System.Text
Imports System.Net.Mail
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.ServiceProcess
Imports System.Data.SqlClient

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region "SINCRONIZACION ENTRE SERVIDORES SAINT->IXBELIO"

    Private Sub cmdSincronizar_Click(sender As Object, e As EventArgs) Handles cmdSincronizar.Click
        Cursor.Current = Cursors.WaitCursor

        ' Only branches with Activo='1' are processed; when none match, nothing is uploaded and no
        ' message box appears.
        Dim LstDatosBusqueda As DataTable = HacerQuery("SELECT * FROM IxbeLio_Suc WHERE Activo='1' ", CadenaConex)

        If LstDatosBusqueda.Rows.Count > 0 Then

            For I = 0 To LstDatosBusqueda.Rows.Count - 1

                ' The string is built from the branch row's Servidor, BaseDatos, Usuario and Clave
                ' columns and kept in the shared CadenaConexSucursal. Only Upload_Saconf and
                ' Upload_Ssusrs take it as an argument; the other uploads are called without a
                ' connection.
                CadenaConexSucursal = "Data Source=" & LstDatosBusqueda.Rows(I)("Servidor") & ";Initial Catalog=" & LstDatosBusqueda.Rows(I)("BaseDatos") & ";User ID =" & LstDatosBusqueda.Rows(I)("Usuario") & ";Password=" & LstDatosBusqueda.Rows(I)("Clave") & ""
                BuscarDatosSaintSuc(CadenaConexSucursal)
                ' VerificarSerialSuc receives LicSucursal as it stands before this branch's
                ' Upload_Saconf assigns it below. Its result in varDiasActivosSuc decides whether
                ' this branch is uploaded.
                VerificarSerialSuc(LicSucursal)
                NombreSucursal = LstDatosBusqueda.Rows(I)("Sucursal")

                ' Zero or negative remaining days skip the whole branch; the progress bar is left
                ' as it was and the loop moves on.
                If varDiasActivosSuc > 0 Then

                    ProgressBar1.Minimum = 0
                    ProgressBar1.Maximum = 100
                    ProgressBar1.Value = 0

                    ' Upload_Saconf must come first because it sets LicSucursal, which
                    ' Upload_Ssusrs stamps into every row it sends. The progress values are fixed
                    ' checkpoints per table, not proportional to row counts.
                    Upload_Saconf(CadenaConexSucursal)
                    ProgressBar1.Value = 5
                    ProgressBar1.Refresh()
                    Upload_Ssusrs(CadenaConexSucursal)
                    ProgressBar1.Value = 10
                    ProgressBar1.Refresh()
                    Upload_Saclie()
                    ProgressBar1.Value = 20
                    ProgressBar1.Refresh()
                    Upload_Saclie10()
                    ProgressBar1.Value = 25
                    ProgressBar1.Refresh()
                    Upload_Sadepo()
                    ProgressBar1.Value = 30
                    ProgressBar1.Refresh()
                    Upload_Sainsta()
                    ProgressBar1.Value = 38
                    ProgressBar1.Refresh()
                    Upload_Saexis()
                    ProgressBar1.Value = 48
                    ProgressBar1.Refresh()
                    Upload_Saprod()
                    ProgressBar1.Value = 62
                    ProgressBar1.Refresh()
                    Upload_Saprod01()
                    ProgressBar1.Value = 70
                    ProgressBar1.Refresh()
                    Upload_Saserv()
                    ProgressBar1.Value = 78
                    ProgressBar1.Refresh()
                    Upload_Savend()
                    ProgressBar1.Value = 84
                    ProgressBar1.Refresh()
                    Upload_Saacxc()
                    ProgressBar1.Value = 90
                    ProgressBar1.Refresh()
                    Upload_Sataxprd()
                    ProgressBar1.Value = 91
                    ProgressBar1.Refresh()
                    Upload_Sataxsrv()
                    ProgressBar1.Value = 92
                    ProgressBar1.Refresh()
                    ' The bar moves from 92 to 93 with no upload in between.
                    ProgressBar1.Value = 93
                    ProgressBar1.Refresh()
                    Upload_Saseri()
                    ProgressBar1.Value = 96
                    ProgressBar1.Refresh()
                    Upload_Sapart()
                    ProgressBar1.Value = 98
                    ProgressBar1.Refresh()
                    Upload_Sazona()
                    ProgressBar1.Value = 100
                    ProgressBar1.Refresh()

                End If

            Next

            ' Shown once after all branches. It appears even when no branch passed the licence
            ' check or an upload failed, because failures are only written to IxbeLio_Log.
            MessageBox.Show("Maestros Sincronizados Correctamente", "Actualización de Datos", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ProgressBar1.Value = 0

        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Asks the licence service for the given serial and derives the remaining days from the
    ''' returned expiry date and the local date. It stores the result in varDiasActivosSuc and
    ''' DiasDisponiblesSuc, then logs the outcome.
    ''' </summary>
    Private Sub VerificarSerialSuc(Serial As String)

        Dim Urlsol As String
        Dim login As String()
        Dim ResponseStream As Stream
        Dim myXmlString As Object
        Dim Fecha_Act As String
        Dim Fecha_Venc As String

        Dim ier As Integer

        Try

            ' The serial and varUrl are appended to the query string without URL encoding.
            Urlsol = UrlWeb & "VerificarLicencia?codsistema=9&serial=" & Serial & "&url=" & varUrl
            login = New String() {""}

            Dim wb As New WebClient
            wb.Encoding = Encoding.UTF8
            ' This is a process-wide ServicePointManager setting, so it also applies to every
            ' later request in the upload methods.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

            Dim request As WebRequest = WebRequest.Create(Urlsol)
            request.Proxy = WebRequest.GetSystemWebProxy()
            request.Method = "GET"

            Dim response As WebResponse = request.GetResponse()
            ResponseStream = response.GetResponseStream()

            Dim reader As New StreamReader(ResponseStream)
            ' Only the first line of the body is read, so the JSON reply must arrive on a single
            ' line to deserialise fully.
            Dim responseFromServer = reader.ReadLine()

            Dim myDeserializedClass As Object = JsonConvert.DeserializeObject(Of Object)(responseFromServer)

            myXmlString = myDeserializedClass

            Fecha_Act = ""
            Fecha_Venc = ""

            ier = 0
            ' The reply is iterated as a collection of objects. When several come back, the last
            ' one's fecha_act and fecha_venc win; with an empty collection both stay "".
            For Each row In myXmlString

                ier = ier + 1
                Dim normalModelObj As JObject = JObject.Parse(row.ToString)

                Fecha_Act = normalModelObj.SelectToken("fecha_act")
                Fecha_Venc = normalModelObj.SelectToken("fecha_venc")

            Next

            FechaDiaWEB = Format(BuscarFechaLocal(), "yyyy-MM-dd")
            FechaActivacionWEB = FechaMysql(Fecha_Act)
            FechaVencimientoWEB = FechaMysql(Fecha_Venc)
            ' DateDiff counts whole days from the local date to the expiry. An expiry 30 days
            ' after the local date gives 30, and the same day gives 0, which makes the click
            ' handler skip the branch.
            varDiasActivosSuc = DateDiff(DateInterval.Day, FechaDiaWEB, FechaVencimientoWEB)

            If varDiasActivosSuc > 0 Then
                DiasDisponiblesSuc = varDiasActivosSuc
            Else
                DiasDisponiblesSuc = 0
            End If

            ' The log text uses the field LicSucursal rather than the Serial parameter; at the
            ' click handler's call site they hold the same value.
            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(LicSucursal, "'", "''") & " | LIC. VERIFICADA: " & DiasDisponiblesSuc & " Dias','" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

        Catch ex As Exception

            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message.ToString, "'", "''") & "','" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            ' Only DiasDisponiblesSuc is reset here. varDiasActivosSuc, which the click handler
            ' tests, keeps whatever value it held before the failure.
            DiasDisponiblesSuc = 0

        End Try

        dataRefresh()

    End Sub

    ''' <summary>
    ''' Sends the branch's SACONF configuration rows to the SaconfWs endpoint. As a side effect it
    ''' sets LicSucursal, which later uploads in the same iteration reuse.
    ''' </summary>
    Private Sub Upload_Saconf(ByVal CadenaConexSuc As String)

        Dim dtSaconf As New DataTable
        ' IsNull supplies '' or 0 for missing columns, so the IIf/IsDBNull guards below never see
        ' a null. The literal 'I' is sent as every row's Evento.
        dtSaconf = HacerQuery("SELECT IsNull(NroSerialDsPed,'') As NroSerial,IsNull(Descrip,'') As Descrip,IsNull(Direc1,'') As Direc1,IsNull(Direc2,'') As Direc2,IsNull(Email,'') As Email,IsNull(Telef,'') As Telef,IsNull(RIF,'') As RIF,IsNull(Factor,0) As Factor,IsNull(IdVersion,0) As IdVersion,IsNull(KeySerial,'') As KeySerial,IsNull(MesCurso,'') As MesCurso,'I' As Evento FROM SACONF ", CadenaConexSuc)

        If dtSaconf.Rows.Count > 0 Then

            Dim lstSaconf As New List(Of SaconfDetails)

            For I = 0 To dtSaconf.Rows.Count - 1

                ' With several SACONF rows, LicSucursal ends up holding the last row's serial.
                LicSucursal = dtSaconf.Rows(I)("NroSerial")

                lstSaconf.Add(New SaconfDetails With {.Serial = LicSucursal,
                                                         .Descrip = dtSaconf.Rows(I)("Descrip"),
                                                         .Direc1 = IIf(IsDBNull(dtSaconf.Rows(I)("Direc1")), "", dtSaconf.Rows(I)("Direc1")),
                                                         .Direc2 = IIf(IsDBNull(dtSaconf.Rows(I)("Direc2")), "", dtSaconf.Rows(I)("Direc2")),
                                                         .Email = IIf(IsDBNull(dtSaconf.Rows(I)("Email")), "", dtSaconf.Rows(I)("Email")),
                                                         .Telef = IIf(IsDBNull(dtSaconf.Rows(I)("Telef")), "", dtSaconf.Rows(I)("Telef")),
                                                         .RIF = IIf(IsDBNull(dtSaconf.Rows(I)("RIF")), "", dtSaconf.Rows(I)("RIF")),
                                                         .Factor = dtSaconf.Rows(I)("Factor"),
                                                         .IdVersion = dtSaconf.Rows(I)("IdVersion"),
                                                         .KeySerial = dtSaconf.Rows(I)("KeySerial"),
                                                         .MesCurso = dtSaconf.Rows(I)("MesCurso"),
                                                         .Evento = dtSaconf.Rows(I)("Evento")})
            Next
            ' The POST happens only when the first row's serial is non-empty. Otherwise the method
            ' returns with nothing sent and nothing logged.
            If (Not IsNothing(dtSaconf.Rows(0)("NroSerial")) And Not IsDBNull(dtSaconf.Rows(0)("NroSerial")) And dtSaconf.Rows(0)("NroSerial") <> "") Then
                Dim JSONstr As String = JsonConvert.SerializeObject(lstSaconf)

                Try

                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

                    Dim endPoint As String = varUrl & "SaconfWs"
                    Dim encoding As New UTF8Encoding()
                    Dim postData As Byte() = encoding.GetBytes(JSONstr)

                    Dim request As HttpWebRequest = DirectCast(WebRequest.Create(endPoint), HttpWebRequest)
                    request.Method = "POST"
                    request.KeepAlive = True
                    ' The timeout is in milliseconds: 1,000,000 ms is about 16.7 minutes of
                    ' waiting for the response.
                    request.Timeout = 1000000
                    request.ContentType = "application/json"
                    request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                    ' ContentLength must be the UTF-8 byte count, not the string length. For
                    ' example, "ñ" is one character but two bytes.
                    request.ContentLength = postData.Length

                    Dim requestStream As Stream = request.GetRequestStream()
                    requestStream.Write(postData, 0, postData.Length)
                    requestStream.Close()

                    ' GetResponse throws a WebException for error status codes, so those end up in
                    ' the catch below rather than in the success check.
                    Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                    Dim respuestaTexto As String = New StreamReader(response.GetResponseStream()).ReadToEnd
                    response.Close()

                    ' Success is logged when the body's "success" is COD_000; any other code logs
                    ' the service's "mensaje".
                    Dim respuesta As JObject = JObject.Parse(respuestaTexto)
                    If CStr(respuesta("success")) = "COD_000" Then
                        HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SACONF','" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Else
                        BaseDatos.InsertarLog(CStr(respuesta("mensaje")), CadenaConex)
                    End If

                Catch ex As Exception
                    ' Single quotes in the exception text are doubled so the message can sit
                    ' inside the SQL string literal.
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Try

            End If

        End If

        dataRefresh()

    End Sub

    ''' <summary>
    ''' Sends SAEXIS stock rows to the SaexisWs endpoint. Unlike the other two uploads here, it
    ''' reads from the main connection CadenaConex, not the branch connection.
    ''' </summary>
    Private Sub Upload_Saexis()

        Dim dtSaexis As New DataTable
        ' Every row is tagged with Evento 'I'. No column is null-guarded, so the values are copied
        ' exactly as the query returns them.
        dtSaexis = HacerQuery("SELECT CodProd,CodUbic,Existen,ExUnidad,CantPed,UnidPed,CantCom,UnidCom,'I' As Evento FROM SAEXIS ", CadenaConex)

        If dtSaexis.Rows.Count > 0 Then

            Dim lstSaexis As New List(Of SaexisDetails)

            For I = 0 To dtSaexis.Rows.Count - 1

                lstSaexis.Add(New SaexisDetails With {.CodProd = dtSaexis.Rows(I)("CodProd"),
                                                         .CodUbic = dtSaexis.Rows(I)("CodUbic"),
                                                         .Existen = dtSaexis.Rows(I)("Existen"),
                                                         .ExUnidad = dtSaexis.Rows(I)("ExUnidad"),
                                                         .CantPed = dtSaexis.Rows(I)("CantPed"),
                                                         .UnidPed = dtSaexis.Rows(I)("UnidPed"),
                                                         .CantCom = dtSaexis.Rows(I)("CantCom"),
                                                         .UnidCom = dtSaexis.Rows(I)("UnidCom"),
                                                         .Evento = dtSaexis.Rows(I)("Evento")})

            Next

            Dim JSONstr As String = JsonConvert.SerializeObject(lstSaexis)

            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

                Dim endPoint As String = varUrl & "SaexisWs"
                Dim encoding As New UTF8Encoding()
                Dim postData As Byte() = encoding.GetBytes(JSONstr)

                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(endPoint), HttpWebRequest)
                request.Method = "POST"
                request.KeepAlive = True
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = postData.Length

                Dim requestStream As Stream = request.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Close()

                Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                Dim respuestaTexto As String = New StreamReader(response.GetResponseStream()).ReadToEnd
                response.Close()

                ' This inner try only covers parsing and logging the reply. A body that is not
                ' valid JSON writes the same 'UPLOAD TABLA SAEXIS' entry as a COD_000 reply.
                Try

                    Dim respuesta As JObject = JObject.Parse(respuestaTexto)

                    ' The JToken is compared to the string directly here, whereas the other
                    ' uploads convert it with CStr first.
                    If respuesta("success") = "COD_000" Then
                        HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAEXIS' ,'" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Else
                        ' The service's mensaje is written through HacerQuery with quote doubling,
                        ' not through BaseDatos.InsertarLog as in the other uploads.
                        HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(respuesta("mensaje").ToString, "'", "''") & "' ,'" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    End If

                Catch ex As Exception
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAEXIS' ,'" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Try

            Catch ex As Exception
                ' This catches request and network errors; reply parsing errors are handled by the
                ' inner catch above.
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try

        End If

        dataRefresh()

    End Sub

    ''' <summary>
    ''' Sends the branch's SSUSRS user rows to the SsusrsWs endpoint, each tagged with the current
    ''' branch serial.
    ''' </summary>
    Private Sub Upload_Ssusrs(ByVal CadenaConexSuc As String)

        Dim dtSsusrs As New DataTable
        ' Only CodVend is null-guarded to ''; the other columns are copied as returned.
        dtSsusrs = HacerQuery("SELECT CodUsua,Descrip,SData1,SData2,SData3,ISNULL(CodVend,'') as CodVend,'I' As Evento FROM SSUSRS", CadenaConexSuc)

        If dtSsusrs.Rows.Count > 0 Then

            Dim lstSsusrs As New List(Of SsusrsDetails)

            For I = 0 To dtSsusrs.Rows.Count - 1

                ' Serial comes from LicSucursal, which Upload_Saconf set earlier in the same
                ' branch iteration. If that upload found no SACONF rows, the serial is whatever
                ' LicSucursal held before.
                lstSsusrs.Add(New SsusrsDetails With {.Serial = LicSucursal,
                                                         .CodUsua = dtSsusrs.Rows(I)("CodUsua"),
                                                         .Descrip = dtSsusrs.Rows(I)("Descrip"),
                                                         .SData1 = dtSsusrs.Rows(I)("SData1"),
                                                         .SData2 = dtSsusrs.Rows(I)("SData2"),
                                                         .SData3 = dtSsusrs.Rows(I)("SData3"),
                                                         .CodVend = dtSsusrs.Rows(I)("CodVend"),
                                                         .Evento = dtSsusrs.Rows(I)("Evento")})
            Next

            Dim JSONstr As String = JsonConvert.SerializeObject(lstSsusrs)

            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

                Dim endPoint As String = varUrl & "SsusrsWs"
                Dim encoding As New UTF8Encoding()
                Dim postData As Byte() = encoding.GetBytes(JSONstr)

                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(endPoint), HttpWebRequest)
                request.Method = "POST"
                request.KeepAlive = True
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = postData.Length

                Dim requestStream As Stream = request.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Close()

                Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                Dim respuestaTexto As String = New StreamReader(response.GetResponseStream()).ReadToEnd
                response.Close()

                Dim respuesta As JObject = JObject.Parse(respuestaTexto)
                If CStr(respuesta("success")) = "COD_000" Then
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SSUSRS','" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    BaseDatos.InsertarLog(CStr(respuesta("mensaje")), CadenaConex)
                End If

            Catch ex As Exception
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try

        End If

        ' dataRefresh runs whether or not rows were found and whether the upload succeeded.
        dataRefresh()

    End Sub

#End Region

End Class
