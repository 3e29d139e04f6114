' Four methods each copy one database table to a remote service. Each reads the rows through
' HacerQuery, maps every row into a list of detail objects, serializes the list to JSON with
' Newtonsoft and POSTs it in one request to varUrl plus a suffix for that table. The reply body is
' parsed, and a code in it decides which row is written to IxbeLio_Log; any exception inside the
' Try is logged by its message instead. Each query adds a constant 'I' column read into Evento, so
' every record sent carries that value. Each method ends with dataRefresh, whether rows were found
' or the upload failed, unless the log insert itself throws.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles nulls in C#-side code rather than in SQL: only the text columns wrapped in IsDBNull
    ''' are turned into empty strings, and every other column is passed to its property as read.
    ''' </summary>
    Private Sub Upload_Saprod()
        ' The select takes every column, but the mapping reads columns by name, so each name
        ' listed below must exist in SAPROD or the loop throws.
        Dim dtSaprod As DataTable = HacerQuery("SELECT *,'I' As Evento from SAPROD ", CadenaConex)
        ' An empty table sends no request and writes no log row, but dataRefresh still runs.
        If dtSaprod.Rows.Count > 0 Then
            Dim lstSaprod As New List(Of SaprodDetails)
            ' Errors while reading rows happen before the Try, so they are not written to
            ' IxbeLio_Log.
            For i As Integer = 0 To dtSaprod.Rows.Count - 1
                ' IIf evaluates both branches and returns Object. Reading the item twice is
                ' harmless, so a NULL Descrip becomes "" and a non-null one passes through
                ' unchanged.
                lstSaprod.Add(New SaprodDetails() With {
                                  .CodProd = dtSaprod.Rows(i).Item("CodProd"),
                                  .Descrip = IIf(IsDBNull(dtSaprod.Rows(i).Item("Descrip")), "", dtSaprod.Rows(i).Item("Descrip")),
                                  .CodInst = dtSaprod.Rows(i).Item("CodInst"),
                                  .Activo = dtSaprod.Rows(i).Item("Activo"),
                                  .Descrip2 = IIf(IsDBNull(dtSaprod.Rows(i).Item("Descrip2")), "", dtSaprod.Rows(i).Item("Descrip2")),
                                  .Descrip3 = IIf(IsDBNull(dtSaprod.Rows(i).Item("Descrip3")), "", dtSaprod.Rows(i).Item("Descrip3")),
                                  .Refere = IIf(IsDBNull(dtSaprod.Rows(i).Item("Refere")), "", dtSaprod.Rows(i).Item("Refere")),
                                  .Marca = IIf(IsDBNull(dtSaprod.Rows(i).Item("Marca")), "", dtSaprod.Rows(i).Item("Marca")),
                                  .Unidad = IIf(IsDBNull(dtSaprod.Rows(i).Item("Unidad")), "", dtSaprod.Rows(i).Item("Unidad")),
                                  .UndEmpaq = IIf(IsDBNull(dtSaprod.Rows(i).Item("UndEmpaq")), "", dtSaprod.Rows(i).Item("UndEmpaq")),
                                  .CantEmpaq = dtSaprod.Rows(i).Item("CantEmpaq"),
                                  .Precio1 = dtSaprod.Rows(i).Item("Precio1"),
                                  .Precio2 = dtSaprod.Rows(i).Item("Precio2"),
                                  .PrecioU2 = dtSaprod.Rows(i).Item("PrecioU2"),
                                  .Precio3 = dtSaprod.Rows(i).Item("Precio3"),
                                  .PrecioU = dtSaprod.Rows(i).Item("PrecioU"),
                                  .CostAct = dtSaprod.Rows(i).Item("CostAct"),
                                  .CostPro = dtSaprod.Rows(i).Item("CostPro"),
                                  .CostAnt = dtSaprod.Rows(i).Item("CostAnt"),
                                  .Existen = dtSaprod.Rows(i).Item("Existen"),
                                  .ExUnidad = dtSaprod.Rows(i).Item("ExUnidad"),
                                  .Compro = dtSaprod.Rows(i).Item("Compro"),
                                  .Pedido = dtSaprod.Rows(i).Item("Pedido"),
                                  .Minimo = dtSaprod.Rows(i).Item("Minimo"),
                                  .Maximo = dtSaprod.Rows(i).Item("Maximo"),
                                  .Tara = dtSaprod.Rows(i).Item("Tara"),
                                  .DEsComp = dtSaprod.Rows(i).Item("DEsComp"),
                                  .DEsComi = dtSaprod.Rows(i).Item("DEsComi"),
                                  .DEsSeri = dtSaprod.Rows(i).Item("DEsSeri"),
                                  .DEsLote = dtSaprod.Rows(i).Item("DEsLote"),
                                  .DEsVence = dtSaprod.Rows(i).Item("DEsVence"),
                                  .EsImport = dtSaprod.Rows(i).Item("EsImport"),
                                  .EsExento = dtSaprod.Rows(i).Item("EsExento"),
                                  .EsEnser = dtSaprod.Rows(i).Item("EsEnser"),
                                  .EsOferta = dtSaprod.Rows(i).Item("EsOferta"),
                                  .EsPesa = dtSaprod.Rows(i).Item("EsPesa"),
                                  .EsEmpaque = dtSaprod.Rows(i).Item("EsEmpaque"),
                                  .ExDecimal = dtSaprod.Rows(i).Item("ExDecimal"),
                                  .DiasEntr = dtSaprod.Rows(i).Item("DiasEntr"),
                                  .Peso = dtSaprod.Rows(i).Item("Peso"),
                                  .Volumen = dtSaprod.Rows(i).Item("Volumen"),
                                  .UndVol = IIf(IsDBNull(dtSaprod.Rows(i).Item("UndVol")), "", dtSaprod.Rows(i).Item("UndVol")),
                                  .EsReten = dtSaprod.Rows(i).Item("EsReten"),
                                  .DiasTole = dtSaprod.Rows(i).Item("DiasTole"),
                                  .Evento = dtSaprod.Rows(i).Item("Evento")
                              })
            Next
            ' Produces a JSON array with one object per row, whose property names come from
            ' SaprodDetails.
            Dim _Resultado As String = JsonConvert.SerializeObject(lstSaprod)
            Try
                ' SecurityProtocol is process-wide, so this assignment also governs any later
                ' connection the process opens, not just this request.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls
                ' Nothing is inserted between varUrl and the suffix, so varUrl must already end
                ' with whatever separator the service path needs.
                Dim endPoint As String = varUrl & "SaprodWs"
                Dim encoding As New System.Text.UTF8Encoding
                ' ContentLength below counts these bytes, not characters; a text holding "ñ" needs
                ' two bytes for that one character.
                Dim data As Byte() = encoding.GetBytes(_Resultado)
                Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(endPoint), System.Net.HttpWebRequest)
                request.Method = "POST"
                request.KeepAlive = True
                ' Timeout is in milliseconds, so 1000000 allows about 16.7 minutes for getting the
                ' request stream and the response.
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                ' The body written below must match this length exactly, or the write or the
                ' request fails.
                request.ContentLength = data.Length
                ' Closing the stream finishes the body before GetResponse is called.
                Dim reqst As System.IO.Stream = request.GetRequestStream()
                reqst.Write(data, 0, data.Length)
                reqst.Close()
                ' An HTTP error status ends up in the Catch, where its exception message is what
                ' gets logged.
                Dim response As System.Net.HttpWebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
                ' Only the first line of the body is read, so the service's JSON object must fit
                ' on one line; a partial object fails in JObject.Parse and goes to the Catch.
                Dim Json = New StreamReader(response.GetResponseStream()).ReadLine()
                response.Close()
                ' Holds 111 values (indices 0 to 110), filled with the reply's top-level property
                ' values in order; a reply with more properties than that throws and is logged by
                ' the Catch.
                Dim MyCampos(110) As Object

                ' Parse throws if the body is not a JSON object, for example an array, and the
                ' Catch logs that.
                Dim properties = JObject.Parse(Json).Children().ToList()
                Dim l As Integer = 0
                For Each item As JProperty In properties
                    MyCampos(l) = item.Value
                    l = l + 1
                Next
                ' The outcome is chosen by position, not by name: the first property's value,
                ' whatever it is called. "COD_000" logs success, "CODE_000" logs the second value,
                ' and any other value writes no log row at all.
                Select Case CStr(MyCampos(0))
                    ' Case Is = "COD_000" matches the same values as Case "COD_000".
                    Case Is = "COD_000"
                        ' Fecha is written as text with day first, then month, and a 24-hour
                        ' clock, each part zero-padded.
                        HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAPROD','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Case "CODE_000"
                        ' Quotes in the service text are doubled to keep the SQL literal intact. A
                        ' reply with only one property leaves MyCampos(1) as Nothing, so ToString
                        ' throws and the Catch logs that instead.
                        HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SAPROD - " & Replace(MyCampos(1).ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Select

            Catch ex As Exception
                ' This insert sits outside any Try; if it throws, the exception leaves the method
                ' and dataRefresh is skipped.
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
        ' Reached after success, a logged failure, or an empty table.
        dataRefresh()
    End Sub
    ''' <summary>
    ''' Does its null handling in SQL, so the mapping needs no IIf; the request and reply handling
    ''' match Upload_Saprod.
    ''' </summary>
    Private Sub Upload_Saprod01()
        ' IsNull turns null text columns into '' before they reach .NET. A null FecTrn becomes the
        ' server's current time, and style 20 renders it as yyyy-mm-dd hh:mi:ss text, so FecTrn is
        ' sent as a string.
        Dim dtSaprod01 As DataTable = HacerQuery("SELECT CodProd,NroUnico,CONVERT(varchar,IsNull(FecTrn,GETDATE()),20) as FecTrn,IsNull(Deposito,'') As Deposito,IsNull(Piso,'') As Piso,IsNull(Pasillo,'') As Pasillo,IsNull(Estante,'') As Estante,IsNull(Entrepano,'') As Entrepano,IsNull(Puesto,'') As Puesto,'I' As Evento from SAPROD_01 ", CadenaConex)
        If dtSaprod01.Rows.Count > 0 Then
            Dim lstSaprod01 As New List(Of Saprod01Details)
            For i As Integer = 0 To dtSaprod01.Rows.Count - 1
                ' Only CodProd and NroUnico arrive without an IsNull default; every other column
                ' is already non-null text or the constant Evento.
                lstSaprod01.Add(New Saprod01Details() With {
                                  .CodProd = dtSaprod01.Rows(i).Item("CodProd"),
                                  .NroUnico = dtSaprod01.Rows(i).Item("NroUnico"),
                                  .FecTrn = dtSaprod01.Rows(i).Item("FecTrn"),
                                  .Deposito = dtSaprod01.Rows(i).Item("Deposito"),
                                  .Piso = dtSaprod01.Rows(i).Item("Piso"),
                                  .Pasillo = dtSaprod01.Rows(i).Item("Pasillo"),
                                  .Estante = dtSaprod01.Rows(i).Item("Estante"),
                                  .Entrepano = dtSaprod01.Rows(i).Item("Entrepano"),
                                  .Puesto = dtSaprod01.Rows(i).Item("Puesto"),
                                  .Evento = dtSaprod01.Rows(i).Item("Evento")
                              })

            Next
            ' Serialized with Saprod01Details property names, one object per SAPROD_01 row.
            Dim _Resultado As String = JsonConvert.SerializeObject(lstSaprod01)
            Try
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls
                ' Posts to the Saprod01Ws suffix; varUrl must end with its separator, as for
                ' SAPROD.
                Dim endPoint As String = varUrl & "Saprod01Ws"
                Dim encoding As New System.Text.UTF8Encoding
                Dim data As Byte() = encoding.GetBytes(_Resultado)
                Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(endPoint), System.Net.HttpWebRequest)
                request.Method = "POST"
                request.KeepAlive = True
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = data.Length
                Dim reqst As System.IO.Stream = request.GetRequestStream()
                reqst.Write(data, 0, data.Length)
                reqst.Close()
                Dim response As System.Net.HttpWebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
                ' As for SAPROD, only the first line is parsed, so a multi-line reply fails in the
                ' Catch.
                Dim Json = New StreamReader(response.GetResponseStream()).ReadLine()
                response.Close()
                Dim MyCampos(110) As Object

                ' The first top-level value decides the outcome, as in Upload_Saprod.
                Dim properties = JObject.Parse(Json).Children().ToList()
                Dim l As Integer = 0
                For Each item As JProperty In properties
                    MyCampos(l) = item.Value
                    l = l + 1
                Next
                ' Any first value other than the two codes writes no log row for this upload.
                Select Case CStr(MyCampos(0))
                    Case Is = "COD_000"
                        ' Log text names SAPROD_01, which tells its entries apart from the SAPROD
                        ' ones.
                        HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAPROD_01','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                    Case "CODE_000"
                        ' The second reply value, with quotes doubled, is the logged service
                        ' message.
                        HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('TRY CATCH TABLA SAPROD_01 - " & Replace(MyCampos(1).ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Select
            Catch ex As Exception
                ' If this log insert throws, the exception escapes and dataRefresh is not reached.
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try
        End If
        dataRefresh()
    End Sub
    ''' <summary>
    ''' Reads the reply by property name instead of by position. Any value other than "COD_000" in
    ''' success is treated as failure, and the service's mensaje text is logged.
    ''' </summary>
    Private Sub Upload_Saserv()
        Dim dtSaserv As New DataTable
        ' The New DataTable above is replaced at once by HacerQuery's result.
        dtSaserv = HacerQuery("SELECT CodServ,CodInst,Descrip,Descrip2,Descrip3,Clase,Activo,Unidad,Precio1,Precio2,Precio3,Costo,EsExento,UsaServ,EsVenta,'I' As Evento FROM SASERV ", CadenaConex)
        If dtSaserv.Rows.Count > 0 Then
            Dim _lstSaserv As New List(Of SaservDetails)
            For i As Integer = 0 To dtSaserv.Rows.Count - 1
                ' Descrip is read without an IsDBNull guard, unlike Descrip2, Descrip3, Clase and
                ' Unidad.
                _lstSaserv.Add(New SaservDetails() With {
                                  .CodServ = dtSaserv.Rows(i).Item("CodServ"),
                                  .CodInst = dtSaserv.Rows(i).Item("CodInst"),
                                  .Descrip = dtSaserv.Rows(i).Item("Descrip"),
                                  .Descrip2 = IIf(IsDBNull(dtSaserv.Rows(i).Item("Descrip2")), "", dtSaserv.Rows(i).Item("Descrip2")),
                                  .Descrip3 = IIf(IsDBNull(dtSaserv.Rows(i).Item("Descrip3")), "", dtSaserv.Rows(i).Item("Descrip3")),
                                  .Clase = IIf(IsDBNull(dtSaserv.Rows(i).Item("Clase")), "", dtSaserv.Rows(i).Item("Clase")),
                                  .Activo = dtSaserv.Rows(i).Item("Activo"),
                                  .Unidad = IIf(IsDBNull(dtSaserv.Rows(i).Item("Unidad")), "", dtSaserv.Rows(i).Item("Unidad")),
                                  .Precio1 = dtSaserv.Rows(i).Item("Precio1"),
                                  .Precio2 = dtSaserv.Rows(i).Item("Precio2"),
                                  .Precio3 = dtSaserv.Rows(i).Item("Precio3"),
                                  .Costo = dtSaserv.Rows(i).Item("Costo"),
                                  .EsExento = dtSaserv.Rows(i).Item("EsExento"),
                                  .UsaServ = dtSaserv.Rows(i).Item("UsaServ"),
                                  .EsVenta = dtSaserv.Rows(i).Item("EsVenta"),
                                  .Evento = dtSaserv.Rows(i).Item("Evento")
                              })
            Next
            ' One JSON array holds every SASERV row, using SaservDetails property names.
            Dim _Resultado As String = JsonConvert.SerializeObject(_lstSaserv)

            Try
                ' Same process-wide protocol setting as the other uploads, assigned again here.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or
                                SecurityProtocolType.Tls11 Or
                                SecurityProtocolType.Tls
                ' Posts to the SaservWs suffix under varUrl.
                Dim endPoint As String = varUrl & "SaservWs"
                Dim encoding As New System.Text.UTF8Encoding
                Dim data As Byte() = encoding.GetBytes(_Resultado)
                Dim request As HttpWebRequest = CType(WebRequest.Create(endPoint), HttpWebRequest)
                request.Method = "POST"
                request.KeepAlive = True
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                request.ContentLength = data.Length

                Dim reqst As IO.Stream = request.GetRequestStream()
                reqst.Write(data, 0, data.Length)
                reqst.Close()
                Dim response As System.Net.HttpWebResponse
                ' GetResponse returns a WebResponse, and this assignment to HttpWebResponse relies
                ' on VB's implicit narrowing conversion.
                response = request.GetResponse()
                ' ReadToEnd takes the whole body, so a reply spread over several lines still
                ' parses.
                Dim Json = New StreamReader(response.GetResponseStream()).ReadToEnd
                response.Close()
                Dim sJSON As Newtonsoft.Json.Linq.JObject
                sJSON = Newtonsoft.Json.Linq.JObject.Parse(Json)
                ' A reply without success yields Nothing, which does not equal "COD_000", so it
                ' takes the Else path.
                If CStr(sJSON("success")) = "COD_000" Then
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SASERV' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                Else
                    ' The logged text is only the service message, with no table name prefix. A
                    ' reply lacking mensaje makes ToString throw, and the Catch logs that instead.
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(sJSON("mensaje").ToString, "'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                End If

            Catch ex As Exception
                ' Catches failures from the request, the parse and the insert above; the insert
                ' here is not itself guarded.
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try

        End If
        dataRefresh()
    End Sub
    ''' <summary>
    ''' Sends every SADEPO row in one POST and logs the outcome the service answers.
    ''' </summary>
    Private Sub Upload_Sadepo()
        ' As in Upload_Saserv, this empty DataTable is overwritten by the query result on the next
        ' line.
        Dim dtSadepo As New DataTable
        ' Four columns, with Evento fixed to 'I' by the query.
        dtSadepo = HacerQuery("SELECT CodUbic,Descrip,Activo,'I' As Evento FROM SADEPO", CadenaConex)
        ' With no depot rows, no request or log entry is made.
        If dtSadepo.Rows.Count > 0 Then
            Dim _lstSadepo As New List(Of SadepoDetails)
            For i As Integer = 0 To dtSadepo.Rows.Count - 1
                ' No column is guarded for DBNull here; each value is passed to SadepoDetails as
                ' read.
                _lstSadepo.Add(New SadepoDetails() With {
                                  .CodUbic = dtSadepo.Rows(i).Item("CodUbic"),
                                  .Descrip = dtSadepo.Rows(i).Item("Descrip"),
                                  .Activo = dtSadepo.Rows(i).Item("Activo"),
                                  .Evento = dtSadepo.Rows(i).Item("Evento")
                              })
            Next
            ' Serialized as one array, one object per SADEPO row.
            Dim _Resultado As String = JsonConvert.SerializeObject(_lstSadepo)

            Try
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or
                                SecurityProtocolType.Tls11 Or
                                SecurityProtocolType.Tls
                ' Posts to the SadepoWs suffix under varUrl.
                Dim endPoint As String = varUrl & "SadepoWs"
                Dim encoding As New System.Text.UTF8Encoding
                Dim data As Byte() = encoding.GetBytes(_Resultado)
                Dim request As HttpWebRequest = CType(WebRequest.Create(endPoint), HttpWebRequest)
                request.Method = "POST"
                request.KeepAlive = True
                request.Timeout = 1000000
                request.ContentType = "application/json"
                request.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                ' Length in bytes of the UTF-8 body, which must equal what is written next.
                request.ContentLength = data.Length

                ' Closing this stream after the write completes the body before the response is
                ' requested.
                Dim reqst As IO.Stream = request.GetRequestStream()
                reqst.Write(data, 0, data.Length)
                reqst.Close()
                Dim response As System.Net.HttpWebResponse
                ' GetResponse throws a WebException on an HTTP error status. A success status
                ' still carries the service's own code in the body, checked as for SASERV.
                response = request.GetResponse()
                Dim Json = New StreamReader(response.GetResponseStream()).ReadToEnd
                response.Close()
                ' Parse throws on a body that is not a JSON object, and the Catch logs it.
                Dim sJSON As JObject = JObject.Parse(Json)
                ' Only "COD_000" counts as success; any other value, including a missing key, goes
                ' to InsertarLog.
                If CStr(sJSON("success")) = "COD_000" Then
                    HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SADEPO','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    ' The message goes to InsertarLog as raw text with no quote doubling, unlike
                    ' the other branches, which escape their text before building the SQL
                    ' themselves.
                    BaseDatos.InsertarLog(CStr(sJSON("mensaje")), CadenaConex)
                End If

            Catch ex As Exception
                ' Same exception logging as the other uploads, with quotes in the message doubled.
                HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try

        End If
        ' Runs whether the upload succeeded, failed with a logged error, or had no rows.
        dataRefresh()
    End Sub

End Class
