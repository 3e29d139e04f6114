Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Text
Imports System.Net
Imports System.IO
Partial Public Class Service1
    Inherits System.ServiceProcess.ServiceBase

    'Requerido por el Diseñador de componentes

    ''' <summary>
    ''' Uploads today's SAITEMFAC rows as one JSON POST and writes exactly one IxbeLio_Log row:
    ''' accepted, the server's mensaje, an exception message, or no items. A failure of the select
    ''' query itself happens outside the Try and propagates to the caller.
    ''' </summary>
    Private Sub Upload_Saitemfac()
        Dim FechaInicial As String
        Dim FechaFinal As String
        ' Both bounds hold the same day, so the inclusive BETWEEN covers only today. The
        ' yyyy-MM-dd text sorts in date order, matching Format(FechaE,'yyyy-MM-dd') in the query.
        FechaInicial = Date.Now.ToString("yyyy-MM-dd")
        FechaFinal = Date.Now.ToString("yyyy-MM-dd")
        ' This empty table is replaced by the query result on the next line.
        Dim objData = New DataTable
        objData = BaseDatos.HacerQuery("SELECT * FROM SAITEMFAC WHERE TipoFac IN ('A','B','C','D') AND Format(FechaE,'yyyy-MM-dd') Between '" & FechaInicial & "' AND '" & FechaFinal & "' order by FechaE ", CadenaConex)
        If objData.Rows.Count > 0 Then
            Try
                Dim objJson As New List(Of SaitemfacDetails)

                ' Text and date columns turn DBNull into "", but numeric and boolean columns are
                ' cast directly. A DBNull in any of them throws, the Catch logs it, and nothing is
                ' sent for the day.
                For i = 0 To objData.Rows.Count - 1
                    objJson.Add(New SaitemfacDetails() With {.TipoFac = CType(objData.Rows(i)("TipoFac"), String), .NumeroD = CType(objData.Rows(i)("NumeroD"), String), .OTipo = CType(IIf(IsDBNull(objData.Rows(i)("OTipo")), "", objData.Rows(i)("OTipo")), String), .ONumero = CType(IIf(IsDBNull(objData.Rows(i)("ONumero")), "", objData.Rows(i)("ONumero")), String), .NroLinea = CType(objData.Rows(i)("NroLinea"), Integer), .NroLineaC = CType(objData.Rows(i)("NroLineaC"), Integer), .CodItem = CType(IIf(IsDBNull(objData.Rows(i)("CodItem")), "", objData.Rows(i)("CodItem")), String), .CodUbic = CType(IIf(IsDBNull(objData.Rows(i)("CodUbic")), "", objData.Rows(i)("CodUbic")), String), .CodMeca = CType(IIf(IsDBNull(objData.Rows(i)("CodMeca")), "", objData.Rows(i)("CodMeca")), String), .CodVend = CType(IIf(IsDBNull(objData.Rows(i)("CodVend")), "", objData.Rows(i)("CodVend")), String), .Descrip1 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip1")), "", objData.Rows(i)("Descrip1")), String), .Descrip2 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip2")), "", objData.Rows(i)("Descrip2")), String), .Descrip3 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip3")), "", objData.Rows(i)("Descrip3")), String), .Descrip4 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip4")), "", objData.Rows(i)("Descrip4")), String), .Descrip5 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip5")), "", objData.Rows(i)("Descrip5")), String), .Descrip6 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip6")), "", objData.Rows(i)("Descrip6")), String), .Descrip7 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip7")), "", objData.Rows(i)("Descrip7")), String), .Descrip8 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip8")), "", objData.Rows(i)("Descrip8")), String), .Descrip9 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip9")), "", objData.Rows(i)("Descrip9")), String), .Descrip10 = CType(IIf(IsDBNull(objData.Rows(i)("Descrip10")), "", objData.Rows(i)("Descrip10")), String), .Refere = CType(IIf(IsDBNull(objData.Rows(i)("Refere")), "", objData.Rows(i)("Refere")), String), .Signo = CType(objData.Rows(i)("Signo"), Integer), .CantMayor = CType(objData.Rows(i)("CantMayor"), Double), .Cantidad = CType(objData.Rows(i)("Cantidad"), Double), .CantidadO = CType(objData.Rows(i)("CantidadO"), Double), .Tara = CType(objData.Rows(i)("Tara"), Double), .ExistAntU = CType(objData.Rows(i)("ExistAntU"), Double), .ExistAnt = CType(objData.Rows(i)("ExistAnt"), Double), .CantidadU = CType(objData.Rows(i)("CantidadU"), Double), .CantidadA = CType(objData.Rows(i)("CantidadA"), Double), .CantidadUA = CType(objData.Rows(i)("CantidadUA"), Double), .TotalItem = CType(objData.Rows(i)("TotalItem"), Double), .Costo = CType(objData.Rows(i)("Costo"), Double), .Precio = CType(objData.Rows(i)("Precio"), Double), .Descto = CType(objData.Rows(i)("Descto"), Double), .NroUnicoL = CType(objData.Rows(i)("NroUnicoL"), Integer), .NroLote = CType(IIf(IsDBNull(objData.Rows(i)("NroLote")), "", objData.Rows(i)("NroLote")), String), .FechaE = CType(IIf(IsDBNull(objData.Rows(i)("FechaE")), "", objData.Rows(i)("FechaE")), String), .FechaL = CType(IIf(IsDBNull(objData.Rows(i)("FechaL")), "", objData.Rows(i)("FechaL")), String), .FechaV = CType(IIf(IsDBNull(objData.Rows(i)("FechaV")), "", objData.Rows(i)("FechaV")), String), .EsServ = CType(objData.Rows(i)("EsServ"), Boolean), .EsUnid = CType(objData.Rows(i)("EsUnid"), Boolean), .EsFreeP = CType(objData.Rows(i)("EsFreeP"), Boolean), .EsPesa = CType(objData.Rows(i)("EsPesa"), Boolean), .EsExento = CType(objData.Rows(i)("EsExento"), Boolean), .UsaServ = CType(objData.Rows(i)("UsaServ"), Boolean), .DEsLote = CType(objData.Rows(i)("DEsLote"), Boolean), .DEsSeri = CType(objData.Rows(i)("DEsSeri"), Boolean), .DEsComp = CType(objData.Rows(i)("DEsComp"), Boolean), .NumeroE = CType(IIf(IsDBNull(objData.Rows(i)("NumeroE")), "", objData.Rows(i)("NumeroE")), String), .CodSucu = CType(IIf(IsDBNull(objData.Rows(i)("CodSucu")), "", objData.Rows(i)("CodSucu")), String), .MtoTax = CType(objData.Rows(i)("MtoTax"), Double), .PriceO = CType(objData.Rows(i)("PriceO"), Double), .MtoTaxO = CType(objData.Rows(i)("MtoTaxO"), Double), .TipoPVP = CType(objData.Rows(i)("TipoPVP"), Integer)})
                Next

                ' ServicePointManager is process-wide, so this protocol set also applies to every
                ' other connection the service opens afterwards.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
                ' The whole day goes as a single JSON array in one request. Property names of
                ' SaitemfacDetails become the JSON keys.
                Dim data = JsonConvert.SerializeObject(objJson)
                ' varUrl is joined directly to SaitemfacWs, so it has to end with its own path
                ' separator.
                Dim url = varUrl & "SaitemfacWs"

                Dim encoding As New UTF8Encoding()
                ' ContentLength below counts bytes, not characters. For example, "Diseño" is 6
                ' characters but 7 UTF-8 bytes.
                Dim byteData() As Byte = encoding.GetBytes(data)

                Dim postReq As HttpWebRequest = WebRequest.Create(url)
                postReq.Method = "POST"
                postReq.KeepAlive = True
                postReq.ContentType = "application/json"
                postReq.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
                ' This must be set before GetRequestStream, and it must equal the bytes actually
                ' written, or the request fails.
                postReq.ContentLength = byteData.Length
                Dim postreqstream As Stream = postReq.GetRequestStream()
                postreqstream.Write(byteData, 0, byteData.Length)
                ' Closing the stream completes the body; this has to happen before GetResponse.
                postreqstream.Close()

                ' GetResponse throws WebException on an HTTP error status. Those failures are
                ' logged with the exception message, not a server mensaje.
                Dim postresponse As HttpWebResponse = postReq.GetResponse()
                Dim postreqreader As New StreamReader(postresponse.GetResponseStream())
                Dim objText As String = postreqreader.ReadToEnd()
                postresponse.Close()
                ' The body must be a JSON object. An array, an empty body or non-JSON text throws
                ' and is logged by the Catch.
                Dim myObject As JObject = JObject.Parse(objText)
                ' Only COD_000 in success counts as accepted. Any other value logs the server's
                ' mensaje instead.
                If myObject("success") = "COD_000" Then
                    ' Fecha is stored as dd/MM/yyyy HH:mm:ss text, a different order from the
                    ' yyyy-MM-dd used for filtering.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('UPLOAD TABLA SAITEMFAC' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                Else
                    ' Quotes are doubled so the text stays a valid SQL literal. If mensaje is
                    ' absent, ToString on Nothing throws and the Catch logs that exception
                    ' instead.
                    BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & myObject("mensaje").ToString().Replace("'", "''") & "' ,'" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End If


            Catch ex As Exception
                ' If this insert throws, the exception leaves the method.
                BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ex.Message.Replace("'", "''") & "','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
            End Try

        Else
            ' An empty day gets its own log entry, distinct from success and from errors.
            BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('SIN ITEMS FACTURAS POR ACTUALIZAR','" & Format(Date.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
        End If
    End Sub

    'Reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally ensures the base Dispose runs even when components.Dispose throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' More than one NT Service may run within the same process. To add
        ' another service to this process, change the following line to
        ' create a second service object.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New Service1}

        ' Run blocks until the service control manager stops every service in the array.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Requerido por el Diseñador de componentes
    'NOTA: el Diseñador de componentes necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de componentes.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'Service1
        '
        Me.ServiceName = "Service1"

    End Sub

End Class
