' Pushes locally queued rows from four tables to a web service in batches of at most 1000. Each
' method handles one table and posts to its own endpoint name appended to varUrl. Every method
' selects a batch through BaseDatos.HacerQuery on CadenaConex, copies the columns into a list of
' detail objects, serializes that list as one JSON array, sends it as a UTF-8 POST and reads a
' status from the reply. Only the status COD_000 deletes the sent rows by Id and writes a success
' row to IxbeLio_Log. Exceptions raised from the request onward are caught and their message is
' written to the same log.
Imports System.Net
Imports System.IO
Imports System.Web
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.ServiceProcess
Imports System.IO.Stream
Imports System.Text
Imports System.Data.SqlClient

Partial Public Class Service1
    Inherits ServiceBase

    ''' <summary>
    ''' Sends up to 1000 rows of DsPedSaTaxPrd to the SataxprdWs endpoint as one JSON array. The
    ''' rows are deleted locally once the service answers COD_000, and the outcome is written to
    ''' IxbeLio_Log. If the table is empty, nothing is sent or logged.
    ''' </summary>
    Private Sub Upload_Sataxprd()

        Dim dt As DataTable
        Dim strjson As String
        Dim i As Integer
        Dim byteArray As Byte()
        Dim response As HttpWebResponse

        ' There is no ORDER BY, so the server chooses which 1000 rows come back. Only the Ids read
        ' into dt are deleted later, so rows added while the upload runs stay queued for the next
        ' call.
        dt = BaseDatos.HacerQuery("SELECT TOP 1000 * FROM " & "DsPedSaTaxPrd ", CadenaConex)

        If dt.Rows.Count > 0 Then

            Dim details As New List(Of SataxprdDetails)

            ' This mapping runs before the Try. A missing column makes Item throw here, and that
            ' exception goes to the caller without a log row.
            For i = 0 To dt.Rows.Count - 1
                details.Add(New SataxprdDetails With {.CodProd = dt.Rows(i).Item("CodProd"),
                                                  .CodTaxs = dt.Rows(i).Item("CodTaxs"),
                                                  .Monto = dt.Rows(i).Item("Monto"),
                                                  .EsPorct = dt.Rows(i).Item("EsPorct"),
                                                  .Evento = dt.Rows(i).Item("Evento")})
            Next

            ' Gives a JSON array with one object per row, named after the detail class's
            ' properties. Id is not sent; it is kept in dt only for the delete step.
            strjson = JsonConvert.SerializeObject(details)
            Try
                ' SecurityProtocol is a static, process-wide setting, so this also affects every
                ' later request the service makes. The Or combination lets the connection
                ' negotiate any of the three TLS versions.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim url As String = varUrl & "SataxprdWs"

                ' ContentLength must be the byte count, not the character count. For example, "ñ"
                ' is one character but two UTF-8 bytes, so strjson.Length would undercount the
                ' body.
                byteArray = New Text.UTF8Encoding().GetBytes(strjson)

                Dim myRequest As HttpWebRequest = WebRequest.Create(url)
                myRequest.Method = "POST"
                myRequest.KeepAlive = True
                ' The timeout is in milliseconds, so 1000000 gives 1000 seconds, about 16 minutes
                ' 40 seconds, for GetRequestStream and GetResponse. When it expires, a
                ' WebException goes to the catch, and the rows stay queued.
                myRequest.Timeout = 1000000
                myRequest.ContentType = "application/json"
                myRequest.UserAgent =
         "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                myRequest.ContentLength = byteArray.Length

                ' Closing the stream completes the body before GetResponse is called.
                Dim dataStream As Stream = myRequest.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
                dataStream.Close()

                ' A 4xx or 5xx HTTP status makes GetResponse throw a WebException. The catch then
                ' logs its message and no rows are deleted.
                response = myRequest.GetResponse

                ' Only the first line of the reply is read. A reply that spreads its JSON over
                ' several lines fails to parse, and the exception is logged.
                Dim result = New StreamReader(response.GetResponseStream()).ReadLine
                response.Close()

                Dim item As String
                ' The array holds 111 values, indexes 0 to 110. A reply with more properties
                ' throws IndexOutOfRangeException, which the catch logs.
                Dim campos(110) As Object


                ' Property values are taken by position, not by name. For
                ' {"a":"COD_000","b":"text"}, campos(0) is COD_000 and campos(1) is text, whatever
                ' the keys are called.
                Dim itemList = JObject.Parse(result).Children.ToList()
                Dim index As Integer = 0
                For Each Child As JProperty In itemList
                    campos(index) = Child.Value
                    index = index + 1
                Next


                ' CStr turns the JValue into its text. For an empty reply object, campos(0) stays
                ' Nothing, neither status test matches, and nothing is logged.
                item = CStr(campos(0))

                ' "COD_000" deletes the sent rows and logs a success row, and "CODE_000" logs the
                ' service's error text. Any other status writes no log row at all, and the rows
                ' stay queued.
                If item = "COD_000" Then
                    For i = 0 To dt.Rows.Count - 1
                        ' Sends one DELETE per row, so a full batch costs 1000 statements. If one
                        ' of them throws, the catch logs the error. Rows deleted before it stay
                        ' deleted, and the rest are sent again on the next call.
                        BaseDatos.NonQuery("DELETE " & "DsPedSaTaxPrd WHERE Id='" & Replace(dt.Rows(i).Item("Id").ToString(), "'", "''") & "' ", CadenaConex)
                    Next
                    ' The timestamp is written as text with the day first and a 24-hour clock, in
                    ' the form dd/MM/yyyy HH:mm:ss.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "UPLOAD TABLA SATAXPRD" & "','" &
                                     Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                End If

                If item = "CODE_000" Then
                    ' If the reply has only one property, campos(1) is Nothing. ToString then
                    ' throws, and the catch logs that exception message instead.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "TRY CATCH TABLA SATAXPRD" & " - " & Replace(campos(1).ToString(), "'", "''") & "' ," & "'" &
                                     Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                End If

            Catch ex As Exception
                ' Single quotes in the message are doubled so the text stays inside the SQL
                ' literal. For example, "it's" is stored as "it''s".
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" &
                                         Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Follows the same steps and status handling as Upload_Sataxprd, but for DsPedSaTaxSrv, with
    ''' CodServ sent instead of CodProd, posted to the SataxsrvWs endpoint.
    ''' </summary>
    Private Sub Upload_Sataxsrv()

        Dim dt As DataTable
        Dim strjson As String
        Dim i As Integer
        Dim byteArray As Byte()
        Dim response As HttpWebResponse

        dt = BaseDatos.HacerQuery("SELECT TOP 1000 * FROM " & "DsPedSaTaxSrv ", CadenaConex)

        If dt.Rows.Count > 0 Then
            Dim details As New List(Of SataxsrvDetails)

            ' As in the other methods, a missing column throws before the Try is entered, so no
            ' log row is written.
            For i = 0 To dt.Rows.Count - 1
                details.Add(New SataxsrvDetails With {.CodServ = dt.Rows(i).Item("CodServ"),
                                                  .CodTaxs = dt.Rows(i).Item("CodTaxs"),
                                                  .Monto = dt.Rows(i).Item("Monto"),
                                                  .EsPorct = dt.Rows(i).Item("EsPorct"),
                                                  .Evento = dt.Rows(i).Item("Evento")})
            Next
            strjson = JsonConvert.SerializeObject(details)


            Try
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim url As String = varUrl & "SataxsrvWs"

                byteArray = New Text.UTF8Encoding().GetBytes(strjson)

                Dim myRequest As HttpWebRequest = WebRequest.Create(url)
                myRequest.Method = "POST"
                myRequest.KeepAlive = True
                myRequest.Timeout = 1000000
                myRequest.ContentType = "application/json"

                myRequest.UserAgent =
                  "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"

                myRequest.ContentLength = byteArray.Length

                Dim dataStream As Stream = myRequest.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
                dataStream.Close()

                response = myRequest.GetResponse

                Dim result = New StreamReader(response.GetResponseStream()).ReadLine
                response.Close()

                Dim item As String
                Dim campos(110) As Object


                ' The status is read by position, so the service must put it as the first property
                ' of a single-line reply object.
                Dim itemList = JObject.Parse(result).Children.ToList()
                Dim index As Integer = 0
                For Each Child As JProperty In itemList
                    campos(index) = Child.Value
                    index = index + 1
                Next

                item = CStr(campos(0))

                If item = "COD_000" Then
                    For i = 0 To dt.Rows.Count - 1
                        ' Each Id is quoted and its single quotes are doubled before it goes into
                        ' the DELETE text.
                        BaseDatos.NonQuery("DELETE " & "DsPedSaTaxSrv WHERE Id='" & Replace(dt.Rows(i).Item("Id").ToString(), "'", "''") & "' ", CadenaConex)
                    Next
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "UPLOAD TABLA SATAXSRV" & "','" &
                                         Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                End If

                If item = "CODE_000" Then
                    ' A reply with only one property leaves campos(1) as Nothing. ToString then
                    ' throws, and the catch logs that exception's message instead.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "TRY CATCH TABLA SATAXSRV" & " - " & Replace(campos(1).ToString(), "'", "''") & "' ," & "'" &
                                         Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                End If

            Catch ex As Exception
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" &
                                         Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Uploads DsPedSaInsta to SainstaWs using the same request and reply handling as
    ''' Upload_Sataxprd. It differs in the mapping, which tolerates null text fields and missing
    ''' optional columns.
    ''' </summary>
    Private Sub Upload_Sainsta()

        Dim dt As DataTable
        Dim strjson As String
        Dim i As Integer
        Dim byteArray As Byte()
        Dim response As HttpWebResponse

        dt = BaseDatos.HacerQuery("SELECT TOP 1000 * FROM " & "DsPedSaInsta ", CadenaConex)

        If dt.Rows.Count > 0 Then
            Dim details As New List(Of SainstaDetails)
            For i = 0 To dt.Rows.Count - 1
                ' IsDBNull turns a null Descrip or CodAlte into an empty string. The If(...)
                ' checks on dt.Columns let a table without Descto or the DEs* columns still
                ' upload, with 0 or False as the value. Calling Item on a missing column would
                ' throw.
                details.Add(New SainstaDetails With {.CodInst = dt.Rows(i).Item("CodInst"),
                                                     .Descrip = IIf(IsDBNull(dt.Rows(i).Item("Descrip")), "", dt.Rows(i).Item("Descrip")),
                                                     .CodAlte = IIf(IsDBNull(dt.Rows(i).Item("CodAlte")), "", dt.Rows(i).Item("CodAlte")),
                                                     .Nivel = dt.Rows(i).Item("Nivel"),
                                                     .InsPadre = dt.Rows(i).Item("InsPadre"),
                                                     .Descto = If(dt.Columns.Contains("Descto"), dt.Rows(i).Item("Descto"), 0),
                                                     .DEsComp = If(dt.Columns.Contains("DEsComp"), dt.Rows(i).Item("DEsComp"), False),
                                                     .DEsSeri = If(dt.Columns.Contains("DEsSeri"), dt.Rows(i).Item("DEsSeri"), False),
                                                     .DEsLote = If(dt.Columns.Contains("DEsLote"), dt.Rows(i).Item("DEsLote"), False),
                                                     .DEsComi = If(dt.Columns.Contains("DEsComi"), dt.Rows(i).Item("DEsComi"), False),
                                                     .TipoIns = dt.Rows(i).Item("TipoIns"),
                                                     .Evento = dt.Rows(i).Item("Evento")})
            Next
            strjson = JsonConvert.SerializeObject(details)

            Try
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim url As String = varUrl & "SainstaWs"

                byteArray = New Text.UTF8Encoding().GetBytes(strjson)

                Dim myRequest As HttpWebRequest = WebRequest.Create(url)
                myRequest.Method = "POST"
                myRequest.KeepAlive = True
                myRequest.Timeout = 1000000
                myRequest.ContentType = "application/json"
                myRequest.UserAgent =
              "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                myRequest.ContentLength = byteArray.Length

                Dim dataStream As Stream = myRequest.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
                dataStream.Close()

                response = myRequest.GetResponse

                ' As in the other methods, only the first line of the reply is parsed.
                Dim result = New StreamReader(response.GetResponseStream()).ReadLine()
                response.Close()

                Dim item As String
                Dim campos(110) As Object


                Dim itemList = JObject.Parse(result).Children.ToList()
                Dim index As Integer = 0
                For Each Child As JProperty In itemList
                    campos(index) = Child.Value
                    index = index + 1
                Next

                item = CStr(campos(0))

                If item = "COD_000" Then
                    ' The rows leave the queue only once the service has taken them, as in the
                    ' other tables.
                    For i = 0 To dt.Rows.Count - 1
                        BaseDatos.NonQuery("DELETE " & "DsPedSaInsta WHERE Id='" & Replace(dt.Rows(i).Item("Id").ToString(), "'", "''") & "' ", CadenaConex)
                    Next
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "UPLOAD TABLA SAINSTA" & "','" &
                                         Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                End If

                If item = "CODE_000" Then
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "TRY CATCH TABLA SAINSTA" & " - " & Replace(campos(1).ToString(), "'", "''") & "' ," & "'" &
                                         Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                End If
            Catch ex As Exception
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" &
                                         Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Uploads DsPedSaaCxC to SaacxcWs. Unlike the other three methods, it reads the reply's status
    ''' and message by property name, not by position.
    ''' </summary>
    Private Sub Upload_Saacxc()

        Dim dt As New DataTable
        Dim strjson As String

        ' The explicit column list controls how values are sent. CONVERT style 20 sends FechaE as
        ' text in the form yyyy-mm-dd hh:mi:ss, not as a serialized DateTime. IsNull makes a null
        ' SaldoMEx arrive as 0. Id is selected only for the delete step.
        dt = BaseDatos.HacerQuery("SELECT TOP 1000 Id,CodClie,NroUnico,CONVERT(varchar,FechaE,20) as FechaE,NumeroD,TipoCxc,Factor,MontoMEx,IsNull(SaldoMEx,0) As SaldoMEx,Document,Monto,MontoNeto,MtoTax,RetenIva,OrgTax,Saldo,SaldoOrg,SaldoAct,Evento FROM " & "DsPedSaaCxC ", CadenaConex)

        If dt.Rows.Count > 0 Then

            Dim details As New List(Of SaacxcDetails)
            For i = 0 To dt.Rows.Count - 1
                details.Add(New SaacxcDetails With {.CodClie = dt.Rows(i).Item("CodClie"),
                                                    .NroUnico = dt.Rows(i).Item("NroUnico"),
                                                    .FechaE = dt.Rows(i).Item("FechaE"),
                                                    .NumeroD = dt.Rows(i).Item("NumeroD"),
                                                    .TipoCxc = dt.Rows(i).Item("TipoCxc"),
                                                    .Factor = dt.Rows(i).Item("Factor"),
                                                    .MontoMEx = dt.Rows(i).Item("MontoMEx"),
                                                    .SaldoMEx = dt.Rows(i).Item("SaldoMEx"),
                                                    .Document = dt.Rows(i).Item("Document"),
                                                    .Monto = dt.Rows(i).Item("Monto"),
                                                    .MontoNeto = dt.Rows(i).Item("MontoNeto"),
                                                    .MtoTax = dt.Rows(i).Item("MtoTax"),
                                                    .RetenIva = dt.Rows(i).Item("RetenIva"),
                                                    .OrgTax = dt.Rows(i).Item("OrgTax"),
                                                    .Saldo = dt.Rows(i).Item("Saldo"),
                                                    .SaldoOrg = dt.Rows(i).Item("SaldoOrg"),
                                                    .SaldoAct = dt.Rows(i).Item("SaldoAct"),
                                                    .Evento = dt.Rows(i).Item("Evento")})
            Next

            ' The list is serialized outside the Try, so a serialization error reaches the caller
            ' unlogged.
            strjson = JsonConvert.SerializeObject(details)


            Try
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim url As String = varUrl & "SaacxcWs"

                Dim byteArray = New Text.UTF8Encoding().GetBytes(strjson)

                Dim myRequest As HttpWebRequest = WebRequest.Create(url)
                myRequest.Method = "POST"
                myRequest.KeepAlive = True
                myRequest.Timeout = 1000000
                myRequest.ContentType = "application/json"
                myRequest.UserAgent =
                    "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                myRequest.ContentLength = byteArray.Length

                Dim dataStream As Stream = myRequest.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
                dataStream.Close()

                Dim response As HttpWebResponse = myRequest.GetResponse

                ' ReadToEnd takes the whole body, so a reply whose JSON spreads over several lines
                ' still parses here.
                Dim result As JObject = JObject.Parse(New StreamReader(response.GetResponseStream()).ReadToEnd())
                response.Close()
                ' If the reply has no "success" property, result("success") is Nothing. CStr then
                ' yields Nothing, which fails the COD_000 test and leads to the Else branch.
                Dim item As String = CStr(result("success"))
                If item = "COD_000" Then
                    ' The delete happens once the POST is accepted, as in the other tables.
                    For i = 0 To dt.Rows.Count - 1
                        BaseDatos.NonQuery("DELETE " & "DsPedSaaCxC WHERE Id='" & Replace(dt.Rows(i).Item("Id").ToString(), "'", "''") & "' ", CadenaConex)
                    Next
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & "UPLOAD TABLA SAACXC" & "' ,'" &
                                             Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                Else
                    ' Any status other than COD_000 logs the service's "mensaje" text and keeps
                    ' the rows queued. If "mensaje" is absent, ToString on Nothing throws, and the
                    ' catch logs that exception instead.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(result("mensaje").ToString(), "'", "''") & "' ," & "'" &
                                             Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                End If

            Catch ex As Exception
                ' Quotes in the exception message are doubled, as in the other catches, so the
                ' INSERT text stays valid.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" &
                                         Format(Date.Now(), "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

            End Try
        End If

    End Sub

End Class
