' Copies five local tables (SAINSTA, SACLIE, SACLIE_10, SAVEND and SATAXPRD) to a web service,
' each as one JSON POST. Each Upload_ method follows the same path: read the whole table, map each
' row to a details object tagged with Evento 'I', serialize the list, post it to varUrl plus an
' endpoint name, read the reply and write a line to IxbeLio_Log. The methods share the form's
' varUrl and CadenaConex and the process-wide ServicePointManager setting, and they do not depend
' on each other's order. Four methods read the reply by property position; Upload_Savend reads it
' by property name. Each method ends with dataRefresh.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmPrincipal
    Inherits Form

    ''' <summary>
    ''' Sends every SAINSTA row to the SainstaWs endpoint and logs the outcome; nothing is sent when
    ''' the table is empty.
    ''' </summary>
    Private Sub Upload_Sainsta()

        ' SELECT * returns every column plus a constant Evento of 'I' on each row, so the mapping
        ' below only works while the named columns still exist in SAINSTA.
        Dim dt As DataTable = BaseDatos.HacerQuery("SELECT *,'I' As Evento from SAINSTA ", CadenaConex)

        ' On an empty table no request is made and nothing is logged, but dataRefresh still runs
        ' at the end.
        If dt.Rows.Count > 0 Then

            Dim data As New List(Of SainstaDetails)

            ' The mapping loop runs outside the Try, so an error while reading a row is not
            ' written to IxbeLio_Log by the Catch below.
            For i As Integer = 0 To dt.Rows.Count - 1
                data.Add(New SainstaDetails With {
                         .CodInst = dt.Rows(i).Item("CodInst"),
                         .Descrip = IIf(IsDBNull(dt.Rows(i).Item("Descrip")), "", dt.Rows(i).Item("Descrip")),
                         .CodAlte = IIf(IsDBNull(dt.Rows(i).Item("CodAlte")), "", dt.Rows(i).Item("CodAlte")),
                         .Nivel = dt.Rows(i).Item("Nivel"),
                         .InsPadre = dt.Rows(i).Item("InsPadre"),
                         .Descto = dt.Rows(i).Item("Descto"),
                         .DEsComp = dt.Rows(i).Item("DEsComp"),
                         .DEsSeri = dt.Rows(i).Item("DEsSeri"),
                         .DEsLote = dt.Rows(i).Item("DEsLote"),
                         .DEsComi = dt.Rows(i).Item("DEsComi"),
                         .TipoIns = dt.Rows(i).Item("TipoIns"),
                         .Evento = dt.Rows(i).Item("Evento")})
            Next

            ' The whole table becomes one JSON array, so one request carries all rows and a large
            ' table means a large body.
            Dim data_json As String = JsonConvert.SerializeObject(data)

            Try

                ' This setting applies to the whole process, not just this request, and it must be
                ' in place before the request is created and the connection opened.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 'SECURITY TLS

                ' The endpoint name is appended directly, so varUrl must already end with whatever
                ' separator the service path needs.
                Dim Url As String = varUrl & "SainstaWs"
                Dim encoding As New UTF8Encoding
                ' The body is sent as UTF-8 bytes; ContentLength below uses the byte count, not
                ' the string length, so a value such as "ñ" counts as 2 bytes.
                Dim byteData As Byte() = encoding.GetBytes(data_json)

                Dim requestWebSainsta As HttpWebRequest = CType(HttpWebRequest.Create(Url), HttpWebRequest)
                requestWebSainsta.Method = "POST"
                requestWebSainsta.KeepAlive = True
                ' Timeout is in milliseconds: 1000000 ms is about 16.7 minutes, applied to both
                ' GetRequestStream and GetResponse.
                requestWebSainsta.Timeout = 1000000
                requestWebSainsta.ContentType = "application/json"
                requestWebSainsta.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"

                requestWebSainsta.ContentLength = byteData.Length
                ' The stream must be closed after writing exactly ContentLength bytes before
                ' GetResponse is called; a different byte count makes the request fail.
                Dim postStream As Stream = requestWebSainsta.GetRequestStream()
                postStream.Write(byteData, 0, byteData.Length)
                postStream.Close()

                Dim Response As HttpWebResponse = CType(requestWebSainsta.GetResponse(), HttpWebResponse)
                ' ReadLine takes only the first line of the body, so the reply's JSON must fit on
                ' one line to parse.
                Dim respuestaTexto = New StreamReader(Response.GetResponseStream()).ReadLine()
                Response.Close()

                ' New Object(110) gives 111 slots (0 to 110); a reply with more than 111
                ' properties overflows the array, and the Catch logs it.
                Dim mensaje() As Object = New Object(110) {}
                Dim children = JObject.Parse(respuestaTexto).Children.ToList
                Dim i As Integer = 0
                For Each x As JProperty In children
                    mensaje(i) = x.Value
                    i = i + 1
                Next

                ' The reply is read by position: mensaje(0) is the value of the first property and
                ' mensaje(1) the second, so the server's property order matters. A first value
                ' other than the two codes logs nothing.
                Select Case CStr(mensaje(0))
                    Case "COD_000"
                        ' The date is written as text: two-digit day, then month, then four-digit
                        ' year, with 24-hour time.
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAINSTA','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Case "CODE_000"
                        ' Doubling each single quote keeps the server message inside the SQL
                        ' string literal; for example, it's becomes it''s.
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SAINSTA - " & Replace(mensaje(1).ToString(), "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Select

            Catch ex As Exception
                ' Network, HTTP and JSON parse errors all end here, and only the exception message
                ' is logged, without the table name.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If

        ' Runs on every path: empty table, success, server error or exception.
        dataRefresh()
    End Sub
    ''' <summary>
    ''' Sends every SACLIE row to SaclieWs, with the same request and reply handling as
    ''' Upload_Sainsta.
    ''' </summary>
    Private Sub Upload_Saclie()

        ' ISNULL turns NULL text columns into '' in SQL, before they reach the DataTable; CodClie,
        ' Descrip and Activo are taken as stored.
        Dim dt As DataTable = BaseDatos.HacerQuery("SELECT CodClie,Descrip,Activo,ISNULL(Direc1,'') As Direc1,ISNULL(Direc2,'') As Direc2,ISNULL(ID3,'') As ID3,ISNULL(Email,'') As Email,ISNULL(Telef,'') As Telef,ISNULL(CodVend,'') As CodVend,ISNULL(CodZona,'') As CodZona,'I' As Evento from SACLIE ", CadenaConex)

        If dt.Rows.Count > 0 Then

            Dim data As New List(Of SaclieDetails)

            ' As in Upload_Sainsta, this loop is outside the Try, so row errors are not logged.
            For i As Integer = 0 To dt.Rows.Count - 1
                data.Add(New SaclieDetails With {
                         .CodClie = dt.Rows(i).Item("CodClie"),
                         .Descrip = dt.Rows(i).Item("Descrip"),
                         .Activo = dt.Rows(i).Item("Activo"),
                         .Direc1 = IIf(IsDBNull(dt.Rows(i).Item("Direc1")), "", dt.Rows(i).Item("Direc1")),
                         .Direc2 = IIf(IsDBNull(dt.Rows(i).Item("Direc2")), "", dt.Rows(i).Item("Direc2")),
                         .Rif = IIf(IsDBNull(dt.Rows(i).Item("ID3")), "", dt.Rows(i).Item("ID3")),
                         .Email = IIf(IsDBNull(dt.Rows(i).Item("Email")), "", dt.Rows(i).Item("Email")),
                         .Telef = IIf(IsDBNull(dt.Rows(i).Item("Telef")), "", dt.Rows(i).Item("Telef")),
                         .CodVend = IIf(IsDBNull(dt.Rows(i).Item("CodVend")), "", dt.Rows(i).Item("CodVend")),
                         .CodZona = IIf(IsDBNull(dt.Rows(i).Item("CodZona")), "", dt.Rows(i).Item("CodZona")),
                         .Evento = dt.Rows(i).Item("Evento")})
            Next

            Dim data_json As String = JsonConvert.SerializeObject(data)

            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 'SECURITY TLS

                Dim Url As String = varUrl & "SaclieWs"
                Dim encoding As New UTF8Encoding
                Dim byteData As Byte() = encoding.GetBytes(data_json)

                Dim requestWebSaclie As HttpWebRequest = CType(HttpWebRequest.Create(Url), HttpWebRequest)
                requestWebSaclie.Method = "POST"
                requestWebSaclie.KeepAlive = True
                requestWebSaclie.Timeout = 1000000
                requestWebSaclie.ContentType = "application/json"
                requestWebSaclie.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"

                requestWebSaclie.ContentLength = byteData.Length
                Dim postStream As Stream = requestWebSaclie.GetRequestStream()
                postStream.Write(byteData, 0, byteData.Length)
                postStream.Close()

                Dim Response As HttpWebResponse = CType(requestWebSaclie.GetResponse(), HttpWebResponse)
                ' Only the first line of the reply is read, as in Upload_Sainsta.
                Dim respuestaTexto = New StreamReader(Response.GetResponseStream()).ReadLine()
                Response.Close()

                ' Same 111-slot positional reading of the reply as in Upload_Sainsta.
                Dim mensaje() As Object = New Object(110) {}
                Dim children = JObject.Parse(respuestaTexto).Children.ToList
                Dim i As Integer = 0
                For Each x As JProperty In children
                    mensaje(i) = x.Value
                    i = i + 1
                Next

                Select Case CStr(mensaje(0))
                    Case "COD_000"
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SACLIE','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Case "CODE_000"
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SACLIE - " & Replace(mensaje(1).ToString(), "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Select

            Catch ex As Exception
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If

        dataRefresh()
    End Sub
    ''' <summary>
    ''' Sends every SACLIE_10 row (CodClie, addPedido, Limite) to Saclie10Ws, with the same request
    ''' and reply handling as Upload_Sainsta.
    ''' </summary>
    Private Sub Upload_Saclie10()

        ' SELECT * plus the constant Evento; only four columns are mapped, so other columns are
        ' read but not sent.
        Dim dt As DataTable = BaseDatos.HacerQuery("SELECT *,'I' As Evento from SACLIE_10 ", CadenaConex)

        If dt.Rows.Count > 0 Then

            Dim data As New List(Of Saclie10Details)

            For i As Integer = 0 To dt.Rows.Count - 1
                ' None of these fields is guarded against DBNull.
                data.Add(New Saclie10Details With {
                         .CodClie = dt.Rows(i).Item("CodClie"),
                         .addPedido = dt.Rows(i).Item("addPedido"),
                         .Limite = dt.Rows(i).Item("Limite"),
                         .Evento = dt.Rows(i).Item("Evento")})
            Next

            Dim data_json As String = JsonConvert.SerializeObject(data)

            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 'SECURITY TLS

                Dim Url As String = varUrl & "Saclie10Ws"
                Dim encoding As New UTF8Encoding
                Dim byteData As Byte() = encoding.GetBytes(data_json)

                Dim requestWebSaclie10 As HttpWebRequest = CType(HttpWebRequest.Create(Url), HttpWebRequest)
                requestWebSaclie10.Method = "POST"
                requestWebSaclie10.KeepAlive = True
                requestWebSaclie10.Timeout = 1000000
                requestWebSaclie10.ContentType = "application/json"
                requestWebSaclie10.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"

                requestWebSaclie10.ContentLength = byteData.Length
                Dim postStream As Stream = requestWebSaclie10.GetRequestStream()
                postStream.Write(byteData, 0, byteData.Length)
                postStream.Close()

                Dim Response As HttpWebResponse = CType(requestWebSaclie10.GetResponse(), HttpWebResponse)
                Dim respuestaTexto = New StreamReader(Response.GetResponseStream()).ReadLine()
                Response.Close()

                Dim mensaje() As Object = New Object(110) {}
                Dim children = JObject.Parse(respuestaTexto).Children.ToList
                Dim i As Integer = 0
                For Each x As JProperty In children
                    mensaje(i) = x.Value
                    i = i + 1
                Next

                Select Case CStr(mensaje(0))
                    Case "COD_000"
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SACLIE_10','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Case "CODE_000"
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SACLIE_10 - " & Replace(mensaje(1).ToString(), "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Select

            Catch ex As Exception
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If

        dataRefresh()
    End Sub
    ''' <summary>
    ''' Sends SAVEND rows to SavendWs. Unlike the other uploads, each row carries the branch licence
    ''' as Serial, and the reply is read by property name.
    ''' </summary>
    Private Sub Upload_Savend()

        Dim dt As New DataTable
        ' Only CodVend, Descrip and Activo are selected, together with the constant Evento.
        dt = BaseDatos.HacerQuery("SELECT CodVend, Descrip, Activo,'I' As Evento FROM SAVEND ", CadenaConex)

        If dt.Rows.Count > 0 Then
            Dim data As New List(Of SavendDetails)

            For i As Integer = 0 To dt.Rows.Count - 1
                ' Every row gets the same Serial value, taken from LicSucursal.
                data.Add(New SavendDetails With {
                         .Serial = LicSucursal,
                         .CodVend = dt.Rows(i).Item("CodVend"),
                         .Descrip = dt.Rows(i).Item("Descrip"),
                         .Activo = dt.Rows(i).Item("Activo"),
                         .Evento = dt.Rows(i).Item("Evento")})
            Next

            Dim data_json As String = JsonConvert.SerializeObject(data)

            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 'SECURITY TLS

                Dim Url As String = varUrl & "SavendWs"
                Dim encoding As New UTF8Encoding
                Dim byteData As Byte() = encoding.GetBytes(data_json)

                Dim requestWebSavend As HttpWebRequest = CType(HttpWebRequest.Create(Url), HttpWebRequest)
                requestWebSavend.Method = "POST"
                requestWebSavend.KeepAlive = True
                requestWebSavend.Timeout = 1000000
                requestWebSavend.ContentType = "application/json"
                requestWebSavend.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"

                requestWebSavend.ContentLength = byteData.Length
                Dim postStream As Stream = requestWebSavend.GetRequestStream()
                postStream.Write(byteData, 0, byteData.Length)
                postStream.Close()

                Dim Response As HttpWebResponse = CType(requestWebSavend.GetResponse(), HttpWebResponse)
                ' ReadToEnd parses the whole body, so unlike the other methods a reply spread over
                ' several lines is accepted.
                Dim respuesta = JObject.Parse(New StreamReader(Response.GetResponseStream()).ReadToEnd)
                Response.Close()

                ' Success is judged by the "success" property alone, so the order of properties in
                ' the reply does not matter here.
                If respuesta("success") = "COD_000" Then
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAVEND' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    ' Every other reply logs the server's "mensaje" text with no table name. If
                    ' that property is missing, the call on it throws and the Catch logs the
                    ' exception instead.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(respuesta("mensaje").ToString(), "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

            Catch ex As Exception
                ' Exceptions are logged the same way as in the other uploads.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If

        ' Runs on every path, including an empty SAVEND table.
        dataRefresh()
    End Sub
    ''' <summary>
    ''' Sends every SATAXPRD row (CodProd, CodTaxs, Monto, EsPorct) to SataxprdWs, with the same
    ''' request and reply handling as Upload_Sainsta.
    ''' </summary>
    Private Sub Upload_Sataxprd()

        ' No trailing space after the table name here, which makes no difference to the query.
        Dim dt As DataTable = BaseDatos.HacerQuery("SELECT *,'I' As Evento from SATAXPRD", CadenaConex)

        If dt.Rows.Count > 0 Then

            Dim data As New List(Of SataxprdDetails)

            For i As Integer = 0 To dt.Rows.Count - 1
                ' No field is guarded against DBNull, and the mapping is outside the Try, so a
                ' failing row ends the method before anything is sent or logged.
                data.Add(New SataxprdDetails With {
                         .CodProd = dt.Rows(i).Item("CodProd"),
                         .CodTaxs = dt.Rows(i).Item("CodTaxs"),
                         .Monto = dt.Rows(i).Item("Monto"),
                         .EsPorct = dt.Rows(i).Item("EsPorct"),
                         .Evento = dt.Rows(i).Item("Evento")})
            Next

            Dim data_json As String = JsonConvert.SerializeObject(data)

            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 'SECURITY TLS

                Dim Url As String = varUrl & "SataxprdWs"
                Dim encoding As New UTF8Encoding
                Dim byteData As Byte() = encoding.GetBytes(data_json)

                Dim requestWebSataxprd As HttpWebRequest = CType(HttpWebRequest.Create(Url), HttpWebRequest)
                requestWebSataxprd.Method = "POST"
                requestWebSataxprd.KeepAlive = True
                requestWebSataxprd.Timeout = 1000000
                requestWebSataxprd.ContentType = "application/json"
                requestWebSataxprd.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"

                requestWebSataxprd.ContentLength = byteData.Length
                Dim postStream As Stream = requestWebSataxprd.GetRequestStream()
                postStream.Write(byteData, 0, byteData.Length)
                postStream.Close()

                Dim Response As HttpWebResponse = CType(requestWebSataxprd.GetResponse(), HttpWebResponse)
                Dim respuestaTexto = New StreamReader(Response.GetResponseStream()).ReadLine()
                Response.Close()

                ' Positional reply reading as in Upload_Sainsta: the first property's value must
                ' be COD_000 or CODE_000 for a log line to be written.
                Dim mensaje() As Object = New Object(110) {}
                Dim children = JObject.Parse(respuestaTexto).Children.ToList
                Dim i As Integer = 0
                For Each x As JProperty In children
                    mensaje(i) = x.Value
                    i = i + 1
                Next

                Select Case CStr(mensaje(0))
                    Case "COD_000"
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SATAXPRD','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Case "CODE_000"
                        ' The server message is quote-doubled and logged together with the table
                        ' name, so failures can be told apart from the bare exception messages
                        ' written by the Catch.
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SATAXPRD - " & Replace(mensaje(1).ToString(), "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Select

            Catch ex As Exception
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If

        ' Runs on every path, as in the other upload methods.
        dataRefresh()
    End Sub

End Class
