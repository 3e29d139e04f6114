Imports System.ServiceProcess
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Service1
    Inherits ServiceBase

    ''' <summary>
    ''' Doubles every single quote so a text can sit inside a '...' SQL literal, e.g. it's becomes
    ''' it''s. Every concatenated string in the product downloads goes through it.
    ''' </summary>
    Private Shared Function ComillasSql(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Downloads the product list and writes it to SAPROD, inserting a full row for each new code.
    ''' For a code that already exists, only the description, Precio1 to Precio3 and the three costs
    ''' are refreshed. There is no per-item Try, so one failing product stops the rest of the batch.
    ''' </summary>
    Private Sub Download_Saprod()

        Try
            Dim url As String = varUrl + "DownloadSaprodWs"
            ' This is the same process-wide protocol setting as the order download.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

            Dim request As WebRequest = WebRequest.Create(url)
            request.Proxy = WebRequest.GetSystemWebProxy()
            ' No Timeout is set, so WebRequest's default of 100 seconds applies.
            request.Method = "GET"

            Dim stream As Stream = request.GetResponse().GetResponseStream()
            Dim reader As StreamReader = New StreamReader(stream)
            ' The whole JSON array must be on the first line of the response.
            Dim text As String = reader.ReadLine()
            reader.Close()

            Dim obj As Object
            obj = JsonConvert.DeserializeObject(Of Object)(text)

            ' Values are matched by JSON key, not by variable name: PrecioBs takes "Precio1",
            ' UltDescu takes "DEsLote", FlagPro takes "DEsVence" and StockEsp takes "ExistenCon",
            ' and each is written back to the column of the same name as its key.
            Dim TxtCodProd, TxtDescrip1 As String
            Dim TxtCodInst, Destacado As Integer
            Dim Descrip2, Descrip3, TxtRefere, CodMarc, CodUnid, UndEmpaq As String
            Dim CantEmpaq, PrecioBs, PrecioMay, PrecioProU, PrecioMenor, PrecioU3, PrecioU, CostAct, CostPro, CostAnt,
                Existen, ExUnidad, StockEsp, StockNoAp, Compro, Pedido, Minimo, Maximo, Tara As Double
            Dim DescuCG, DEsComi, DEsSeri, UltDescu, FlagPro As Integer
            Dim PresentExcel As String
            Dim EsPublish, EsImport, EsExento, EsEnser, EsOferta, EsPesa, EsEmpaque, ExDecimal, DiasEntrega As Integer
            Dim Peso, Volumen As Double
            Dim UndVol As String
            Dim EsReten, DiasTole, i As Integer

            TxtCodProd = ""
            TxtDescrip1 = ""
            TxtCodInst = 0
            Destacado = 0
            Descrip2 = ""
            Descrip3 = ""
            TxtRefere = ""
            CodMarc = ""
            CodUnid = ""
            UndEmpaq = ""
            CantEmpaq = 0
            PrecioBs = 0
            PrecioMay = 0
            PrecioProU = 0
            PrecioMenor = 0
            PrecioU3 = 0
            PrecioU = 0
            CostAct = 0
            CostPro = 0
            CostAnt = 0
            Existen = 0
            ExUnidad = 0
            StockEsp = 0
            StockNoAp = 0
            Compro = 0
            Pedido = 0
            Minimo = 0
            Maximo = 0
            Tara = 0
            DescuCG = 0
            DEsComi = 0
            DEsSeri = 0
            UltDescu = 0
            FlagPro = 0
            PresentExcel = ""
            EsPublish = 0
            EsImport = 0
            EsExento = 0
            EsEnser = 0
            EsOferta = 0
            EsPesa = 0
            EsEmpaque = 0
            ExDecimal = 0
            DiasEntrega = 0
            Peso = 0
            Volumen = 0
            UndVol = ""
            EsReten = 0
            DiasTole = 0
            i = 0

            For Each item2 As Object In obj

                i = i + 1

                ' Each JToken is converted to the String, Integer or Double variable through
                ' Json.NET's conversion operators, applied by VB's implicit conversion.
                Dim root2 As JObject = JObject.Parse(item2.ToString())
                TxtCodProd = root2.SelectToken("CodProd")
                TxtDescrip1 = root2.SelectToken("Descrip")
                TxtCodInst = root2.SelectToken("CodInst")
                Destacado = root2.SelectToken("Activo")
                Descrip2 = root2.SelectToken("Descrip2")
                Descrip3 = root2.SelectToken("Descrip3")
                TxtRefere = root2.SelectToken("Refere")
                CodMarc = root2.SelectToken("Marca")
                CodUnid = root2.SelectToken("Unidad")
                UndEmpaq = root2.SelectToken("UndEmpaq")
                ' Doubles are later passed to Replace, which turns them into text in the current
                ' culture. The comma-to-dot swap then gives SQL a dot decimal: 12,75 becomes
                ' 12.75.
                CantEmpaq = root2.SelectToken("CantEmpaq")
                PrecioBs = root2.SelectToken("Precio1")
                PrecioMay = root2.SelectToken("Precio2")
                PrecioProU = root2.SelectToken("PrecioU2")
                PrecioMenor = root2.SelectToken("Precio3")
                PrecioU3 = root2.SelectToken("PrecioU3")
                PrecioU = root2.SelectToken("PrecioU")
                CostAct = root2.SelectToken("CostAct")
                CostPro = root2.SelectToken("CostPro")
                CostAnt = root2.SelectToken("CostAnt")
                Existen = root2.SelectToken("Existen")
                ExUnidad = root2.SelectToken("ExUnidad")
                StockEsp = root2.SelectToken("ExistenCon")
                StockNoAp = root2.SelectToken("ExUnidadCon")
                Compro = root2.SelectToken("Compro")
                Pedido = root2.SelectToken("Pedido")
                Minimo = root2.SelectToken("Minimo")
                Maximo = root2.SelectToken("Maximo")
                Tara = root2.SelectToken("Tara")

                DescuCG = root2.SelectToken("DEsComp")
                DEsComi = root2.SelectToken("DEsComi")
                DEsSeri = root2.SelectToken("DEsSeri")
                UltDescu = root2.SelectToken("DEsLote")
                FlagPro = root2.SelectToken("DEsVence")
                PresentExcel = root2.SelectToken("EdoABP")
                EsPublish = root2.SelectToken("EsPublish")
                EsImport = root2.SelectToken("EsImport")
                EsExento = root2.SelectToken("EsExento")
                EsEnser = root2.SelectToken("EsEnser")
                EsOferta = root2.SelectToken("EsOferta")
                EsPesa = root2.SelectToken("EsPesa")
                EsEmpaque = root2.SelectToken("EsEmpaque")
                ExDecimal = root2.SelectToken("ExDecimal")
                DiasEntrega = root2.SelectToken("DiasEntr")
                Peso = root2.SelectToken("Peso")
                Volumen = root2.SelectToken("Volumen")
                UndVol = root2.SelectToken("UndVol")
                EsReten = root2.SelectToken("EsReten")
                DiasTole = root2.SelectToken("DiasTole")

                Dim RsCodPro As DataTable

                ' The product code alone decides between insert and update.
                RsCodPro = HacerQuery("SELECT * from SAPROD WHERE CodProd = '" + ComillasSql(TxtCodProd) + "' ", CadenaConex)

                ' New codes get every downloaded field. Existing codes have only Descrip, Precio1
                ' to Precio3 and CostAct, CostPro and CostAnt rewritten, so stock, Compro and the
                ' other fields keep their local values.
                If RsCodPro.Rows.Count = 0 Then

                    ' Numeric values are sent as quoted text, such as '12.75', so the database
                    ' converts them to its column types.
                    NonQuery("INSERT INTO SAPROD (CodProd,Descrip,CodInst,Activo,Descrip2,Descrip3,Refere,Marca,Unidad,UndEmpaq,CantEmpaq,Precio1,Precio2,PrecioU2,Precio3,PrecioU3" &
                             ",PrecioU,CostAct,CostPro,CostAnt,Existen,ExUnidad,ExistenCon,ExUnidadCon,Compro,Pedido,Minimo,Maximo,Tara,DEsComp,DEsComi,DEsSeri,DEsLote,DEsVence,EdoABP" &
                             ",EsPublish,EsImport,EsExento,EsEnser,EsOferta,EsPesa,EsEmpaque,ExDecimal,DiasEntr,Peso,Volumen,UndVol,EsReten,DiasTole) VALUES ('" & ComillasSql(TxtCodProd) & "','" & ComillasSql(TxtDescrip1) & "','" & TxtCodInst & "','" & Destacado &
                             "','" & ComillasSql(Descrip2) & "','" & ComillasSql(Descrip3) & "','" & ComillasSql(TxtRefere) & "','" & ComillasSql(CodMarc) & "','" & ComillasSql(CodUnid) & "','" & ComillasSql(UndEmpaq) & "','" & Replace(CantEmpaq, ",", ".") & "','" & Replace(PrecioBs, ",", ".") &
                             "','" & Replace(PrecioMay, ",", ".") & "','" & Replace(PrecioProU, ",", ".") &
                             "','" & Replace(PrecioMenor, ",", ".") & "','" & Replace(PrecioU3, ",", ".") &
                             "','" & Replace(PrecioU, ",", ".") & "','" & Replace(CostAct, ",", ".") &
                             "','" & Replace(CostPro, ",", ".") & "','" & Replace(CostAnt, ",", ".") &
                             "','" & Replace(Existen, ",", ".") & "','" & Replace(ExUnidad, ",", ".") &
                             "','" & Replace(StockEsp, ",", ".") & "','" & Replace(StockNoAp, ",", ".") &
                             "','" & Replace(Compro, ",", ".") & "','" & Replace(Pedido, ",", ".") &
                             "','" & Replace(Minimo, ",", ".") & "','" & Replace(Maximo, ",", ".") &
                             "','" & Replace(Tara, ",", ".") &
                             "','" & DescuCG & "','" & DEsComi & "','" & DEsSeri & "','" & UltDescu & "','" & FlagPro & "','" & ComillasSql(PresentExcel) & "','" & EsPublish & "','" & EsImport &
                             "','" & EsExento & "','" & EsEnser & "','" & EsOferta & "','" & EsPesa & "','" & EsEmpaque & "','" & ExDecimal & "','" & DiasEntrega &
                             "','" & Replace(Peso, ",", ".") & "','" & Replace(Volumen, ",", ".") & "','" & ComillasSql(UndVol) & "','" & EsReten & "','" & DiasTole & "')", CadenaConex)

                Else

                    'Precios
                    NonQuery("UPDATE SAPROD SET Descrip='" + ComillasSql(TxtDescrip1) + "',Precio1='" + Replace(PrecioBs, ",", ".") + "',Precio2='" + Replace(PrecioMay, ",", ".") + "',Precio3='" + Replace(PrecioMenor, ",", ".") +
                             "',CostAct='" + Replace(CostAct, ",", ".") + "',CostPro='" + Replace(CostPro, ",", ".") + "',CostAnt='" + Replace(CostAnt, ",", ".") + "' WHERE CodProd='" + ComillasSql(TxtCodProd) + "' ", CadenaConex)

                End If

            Next

            ' This log row is written only when every product was processed without an exception.
            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('DOWNLOAD TABLA SAPROD','" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "')", CadenaConex)

        Catch ex As Exception

            ' An exception from any product ends the loop. Products written before it stay
            ' written, and only the message is logged.
            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" + ComillasSql(ex.Message) + "','" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "')", CadenaConex)

        End Try

    End Sub

    ''' <summary>
    ''' Downloads the dollar price list and writes it to SAPROD_10, keyed by CodProd. Unlike SAPROD,
    ''' an existing row has every downloaded column overwritten. Any exception stops the rest of the
    ''' batch.
    ''' </summary>
    Private Sub Download_Saprod10()

        Try
            Dim url As String = varUrl + "DownloadSaprod10Ws"
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

            Dim request As WebRequest = WebRequest.Create(url)
            request.Proxy = WebRequest.GetSystemWebProxy()
            request.Method = "GET"

            Dim stream As Stream = request.GetResponse().GetResponseStream()
            Dim reader As StreamReader = New StreamReader(stream)
            ' As with the other downloads, the array must arrive on a single line.
            Dim text As String = reader.ReadLine()
            reader.Close()

            Dim obj As Object
            obj = JsonConvert.DeserializeObject(Of Object)(text)

            Dim CodProd As String
            Dim Dolar, Pvpdolar1, Pvpdolar2, Pvpdolar3, Costodolar As Double
            Dim Fecha As String
            Dim CodUsua As String
            Dim PvpdolarU1, PvpdolarU2, PvpdolarU3 As Double
            Dim i As Integer

            CodProd = ""
            Dolar = 0
            Pvpdolar1 = 0
            Pvpdolar2 = 0
            Pvpdolar3 = 0
            Costodolar = 0
            Fecha = ""
            CodUsua = ""
            PvpdolarU1 = 0
            PvpdolarU2 = 0
            PvpdolarU3 = 0
            i = 0

            For Each item2 As Object In obj

                i = i + 1

                Dim root2 As JObject = JObject.Parse(item2.ToString())
                CodProd = root2.SelectToken("CodProd")
                Dolar = root2.SelectToken("Dolar")
                Pvpdolar1 = root2.SelectToken("Pvpdolar1")
                Pvpdolar2 = root2.SelectToken("Pvpdolar2")
                Pvpdolar3 = root2.SelectToken("Pvpdolar3")
                Costodolar = root2.SelectToken("Costodolar")
                ' Fecha is stored as the text received, with its quotes doubled, and no date
                ' parsing happens here.
                Fecha = root2.SelectToken("Fecha")
                CodUsua = root2.SelectToken("CodUsua")
                PvpdolarU1 = root2.SelectToken("PvpdolarU1")
                PvpdolarU2 = root2.SelectToken("PvpdolarU2")
                PvpdolarU3 = root2.SelectToken("PvpdolarU3")

                Dim RsCodPro As DataTable

                ' The row is inserted when CodProd is absent and updated otherwise.
                RsCodPro = HacerQuery("SELECT * from SAPROD_10 WHERE CodProd = '" + ComillasSql(CodProd) + "' ", CadenaConex)

                If RsCodPro.Rows.Count = 0 Then

                    NonQuery("INSERT INTO SAPROD_10 (CodProd,Dolar,Pvpdolar1,Pvpdolar2,Pvpdolar3,Costodolar,Fecha,CodUsua,PvpdolarU1,PvpdolarU2,PvpdolarU3) VALUES ('" + ComillasSql(CodProd) + "','" + Replace(Dolar, ",", ".") +
                             "','" + Replace(Pvpdolar1, ",", ".") + "','" + Replace(Pvpdolar2, ",", ".") +
                             "','" + Replace(Pvpdolar3, ",", ".") + "','" + Replace(Costodolar, ",", ".") +
                             "','" + ComillasSql(Fecha) + "','" + ComillasSql(CodUsua) +
                             "','" + Replace(PvpdolarU1, ",", ".") + "','" + Replace(PvpdolarU2, ",", ".") +
                             "','" + Replace(PvpdolarU3, ",", ".") + "')", CadenaConex)

                Else

                    ' Every column except CodProd is replaced with the downloaded value.
                    NonQuery("UPDATE SAPROD_10 SET Dolar='" + Replace(Dolar, ",", ".") +
                            "',Pvpdolar1='" + Replace(Pvpdolar1, ",", ".") +
                            "',Pvpdolar2='" + Replace(Pvpdolar2, ",", ".") +
                            "',Pvpdolar3='" + Replace(Pvpdolar3, ",", ".") +
                            "',Costodolar='" + Replace(Costodolar, ",", ".") +
                            "',Fecha='" + ComillasSql(Fecha) +
                            "',CodUsua='" + ComillasSql(CodUsua) +
                            "',PvpdolarU1='" + Replace(PvpdolarU1, ",", ".") +
                            "',PvpdolarU2='" + Replace(PvpdolarU2, ",", ".") +
                            "',PvpdolarU3='" + Replace(PvpdolarU3, ",", ".") +
                            "' WHERE CodProd='" + ComillasSql(CodProd) + "' ", CadenaConex)

                End If

            Next

            ' This log row is written only after the whole list was processed.
            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('DOWNLOAD TABLA SAPROD_10','" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "')", CadenaConex)

        Catch ex As Exception

            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" + ComillasSql(ex.Message) + "','" + Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") + "')", CadenaConex)

        End Try

    End Sub

    ''' <summary>
    ''' Downloads alternate codes and inserts each one whose CodAlte is not yet in SACLIE's
    ''' counterpart table SACODBAR. An existing CodAlte keeps its current CodProd, even if the
    ''' download links it to another product.
    ''' </summary>
    Private Sub Download_Sacodbar()

        Try
            Dim url As String = varUrl + "DownloadSacodbarWs"
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

            Dim request As WebRequest = WebRequest.Create(url)
            request.Proxy = WebRequest.GetSystemWebProxy()
            request.Method = "GET"

            Dim stream As Stream = request.GetResponse().GetResponseStream()
            Dim reader As StreamReader = New StreamReader(stream)
            Dim text As String = reader.ReadLine()
            reader.Close()

            Dim obj As Object
            obj = JsonConvert.DeserializeObject(Of Object)(text)

            Dim CodAlte, CodProd As String
            Dim i As Integer
            CodAlte = ""
            CodProd = ""
            i = 0

            For Each item2 As Object In obj

                i = i + 1

                Dim root2 As JObject = JObject.Parse(item2.ToString())
                CodAlte = root2.SelectToken("CodAlte")
                CodProd = root2.SelectToken("CodProd")

                ' CodAlte alone is the existence check, and one code can point to one product
                ' only.
                If HacerQuery("SELECT * from SACODBAR WHERE CodAlte = '" + ComillasSql(CodAlte) + "' ", CadenaConex).Rows.Count = 0 Then

                    NonQuery("INSERT INTO SACODBAR (CodAlte,CodProd) VALUES ('" + ComillasSql(CodAlte) + "','" + ComillasSql(CodProd) + "')", CadenaConex)

                End If

            Next

            ' Here the date is DateTime.Now concatenated directly, so its text follows the current
            ' culture's default format rather than dd/MM/yyyy HH:mm:ss as in the other log rows.
            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('DOWNLOAD SACODBAR','" & DateTime.Now & "')", CadenaConex)

        Catch ex As Exception

            ' As in the other downloads, an exception ends the loop and only its message is
            ' logged.
            HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & ComillasSql(ex.Message) & "','" & DateTime.Now & "')", CadenaConex)

        End Try

    End Sub

End Class
