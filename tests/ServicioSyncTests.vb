Imports Newtonsoft.Json.Linq
Imports ZenraBex

''' <summary>
''' Jobs 13 and 14, the service's work behind the licence: the private methods its sync timers
''' call, on a real Service1 after its own configuration steps.
''' </summary>
Public Class ServicioSyncTests

    ''' <summary>
    ''' These tests call the service's private sync methods by name on a Service1 returned by
    ''' Preparar. Preparar lays out the working folder and branch tables, loads the service module's
    ''' connection and ERP data, and sets varUrl to a web service the test starts. NuevaWeb returns
    ''' that URL and hands back, through carpetaWeb, the folder where files named after each
    ''' endpoint supply or receive its JSON. Valor reads the first cell of a query. varUrl is shared
    ''' module state, so each test sets it again through Preparar. Setting it to port 1 makes every
    ''' upload fail to connect.
    ''' </summary>
    Private Shared Function Preparar(ByVal cadena As String, ByVal url As String) As Service1
        CarpetaDeTrabajo(cadena)
        PrepararSucursales(cadena)
        ZenraBex.ModulePrincipal.LeerArchivoConfiguracionBD()
        ZenraBex.ModulePrincipal.BuscarDatosSaint()
        ZenraBex.ModulePrincipal.varUrl = url
        Return New Service1
    End Function

    Private Shared Function Valor(ByVal cadena As String, ByVal sql As String) As Object
        ' Rows(0)(0) is read without a check, so a query that returns no rows throws instead of
        ' giving Nothing. Counts come back as Long here, which is why the asserts use 2L.
        Return IxbeLioMonitor.BaseDatos.HacerQuery(sql, cadena).Rows(0)(0)
    End Function

    <Fact>
    Public Sub LosPedidosWebPasanAlErpYSeConfirman()
        Dim cadena As String = NuevaBase()
        Dim carpetaWeb As String = ""
        Dim servicio As Service1 = Preparar(cadena, NuevaWeb(carpetaWeb))
        Dim pedidos As JArray = JArray.Parse(File.ReadAllText(Datos("pedidos.json")))
        ' A copy of the second order, turned into type A document 00000101, stands for a document
        ' that is already in SAFACT. It is added at the end of the list.
        Dim existente As JToken = pedidos(1).DeepClone()
        existente("tipofac") = "A" : existente("numerod") = "00000101"
        pedidos.Add(existente)
        ' A service line after the exempt product P002 takes nothing from it.
        Dim flete As JToken = pedidos(1)("items")(0).DeepClone()
        flete("codprod") = "S001" : flete("EsServ") = "1"
        CType(pedidos(1)("items"), JArray).Add(flete)
        ' The list is written under the endpoint's file name, so DownloadPedidosWs receives all
        ' three orders.
        File.WriteAllText(Path.Combine(carpetaWeb, "pedidos.json"), pedidos.ToString())

        Invocar(servicio, "DownloadPedidosWs")
        ' Client C100 exists only in the web order, so it must be created in the ERP under the web
        ' name.
        Assert.Equal("CLIENTE WEB", Valor(cadena, "SELECT Descrip FROM SACLIE WHERE CodClie = 'C100'"))
        Assert.Equal(2L, Valor(cadena, "SELECT count(*) FROM SAFACT WHERE NumeroD IN ('W0001','W0002')"))
        Assert.Equal("P001 3", Valor(cadena, "SELECT CodItem || ' ' || Cantidad FROM SAITEMFAC WHERE TipoFac = 'E' AND NumeroD = 'W0001'"))
        ' group_concat joins code, exempt flag and previous stock for each line. P002 reads "1
        ' 80", meaning exempt with 80 in stock before the sale. The service line S001 reads "0 0",
        ' so it takes neither the exempt flag nor a stock figure.
        Assert.Equal("P002 1 80|S001 0 0", Valor(cadena, "SELECT group_concat(CodItem || ' ' || EsExento || ' ' || ExistAnt, '|') FROM SAITEMFAC WHERE TipoFac = 'F' AND NumeroD = 'W0002'"))
        ' P001's quantity of 3 is added as committed both on the product and on its depot 01 row.
        ' P002, sold in the type F document, gets no committed quantity.
        Assert.Equal(3.0, CDbl(Valor(cadena, "SELECT Compro FROM SAPROD WHERE CodProd = 'P001'")))
        Assert.Equal(3.0, CDbl(Valor(cadena, "SELECT CantCom FROM SAEXIS WHERE CodProd = 'P001' AND CodUbic = '01'")))
        Assert.Equal(0.0, CDbl(Valor(cadena, "SELECT Compro FROM SAPROD WHERE CodProd = 'P002'")))
        Dim registro As List(Of String) = Log(cadena)
        ' The client is created once. Each of the two new orders is confirmed to the web, and the
        ' existing document is only logged.
        Assert.Equal(1, registro.Where(Function(l) l = "CLIENTE CREADO EN SAINT").Count())
        Assert.Equal(2, registro.Where(Function(l) l = "WEB ACTUALIZADA").Count())
        Assert.Contains("DOCUMENTO YA EXISTE: 00000101", registro)

        ' Confirmed orders are not served again; the one already in SAFACT still is.
        Invocar(servicio, "DownloadPedidosWs")
        ' The count is three item rows: P001 in W0001, plus P002 and S001 in W0002. So the second
        ' download inserted nothing.
        Assert.Equal(3L, Valor(cadena, "SELECT count(*) FROM SAITEMFAC WHERE NumeroD IN ('W0001','W0002')"))
        Assert.Equal(2, Log(cadena).Where(Function(l) l = "DOCUMENTO YA EXISTE: 00000101").Count())
        Assert.True(ConexionesLiberadas(ZenraBex.ModulePrincipal.varUrl))
    End Sub

    <Fact>
    Public Sub UnRenglonQueFallaDejaElPedidoSinConfirmar()
        Dim cadena As String = NuevaBase()
        Dim carpetaWeb As String = ""
        Dim servicio As Service1 = Preparar(cadena, NuevaWeb(carpetaWeb))
        File.Copy(Datos("pedidos.json"), Path.Combine(carpetaWeb, "pedidos.json"))
        ' With SAITEMFAC gone, writing the first item line fails after the order has started.
        IxbeLioMonitor.BaseDatos.NonQuery("DROP TABLE SAITEMFAC", cadena)
        Invocar(servicio, "DownloadPedidosWs")
        ' The logged message carries the database error text after the document number.
        Assert.Contains(Log(cadena), Function(l) l.StartsWith("PROBLEMAS AL CREAR W0001: no such table: SAITEMFAC"))
        Assert.DoesNotContain("WEB ACTUALIZADA", Log(cadena))
        ' Both orders are still on the web endpoint, read from it directly, because neither was
        ' confirmed.
        Assert.Equal(2, JArray.Parse(New Net.WebClient().DownloadString(ZenraBex.ModulePrincipal.varUrl & "DownloadPedidosWs")).Count)
        ' Nothing of the failed orders stays, so the next download tries them again whole.
        Assert.Equal(0L, Valor(cadena, "SELECT count(*) FROM SAFACT WHERE NumeroD IN ('W0001','W0002')"))
        ' Compro and CantCom for P001 on depot 01 both reading 0 shows that the committed quantity
        ' did not stay either.
        Assert.Equal("0 0", Valor(cadena, "SELECT p.Compro || ' ' || e.CantCom FROM SAPROD p JOIN SAEXIS e ON e.CodProd = p.CodProd AND e.CodUbic = '01' WHERE p.CodProd = 'P001'"))
        Invocar(servicio, "DownloadPedidosWs")
        ' The second download fails on W0001 again and logs it a second time.
        Assert.Equal(2, Log(cadena).Where(Function(l) l.StartsWith("PROBLEMAS AL CREAR W0001")).Count())
    End Sub

    ''' <summary>
    ''' Each timer's uploads: a change in each of its ERP tables goes through the splash's trigger
    ''' to its queue, and from there to the web stand-in with Evento U.
    ''' </summary>
    <Theory>
    <InlineData("SAEXIS:CodProd:Saexis:DsPedSaExis")>
    <InlineData("SAPROD:CodProd:Saprod:DsPedSaProd|SAPROD_01:CodProd:Saprod01:DsPedSaProd01|SAPART:CodProd:Sapart:DsPedSaPart|SASERV:CodServ:Saserv:DsPedSaServ")>
    <InlineData("SACONF:Descrip:Saconf:DsPedSaConf|SSUSRS:CodUsua:Ssusrs:DsPedSsUsrs|SADEPO:CodUbic:Sadepo:DsPedSaDepo|SAINSTA:CodInst:Sainsta:DsPedSaInsta")>
    <InlineData("SACLIE:CodClie:Saclie:DsPedSaClie|SACLIE_10:CodClie:Saclie10:DsPedSaClie10|SAVEND:CodVend:Savend:DsPedSaVend")>
    <InlineData("SATAXPRD:CodProd:Sataxprd:DsPedSaTaxPrd|SATAXSRV:CodServ:Sataxsrv:DsPedSaTaxSrv")>
    <InlineData("SAACXC:CodClie:Saacxc:DsPedSaaCxC")>
    Public Sub LasColasDeUnTemporizadorLleganAlServicioWeb(ByVal grupo As String)
        Dim cadena As String = NuevaBase()
        Dim carpetaWeb As String = ""
        Dim servicio As Service1 = Preparar(cadena, NuevaWeb(carpetaWeb))
        ' Each group entry reads table:key column:upload suffix:queue table. For example,
        ' "SAEXIS:CodProd:Saexis:DsPedSaExis" splits into those four parts, and the parts are used
        ' by index below.
        Dim tablas = grupo.Split("|"c).Select(Function(t) t.Split(":"c)).ToList()
        For Each t In tablas
            ' Setting the key column to itself changes no data but still fires the update trigger
            ' on every row of the table.
            IxbeLioMonitor.BaseDatos.NonQuery("UPDATE " & t(0) & " SET " & t(1) & " = " & t(1), cadena)
        Next
        ' While the web service cannot be reached, the queued rows stay.
        Dim url As String = ZenraBex.ModulePrincipal.varUrl
        ZenraBex.ModulePrincipal.varUrl = "http://127.0.0.1:1/"
        For Each t In tablas
            ' The upload method's name is built from the third part, for example Upload_Saexis.
            Invocar(servicio, "Upload_" & t(2))
            Assert.NotEmpty(IxbeLioMonitor.BaseDatos.HacerQuery("SELECT * FROM " & t(3), cadena).Rows)
        Next
        ZenraBex.ModulePrincipal.varUrl = url
        For Each t In tablas
            Invocar(servicio, "Upload_" & t(2))
        Next
        For Each t In tablas
            ' The number of rows received by the web side must equal the table's row count, each
            ' marked U. The queue must be empty afterwards and the log must name the table.
            Dim filas As Integer = IxbeLioMonitor.BaseDatos.HacerQuery("SELECT * FROM " & t(0), cadena).Rows.Count
            Dim llegado As JArray = Recibido(carpetaWeb, t(2) & "Ws")
            Assert.Equal(filas, llegado.Count)
            Assert.All(llegado, Sub(r) Assert.Equal("U", CStr(r("Evento"))))
            Assert.Empty(IxbeLioMonitor.BaseDatos.HacerQuery("SELECT * FROM " & t(3), cadena).Rows)
            Assert.Contains("UPLOAD TABLA " & t(0), Log(cadena))
        Next
        Assert.True(ConexionesLiberadas(url))
    End Sub

    <Fact>
    Public Sub RespuestaCode000YServicioWebCaido()
        Dim cadena As String = NuevaBase()
        Dim carpetaWeb As String = ""
        Dim servicio As Service1 = Preparar(cadena, NuevaWeb(carpetaWeb))
        ' Updating Activo on every client fills the SACLIE queue.
        IxbeLioMonitor.BaseDatos.NonQuery("UPDATE SACLIE SET Activo = 0", cadena)
        ' A directory with the name of the endpoint's JSON file keeps the web side from storing
        ' the rows.
        Directory.CreateDirectory(Path.Combine(carpetaWeb, "SaclieWs.json"))
        Invocar(servicio, "Upload_Saclie")
        ' SACLIE reports the refusal inside a "TRY CATCH TABLA" prefix, while SACONF below reports
        ' it bare. In both cases the queue is kept.
        Assert.StartsWith("TRY CATCH TABLA SACLIE - No se recibió SaclieWs", Log(cadena).Last())
        Assert.NotEmpty(IxbeLioMonitor.BaseDatos.HacerQuery("SELECT * FROM DsPedSaClie", cadena).Rows)
        IxbeLioMonitor.BaseDatos.NonQuery("UPDATE SACONF SET Descrip = Descrip", cadena)
        Directory.CreateDirectory(Path.Combine(carpetaWeb, "SaconfWs.json"))
        Invocar(servicio, "Upload_Saconf")
        Assert.StartsWith("No se recibió SaconfWs", Log(cadena).Last())
        Assert.NotEmpty(IxbeLioMonitor.BaseDatos.HacerQuery("SELECT * FROM DsPedSaConf", cadena).Rows)

        IxbeLioMonitor.BaseDatos.NonQuery("UPDATE SAEXIS SET Existen = 1", cadena)
        ZenraBex.ModulePrincipal.varUrl = "http://127.0.0.1:1/"
        Invocar(servicio, "Upload_Saexis")
        Assert.Contains("refused", Log(cadena).Last(), StringComparison.OrdinalIgnoreCase)
        ' Path.Combine with "C:" as its first part yields C:\IxbeLio\Log_try.txt on Windows and
        ' the relative C:/IxbeLio/Log_try.txt elsewhere.
        Assert.Contains("TRY SAEXIS", File.ReadAllText(Path.Combine("C:", "IxbeLio", "Log_try.txt")))
        ' Both SAEXIS rows were queued by the update, and both stay after the refused connection.
        Assert.Equal(2, IxbeLioMonitor.BaseDatos.HacerQuery("SELECT * FROM DsPedSaExis", cadena).Rows.Count)
    End Sub

    <Fact>
    Public Sub LasFacturasDelDiaLlevanSuNumeroFiscalYUnNombre()
        Dim cadena As String = NuevaBase()
        Dim carpetaWeb As String = ""
        Dim servicio As Service1 = Preparar(cadena, NuevaWeb(carpetaWeb))
        ' The invoice is dated GETDATE() so it counts as one of the day's invoices. Its Descrip is
        ' NULL.
        IxbeLioMonitor.BaseDatos.NonQuery("INSERT INTO SAFACT (TipoFac,NumeroD,NroUnico,CodEsta,CodUsua,CodVend,NumeroF,CodClie,Descrip,FechaE) VALUES ('A','00000102',2,'CAJA1','001','01','F0000042','C001',NULL,GETDATE())", cadena)
        Invocar(servicio, "Upload_Safact")
        ' Single asserts that exactly one invoice was sent.
        Dim factura As JToken = Recibido(carpetaWeb, "SafactWs").Single()
        Assert.Equal("F0000042", CStr(factura("Numerof")))
        ' The NULL client name is sent as "CONSUMIDOR FINAL".
        Assert.Equal("CONSUMIDOR FINAL", CStr(factura("Descrip")))
        Assert.Equal("UPLOAD TABLA SAFACT", Log(cadena).Last())
    End Sub

End Class
