' Three routines drain local queue tables (DsPedSaPart, DsPedSaClie, DsPedSaClie10) in batches of
' up to 1000 rows, serialize each batch to JSON with Newtonsoft and POST it to an endpoint built
' from varUrl plus a table-specific suffix. When the reply carries COD_000, each sent row is
' deleted by Id and a summary row goes to IxbeLio_Log; otherwise the reply message or the
' exception text is logged and the rows stay queued for a later call. All three share CadenaConex,
' varUrl and the BaseDatos helpers, and each sets the process-wide
' ServicePointManager.SecurityProtocol before its request. Only Upload_Sapart guards its query and
' row mapping; in the other two, failures there propagate to the caller.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.ServiceProcess
Imports System.Text
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb

Partial Public Class Service1
    Inherits System.ServiceProcess.ServiceBase


    ''' <summary>
    ''' Sends queued part rows to the SapartWs endpoint, stamping every item with the same LicSaint
    ''' serial.
    ''' </summary>
    Private Sub Upload_Sapart()

        ' Exceptions outside the inner Try, such as a failing query, are logged by the outer Catch.
        Try

        Dim vTabla As New DataTable
        ' TOP 1000 caps a batch, and rows beyond it wait for later calls; with no ORDER BY, the
        ' server chooses which rows come first. Only CodAlte has nulls turned into empty strings,
        ' and the other columns are assigned as returned.
        vTabla = BaseDatos.HacerQuery("SELECT TOP 1000 Id,CodProd,NroUnico,IsNull(CodAlte,'') As CodAlte,Cantidad,EsUnid,EsServ,EsFijo,Evento FROM DsPedSaPart ", CadenaConex)
        If vTabla.Rows.Count > 0 Then
            Dim listaSapart As New List(Of SapartDetails)

            For i As Integer = 0 To vTabla.Rows.Count - 1

                ' Id is not sent; it is kept in vTabla only to delete the right rows after a
                ' successful reply.
                listaSapart.Add(New SapartDetails With {.Serial = LicSaint, .CodProd = vTabla.Rows(i).Item("CodProd"), .NroUnico = vTabla.Rows(i).Item("NroUnico"), .CodAlte = vTabla.Rows(i).Item("CodAlte"),
                     .Cantidad = vTabla.Rows(i).Item("Cantidad"), .EsUnid = vTabla.Rows(i).Item("EsUnid"), .EsServ = vTabla.Rows(i).Item("EsServ"),
                .EsFijo = vTabla.Rows(i).Item("EsFijo"), .Evento = vTabla.Rows(i).Item("Evento")})
            Next

            Dim myJson As String = (Newtonsoft.Json.JsonConvert.SerializeObject(listaSapart))


            Try
                ' The flags are static, so they apply to every request the process makes
                ' afterwards, not just this one.
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12 Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls
                Dim url As String
                url = varUrl & "SapartWs"
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(myJson)
                Dim request As Net.HttpWebRequest = Net.WebRequest.Create(url)
                request.Method = "POST"
                request.KeepAlive = True
                ' The value is in milliseconds: 1,000,000 ms is about 16.7 minutes for both
                ' obtaining the request stream and waiting for the response.
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                ' ContentLength must be the UTF-8 byte count, not the character count; "ñ" is one
                ' character but two bytes.
                request.ContentLength = byteData.Length
                Dim postreqstream As IO.Stream = request.GetRequestStream()
                postreqstream.Write(byteData, 0, byteData.Length)
                postreqstream.Close()
                ' A non-success HTTP status makes GetResponse throw a WebException, which lands in
                ' the inner Catch and leaves the queue untouched.
                Dim response As Net.HttpWebResponse = request.GetResponse()
                Dim responseStream = response.GetResponseStream()
                Dim srResponse As New StreamReader(responseStream)
                ' The whole body is read here, whereas the two client routines read only its first
                ' line.
                Dim NuevoResultado = srResponse.ReadToEnd
                response.Close()
                Dim nresult As New JObject
                nresult = JObject.Parse(NuevoResultado)
                ' Only an exact COD_000 in the "success" property counts as accepted; any other
                ' value goes to the message-logging branch.
                If nresult.Item("success") = "COD_000" Then
                    ' Each queue row leaves DsPedSaPart only once the web service has taken the batch;
                    ' after an error reply or a failed request the rows stay for the next run.
                    ' Single quotes in Id are doubled so the literal stays closed.
                    For i As Integer = 0 To vTabla.Rows.Count - 1
                        ' Each delete is its own statement, so a failure partway leaves earlier
                        ' rows removed, and the remaining ones are sent again on the next run.
                        BaseDatos.NonQuery("DELETE DsPedSaPart WHERE Id='" & vTabla.Rows(i).Item("Id").ToString.Replace("'", "''") & "' ", CadenaConex)
                    Next
                    ' Fecha is written as a dd/MM/yyyy HH:mm:ss text literal rather than as a
                    ' typed parameter.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAPART' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    ' A reply without "mensaje" yields Nothing here, and ToString then throws, so
                    ' the inner Catch logs that exception instead.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & nresult.Item("mensaje").ToString.Replace("'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

            Catch ex As Exception
                ' This handler covers network errors, malformed JSON and failures in the deletes
                ' or log inserts above.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

            End Try

        End If

        Catch ex As Exception
            BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
        End Try

    End Sub

    ''' <summary>
    ''' Sends queued client rows to SaclieWs; without an outer Try, a failing query or mapping error
    ''' reaches the caller.
    ''' </summary>
    Private Sub Upload_Saclie()

        Dim vTabla As DataTable
        ' SELECT * must return every column read below; the ID3 column is sent as Rif.
        vTabla = BaseDatos.HacerQuery("SELECT TOP 1000  * FROM DsPedSaClie ", CadenaConex)
        If vTabla.Rows.Count > 0 Then
            Dim listaClientes As New List(Of SaclieDetails)

            For i As Integer = 0 To vTabla.Rows.Count - 1

                ' Optional text columns turn DBNull into empty strings through IIf, while CodClie,
                ' Descrip, Activo and Evento are assigned as read.
                listaClientes.Add(New SaclieDetails With {.CodClie = vTabla.Rows(i).Item("CodClie"), .Descrip = vTabla.Rows(i).Item("Descrip"),
                        .Activo = vTabla.Rows(i).Item("Activo"), .Direc1 = IIf(IsDBNull(vTabla.Rows(i).Item("Direc1")) = True, "", vTabla.Rows(i).Item("Direc1")),
                        .Direc2 = IIf(IsDBNull(vTabla.Rows(i).Item("Direc2")) = True, "", vTabla.Rows(i).Item("Direc2")), .Rif = IIf(IsDBNull(vTabla.Rows(i).Item("ID3")) = True, "", vTabla.Rows(i).Item("ID3")), .Email = IIf(IsDBNull(vTabla.Rows(i).Item("Email")) = True, "", vTabla.Rows(i).Item("Email")),
                        .Telef = IIf(IsDBNull(vTabla.Rows(i).Item("Telef")) = True, "", vTabla.Rows(i).Item("Telef")), .CodZona = IIf(IsDBNull(vTabla.Rows(i).Item("CodZona")) = True, "", vTabla.Rows(i).Item("CodZona")),
                    .CodVend = IIf(IsDBNull(vTabla.Rows(i).Item("CodVend")) = True, "", vTabla.Rows(i).Item("CodVend")),
                        .Evento = vTabla.Rows(i).Item("Evento")})
            Next

            Dim myJson As String = (Newtonsoft.Json.JsonConvert.SerializeObject(listaClientes))


            Try
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12 Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls
                Dim url As String
                url = varUrl & "SaclieWs"
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(myJson)
                Dim request As Net.HttpWebRequest = Net.WebRequest.Create(url)
                request.Method = "POST"
                request.KeepAlive = True
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = byteData.Length
                Dim postreqstream As IO.Stream = request.GetRequestStream()
                postreqstream.Write(byteData, 0, byteData.Length)
                postreqstream.Close()
                Dim response As Net.HttpWebResponse = request.GetResponse()
                Dim responseStream = response.GetResponseStream()
                Dim srResponse As New StreamReader(responseStream)
                Dim result As String
                ' ReadLine takes only the first line of the body, so a reply split across lines
                ' reaches JObject.Parse incomplete and fails into the Catch.
                result = srResponse.ReadLine
                response.Close()
                ' r stores property values by position in 111 slots (0 to 110); a reply with more
                ' properties overflows the array and is caught below.
                Dim r(110) As Object, nlist As List(Of JToken)
                nlist = New List(Of JToken)(JObject.Parse(result).Children)
                Dim puntero As Integer = 0
                ' Meaning comes from order, not key names: {"success":"COD_000","mensaje":"x"}
                ' gives r(0)="COD_000" and r(1)="x".
                For Each item As JProperty In nlist

                    r(puntero) = item.Value
                    puntero = puntero + 1
                Next
                ' Any status other than COD_000 or CODE_000 matches no case, so nothing is logged
                ' and the rows remain queued.
                Select Case CStr(r(0))
                    Case "COD_000"

                        'Actualizacion exitosa
                        ' Same rule as in Upload_Sapart: the rows leave DsPedSaClie only now.
                        For i As Integer = 0 To vTabla.Rows.Count - 1
                            BaseDatos.NonQuery("DELETE DsPedSaClie WHERE Id='" & vTabla.Rows(i).Item("Id").ToString.Replace("'", "''") & "' ", CadenaConex)
                        Next
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SACLIE','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                    Case "CODE_000"
                        ' A reply with only one property leaves r(1) as Nothing, so ToString
                        ' throws and the Catch logs that exception instead.
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SACLIE - " & r(1).ToString.Replace("'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Select

            Catch ex As Exception
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                ' Of the three routines, only this one also writes the exception to the
                ' module-level log.
                ModulePrincipal.RegistrarLog(ex.Message)


            End Try

        End If

    End Sub

    ''' <summary>
    ''' Sends queued credit rows (addPedido, Limite) to Saclie10Ws through the same positional reply
    ''' parsing as Upload_Saclie; none of its columns has a DBNull guard.
    ''' </summary>
    Private Sub Upload_Saclie10()

        Dim vTabla As DataTable
        ' As with the other queues, the batch is capped at 1000 rows with no ordering.
        vTabla = BaseDatos.HacerQuery("SELECT TOP 1000 * FROM DsPedSaClie10 ", CadenaConex)
        If vTabla.Rows.Count > 0 Then
            Dim listaClientes As New List(Of Saclie10Details)

            For i As Integer = 0 To vTabla.Rows.Count - 1

                listaClientes.Add(New Saclie10Details With {.CodClie = vTabla.Rows(i).Item("CodClie"), .addPedido = vTabla.Rows(i).Item("addPedido"),
                        .Limite = vTabla.Rows(i).Item("Limite"),
                        .Evento = vTabla.Rows(i).Item("Evento")})
            Next

            Dim myJson As String = (Newtonsoft.Json.JsonConvert.SerializeObject(listaClientes))


            Try
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12 Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls
                Dim url As String
                url = varUrl & "Saclie10Ws"
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(myJson)
                Dim request As Net.HttpWebRequest = Net.WebRequest.Create(url)
                request.Method = "POST"
                request.KeepAlive = True
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = byteData.Length
                Dim postreqstream As IO.Stream = request.GetRequestStream()
                postreqstream.Write(byteData, 0, byteData.Length)
                postreqstream.Close()
                Dim response As Net.HttpWebResponse = request.GetResponse()
                Dim responseStream = response.GetResponseStream()
                Dim srResponse As New StreamReader(responseStream)
                Dim result As String
                ' As in Upload_Saclie, only the first line of the reply is parsed.
                result = srResponse.ReadLine
                response.Close()
                Dim r(110) As Object, nlist As List(Of JToken)
                nlist = New List(Of JToken)(JObject.Parse(result).Children)
                Dim puntero As Integer = 0
                For Each item As JProperty In nlist

                    r(puntero) = item.Value
                    puntero = puntero + 1
                Next
                ' Status is taken from the reply's first property, whatever its key.
                Select Case CStr(r(0))
                    Case "COD_000"

                        'Actualizacion exitosa
                        For i As Integer = 0 To vTabla.Rows.Count - 1
                            ' Rows leave DsPedSaClie10 only on COD_000; a failure during the
                            ' deletes leaves the rest to be resent.
                            BaseDatos.NonQuery("DELETE DsPedSaClie10 WHERE Id='" & vTabla.Rows(i).Item("Id").ToString.Replace("'", "''") & "' ", CadenaConex)
                        Next
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SACLIE_10','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                    ' CODE_000 is treated as a server-side error whose text, in the second
                    ' property, is logged with a SACLIE_10 prefix.
                    Case "CODE_000"
                        BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SACLIE_10 - " & r(1).ToString.Replace("'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Select

            Catch ex As Exception
                ' Unlike Upload_Saclie, exceptions here go only to IxbeLio_Log, not to the
                ' module-level log.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try

        End If

    End Sub

End Class
