' These methods copy rows from local tables to a web service. Each one reads a table through
' BaseDatos.HacerQuery, maps its rows into a list of details objects, and serializes that list to
' JSON. It then POSTs the JSON to varUrl plus an endpoint name and reads the reply as a one-line
' JSON object whose first property value is the status code. Only Upload_Saprod caps its batch and
' deletes what it sent, while the other two resend their whole table on every call. All three
' share varUrl, CadenaConex and the process-wide ServicePointManager protocol setting, and record
' outcomes in IxbeLio_Log.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json.Serialization
Imports System.Data.OleDb

Partial Public Class Service1
    Inherits System.ServiceProcess.ServiceBase


#Region "UPLOAD TABLA SAPROD"
    ''' <summary>
    ''' Sends up to 1000 rows of DsPedSaProd, in Id order, to the SaprodWs endpoint. The rows are
    ''' deleted only once the web service answers COD_000, so after a failed POST the next run
    ''' sends the same rows again.
    ''' </summary>
    Private Sub Upload_Saprod()

        ' TOP 1000 with ORDER BY Id makes each call take the oldest queued rows. With 2500 rows
        ' waiting, three successful runs send 1000, 1000 and then 500.
        Dim DtSaprod As DataTable = BaseDatos.HacerQuery("SELECT TOP 1000 Id,CodProd,Descrip,CodInst,Activo,Descrip2,Descrip3,Refere,Marca,Unidad,UndEmpaq,CantEmpaq,Precio1,Precio2,Precio3,PrecioU,PrecioU2,PrecioU3,CostAct,CostPro,CostAnt,Existen,ExUnidad,Compro,Pedido,Minimo,Maximo,Tara,DEsComp,DEsComi,DEsSeri,DEsLote,DEsVence,EsImport,EsExento,EsEnser,EsOferta,EsPesa,EsEmpaque,ExDecimal,DiasEntr,Peso,Volumen,UndVol,EsReten,DiasTole,Evento FROM DsPedSaProd ORDER BY Id", CadenaConex)
        Dim ListaSaprod As List(Of SaprodDetails)

        ' An empty queue ends the method with no request and no log entry.
        If DtSaprod.Rows.Count > 0 Then

            ListaSaprod = New List(Of SaprodDetails)()

            For i As Integer = 0 To DtSaprod.Rows.Count - 1
                ' Only the text columns wrapped in IIf are mapped from DBNull to an empty string;
                ' the others are assigned as read. CStr throws on a DBNull CodProd, and this loop
                ' runs outside the Try, so such a row ends the method unlogged, before any row is
                ' deleted.
                ListaSaprod.Add(New SaprodDetails() With {
                    .CodProd = CStr(DtSaprod.Rows(i)("CodProd")),
                    .Descrip = IIf(IsDBNull(DtSaprod.Rows(i)("Descrip")), "", DtSaprod.Rows(i)("Descrip")),
                    .CodInst = DtSaprod.Rows(i)("CodInst"),
                    .Activo = DtSaprod.Rows(i)("Activo"),
                    .Descrip2 = IIf(IsDBNull(DtSaprod.Rows(i)("Descrip2")), "", DtSaprod.Rows(i)("Descrip2")),
                    .Descrip3 = IIf(IsDBNull(DtSaprod.Rows(i)("Descrip3")), "", DtSaprod.Rows(i)("Descrip3")),
                    .Refere = IIf(IsDBNull(DtSaprod.Rows(i)("Refere")), "", DtSaprod.Rows(i)("Refere")),
                    .Marca = IIf(IsDBNull(DtSaprod.Rows(i)("Marca")), "", DtSaprod.Rows(i)("Marca")),
                    .Unidad = IIf(IsDBNull(DtSaprod.Rows(i)("Unidad")), "", DtSaprod.Rows(i)("Unidad")),
                    .UndEmpaq = IIf(IsDBNull(DtSaprod.Rows(i)("UndEmpaq")), "", DtSaprod.Rows(i)("UndEmpaq")),
                    .CantEmpaq = DtSaprod.Rows(i)("CantEmpaq"),
                    .Precio1 = DtSaprod.Rows(i)("Precio1"),
                    .Precio2 = DtSaprod.Rows(i)("Precio2"),
                    .PrecioU2 = DtSaprod.Rows(i)("PrecioU2"),
                    .Precio3 = DtSaprod.Rows(i)("Precio3"),
                    .PrecioU3 = DtSaprod.Rows(i)("PrecioU3"),
                    .PrecioU = DtSaprod.Rows(i)("PrecioU"),
                    .CostAct = DtSaprod.Rows(i)("CostAct"),
                    .CostPro = DtSaprod.Rows(i)("CostPro"),
                    .CostAnt = DtSaprod.Rows(i)("CostAnt"),
                    .Existen = DtSaprod.Rows(i)("Existen"),
                    .ExUnidad = DtSaprod.Rows(i)("ExUnidad"),
                    .Compro = DtSaprod.Rows(i)("Compro"),
                    .Pedido = DtSaprod.Rows(i)("Pedido"),
                    .Minimo = DtSaprod.Rows(i)("Minimo"),
                    .Maximo = DtSaprod.Rows(i)("Maximo"),
                    .Tara = DtSaprod.Rows(i)("Tara"),
                    .DEsComp = DtSaprod.Rows(i)("DEsComp"),
                    .DEsComi = DtSaprod.Rows(i)("DEsComi"),
                    .DEsSeri = DtSaprod.Rows(i)("DEsSeri"),
                    .DEsLote = DtSaprod.Rows(i)("DEsLote"),
                    .DEsVence = DtSaprod.Rows(i)("DEsVence"),
                    .EsImport = DtSaprod.Rows(i)("EsImport"),
                    .EsExento = DtSaprod.Rows(i)("EsExento"),
                    .EsEnser = DtSaprod.Rows(i)("EsEnser"),
                    .EsOferta = DtSaprod.Rows(i)("EsOferta"),
                    .EsPesa = DtSaprod.Rows(i)("EsPesa"),
                    .EsEmpaque = DtSaprod.Rows(i)("EsEmpaque"),
                    .ExDecimal = DtSaprod.Rows(i)("ExDecimal"),
                    .DiasEntr = DtSaprod.Rows(i)("DiasEntr"),
                    .Peso = DtSaprod.Rows(i)("Peso"),
                    .Volumen = DtSaprod.Rows(i)("Volumen"),
                    .UndVol = IIf(IsDBNull(DtSaprod.Rows(i)("UndVol")), "", DtSaprod.Rows(i)("UndVol")),
                    .EsReten = DtSaprod.Rows(i)("EsReten"),
                    .DiasTole = DtSaprod.Rows(i)("DiasTole"),
                    .Evento = DtSaprod.Rows(i)("Evento")
                })
            Next

            ' Serialization runs before the Try, so a failure here leaves the method unlogged, the
            ' same way a mapping failure does.
            Dim JSON As String = JsonConvert.SerializeObject(ListaSaprod)

            Try

                ' SecurityProtocol is a static setting, so assigning it here also affects every
                ' later HttpWebRequest in the process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim URI As String = varUrl & "SaprodWs"
                Dim encoding As New UTF8Encoding
                Dim byteData() As Byte = encoding.GetBytes(JSON)
                ' The result of WebRequest.Create is assigned to an HttpWebRequest. A varUrl that
                ' is not an http or https address throws here, and the Catch logs it.
                Dim request As HttpWebRequest = WebRequest.Create(URI)
                Dim respuesta As HttpWebResponse
                Dim reader As StreamReader

                request.Method = "POST"
                request.KeepAlive = True
                ' Timeout is in milliseconds, so 1,000,000 ms is about 16.7 minutes. The other two
                ' uploads keep the HttpWebRequest default of 100 seconds.
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                ' ContentLength is the UTF-8 byte count, not the character count, so a value such
                ' as "ñ" adds two bytes. The stream must receive exactly this many bytes before
                ' GetResponse is called.
                request.ContentLength = byteData.Length

                Dim postReqStream As Stream = request.GetRequestStream()
                postReqStream.Write(byteData, 0, byteData.Length)
                postReqStream.Close()

                ' A non-success HTTP status makes GetResponse throw a WebException. That goes to
                ' the Catch and leaves the rows queued for the next run.
                respuesta = request.GetResponse()
                reader = New StreamReader(respuesta.GetResponseStream())
                ' Only the first line of the body is read, so the service must answer with a
                ' single-line JSON object. An empty body leaves Nothing here, and JObject.Parse
                ' then throws into the Catch.
                Dim respuestaTexto As String = reader.ReadLine()
                respuesta.Close()

                ' arr has 111 slots, indexes 0 to 110. A reply with more properties than that
                ' throws an index error inside the loop, and the Catch logs it.
                Dim arr(110) As Object
                Dim cont As Integer
                ' A reply that parses as a JSON array or scalar instead of an object throws here.
                ' The children of a JObject are its properties, which is what the For Each below
                ' iterates as JProperty.
                Dim results As List(Of JToken) = JObject.Parse(respuestaTexto).Children().ToList

                cont = 0

                For Each item As JProperty In results
                    arr(cont) = item.Value
                    cont = cont + 1
                Next

                ' The value of the reply's first property is taken as the status code, whatever
                ' its key is named. The second property is read only as the message in the
                ' CODE_000 branch.
                Dim CodResp As String = arr(0)

                ' COD_000 records a successful upload, and only then do the sent rows leave the
                ' queue. Doubling single quotes keeps the Id inside the SQL string literal.
                If CodResp = "COD_000" Then
                    For i As Integer = 0 To DtSaprod.Rows.Count - 1
                        ' Only the Ids captured by the SELECT are deleted, so rows added during
                        ' the POST wait for a later batch. If one DELETE throws, the Catch logs
                        ' it, and the rows not yet deleted are sent again.
                        NonQuery("DELETE DsPedSaProd WHERE Id='" & Replace(CStr(DtSaprod.Rows(i)("Id")), "'", "''") & "' ", CadenaConex)
                    Next
                    ' In Format, "/" and ":" are the current culture's date and time separators,
                    ' so the stored text depends on the machine's regional settings. The day comes
                    ' before the month.
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAPROD','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

                ' CODE_000 is a different code from COD_000, and with it the second reply property
                ' is logged as the message. Under that code or any unrecognized code, the rows
                ' stay in DsPedSaProd. An unrecognized code also writes no log entry.
                If CodResp = "CODE_000" Then
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SAPROD - " & Replace(arr(1).ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

            Catch ex As Exception
                ' Doubling quotes in the exception message keeps it inside the SQL literal, so the
                ' log insert itself does not fail on messages that contain apostrophes.
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try

        End If

    End Sub

#End Region

#Region "UPLOAD TABLA SAPROD_10"
    ''' <summary>
    ''' Sends every SAPROD_10 row in a single POST to Saprod10Ws. Nothing is deleted afterwards, so
    ''' each call resends the full table, and the payload grows with it.
    ''' </summary>
    Private Sub Upload_Saprod_10()

        ' There is no TOP or ORDER BY here, so the row count and order are whatever the database
        ' returns.
        Dim DtSaprod_10 As DataTable = BaseDatos.HacerQuery("SELECT * from SAPROD_10 ", CadenaConex)
        Dim ListaSaprod_10 As List(Of Saprod_10Details)

        If DtSaprod_10.Rows.Count > 0 Then

            ListaSaprod_10 = New List(Of Saprod_10Details)()

            ' Only Fecha and CodUsua map DBNull to an empty string. A DBNull CodProd makes CStr
            ' throw before the Try, which ends the method without a log entry.
            For i As Integer = 0 To DtSaprod_10.Rows.Count - 1
                ListaSaprod_10.Add(New Saprod_10Details() With {
                    .CodProd = CStr(DtSaprod_10.Rows(i)("CodProd")),
                    .Dolar = DtSaprod_10.Rows(i)("Dolar"),
                    .Pvpdolar1 = DtSaprod_10.Rows(i)("Pvpdolar1"),
                    .Pvpdolar2 = DtSaprod_10.Rows(i)("Pvpdolar2"),
                    .Pvpdolar3 = DtSaprod_10.Rows(i)("Pvpdolar3"),
                    .Costodolar = DtSaprod_10.Rows(i)("Costodolar"),
                    .Fecha = IIf(IsDBNull(DtSaprod_10.Rows(i)("Fecha")), "", DtSaprod_10.Rows(i)("Fecha")),
                    .CodUsua = IIf(IsDBNull(DtSaprod_10.Rows(i)("CodUsua")), "", DtSaprod_10.Rows(i)("CodUsua")),
                    .PvpdolarU1 = DtSaprod_10.Rows(i)("PvpdolarU1"),
                    .PvpdolarU2 = DtSaprod_10.Rows(i)("PvpdolarU2"),
                    .PvpdolarU3 = DtSaprod_10.Rows(i)("PvpdolarU3")
                })
            Next

            Dim JSON As String = JsonConvert.SerializeObject(ListaSaprod_10)

            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim URI As String = varUrl & "Saprod10Ws"
                Dim encoding As New UTF8Encoding
                Dim byteData() As Byte = encoding.GetBytes(JSON)
                Dim request As HttpWebRequest = WebRequest.Create(URI)
                Dim respuesta As HttpWebResponse
                Dim reader As StreamReader

                ' No Timeout is set, so a large table must finish within the default 100 seconds,
                ' or the WebException is caught and logged.
                request.Method = "POST"
                request.KeepAlive = True
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = byteData.Length

                Dim postReqStream As Stream = request.GetRequestStream()
                postReqStream.Write(byteData, 0, byteData.Length)
                postReqStream.Close()

                respuesta = request.GetResponse()
                reader = New StreamReader(respuesta.GetResponseStream())
                Dim respuestaTexto As String = reader.ReadLine()
                respuesta.Close()

                Dim arr(110) As Object
                Dim cont As Integer
                Dim results As List(Of JToken) = JObject.Parse(respuestaTexto).Children().ToList

                cont = 0

                For Each item As JProperty In results
                    arr(cont) = item.Value
                    cont = cont + 1
                Next

                ' The status code is read from the reply's first property, the same way as in
                ' Upload_Saprod.
                Dim CodResp As String = arr(0)

                ' Success only adds a log entry, because the rows remain in SAPROD_10.
                If CodResp = "COD_000" Then
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAPROD_10','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

                ' CODE_000 logs the service's second reply property as the message, with its
                ' quotes doubled for the SQL literal.
                If CodResp = "CODE_000" Then
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SAPROD_10 - " & Replace(arr(1).ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

            Catch ex As Exception
                ' Network, parse and status-code exceptions all end up as a single log row holding
                ' only the exception message.
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try

        End If

    End Sub
#End Region

#Region "UPLOAD TABLA SACODBAR"
    ''' <summary>
    ''' Sends every SACODBAR pair of CodAlte and CodProd in one POST to SacodbarWs, and keeps the
    ''' rows afterwards. Both columns go through CStr before the Try, so a DBNull in either throws
    ''' unlogged.
    ''' </summary>
    Private Sub Upload_Sacodbar()

        Dim Dtsacodbar As DataTable = BaseDatos.HacerQuery("SELECT * from SACODBAR ", CadenaConex)
        Dim ListaSacodbar As List(Of SacodbarDetails)

        If Dtsacodbar.Rows.Count > 0 Then

            ListaSacodbar = New List(Of SacodbarDetails)()

            For i As Integer = 0 To Dtsacodbar.Rows.Count - 1
                ListaSacodbar.Add(New SacodbarDetails() With {
                    .CodAlte = CStr(Dtsacodbar.Rows(i)("CodAlte")),
                    .CodProd = CStr(Dtsacodbar.Rows(i)("CodProd"))
                })
            Next

            ' Only the two code columns are sent, so each JSON element carries just the CodAlte
            ' and CodProd properties of SacodbarDetails.
            Dim JSON As String = JsonConvert.SerializeObject(ListaSacodbar)

            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                Dim URI As String = varUrl & "SacodbarWs"
                Dim encoding As New UTF8Encoding
                Dim byteData() As Byte = encoding.GetBytes(JSON)
                Dim request As HttpWebRequest = WebRequest.Create(URI)
                Dim respuesta As HttpWebResponse
                Dim reader As StreamReader

                request.Method = "POST"
                ' Like Upload_Saprod_10, this request sets no Timeout, so the default 100 seconds
                ' applies to the whole table.
                request.KeepAlive = True
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = byteData.Length

                Dim postReqStream As Stream = request.GetRequestStream()
                postReqStream.Write(byteData, 0, byteData.Length)
                postReqStream.Close()

                respuesta = request.GetResponse()
                reader = New StreamReader(respuesta.GetResponseStream())
                Dim respuestaTexto As String = reader.ReadLine()
                respuesta.Close()

                Dim arr(110) As Object
                Dim cont As Integer
                Dim results As List(Of JToken) = JObject.Parse(respuestaTexto).Children().ToList

                cont = 0

                For Each item As JProperty In results
                    arr(cont) = item.Value
                    cont = cont + 1
                Next

                Dim CodResp As String = arr(0)

                ' A COD_000 reply only writes a success log entry, because nothing is removed from
                ' SACODBAR.
                If CodResp = "COD_000" Then
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SACODBAR','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

                ' A CODE_000 reply logs the second reply property as the failure message.
                If CodResp = "CODE_000" Then
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SACODBAR - " & Replace(arr(1).ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If

            Catch ex As Exception
                ' The exception message is stored with its single quotes doubled, which keeps the
                ' text inside the SQL literal.
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try

        End If

    End Sub
#End Region

End Class
