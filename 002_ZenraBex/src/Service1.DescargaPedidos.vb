Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Service1
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Downloads pending orders from the web service as one JSON array and writes each order into
    ''' the local tables. For each order it adds any embedded customer missing from SACLIE and
    ''' creates the SAFACT header only when the TipoFac/NumeroD pair is new. It then inserts the
    ''' SAITEMFAC lines, reserving stock for "E" documents. It finishes by calling confirmacion or
    ''' undoing everything. Each order runs in its own Try, so a failure is logged and the loop
    ''' moves on to the next order.
    ''' </summary>
    Private Sub DownloadPedidosWs()
        Try

            ' The endpoint name is appended to varUrl with no separator, so varUrl must already
            ' end where a path segment can begin.
            Dim urlws As String = varUrl + "DownloadPedidosWs"

            ' ServicePointManager settings are process-wide. Setting them here before
            ' WebRequest.Create affects this request and every later request the service makes.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
            Dim httpRequest As WebRequest = WebRequest.Create(urlws)
            httpRequest.Proxy = WebRequest.GetSystemWebProxy()
            httpRequest.Method = "GET"
            ' Timeout is in milliseconds: 1,000,000 ms is about 16.7 minutes. The product
            ' downloads set no Timeout and so keep WebRequest's default of 100 seconds.
            httpRequest.Timeout = 1000000
            ' GetResponse throws a WebException for error statuses or timeouts. That exception
            ' lands in the outer Catch, so no order is processed on that run.
            Dim dataStream As Stream = httpRequest.GetResponse().GetResponseStream()

            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As Object
            ' Only the first line of the body is read, so the whole JSON array must arrive on one
            ' line. For a JSON array, DeserializeObject(Of Object) yields a JArray, whose elements
            ' the For Each below walks.
            responseFromServer = JsonConvert.DeserializeObject(Of Object)(reader.ReadLine)
            reader.Close()

            ' These are declared outside the loop, so they hold the previous order's values until
            ' overwritten. numerod lives here so the per-order Catch can name the order in its log
            ' row.
            Dim CodUsuario As String = ""
            Dim CodCliente As String = ""
            Dim Nombre As String = ""
            Dim BaseImponible As Double = 0
            Dim Factor As Double = 0
            Dim Iva As Double = 0
            Dim tipofac As String = ""
            Dim numerod As String = ""
            Dim aItems As JToken
            Dim CodVend As String = ""
            Dim Notas1 As String = ""
            Dim Notas2 As String = ""
            Dim Notas3 As String = ""
            Dim Notas4 As String = ""
            Dim Notas5 As String = ""
            Dim Notas6 As String = ""
            Dim Notas7 As String = ""
            Dim Notas8 As String = ""
            Dim Notas9 As String = ""
            Dim Notas10 As String = ""
            Dim DesctoP As Double = 0
            Dim aSaclie As JToken

            Dim nItems As Integer = 0

            For Each item In responseFromServer
                Try


                    nItems = nItems + 1

                    ' Each element is reparsed from its JSON text. For a missing key SelectToken
                    ' returns Nothing, and a Nothing string later concatenated with & is written
                    ' as empty text.
                    Dim JResult As JObject = JObject.Parse(item.ToString)
                    Dim ID As Integer = CType(JResult.SelectToken("id"), Integer)
                    Dim Fecha As String = CType(JResult.SelectToken("fecha"), String)
                    Dim nropedido As String = CType(JResult.SelectToken("nropedido"), String)
                    CodCliente = CType(JResult.SelectToken("codclie"), String)
                    Nombre = CType(JResult.SelectToken("cliente"), String)
                    BaseImponible = CType(JResult.SelectToken("baseimponible"), Double)
                    Factor = CType(JResult.SelectToken("factor"), Double)
                    Iva = CType(JResult.SelectToken("iva"), Double)
                    tipofac = CType(JResult.SelectToken("tipofac"), String)
                    numerod = CType(JResult.SelectToken("numerod"), String)
                    ' items and saclie are expected to be arrays. They are walked with For Each
                    ' below; if either key is absent, the loop over Nothing throws, and the
                    ' per-order Catch logs it.
                    aItems = DirectCast(JResult.SelectToken("items"), JToken)
                    CodUsuario = CType(JResult.SelectToken("codusuario"), String)
                    CodVend = CType(JResult.SelectToken("codvend"), String)
                    aSaclie = DirectCast(JResult.SelectToken("saclie"), JToken)
                    Notas1 = CType(JResult.SelectToken("Notas1"), String)
                    Notas2 = CType(JResult.SelectToken("Notas2"), String)
                    Notas3 = CType(JResult.SelectToken("Notas3"), String)
                    Notas4 = CType(JResult.SelectToken("Notas4"), String)
                    Notas5 = CType(JResult.SelectToken("Notas5"), String)
                    Notas6 = CType(JResult.SelectToken("Notas6"), String)
                    Notas7 = CType(JResult.SelectToken("Notas7"), String)
                    Notas8 = CType(JResult.SelectToken("Notas8"), String)
                    Notas9 = CType(JResult.SelectToken("Notas9"), String)
                    Notas10 = CType(JResult.SelectToken("Notas10"), String)
                    DesctoP = CType(JResult.SelectToken("desctop"), Double)

                    ' Single quotes are doubled because these values are spliced into quoted SQL
                    ' literals below, e.g. Casa D'Oro becomes Casa D''Oro.
                    Nombre = Replace(Nombre, "'", "''")
                    Notas1 = Replace(Notas1, "'", "''")
                    Notas2 = Replace(Notas2, "'", "''")
                    Notas3 = Replace(Notas3, "'", "''")
                    Notas4 = Replace(Notas4, "'", "''")
                    Notas5 = Replace(Notas5, "'", "''")
                    Notas6 = Replace(Notas6, "'", "''")
                    Notas7 = Replace(Notas7, "'", "''")
                    Notas8 = Replace(Notas8, "'", "''")
                    Notas9 = Replace(Notas9, "'", "''")
                    Notas10 = Replace(Notas10, "'", "''")
                    CodCliente = Replace(CodCliente, "'", "''")
                    CodUsuario = Replace(CodUsuario, "'", "''")
                    CodVend = Replace(CodVend, "'", "''")
                    tipofac = Replace(tipofac, "'", "''")
                    numerod = Replace(numerod, "'", "''")

                    ' These are declared per order and filled from each saclie element in turn.
                    ' The SAFACT header therefore takes Direc1, Direc2, Telef1 and ID3 from the
                    ' last element, and they stay empty when saclie is empty.
                    Dim RefClie1 As String = ""
                    Dim Descrip1 As String = "" 'Descrip
                    Dim Direc1 = "" 'Direc1
                    Dim Direc2 = "" 'Direc2
                    Dim Email = ""
                    Dim Telef1 = ""
                    Dim ID3 = ""

                    Dim TipoCli As Integer = 0
                    Dim TipoPVP As Integer = 0
                    Dim CodVend1 As String = ""
                    Dim EsCredito As Integer = 0
                    Dim LimiteCred As Double = 0
                    Dim DiasCred As Integer = 0

                    ' A customer is inserted only when its code is not already in SACLIE. Existing
                    ' customers are left as they are, even if the downloaded data differs.
                    For Each item1 In aSaclie
                        Dim JResult1 As JObject = JObject.Parse(item1.ToString)
                        RefClie1 = CType(JResult1.SelectToken("codclie"), String)

                        Descrip1 = CType(JResult1.SelectToken("descrip"), String)
                        Direc1 = CType(JResult1.SelectToken("direccion"), String)
                        Direc2 = CType(JResult1.SelectToken("direccion2"), String)
                        Email = CType(JResult1.SelectToken("email"), String)
                        Telef1 = CType(JResult1.SelectToken("telef"), String)
                        ID3 = CType(JResult1.SelectToken("rif"), String)

                        TipoCli = CType(JResult1.SelectToken("tipocli"), Integer)
                        TipoPVP = CType(JResult1.SelectToken("tipopvp"), Integer)
                        CodVend1 = CType(JResult1.SelectToken("codvend"), String)
                        EsCredito = CType(JResult1.SelectToken("escredito"), Integer)
                        LimiteCred = CType(JResult1.SelectToken("limitecred"), Double)
                        DiasCred = CType(JResult1.SelectToken("diascred"), Integer)

                        ' The address is cut to 60 characters before the quotes are doubled. The
                        ' stored value therefore stays within 60 characters, and a doubled quote
                        ' is never split in half by the cut.
                        Direc1 = Replace(Mid(Direc1, 1, 60), "'", "''")
                        Direc2 = Replace(Mid(Direc2, 1, 60), "'", "''")
                        Descrip1 = Replace(Descrip1, "'", "''")
                        Email = Replace(Email, "'", "''")
                        Telef1 = Replace(Telef1, "'", "''")
                        ID3 = Replace(ID3, "'", "''")
                        RefClie1 = Replace(RefClie1, "'", "''")
                        CodVend1 = Replace(CodVend1, "'", "''")

                        Dim dtSaClie As DataTable = BaseDatos.HacerQuery("SELECT * from SACLIE WHERE CodClie = '" & RefClie1 & "'", CadenaConex)
                        If dtSaClie.Rows.Count = 0 Then
                            ' Activo is fixed to '1' and FechaE to the server's GETDATE(). CStr
                            ' uses the current culture, so a comma decimal separator is swapped
                            ' for a dot: a LimiteCred of 1500,5 is sent as '1500.5'.
                            Dim resinsert As Boolean = BaseDatos.NonQuery("INSERT INTO SACLIE (CodClie,Descrip,ID3,Direc1,Direc2,Activo,Telef,Email,FechaE,TipoCli,TipoPVP,CodVend,EsCredito,LimiteCred,DiasCred) " &
                                                  "VALUES ('" & RefClie1 & "','" & Descrip1 & "','" & ID3 & "','" & Direc1 & "','" & Direc2 & "','1','" & Telef1 & "','" & Email & "',GETDATE(),'" & TipoCli & "','" & TipoPVP & "','" & CodVend1 & "','" & EsCredito & "','" & Replace(CStr(LimiteCred), ",", ".") & "','" & DiasCred & "')", CadenaConex)
                            If resinsert Then
                                ' The log row is written only when the insert succeeded. Its Fecha
                                ' is text formatted dd/MM/yyyy HH:mm:ss, and the DataTable
                                ' returned by HacerQuery is not used.
                                Dim DTLog As DataTable = BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('CLIENTE CREADO EN SAINT','" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                            End If

                        End If
                    Next

                    ' The header total is the base plus the tax, e.g. 100 + 16 = 116. That sum
                    ' goes to MtoTotal, Contado and CancelT; Monto, TGravable and TotalPrd take
                    ' the base, and MtoTax takes Iva.
                    Dim total As Double = BaseImponible + Iva

                    ' TipoFac plus NumeroD identifies a document. When the pair already exists,
                    ' the whole order is skipped and only "DOCUMENTO YA EXISTE" is logged, so
                    ' downloading the same order again creates no duplicate.
                    Dim dtSafact As DataTable = BaseDatos.HacerQuery("SELECT * from SAFACT WHERE TipoFac = '" & tipofac & "' AND NumeroD='" & numerod & "' ", CadenaConex)
                    If dtSafact.Rows.Count = 0 Then
                        ' CodSucu '00000', CodEsta 'WEB', Signo 1 and CodUbic '01' are fixed, and
                        ' FechaT, FechaI, FechaE and FechaV all take GETDATE(). Factor and the
                        ' amounts are unquoted numbers with the decimal comma turned into a dot.
                        Dim SQLINSERT As String = "INSERT INTO SAFACT (TipoFac,NumeroD,CodSucu,CodEsta,CodUsua,Signo,FechaT,Factor,CodClie,CodVend,CodUbic,Descrip,Direc1,Direc2,Telef,ID3,Monto,MtoTax,TGravable,FechaI,FechaE,FechaV,MtoTotal,Contado,CancelT,TotalPrd,Notas1,Notas2,Notas3,Notas4,Notas5,Notas6,Notas7,Notas8,Notas9,Notas10,DesctoP) " &
                        "VALUES ('" & tipofac & "','" & numerod & "','00000','WEB','" & CodUsuario & "','1',GETDATE()," & Replace(CStr(Factor), ",", ".") & ",'" & CodCliente & "','" & CodVend & "','01','" & Nombre & "','" & Direc1 & "','" & Direc2 & "','" & Telef1 & "','" & ID3 & "'," & Replace(CStr(BaseImponible), ",", ".") & "," & Replace(CStr(Iva), ",", ".") & "," & Replace(CStr(BaseImponible), ",", ".") & ",GETDATE(),GETDATE(),GETDATE()," & Replace(CStr(total), ",", ".") & "," & Replace(CStr(total), ",", ".") & "," & Replace(CStr(total), ",", ".") & "," & Replace(CStr(BaseImponible), ",", ".") & ",'" & Notas1 & "','" & Notas2 & "','" & Notas3 & "','" & Notas4 & "','" & Notas5 & "','" & Notas6 & "','" & Notas7 & "','" & Notas8 & "','" & Notas9 & "','" & Notas10 & "'," & Replace(CStr(DesctoP), ",", ".") & " )"
                        ' The complete statement text is written to the service log before it
                        ' runs.
                        ModulePrincipal.RegistrarLog(SQLINSERT)

                        ' The lines are written only after the header insert reports success. On
                        ' failure, the Else branch logs the text from BaseDatos.UltimoErrorSQL.
                        Dim resinsert As Boolean = BaseDatos.NonQuery(SQLINSERT, CadenaConex)
                        If resinsert Then
                            Dim DTLog As DataTable = BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('DOCUMENTO CREADO: " & numerod & "'  ,'" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                            Dim CodProd As String = ""
                            Dim CodUbic As String = ""
                            Dim Descrip As String = ""
                            Dim Descrip2 As String = ""
                            Dim Descrip3 As String = ""
                            Dim Descrip4 As String = ""
                            Dim Descrip5 As String = ""
                            Dim Descrip6 As String = ""
                            Dim Descrip7 As String = ""
                            Dim Descrip8 As String = ""
                            Dim Descrip9 As String = ""
                            Dim Descrip10 As String = ""
                            Dim Cantidad As Double = 0
                            Dim PrecioT As Double = 0
                            Dim PrecioU As Double = 0
                            Dim Iva2 As Double = 0
                            Dim Nro As Integer = 0
                            Dim Existen As Double = 0
                            Dim EsServ As String = ""
                            Dim UsaServ As String = ""
                            Dim Precio As String = ""
                            Dim EsExento As String = "0"
                            Dim EsUnidad As String = ""
                            Dim DEsLote As String = "0"
                            Dim DEsSeri As String = "0"
                            Dim Descto As Double = 0
                            ' Sigue turns False as soon as any line insert fails, and Falla keeps
                            ' only the first error text. Comprometidos holds the JSON of every
                            ' line whose stock was reserved, so a rollback can reverse those lines
                            ' and no others.
                            Dim Sigue As Boolean = True
                            Dim Falla As String = ""
                            Dim Comprometidos As New List(Of JObject)


                            ' Nro numbers the lines from 1 in array order and is stored as
                            ' NroLinea.
                            For Each item2 In aItems
                                Nro = Nro + 1
                                ' Each line starts from the defaults, so a service line or a product missing
                                ' from SAPROD takes nothing from the line before it.
                                EsExento = "0"
                                DEsLote = "0"
                                Existen = 0
                                ' Each line is reparsed from its JSON text. Its string fields have
                                ' their quotes doubled below for the concatenated SAITEMFAC
                                ' insert.
                                Dim JItems As JObject = JObject.Parse(item2.ToString)
                                CodProd = CType(JItems.SelectToken("codprod"), String)
                                CodUbic = CType(JItems.SelectToken("codubic"), String)
                                Descrip = CType(JItems.SelectToken("descrip"), String)
                                Descrip2 = CType(JItems.SelectToken("Descrip2"), String)
                                Descrip3 = CType(JItems.SelectToken("Descrip3"), String)
                                Descrip4 = CType(JItems.SelectToken("Descrip4"), String)
                                Descrip5 = CType(JItems.SelectToken("Descrip5"), String)
                                Descrip6 = CType(JItems.SelectToken("Descrip6"), String)
                                Descrip7 = CType(JItems.SelectToken("Descrip7"), String)
                                Descrip8 = CType(JItems.SelectToken("Descrip8"), String)
                                Descrip9 = CType(JItems.SelectToken("Descrip9"), String)
                                Descrip10 = CType(JItems.SelectToken("Descrip10"), String)
                                Cantidad = CType(JItems.SelectToken("cantidad"), Double)
                                PrecioT = CType(JItems.SelectToken("preciot"), Double)
                                PrecioU = CType(JItems.SelectToken("preciou"), Double)
                                Iva2 = CType(JItems.SelectToken("iva"), Double)
                                EsServ = CType(JItems.SelectToken("EsServ"), String)
                                UsaServ = CType(JItems.SelectToken("UsaServ"), String)
                                Precio = CType(JItems.SelectToken("precio"), String)
                                EsUnidad = CType(JItems.SelectToken("esunid"), String)
                                DEsSeri = CType(JItems.SelectToken("DEsSeri"), String)
                                Descto = CType(JItems.SelectToken("descto"), Double)

                                Descrip = Replace(Descrip, "'", "''")
                                Descrip2 = Replace(Descrip2, "'", "''")
                                Descrip3 = Replace(Descrip3, "'", "''")
                                Descrip4 = Replace(Descrip4, "'", "''")
                                Descrip5 = Replace(Descrip5, "'", "''")
                                Descrip6 = Replace(Descrip6, "'", "''")
                                Descrip7 = Replace(Descrip7, "'", "''")
                                Descrip8 = Replace(Descrip8, "'", "''")
                                Descrip9 = Replace(Descrip9, "'", "''")
                                Descrip10 = Replace(Descrip10, "'", "''")
                                CodProd = Replace(CodProd, "'", "''")
                                CodUbic = Replace(CodUbic, "'", "''")
                                EsServ = Replace(EsServ, "'", "''")
                                UsaServ = Replace(UsaServ, "'", "''")
                                Precio = Replace(Precio, "'", "''")
                                EsUnidad = Replace(EsUnidad, "'", "''")
                                DEsSeri = Replace(DEsSeri, "'", "''")


                                ' Only products (EsServ "0") are looked up in SAPROD. For a line
                                ' sold in units (esunid "1"), ExUnidad is taken as the existing
                                ' quantity, otherwise Existen; that value goes to ExistAnt.
                                ' Services keep Existen 0, EsExento "0" and DEsLote "0".
                                If EsServ = "0" Then
                                    Dim dtSAPROD As DataTable = BaseDatos.HacerQuery("SELECT Existen,ExUnidad,EsExento,DEsLote from SAPROD WHERE CodProd = '" & CodProd & "' ", CadenaConex)
                                    If dtSAPROD.Rows.Count > 0 Then
                                        EsExento = dtSAPROD.Rows(0).Item("EsExento")
                                        DEsLote = dtSAPROD.Rows(0).Item("DEsLote")
                                        If EsUnidad = "1" Then
                                            Existen = dtSAPROD.Rows(0).Item("ExUnidad")
                                        Else
                                            Existen = dtSAPROD.Rows(0).Item("Existen")
                                        End If

                                        ' Only "E" documents reserve stock. A unit line adds
                                        ' Cantidad to SAEXIS.UnidCom for its product and location.
                                        ' Any other line adds it to SAPROD.Compro and to
                                        ' SAEXIS.CantCom. The quantity is sent as quoted text,
                                        ' e.g. '2.5'.
                                        If tipofac = "E" Then
                                            If EsUnidad = "1" Then
                                                Dim resActualizar As Boolean = BaseDatos.NonQuery("UPDATE SAEXIS SET UnidCom = (UnidCom+'" & Replace(CStr(Cantidad), ",", ".") & "') WHERE CodProd = '" & CodProd & "' AND CodUbic = '" & CodUbic & "' ", CadenaConex)
                                            Else
                                                Dim resActualizar As Boolean = BaseDatos.NonQuery("UPDATE SAPROD SET Compro = (Compro+'" & Replace(CStr(Cantidad), ",", ".") & "') WHERE CodProd = '" & CodProd & "' ", CadenaConex)
                                                Dim resActualizar2 As Boolean = BaseDatos.NonQuery("UPDATE SAEXIS SET CantCom = (CantCom+'" & Replace(CStr(Cantidad), ",", ".") & "') WHERE CodProd = '" & CodProd & "' AND CodUbic = '" & CodUbic & "' ", CadenaConex)
                                            End If
                                            ' The parsed line is kept so the rollback below can
                                            ' subtract the same quantity from the same counters.
                                            Comprometidos.Add(JItems)

                                        End If
                                    End If
                                End If


                                ' OTipo and ONumero repeat the document's own type and number.
                                ' TotalItem takes preciot and Precio takes preciou. PriceO is
                                ' preciou minus descto, e.g. 10 - 1.5 = 8.5. TipoPVP takes the
                                ' item's "precio" text and MtoTax its iva.
                                Dim insertItem As Boolean = BaseDatos.NonQuery("INSERT INTO SAITEMFAC (TipoFac,NumeroD,OTipo,ONumero,NroLinea,NroLineaC,CodItem,CodUbic,CodVend,Descrip1,Descrip2,Descrip3,Descrip4,Descrip5,Descrip6,Descrip7,Descrip8,Descrip9,Descrip10,Signo,CantMayor,Cantidad,CantidadO,ExistAnt,TotalItem,Precio,FechaE,CodSucu,MtoTax,PriceO,TipoPVP,EsServ,EsExento,UsaServ,EsUnid,DEsLote,DEsSeri,Descto) " &
                            "VALUES ('" & tipofac & "','" & numerod & "','" & tipofac & "','" & numerod & "','" & Nro & "','0','" & CodProd & "','" & CodUbic & "','" & CodVend & "','" & Descrip & "','" & Descrip2 & "','" & Descrip3 & "','" & Descrip4 & "','" & Descrip5 & "','" & Descrip6 & "','" & Descrip7 & "','" & Descrip8 & "','" & Descrip9 & "','" & Descrip10 & "','1','1','" & Replace(CStr(Cantidad), ",", ".") & "','0','" & Replace(CStr(Existen), ",", ".") & "','" & Replace(CStr(PrecioT), ",", ".") & "','" & Replace(CStr(PrecioU), ",", ".") & "',GETDATE(),'00000','" & Replace(CStr(Iva2), ",", ".") & "','" & Replace(CStr(PrecioU + (Descto * -1)), ",", ".") & "','" & Precio & "','" & EsServ & "','" & EsExento & "','" & UsaServ & "', '" & EsUnidad & "','" & DEsLote & "','" & DEsSeri & "','" & Replace(CStr(Descto), ",", ".") & "')", CadenaConex)
                                ' A failed line does not stop the loop, so every line is
                                ' attempted; only the first error is kept for the log.
                                If insertItem = False Then
                                    Sigue = False
                                    If Falla = "" Then
                                        Falla = BaseDatos.UltimoErrorSQL
                                    End If
                                End If
                            Next

                            ' confirmacion runs only when every line insert succeeded.
                            If Sigue Then
                                Call confirmacion(tipofac, numerod)

                            Else
                                ' A failed order leaves nothing behind: its stock commitments, lines and header
                                ' are undone, so the next download creates it again whole.
                                For Each Linea As JObject In Comprometidos
                                    ' The saved JSON decides which counters were raised: esunid
                                    ' "1" means UnidCom, anything else means CantCom and Compro.
                                    ' The SAEXIS update subtracts zero from the counter that was
                                    ' not touched. For example, a unit line of 3 gives UnidCom - 3
                                    ' and CantCom - 0.
                                    Dim Unidades As Boolean = CStr(Linea("esunid")) = "1"
                                    Dim Cant As Double = CType(Linea("cantidad"), Double)
                                    ' The quantity and keys come from the raw JSON here rather
                                    ' than the quote-doubled copies, because parameters need no
                                    ' escaping.
                                    BaseDatos.NonQuery("UPDATE SAEXIS SET UnidCom = UnidCom - @Unid, CantCom = CantCom - @Cant WHERE CodProd = @CodProd AND CodUbic = @CodUbic", CadenaConex,
                                                       New SqlClient.SqlParameter("@Unid", If(Unidades, Cant, 0)), New SqlClient.SqlParameter("@Cant", If(Unidades, 0, Cant)),
                                                       New SqlClient.SqlParameter("@CodProd", CStr(Linea("codprod"))), New SqlClient.SqlParameter("@CodUbic", CStr(Linea("codubic"))))
                                    If Not Unidades Then BaseDatos.NonQuery("UPDATE SAPROD SET Compro = Compro - @Cant WHERE CodProd = @CodProd", CadenaConex, New SqlClient.SqlParameter("@Cant", Cant), New SqlClient.SqlParameter("@CodProd", CStr(Linea("codprod"))))
                                Next
                                ' Lines are deleted before the header. The keys are taken from the
                                ' raw JSON because the quote-doubled numerod would not match the
                                ' stored value when passed as a parameter.
                                For Each Tabla As String In {"SAITEMFAC", "SAFACT"}
                                    BaseDatos.NonQuery("DELETE FROM " & Tabla & " WHERE TipoFac = @TipoFac AND NumeroD = @NumeroD", CadenaConex, New SqlClient.SqlParameter("@TipoFac", CStr(JResult("tipofac"))), New SqlClient.SqlParameter("@NumeroD", CStr(JResult("numerod"))))
                                Next
                                ' The log records the first line error collected in Falla.
                                Dim DTLog2 As DataTable = BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('PROBLEMAS AL CREAR " & numerod & ": " & Replace(Falla, "'", "''") & "'  ,'" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                            End If

                        Else
                            ' When the header insert fails, no lines or reservations exist yet, so
                            ' only the error is logged.
                            Dim DTLog As DataTable = BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('PROBLEMAS AL CREAR " & numerod & ": " & Replace(BaseDatos.UltimoErrorSQL, "'", "''") & "'  ,'" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                        End If
                    Else
                        ' Nothing is written for an existing document apart from this log row.
                        Dim DTLog As DataTable = BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('DOCUMENTO YA EXISTE: " & numerod & "'  ,'" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)

                    End If
                Catch ex As Exception
                    ' The per-order catch logs the message and the loop continues. Rows already
                    ' written for this order before the exception, such as customers, header,
                    ' lines or reservations, stay as they are.
                    Dim DTLog As DataTable = BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('ERROR EN PEDIDO " & numerod & ": " & Replace(ex.Message, "'", "''") & "'  ,'" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
                End Try
            Next

        Catch ex As Exception
            ' The outer catch handles failures in the request, the read or the deserialization,
            ' and logs them to both the service log and the log table.
            Call ModulePrincipal.RegistrarLog("Pedidos Exception: " + ex.Message)
            BaseDatos.HacerQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES ('" & Replace(ex.Message, "'", "''") & "','" & Format(DateTime.Now, "dd/MM/yyyy HH:mm:ss") & "')", CadenaConex)
        End Try
    End Sub

End Class
