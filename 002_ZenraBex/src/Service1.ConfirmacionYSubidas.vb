' Pushes data from the local database to a web service rooted at varUrl and records each outcome
' as a row in IxbeLio_Log through HacerQuery. confirmacion sends one GET that reports an order as
' updated. Upload_Saconf posts the queued DsPedSaConf rows as a JSON array and deletes them once
' the service accepts them. Upload_Safact posts today's SAFACT documents of types A to D and
' leaves them in place. The methods share varUrl, CadenaConex and LicSucursal, and each one sets
' the process-wide TLS protocol list before it opens a connection.
Imports System.ServiceProcess

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Cryptography

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Collections.Generic


Partial Public Class Service1


    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Asks the web service to mark one order as updated and logs the outcome. Any failure,
    ''' including a request or parse error, goes to IxbeLio_Log instead of reaching the caller.
    ''' </summary>
    Private Sub confirmacion(tipofac, numerod)

        Try

        Dim varparametros As String
        ' The two arguments are concatenated into the query string as they are, so tipofac "A" and
        ' numerod "123" give varUrl followed by getUpdatePedido?tipofac=A&numerod=123.
        varparametros = varUrl & "getUpdatePedido?tipofac=" & tipofac & "&numerod=" & numerod

        Dim contenidoweb As String
        ' ServicePointManager is static, so this setting applies to every later request in the
        ' process, not only to this one.
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

        Dim httpRequest As System.Net.WebRequest = System.Net.WebRequest.Create(varparametros)
        httpRequest.Proxy = System.Net.WebRequest.GetSystemWebProxy

        httpRequest.Method = "GET"

        Dim objstream As Stream
        objstream = httpRequest.GetResponse.GetResponseStream()
        Dim objreader As New StreamReader(objstream)
        ' Only the first line of the reply is read, so the JSON object must arrive on a single
        ' line; an object split across lines fails in JObject.Parse and ends in the Catch.
        contenidoweb = objreader.ReadLine()
        objreader.Close()
        ' The array holds indices 0 to 110; a reply with more than 111 top-level properties
        ' overflows it and the exception is logged by the Catch.
        Dim campos(110)

            Dim jsonObj As JObject = Newtonsoft.Json.Linq.JObject.Parse(contenidoweb)
            Dim properties As List(Of JToken) = jsonObj.Children().ToList
            Dim item As JProperty

            Dim cont As Integer = 0

            For Each item In properties
                campos(cont) = item.Value
                cont = cont + 1
            Next

            Dim success As String
            ' The status is taken by position, not by name: for a reply such as
            ' {"success":"COD_000","mensaje":"x"}, campos(0) holds "COD_000".
            success = campos(0)

            If success = "COD_000" Then
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "WEB ACTUALIZADA" & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End If
            ' A first value of "CODE_000" logs the not-updated message; any value other than these
            ' two leaves no log row.
            If success = "CODE_000" Then
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "WEB NO ACTUALIZADA" & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End If

        Catch ex As Exception

            ' Single quotes in the message are doubled so they stay inside the SQL literal; Fecha
            ' is written as dd/MM/yyyy HH:mm:ss text.
            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

        End Try

    End Sub

    ''' <summary>
    ''' Sends the DsPedSaConf queue to the SaconfWs endpoint in one POST and removes the sent rows
    ''' only after the service answers COD_000.
    ''' </summary>
    Private Sub Upload_Saconf()

        Dim dtsaconf As New DataTable
        ' Each call takes at most 1000 rows, and with no ORDER BY the server decides which ones,
        ' so a longer queue drains over several calls.
        dtsaconf = HacerQuery("SELECT TOP 1000 Id,NroSerial,Descrip,Direc1,Direc2,Email,Telef,RIF,Factor,Evento FROM DsPedSaConf ", CadenaConex)

        If dtsaconf.Rows.Count > 0 Then

            Dim myList As New List(Of SaconfDetails)

            For i As Integer = 0 To dtsaconf.Rows.Count - 1
                ' LicSucursal is overwritten on every row, so after the loop it holds the serial
                ' of the last row read.
                LicSucursal = dtsaconf.Rows(i)("NroSerial")

                ' Only the address, email, phone and RIF columns get a null check; the other
                ' columns are copied straight from the row.
                Dim x As New SaconfDetails With {
                    .Serial = dtsaconf.Rows(i)("NroSerial"),
                    .Descrip = dtsaconf.Rows(i)("Descrip"),
                    .Direc1 = IIf(IsDBNull(dtsaconf.Rows(i)("Direc1")), "", dtsaconf.Rows(i)("Direc1")),
                    .Direc2 = IIf(IsDBNull(dtsaconf.Rows(i)("Direc2")), "", dtsaconf.Rows(i)("Direc2")),
                    .Email = IIf(IsDBNull(dtsaconf.Rows(i)("Email")), "", dtsaconf.Rows(i)("Email")),
                    .Telef = IIf(IsDBNull(dtsaconf.Rows(i)("Telef")), "", dtsaconf.Rows(i)("Telef")),
                    .RIF = IIf(IsDBNull(dtsaconf.Rows(i)("RIF")), "", dtsaconf.Rows(i)("RIF")),
                    .Factor = dtsaconf.Rows(i)("Factor"),
                    .Evento = dtsaconf.Rows(i)("Evento")
                }
                myList.Add(x)

            Next

            ' Only the first row's serial decides whether the batch is sent. With a blank serial,
            ' or after a failed POST, the rows stay queued.
            If Not IsNothing(dtsaconf.Rows(0)("NroSerial")) AndAlso Not IsDBNull(dtsaconf.Rows(0)("NroSerial")) AndAlso dtsaconf.Rows(0)("NroSerial") <> "" Then

                ' The whole list becomes one JSON array, and the POST body is that array.
                Dim JSONString = JsonConvert.SerializeObject(myList)

                Try

                    System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

                    Dim urlServicio As String

                    urlServicio = varUrl & "SaconfWs"

                    Dim peticion As HttpWebRequest = CType(WebRequest.Create(urlServicio), HttpWebRequest)
                    'HTTP POST
                    peticion.Method = "POST"
                    peticion.KeepAlive = True
                    ' The timeout is in milliseconds, so 1,000,000 allows about 16.7 minutes for
                    ' the call.
                    peticion.Timeout = 1000000
                    peticion.ContentType = "application/json"
                    'agente de usuario
                    peticion.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"

                    Dim bytes As Byte() = New UTF8Encoding().GetBytes(JSONString)

                    ' ContentLength is the UTF-8 byte count rather than the string length, so
                    ' accented characters are counted correctly.
                    peticion.ContentLength = bytes.Length

                    Dim requestStream As Stream = peticion.GetRequestStream()
                    requestStream.Write(bytes, 0, bytes.Length)
                    ' The body is written and the stream is closed before GetResponse, which is
                    ' the order HttpWebRequest expects for a POST.
                    requestStream.Close()

                    ' A non-success HTTP status throws a WebException here, so the rows stay
                    ' queued and the Catch logs the error.
                    Dim httpResponse As HttpWebResponse = CType(peticion.GetResponse(), HttpWebResponse)
                    Dim lector As New StreamReader(httpResponse.GetResponseStream())
                    Dim myResult As String = lector.ReadToEnd()
                    httpResponse.Close()

                    ' The rows leave the queue once the service answers COD_000; any other code logs
                    ' the service's "mensaje" and keeps them.
                    Dim respuesta As JObject = JObject.Parse(myResult)
                    ' Unlike confirmacion, the status is looked up here by the property name
                    ' "success".
                    If CStr(respuesta("success")) = "COD_000" Then
                        For i As Integer = 0 To dtsaconf.Rows.Count - 1
                            ' Only the Ids read in this call are deleted, so rows queued while the
                            ' POST was in flight stay for the next run.
                            NonQuery("DELETE DsPedSaConf WHERE Id='" & dtsaconf.Rows(i)("Id").ToString().Replace("'", "''") & "' ", CadenaConex)
                        Next
                        HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "UPLOAD TABLA SACONF" & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Else
                        BaseDatos.InsertarLog(CStr(respuesta("mensaje")), CadenaConex)
                    End If

                Catch ex As Exception

                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Uploads today's sales documents of types A to D from SAFACT to the SafactWs endpoint,
    ''' ordered by NroUnico; no rows are removed or flagged afterwards.
    ''' </summary>
    Private Sub Upload_Safact()

        Dim fechad As String
        Dim fechah As String

        ' Both ends of the range are the same day, so the filter covers only today; in yyyy-MM-dd
        ' form the text comparison follows date order.
        fechad = DateTime.Now.ToString("yyyy-MM-dd")
        fechah = DateTime.Now.ToString("yyyy-MM-dd")

        Dim dtsafact As New DataTable
        ' FechaE is formatted in the query, so it leaves the database as yyyy-MM-dd text and
        ' reaches the JSON in that form.
        dtsafact = HacerQuery("SELECT TipoFac,NumeroD,NroUnico,CodEsta,CodUsua,CodVend,NumeroF,Factor,CodClie,Descrip,Monto,MtoTax,Fletes,TGravable,TExento,CostoPrd,CostoSrv,RetenIVA,Format(FechaE,'yyyy-MM-dd') as FechaE,MtoTotal,Contado,Credito,Descto1,Descto2,Signo FROM SAFACT WHERE TipoFac IN ('A','B','C','D') AND Format(FechaE,'yyyy-MM-dd') Between '" & fechad & "' AND '" & fechah & "' order by NroUnico ASC", CadenaConex)

        If dtsafact.Rows.Count > 0 Then
            ' descrip is reassigned on every row, so no name carries over from one document to the
            ' next.
            Dim descrip As String = ""
            Dim myList As New List(Of SafactDetails)

            For i As Integer = 0 To dtsafact.Rows.Count - 1

                ' A blank or null customer name is sent as CONSUMIDOR FINAL.
                If IsDBNull(dtsafact.Rows(i)("Descrip")) OrElse String.IsNullOrEmpty(dtsafact.Rows(i)("Descrip")) Then
                    descrip = "CONSUMIDOR FINAL"
                Else
                    descrip = dtsafact.Rows(i)("Descrip")
                End If

                ' A null Factor and a null or "0" CodClie are all sent as "0000"; a null NumeroF as "".
                Dim x As New SafactDetails With {
                    .Tipofac = dtsafact.Rows(i)("TipoFac"),
                    .Numerod = dtsafact.Rows(i)("NumeroD"),
                    .Nrounico = dtsafact.Rows(i)("NroUnico"),
                    .Numerof = IIf(IsDBNull(dtsafact.Rows(i)("NumeroF")), "", dtsafact.Rows(i)("NumeroF")),
                    .Factor = IIf(IsDBNull(dtsafact.Rows(i)("Factor")), "0000", dtsafact.Rows(i)("Factor")),
                    .Codclie = IIf(IsDBNull(dtsafact.Rows(i)("CodClie")) OrElse dtsafact.Rows(i)("CodClie") = "0", "0000", dtsafact.Rows(i)("CodClie")),
                    .Descrip = descrip,
                    .Monto = dtsafact.Rows(i)("Monto"),
                    .Mtotax = dtsafact.Rows(i)("MtoTax"),
                    .Fletes = dtsafact.Rows(i)("Fletes"),
                    .Tgravable = dtsafact.Rows(i)("TGravable"),
                    .Texento = dtsafact.Rows(i)("TExento"),
                    .Costoprd = dtsafact.Rows(i)("CostoPrd"),
                    .Costosrv = dtsafact.Rows(i)("CostoSrv"),
                    .Reteniva = dtsafact.Rows(i)("RetenIVA"),
                    .Fechae = dtsafact.Rows(i)("FechaE"),
                    .Mtototal = dtsafact.Rows(i)("MtoTotal"),
                    .Contado = dtsafact.Rows(i)("Contado"),
                    .Credito = dtsafact.Rows(i)("Credito"),
                    .Descto1 = dtsafact.Rows(i)("Descto1"),
                    .Descto2 = dtsafact.Rows(i)("Descto2"),
                    .CodEsta = dtsafact.Rows(i)("CodEsta"),
                    .CodUsua = dtsafact.Rows(i)("CodUsua"),
                    .CodVend = dtsafact.Rows(i)("CodVend"),
                    .Signo = dtsafact.Rows(i)("Signo")
                }
                myList.Add(x)

            Next

            ' Because nothing is marked as sent, each call posts every document of the day again,
            ' including those accepted earlier.
            Dim JSONString = JsonConvert.SerializeObject(myList)

            Try

                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

                Dim urlServicio As String

                urlServicio = varUrl & "SafactWs"

                Dim peticion As HttpWebRequest = CType(WebRequest.Create(urlServicio), HttpWebRequest)
                'HTTP POST
                peticion.Method = "POST"
                peticion.KeepAlive = True
                ' No Timeout is set here, so the HttpWebRequest default of 100 seconds applies,
                ' unlike the longer timeout in Upload_Saconf.
                peticion.ContentType = "application/json"
                'agente de usuario
                peticion.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"

                Dim bytes As Byte() = New UTF8Encoding().GetBytes(JSONString)

                peticion.ContentLength = bytes.Length

                Dim requestStream As Stream = peticion.GetRequestStream()
                requestStream.Write(bytes, 0, bytes.Length)
                requestStream.Close()

                Dim httpResponse As HttpWebResponse = CType(peticion.GetResponse(), HttpWebResponse)
                Dim lector As New StreamReader(httpResponse.GetResponseStream())
                Dim myResult As String = lector.ReadToEnd()
                httpResponse.Close()

                Dim respuesta = JObject.Parse(myResult)

                If CStr(respuesta("success")) = "COD_000" Then
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "UPLOAD TABLA SAFACT" & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    ' If the reply has no "mensaje" property, ToString on Nothing throws and the
                    ' Catch logs that exception instead.
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & respuesta("mensaje").ToString.Replace("'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

            Catch ex As Exception

                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

            End Try

        Else
            ' When no documents match, a row is still written to the log, so every call leaves at
            ' least one log entry.
            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "SIN FACTURAS POR ACTUALIZAR" & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
        End If

    End Sub

End Class
