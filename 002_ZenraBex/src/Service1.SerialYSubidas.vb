' Checks the product licence against a web service and pushes queued local changes to web
' endpoints. VerificarSerial asks the licence service for activation and expiry dates and turns
' them into a count of remaining days. It keeps that count as one row in DsPedCon. The four upload
' methods share one path: read a staging table, map each row into a details object, send the whole
' list as one JSON array in a single POST, and delete the sent rows only when the reply carries
' success "COD_000". Every method catches its own errors and records them in IxbeLio_Log, so a
' failed step lets the others still run.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Service1
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Errors never leave this method; every failure ends in the Catch, which logs it. The licence
    ''' fields and DsPedCon then keep whatever values they had before.
    ''' </summary>
    Private Sub VerificarSerial()
        Try
            Dim url As String
            ' The licence serial and this installation's varUrl go into the query string as they
            ' stand. The licence service base is UrlWeb, which differs from varUrl, the base the
            ' upload methods post to.
            url = UrlWeb & "VerificarLicencia?codsistema=9&serial=" & LicSaint & "&url=" & varUrl
            Dim args As String() = New String() {""}
            Dim objwebclient As New WebClient()
            objwebclient.Encoding = System.Text.Encoding.UTF8
            ' ServicePointManager.SecurityProtocol is process-wide. Setting it here changes every
            ' later request in the service, not only this one.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
            Dim Solicitud As WebRequest = System.Net.WebRequest.Create(url)
            Dim obProxy As IWebProxy
            ' Sends the request through the machine's configured proxy, so the check also works
            ' where direct outbound access is blocked.
            obProxy = WebRequest.GetSystemWebProxy()
            Solicitud.Proxy = obProxy
            Solicitud.Method = "GET"
            Dim dataStream As Stream = Solicitud.GetResponse().GetResponseStream()
            Dim reader As StreamReader = New StreamReader(dataStream)
            ' Only the first line of the body is read, so the reply must be JSON on a single line.
            Dim responseFromServer As String = reader.ReadLine()
            Dim jsondata As Object = responseFromServer
            ' DeserializeObject(Of Object) yields a Json.NET token. The loop below walks its
            ' children, which are expected to be objects holding the date fields.
            jsondata = JsonConvert.DeserializeObject(Of Object)(jsondata)
            Dim FechaAct As String = ""
            Dim FechaVenc As String = ""
            Dim i As Integer = 0
            ' Each element overwrites both dates, so with several elements the last one wins. An
            ' empty array leaves both strings empty.
            For Each obj In jsondata
                i += 1
                ' Each element is re-parsed from its text into a JObject so that SelectToken can
                ' read the named fields.
                Dim info = JObject.Parse(obj.ToString())
                FechaAct = CStr(info.SelectToken("fecha_act"))
                FechaVenc = CStr(info.SelectToken("fecha_venc"))
            Next
            FechaDiaWEB = ModulePrincipal.BuscarFechaLocal()
            FechaActivacionWEB = ModulePrincipal.FechaMysql(FechaAct)
            FechaVencimientoWEB = ModulePrincipal.FechaMysql(FechaVenc)
            ' Whole days from the local date to the expiry date. Expiry ten days after today gives
            ' 10; expiry yesterday gives -1.
            varDiasActivos = DateDiff(DateInterval.Day, FechaDiaWEB, FechaVencimientoWEB)
            DiasDisponibles = varDiasActivos
            ' Negative counts are clamped, so an expired licence stores 0 available days, never a
            ' negative number.
            If varDiasActivos > 0 Then
                DiasDisponibles = varDiasActivos
            Else
                DiasDisponibles = 0
            End If
            ' The row count decides how DsPedCon is written. With 0 rows a row is inserted, with 1
            ' row it is updated by Id, and with more rows the table is emptied and refilled. Each
            ' path leaves exactly one row.
            Dim Dt As DataTable = BaseDatos.HacerQuery("SELECT * FROM DsPedCon ", CadenaConex).Copy
            If Dt.Rows.Count = 0 Then
                ' date_now comes from the database server's clock in style 23 (yyyy-mm-dd), not
                ' from the service's clock. date_exp stores the raw expiry text from the web reply
                ' with its quotes doubled.
                BaseDatos.NonQuery("INSERT INTO DsPedCon (date_now,date_exp,day) VALUES (CONVERT(varchar,GETDATE(),23),'" & Replace(FechaVenc, "'", "''") & "','" & DiasDisponibles & "') ", CadenaConex)
            ElseIf Dt.Rows.Count = 1 Then
                BaseDatos.NonQuery("UPDATE DsPedCon SET date_now = CONVERT(varchar,GETDATE(),23) , date_exp='" & Replace(FechaVenc, "'", "''") & "',day = '" & DiasDisponibles & "' WHERE Id='" & Dt.Rows(0)("Id") & "' ", CadenaConex)
            ElseIf Dt.Rows.Count > 1 Then
                ' Truncating before the insert turns a table holding duplicate rows back into a
                ' single row.
                BaseDatos.NonQuery("TRUNCATE TABLE DsPedCon", CadenaConex)
                BaseDatos.NonQuery("INSERT INTO DsPedCon (date_now,date_exp,day) VALUES (CONVERT(varchar,GETDATE(),23),'" & Replace(FechaVenc, "'", "''") & "','" & DiasDisponibles & "') ", CadenaConex)
            End If
            ' The log timestamp uses the service's local clock in dd/MM/yyyy HH:mm:ss.
            BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('LICENCIA VERIFICADA: " & DiasDisponibles & " Dias','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
        Catch ex As Exception
            ' Single quotes in the exception text are doubled so the message fits inside the SQL
            ' string literal.
            BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message.ToString, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            RegistrarLog("TRY CATCH LICENCIA " & ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Uploads queued stock rows from DsPedSaExis to the SaexisWs endpoint. An empty queue sends
    ''' nothing.
    ''' </summary>
    Private Sub Upload_Saexis()
        Dim dtExis As New DataTable
        ' TOP 1000 caps each batch; any rows beyond that wait for later calls. With no ORDER BY,
        ' the server chooses which rows make up the batch.
        dtExis = BaseDatos.HacerQuery("SELECT TOP 1000 Id,CodProd,CodUbic,Existen,ExUnidad,CantPed,UnidPed,CantCom,UnidCom,Evento FROM DsPedSaExis ", CadenaConex)
        If dtExis.Rows.Count > 0 Then
            Dim list As New List(Of SaexisDetails)
            For i As Integer = 0 To dtExis.Rows.Count - 1
                ' Column values are copied as they come from the row, with no DBNull handling,
                ' unlike the service upload.
                list.Add(New SaexisDetails() With {
                    .CodProd = dtExis.Rows(i)("CodProd"),
                    .CodUbic = dtExis.Rows(i)("CodUbic"),
                    .Existen = dtExis.Rows(i)("Existen"),
                    .ExUnidad = dtExis.Rows(i)("ExUnidad"),
                    .CantPed = dtExis.Rows(i)("CantPed"),
                    .UnidPed = dtExis.Rows(i)("UnidPed"),
                    .CantCom = dtExis.Rows(i)("CantCom"),
                    .UnidCom = dtExis.Rows(i)("UnidCom"),
                    .Evento = dtExis.Rows(i)("Evento")
                })
            Next
            ' The whole batch becomes one JSON array, so the web service accepts or rejects it as
            ' a unit.
            Dim json As String = JsonConvert.SerializeObject(list)
            Try
                ' Set again because each upload can run without VerificarSerial having run first.
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim Url As String = varUrl & "SaexisWs"
                Dim byteData As Byte() = New UTF8Encoding().GetBytes(json)
                Dim httpRequest As HttpWebRequest
                httpRequest = WebRequest.Create(Url)
                httpRequest.Method = "POST"
                httpRequest.KeepAlive = True
                ' Timeout is in milliseconds: 1,000,000 ms is about 16.7 minutes before the
                ' request gives up and falls into the Catch.
                httpRequest.Timeout = 1000000
                httpRequest.ContentType = "application/json"
                httpRequest.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                ' The length is the UTF-8 byte count, not the character count. For example, "ñ" is
                ' one character but two bytes.
                httpRequest.ContentLength = byteData.Length
                ' The body must be fully written and the stream closed before GetResponse, or the
                ' request is not sent as declared.
                Dim postreqstream As Stream = httpRequest.GetRequestStream()
                postreqstream.Write(byteData, 0, byteData.Length)
                postreqstream.Close()
                ' A non-success HTTP status makes GetResponse throw a WebException. That lands in
                ' the Catch and leaves the queue rows in place.
                Dim httpResponse As HttpWebResponse = httpRequest.GetResponse()
                ' The whole reply body must be a JSON object. Any other reply throws while parsing
                ' and is handled by the Catch.
                Dim objJson As JObject = JObject.Parse((New StreamReader(httpResponse.GetResponseStream)).ReadToEnd)
                httpResponse.Close()
                If CStr(objJson.Item("success")) = "COD_000" Then
                    ' The queue rows leave DsPedSaExis only once the web service has taken them; after
                    ' an error reply or a failed POST they stay for the next run.
                    For i As Integer = 0 To dtExis.Rows.Count - 1
                        ' Deletes by the Ids read at the start, so rows queued during the POST are
                        ' not touched and go out next time.
                        BaseDatos.NonQuery("DELETE DsPedSaExis WHERE Id='" & dtExis.Rows(i)("Id") & "' ", CadenaConex)
                    Next
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAEXIS' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    ' On rejection the reply's mensaje field is logged, and the batch stays queued
                    ' to be sent again.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(objJson.Item("mensaje").ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If
            Catch ex As Exception
                ' Failures go both to RegistrarLog and to the IxbeLio_Log table.
                RegistrarLog("TRY SAEXIS" & ex.Message)
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
    End Sub 'TABLA SAEXIS

    ''' <summary>
    ''' Uploads queued product-location rows from DsPedSaProd01 to Saprod01Ws.
    ''' </summary>
    Private Sub Upload_Saprod01()
        Dim dtProd As New DataTable
        ' There is no TOP limit here, so the whole queue goes in one POST. IsNull fills defaults
        ' in SQL: a missing FecTrn becomes the server's current time in style 20 (yyyy-mm-dd
        ' hh:mi:ss), the location columns become empty strings, and Evento becomes 'I'.
        dtProd = BaseDatos.HacerQuery("SELECT Id,CodProd,NroUnico,CONVERT(varchar,IsNull(FecTrn,GETDATE()),20) as FecTrn,IsNull(Deposito,'') As Deposito,IsNull(Piso,'') As Piso,IsNull(Pasillo,'') As Pasillo,IsNull(Estante,'') As Estante,IsNull(Entrepano,'') As Entrepano,IsNull(Puesto,'') As Puesto,IsNull(Evento,'I') As Evento FROM DsPedSaProd01 ", CadenaConex)
        If dtProd.Rows.Count > 0 Then
            Dim list As New List(Of Saprod01Details)
            For i As Integer = 0 To dtProd.Rows.Count - 1
                list.Add(New Saprod01Details() With {
                    .CodProd = dtProd.Rows(i)("CodProd"),
                    .NroUnico = dtProd.Rows(i)("NroUnico"),
                    .FecTrn = dtProd.Rows(i)("FecTrn"),
                    .Deposito = dtProd.Rows(i)("Deposito"),
                    .Piso = dtProd.Rows(i)("Piso"),
                    .Pasillo = dtProd.Rows(i)("Pasillo"),
                    .Estante = dtProd.Rows(i)("Estante"),
                    .Entrepano = dtProd.Rows(i)("Entrepano"),
                    .Puesto = dtProd.Rows(i)("Puesto"),
                    .Evento = dtProd.Rows(i)("Evento")
                })
            Next
            Dim json As String = JsonConvert.SerializeObject(list)
            Try
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                ' Same request setup and reply handling as the stock upload; only the endpoint and
                ' the table differ.
                Dim Url As String = varUrl & "Saprod01Ws"
                Dim byteData As Byte() = New UTF8Encoding().GetBytes(json)
                Dim httpRequest As HttpWebRequest
                httpRequest = WebRequest.Create(Url)
                httpRequest.Method = "POST"
                httpRequest.KeepAlive = True
                httpRequest.Timeout = 1000000
                httpRequest.ContentType = "application/json"
                httpRequest.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                httpRequest.ContentLength = byteData.Length
                Dim postreqstream As Stream = httpRequest.GetRequestStream()
                postreqstream.Write(byteData, 0, byteData.Length)
                postreqstream.Close()
                Dim httpResponse As HttpWebResponse = httpRequest.GetResponse()
                Dim objJson As JObject = JObject.Parse((New StreamReader(httpResponse.GetResponseStream)).ReadToEnd)
                httpResponse.Close()
                If CStr(objJson.Item("success")) = "COD_000" Then
                    ' As in the stock upload, the queue rows leave only once the batch is accepted.
                    For i As Integer = 0 To dtProd.Rows.Count - 1
                        ' Only the Ids read at the start are removed.
                        BaseDatos.NonQuery("DELETE DsPedSaProd01 WHERE Id='" & dtProd.Rows(i)("Id") & "' ", CadenaConex)
                    Next
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAPROD_01' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(objJson.Item("mensaje").ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If
            Catch ex As Exception
                ' This Catch writes only to IxbeLio_Log and does not call RegistrarLog.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
    End Sub 'TABLA SAPROD_01

    ''' <summary>
    ''' Uploads queued service rows from DsPedSaServ to SaservWs, at most 1000 per call.
    ''' </summary>
    Private Sub Upload_Saserv()
        Dim dtServ As New DataTable
        dtServ = BaseDatos.HacerQuery("SELECT TOP 1000 Id,CodServ,CodInst,Descrip,Descrip2,Descrip3,Clase,Activo,Unidad,Precio1,Precio2,Precio3,Costo,EsExento,UsaServ,EsVenta,Evento FROM DsPedSaServ ", CadenaConex)
        If dtServ.Rows.Count > 0 Then
            Dim list As New List(Of SaservDetails)
            For i As Integer = 0 To dtServ.Rows.Count - 1
                ' Descrip2, Descrip3, Clase and Unidad turn DBNull into empty strings. The other
                ' columns are copied as they stand.
                list.Add(New SaservDetails() With {
                    .CodServ = dtServ.Rows(i)("CodServ"),
                    .CodInst = dtServ.Rows(i)("CodInst"),
                    .Descrip = dtServ.Rows(i)("Descrip"),
                    .Descrip2 = IIf(IsDBNull(dtServ.Rows(i)("Descrip2")), "", dtServ.Rows(i)("Descrip2")),
                    .Descrip3 = IIf(IsDBNull(dtServ.Rows(i)("Descrip3")), "", dtServ.Rows(i)("Descrip3")),
                    .Clase = IIf(IsDBNull(dtServ.Rows(i)("Clase")), "", dtServ.Rows(i)("Clase")),
                    .Activo = dtServ.Rows(i)("Activo"),
                    .Unidad = IIf(IsDBNull(dtServ.Rows(i)("Unidad")), "", dtServ.Rows(i)("Unidad")),
                    .Precio1 = dtServ.Rows(i)("Precio1"),
                    .Precio2 = dtServ.Rows(i)("Precio2"),
                    .Precio3 = dtServ.Rows(i)("Precio3"),
                    .Costo = dtServ.Rows(i)("Costo"),
                    .EsExento = dtServ.Rows(i)("EsExento"),
                    .UsaServ = dtServ.Rows(i)("UsaServ"),
                    .EsVenta = dtServ.Rows(i)("EsVenta"),
                    .Evento = dtServ.Rows(i)("Evento")
                })
            Next
            Dim json As String = JsonConvert.SerializeObject(list)
            Try
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                ' Endpoint name follows the same varUrl & table & "Ws" pattern as the other
                ' uploads.
                Dim Url As String = varUrl & "SaservWs"
                Dim byteData As Byte() = New UTF8Encoding().GetBytes(json)
                Dim httpRequest As HttpWebRequest
                httpRequest = WebRequest.Create(Url)
                httpRequest.Method = "POST"
                httpRequest.KeepAlive = True
                httpRequest.Timeout = 1000000
                httpRequest.ContentType = "application/json"
                httpRequest.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                httpRequest.ContentLength = byteData.Length
                Dim postreqstream As Stream = httpRequest.GetRequestStream()
                postreqstream.Write(byteData, 0, byteData.Length)
                postreqstream.Close()
                Dim httpResponse As HttpWebResponse = httpRequest.GetResponse()
                Dim objJson As JObject = JObject.Parse((New StreamReader(httpResponse.GetResponseStream)).ReadToEnd)
                httpResponse.Close()
                If CStr(objJson.Item("success")) = "COD_000" Then
                    For i As Integer = 0 To dtServ.Rows.Count - 1
                        ' Rows are removed one DELETE at a time. If one delete fails, the rest are
                        ' skipped and the Catch logs the error, so the remaining rows are sent
                        ' again on the next run.
                        BaseDatos.NonQuery("DELETE DsPedSaServ WHERE Id='" & dtServ.Rows(i)("Id") & "' ", CadenaConex)
                    Next
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SASERV' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(objJson.Item("mensaje").ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If
            Catch ex As Exception
                ' Like the product upload, this Catch only writes to the log table.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
    End Sub 'TABLA SASERV

    ''' <summary>
    ''' Uploads queued seller rows from DsPedSaVend to SavendWs, at most 1000 per call.
    ''' </summary>
    Private Sub Upload_Savend()
        Dim dtVend As New DataTable
        dtVend = BaseDatos.HacerQuery("SELECT TOP 1000 Id,CodVend, Descrip, Activo,Evento FROM DsPedSaVend ", CadenaConex)
        If dtVend.Rows.Count > 0 Then
            Dim list As New List(Of SavendDetails)
            For i As Integer = 0 To dtVend.Rows.Count - 1
                ' Each item is stamped with the licence serial LicSaint. This is the only upload
                ' in this class that sends the serial with every row.
                list.Add(New SavendDetails() With {
                    .Serial = LicSaint,
                    .CodVend = dtVend.Rows(i)("CodVend"),
                    .Descrip = dtVend.Rows(i)("Descrip"),
                    .Activo = dtVend.Rows(i)("Activo"),
                    .Evento = dtVend.Rows(i)("Evento")
                })
            Next
            Dim json As String = JsonConvert.SerializeObject(list)
            Try
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim Url As String = varUrl & "SavendWs"
                Dim byteData As Byte() = New UTF8Encoding().GetBytes(json)
                Dim httpRequest As HttpWebRequest
                httpRequest = WebRequest.Create(Url)
                httpRequest.Method = "POST"
                httpRequest.KeepAlive = True
                httpRequest.Timeout = 1000000
                httpRequest.ContentType = "application/json"
                httpRequest.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                httpRequest.ContentLength = byteData.Length
                Dim postreqstream As Stream = httpRequest.GetRequestStream()
                postreqstream.Write(byteData, 0, byteData.Length)
                postreqstream.Close()
                Dim httpResponse As HttpWebResponse = httpRequest.GetResponse()
                Dim objJson As JObject = JObject.Parse((New StreamReader(httpResponse.GetResponseStream)).ReadToEnd)
                httpResponse.Close()
                ' Same "COD_000" acceptance test as the other uploads; any other value keeps the
                ' batch queued.
                If CStr(objJson.Item("success")) = "COD_000" Then
                    For i As Integer = 0 To dtVend.Rows.Count - 1
                        ' Deletes only the Ids that were just sent.
                        BaseDatos.NonQuery("DELETE DsPedSaVend WHERE Id='" & dtVend.Rows(i)("Id") & "' ", CadenaConex)
                    Next
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAVEND' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(objJson.Item("mensaje").ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If
            Catch ex As Exception
                ' Network, parse or database errors raised after the POST land here, and the
                ' message is logged with its quotes doubled.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
    End Sub 'TABLA SAVEND

End Class
