Imports System
Imports System.IO
Imports System.Data.SqlClient
Imports System.Net
Imports System.Text
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json.Linq

''' <summary>
''' Holds the program's shared state as public module fields and offers helpers that fill them from
''' files, SQL Server and a web licensing service. At startup, LeerArchivoConfiguracionBD builds
''' CadenaConex from configuracion.ini, or opens frmBdConex when the file is missing or unreadable,
''' and BuscarDatosSaint then loads company name, serial and factors through that connection. The
''' license routines build their request URL from UrlWeb, CodUsuarioWEB, NombreSaint and LicSaint,
''' so those must be set before calling them, and they store dates in the registry encrypted twice.
''' ConfiguracionEmpresasBD switches to a branch by building CadenaConexSucursal, which the tax,
''' field, commission and stock lookups then query. Every query goes through HacerQuery or NonQuery,
''' and results are copied into a local DataTable before use.
''' </summary>
Module ModulePrincipal

    ''' <summary>
    ''' These three are set by ValidarLicenciaWEB and VerificarSerial: activation and expiry come
    ''' from the web response, and the day comes from the SQL Server clock, not the workstation.
    ''' </summary>
    Public FechaActivacionWEB As DateTime
    Public FechaVencimientoWEB As DateTime
    Public FechaDiaWEB As DateTime
    Public strSqlSelect As Data.SqlClient.SqlCommand

    ''' <summary>
    ''' Native report routine loaded from a fixed DLL path; every argument is passed ByRef as String
    ''' and the result comes back as a raw IntPtr the caller has to interpret.
    ''' </summary>
    Public Declare Function ImprimirRPT Lib "C:\DsPrecios\PrnReports.dll" (ByRef CadConex As String, ByRef X As String, ByRef NombreReporte As String, ByRef Destino As String, ByRef Valor As String, ByRef CamposSolicitados As String, ByRef ValorConsultado As String, ByRef OperadorConsulta As String, ByRef TipoConsulta As String) As IntPtr

    ''' <summary>
    ''' Filled from configuracion.ini by LeerArchivoConfiguracionBD, but ConfiguracionEmpresasBD
    ''' overwrites them with branch values, so afterwards they describe the branch database.
    ''' </summary>
    Public BDServer As String = ""
    Public BDName As String = ""
    Public BDUser As String = ""
    Public BDpass As String = ""
    Public BDPort As String = ""
    Public BDDepo As String = ""
    Public BDCodDepo As String = ""
    ''' <summary>
    ''' Declared without As, so these hold Object; CadenaConex points at the main database,
    ''' CadenaConexSucursal at the branch chosen in ConfiguracionEmpresasBD.
    ''' </summary>
    Public CadenaConex = ""
    Public CadenaConexSucursal = ""
    Public CadenaConexProbar = ""
    Public NombreSaint As String = ""
    Public LicSaint As String = ""
    Public VersionSaint As Integer = 0
    Public CodUsua As String = ""
    Public UsuarioSaint As String = ""
    ''' <summary>
    ''' Written by both BuscarDatosSaint and BuscarDatosSaintSuc; whichever ran last decides the
    ''' values.
    ''' </summary>
    Public Factor As Double = 0
    Public Factorm As Double = 0
    Public FactorSympli As Double = 0
    Public existesimply As Boolean = False
    Public varDatosMaquina As String = ""
    Public CodUsuarioWEB As Integer = 0
    ''' <summary>
    ''' Endpoint names are appended directly, so the base must end with a slash; BuscarUrlConex also
    ''' falls back to it.
    ''' </summary>
    Public UrlWeb As String = "http://licencias.example/"
    Public Cnn As New SqlConnection()


    'PARA LA IMPRESIÓN DEL TICKET 
    Public printerSerial As String = ""
    ''' <summary>
    ''' Loaded by LeerArchivoConfiguracionPrinter; printerTamaño defaults to 40 when missing.
    ''' </summary>
    Public printerUsb As String = ""
    Public printerTamaño As Integer = 0
    Public printerImpresora As String = ""

    Public Mnu_Actualizar As Boolean = False
    Public Mnu_Reportes As Boolean = False
    Public Mnu_Usuarios As Boolean = False
    Public Mnu_Activar As Boolean = False
    Public FechaActivacionWEB2 As String = ""
    Public FechaVencimientoWEB2 As String = ""
    Public FechaDiaWEB2 As String = ""
    Public varDiasActivos As Integer = 0
    Public BDIva As String = ""
    Public BDUSD As String = ""
    Public ActCompraChk As String = ""
    Public ActCxCChk As String = ""
    Public ActNeIvaChk As String = ""
    Public ActPresuChk As String = ""
    Public Impuesto As Double = 0
    Public tempDifTabla As String = ""
    Public LicSucursal As String = ""
    Public CanalInstalador As String = ""
    Public TasaAct As Double = 0
    ''' <summary>
    ''' Fifth line of configuracion.ini; the parameter of the same name in
    ''' CrearArchivoConfiguracionBD shadows it there.
    ''' </summary>
    Public varUrl As String = ""

    Public varDiasActivosSuc As Integer = 0
    Public DiasDisponiblesSuc As Integer = 0
    Public NombreSucursal As String = ""


    ''' <summary>
    ''' Reads the first SACONF row over the main connection; with no rows the previous values stay.
    ''' No DBNull check is made here, so a NULL column raises an InvalidCastException on assignment.
    ''' </summary>
    Public Sub BuscarDatosSaint()
        Dim dts As New DataTable
        Dim Consulta As String
        Consulta = "SELECT Descrip,Nroserial,Factor,FactorM,IdVersion FROM SACONF"

        dts = HacerQuery(Consulta, CadenaConex).Copy

        If dts.Rows.Count > 0 Then
            NombreSaint = dts.Rows(0)("Descrip")
            LicSaint = dts.Rows(0)("Nroserial")
            Factor = dts.Rows(0)("Factor")
            Factorm = dts.Rows(0)("Factorm")
            VersionSaint = dts.Rows(0)("IdVersion")


        End If

    End Sub

    ''' <summary>
    ''' Uses GETDATE so license dates follow the database server's clock; when the query yields no
    ''' row it falls back to the workstation time.
    ''' </summary>
    Public Function BuscarFechaLocal() As DateTime

        Dim dts As New DataTable
        Dim Consulta As String
        Consulta = "SELECT GETDATE() as Fecha"
        Dim Fecha As DateTime

        dts = HacerQuery(Consulta, CadenaConex).Copy
        If dts.Rows.Count > 0 Then

            Fecha = dts.Rows(0)("Fecha")

        Else

            ' Today and TimeOfDay are joined into text and implicitly converted back to DateTime
            ' under the current culture.
            Fecha = Today & " " & TimeOfDay

        End If

        Return Fecha

    End Function
    ''' <summary>
    ''' Reorders a fixed-width date to yyyy-MM-dd by character position. If the first four
    ''' characters are numeric, the input is read as yyyy?mm?dd (year 1-4, month 6-7, day last two);
    ''' otherwise as dd?mm?yyyy (year last four, month 4-5, day first two). Single-digit days or
    ''' months shift the positions and give wrong pieces.
    ''' </summary>
    Public Function FechaMysql(ByVal mskFecha As String) As String

        Dim Fecha As String

        If IsNumeric(Microsoft.VisualBasic.Left(mskFecha, 4)) = True Then

            Fecha = Microsoft.VisualBasic.Left(mskFecha, 4) & "-" & Mid(mskFecha, 6, 2) & "-" & Microsoft.VisualBasic.Right(mskFecha, 2)

        Else

            Fecha = Microsoft.VisualBasic.Right(mskFecha, 4) & "-" & Mid(mskFecha, 4, 2) & "-" & Microsoft.VisualBasic.Left(mskFecha, 2)

        End If

        FechaMysql = Fecha

        Return FechaMysql

    End Function

    Private strMAC As String = ""
    ''' <summary>
    ''' Late-bound WMI query (needs Option Strict Off); takes the MAC of the first IP-enabled
    ''' adapter and caches it in strMAC, so with no adapter it returns whatever strMAC already held,
    ''' initially empty.
    ''' </summary>
    Public Function ObtenerMac() As String

        Dim strComputer As String = "."
        Dim objWMIService As Object
        Dim wmiObjectSet As Object

        objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & strComputer & "\root\cimv2")
        wmiObjectSet = objWMIService.ExecQuery("Select * from Win32_NetworkAdapterConfiguration where IPEnabled=TRUE")

        For Each objWmi In wmiObjectSet
            strMAC = objWmi.MACAddress
            Exit For
        Next

        Return (strMAC)

    End Function

    Private path As String = Environment.CurrentDirectory & "\"

    ''' <summary>
    ''' Overwrites configuracion.ini with five lines in exactly the order LeerArchivoConfiguracionBD
    ''' reads them; changing the order or the Simple3Des key makes existing files unreadable.
    ''' </summary>
    Public Sub CrearArchivoConfiguracionBD(ByVal varBDServer As String, ByVal varBDName As String, ByVal varBDUser As String, ByVal varBDpass As String, ByVal varUrl As String)

        Dim Simple3Des As New Simple3Des("<ENCRYPTION_KEY>")
        Dim NewFileFullPath As String = Environment.CurrentDirectory & "\configuracion.ini"
        Dim sw As New StreamWriter(NewFileFullPath)
        sw.WriteLine(varBDServer)
        sw.WriteLine(varBDName)
        sw.WriteLine(varBDUser)
        ' Only the password is encrypted; the other lines are plain text.
        sw.WriteLine(Simple3Des.EncryptData(varBDpass))
        sw.WriteLine(varUrl)
        sw.Flush()
        sw.Close()

    End Sub

    Public Sub RegistrarLog(ByVal varMensaje As String)
        ' File.AppendText creates the file if absent, but the folder must already exist or it
        ' throws.
        Dim RutaLog As String = "C:\IxbeLio\Log_try.txt"
        Dim sw As StreamWriter = File.AppendText(RutaLog)
        sw.WriteLine(varMensaje)
        sw.Flush()
        sw.Close()
    End Sub

    ''' <summary>
    ''' Reads the five configuration lines and builds CadenaConex; a missing file or a failed read
    ''' or decrypt opens frmBdConex modally instead.
    ''' </summary>
    Public Sub LeerArchivoConfiguracionBD()

        Dim Simple3Des As New Simple3Des("<ENCRYPTION_KEY>")
        Dim IniFileFullPath As String = Environment.CurrentDirectory & "\configuracion.ini"

        If File.Exists(IniFileFullPath) = True Then


            Dim sr As New StreamReader(IniFileFullPath)

            Try
                BDServer = sr.ReadLine()
                BDName = sr.ReadLine()
                BDUser = sr.ReadLine()
                ' A corrupted or wrongly keyed password line makes DecryptData throw, which sends
                ' control to the Catch.
                BDpass = Simple3Des.DecryptData(sr.ReadLine())
                varUrl = sr.ReadLine()

            Catch err As Exception
                ' The reader is closed before the delete so the file is not locked; the file goes
                ' to the recycle bin rather than being removed outright.
                sr.Close()
                FileIO.FileSystem.DeleteFile(IniFileFullPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)

                Dim frmbd As New frmBdConex

                frmbd.ShowDialog()
            End Try

            ' Also runs after the Catch, so it is built from whatever the fields hold once the
            ' dialog closes.
            CadenaConex = "Data Source=" & BDServer & ";" &
                                      "Initial Catalog=" & BDName & ";" &
                                      "User ID =" & BDUser & ";" &
                                      "Password=" & BDpass + ""
            sr.Close()


        Else
            If File.Exists(IniFileFullPath) = False Then
                ' On this path the routine leaves CadenaConex unchanged.
                Dim frmbd As New frmBdConex

                frmbd.ShowDialog()


            End If
        End If


    End Sub

    ''' <summary>
    ''' Reads up to four lines: serial port, printer name, USB flag and ticket width. A blank or
    ''' missing fourth line gives 40, because in VB Nothing = "" is True; non-numeric text throws on
    ''' the implicit Integer conversion.
    ''' </summary>
    Public Sub LeerArchivoConfiguracionPrinter()

        Dim IniFileFullPath As String = Environment.CurrentDirectory & "\configprinter.ini"
        If File.Exists(IniFileFullPath) = True Then


            Dim sr As New StreamReader(IniFileFullPath)
            Dim varprinterTamaño As String = ""


            printerSerial = sr.ReadLine()
            printerImpresora = sr.ReadLine()
            printerUsb = sr.ReadLine()


            'CONDICIONAR SI ESTA VACIO LA VARIABLE PRINTERTAMAÑO EN EL ARCHIVO DE CONFIGURACION
            varprinterTamaño = sr.ReadLine()
            If varprinterTamaño = "" Then
                printerTamaño = 40
            Else
                printerTamaño = varprinterTamaño
            End If

            sr.Close()
        Else
            ' Placeholder texts shown when configprinter.ini does not exist.
            printerSerial = "Seleccione..."
            printerImpresora = "Seleccione una Impresora..."
            printerUsb = False
            printerTamaño = 40

        End If

    End Sub


    ''' <summary>
    ''' Sends a GET to the license endpoint and reads the first response line as a JSON array; the
    ''' loop keeps the values of the last element. Returns False when Error is "True" or on any
    ''' exception, and True after the dates are saved. The return type is Object holding a Boolean.
    ''' </summary>
    Public Function ValidarLicenciaWEB()
        Dim Simple3Des As New Simple3Des("<ENCRYPTION_KEY>")
        Try
            Dim url As String = UrlWeb & "GuardarLicencia?id_usuario=" & CodUsuarioWEB & "&codsistema=9&cliente=" & NombreSaint & "&serial=" & LicSaint
            Dim proxies() As String = New String() {""}
            Dim client As New WebClient()
            client.Encoding = System.Text.Encoding.UTF8
            ' The security protocol is set process-wide, so it affects every later request in the
            ' process.
            ServicePointManager.SecurityProtocol = CType(3072, SecurityProtocolType) Or CType(768, SecurityProtocolType) Or CType(192, SecurityProtocolType)
            Dim myWebRequest As WebRequest = WebRequest.Create(url)
            myWebRequest.Proxy = WebRequest.GetSystemWebProxy()



            myWebRequest.Method = "GET"

            Dim myWebResponse As WebResponse = myWebRequest.GetResponse()

            Dim ReceiveStream As Stream = myWebResponse.GetResponseStream()
            Dim sr As New StreamReader(ReceiveStream)

            ' Only the first line is parsed; a multi-line response fails to parse and ends in the
            ' Catch.
            Dim obj = JsonConvert.DeserializeObject(Of Object)(sr.ReadLine())
            Dim verificarerror As String = ""
            Dim verificarmensaje As String = ""
            Dim varfechaact As String = ""
            Dim varfechavenc As String = ""
            Dim i As Integer = 0
            For Each item In DirectCast(obj, System.Collections.IEnumerable)

                i = i + 1

                Dim Resultados As String = item.ToString()
                Dim jResult As JObject = JObject.Parse(Resultados)


                verificarerror = CType(jResult.SelectToken("Error"), String)
                verificarmensaje = CType(jResult.SelectToken("ErrorMensaje"), String)
                varfechaact = CType(jResult.SelectToken("fecha_act"), String)
                varfechavenc = CType(jResult.SelectToken("fecha_venc"), String)

            Next
            ' A JSON boolean true converts to the string "True"; in that case nothing is stored.
            If verificarerror = "True" Then
                Return False


            End If

            ' Format yields text, which is converted back to a DateTime at midnight.
            FechaDiaWEB = Format(BuscarFechaLocal, "yyyy-MM-dd")


            FechaActivacionWEB = FechaMysql(varfechaact)
            FechaVencimientoWEB = FechaMysql(varfechavenc)

            ''''''''''''''''encriptar''''''''''''''''
            SaveSetting("Garrarix_IxbeLio", "Counts", "FechaDiaWEB", Simple3Des.EncryptData(Simple3Des.EncryptData(FechaDiaWEB)))
            ' Each date is converted to text in the current culture and encrypted twice before
            ' being saved with SaveSetting; a reader must decrypt twice and parse with the same
            ' culture.
            SaveSetting("Garrarix_IxbeLio", "Counts", "FechaActivacionWEB", Simple3Des.EncryptData(Simple3Des.EncryptData(FechaActivacionWEB)))
            SaveSetting("Garrarix_IxbeLio", "Counts", "FechaVencimientoWEB", Simple3Des.EncryptData(Simple3Des.EncryptData(FechaVencimientoWEB)))
            SaveSetting("Garrarix_IxbeLio", "Counts", "Serial", LicSaint)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the version field of the last array element, or an empty string when the array is
    ''' empty or any step throws.
    ''' </summary>
    Public Function BuscarVersion()
        Try
            Dim url As String = UrlWeb & "BuscarVersion?codsistema=9"
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls
            Dim myWebRequest As WebRequest = WebRequest.Create(url)
            myWebRequest.Proxy = WebRequest.GetSystemWebProxy()

            myWebRequest.Method = "GET"

            Dim myWebResponse As WebResponse = myWebRequest.GetResponse()

            Dim ReceiveStream As Stream = myWebResponse.GetResponseStream()
            Dim sr As New StreamReader(ReceiveStream)

            Dim obj = JsonConvert.DeserializeObject(Of Object)(sr.ReadLine())
            myWebResponse.Close()

            Dim varVersion As String = ""

            For Each item In DirectCast(obj, System.Collections.IEnumerable)

                Dim Resultados As String = item.ToString()
                Dim jResult As JObject = JObject.Parse(Resultados)


                varVersion = CType(jResult.SelectToken("version"), String)


            Next

            Return varVersion

        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Makes the same request as ValidarLicenciaWEB but ignores the Error field, also captures
    ''' empresa into CanalInstalador, and seeds DsPedCon. Every exception is swallowed, so the
    ''' caller cannot tell success from failure, and fields may end up partly updated.
    ''' </summary>
    Public Sub VerificarSerial()

        Dim Simple3Des As New Simple3Des("<ENCRYPTION_KEY>")
        Try

            Dim url As String = UrlWeb & "GuardarLicencia?id_usuario=" & CodUsuarioWEB & "&codsistema=9&cliente=" & NombreSaint & "&serial=" & LicSaint
            Dim proxies() As String = New String() {""}
            Dim client As New WebClient()
            client.Encoding = System.Text.Encoding.UTF8
            ServicePointManager.SecurityProtocol = CType(3072, SecurityProtocolType) Or CType(768, SecurityProtocolType) Or CType(192, SecurityProtocolType)
            Dim myWebRequest As WebRequest = WebRequest.Create(url)
            myWebRequest.Proxy = WebRequest.GetSystemWebProxy()

            myWebRequest.Method = "GET"

            Dim myWebResponse As WebResponse = myWebRequest.GetResponse()

            Dim ReceiveStream As Stream = myWebResponse.GetResponseStream()
            Dim sr As New StreamReader(ReceiveStream)

            Dim obj = JsonConvert.DeserializeObject(Of Object)(sr.ReadLine())
            Dim varfechaact As String = ""
            Dim varfechavenc As String = ""
            Dim i As Integer = 0
            For Each item In DirectCast(obj, System.Collections.IEnumerable)
                i = i + 1

                Dim Resultados As String = item.ToString()
                Dim jResult As JObject = JObject.Parse(Resultados)


                varfechaact = CType(jResult.SelectToken("fecha_act"), String)
                varfechavenc = CType(jResult.SelectToken("fecha_venc"), String)
                CanalInstalador = CType(jResult.SelectToken("empresa"), String)

            Next

            FechaDiaWEB = Format(BuscarFechaLocal, "yyyy-MM-dd")


            FechaActivacionWEB = FechaMysql(varfechaact)
            FechaVencimientoWEB = FechaMysql(varfechavenc)

            ''''''''''''''''encriptar''''''''''''''''
            SaveSetting("Garrarix_IxbeLio", "Counts", "FechaDiaWEB", Simple3Des.EncryptData(Simple3Des.EncryptData(FechaDiaWEB)))
            SaveSetting("Garrarix_IxbeLio", "Counts", "FechaActivacionWEB", Simple3Des.EncryptData(Simple3Des.EncryptData(FechaActivacionWEB)))
            SaveSetting("Garrarix_IxbeLio", "Counts", "FechaVencimientoWEB", Simple3Des.EncryptData(Simple3Des.EncryptData(FechaVencimientoWEB)))
            SaveSetting("Garrarix_IxbeLio", "Counts", "Serial", LicSaint)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim varValidarCon = HacerQuery("SELECT * FROM DsPedCon ", CadenaConex).Copy
            If varValidarCon.Rows.Count = 0 Then
                NonQuery("INSERT INTO DsPedCon (date_now,date_exp,day) VALUES (CONVERT(varchar,GETDATE(),23),'" & Replace(varfechavenc, "'", "''") & "','0') ", CadenaConex)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Looks up the branch by seq in the main database and writes the module-level BD fields, not
    ''' the locals, then builds CadenaConexSucursal. With no matching row, the previous connection
    ''' stays.
    ''' </summary>
    Public Sub ConfiguracionEmpresasBD(ByVal varCodEmpresa As Integer)

        Dim varBDServer As String = ""
        Dim varBDName As String = ""
        Dim varBDUser As String = ""
        Dim varBDpass As String = ""
        Dim dts As New DataTable
        Dim Consulta As String
        Consulta = "SELECT * FROM sucursales WHERE seq='" & varCodEmpresa & "'"
        dts = HacerQuery(Consulta, CadenaConex).Copy

        If dts.Rows.Count > 0 Then
            BDServer = dts.Rows(0)("servidor")
            BDName = dts.Rows(0)("basededatos")
            BDUser = dts.Rows(0)("usuario")
            BDpass = dts.Rows(0)("clave")

            CadenaConexSucursal = "Data Source=" & BDServer & ";" &
                                       "Initial Catalog=" & BDName & ";" &
                                       "User ID =" & BDUser & ";" &
                                       "Password=" & BDpass + ""

        End If

    End Sub
    ''' <summary>
    ''' Queries the branch database, so ConfiguracionEmpresasBD must run first; with no IVA row,
    ''' Impuesto keeps its previous value.
    ''' </summary>
    Public Sub BuscarImpuesto()
        Dim dts As New DataTable
        Dim Consulta As String
        Consulta = "SELECT * FROM SATAXES WHERE CodTaxs='IVA'"

        dts = HacerQuery(Consulta, CadenaConexSucursal).Copy

        If dts.Rows.Count > 0 Then
            Impuesto = dts.Rows(0)("MtoTax")
        End If

    End Sub

    ''' <summary>
    ''' Keeps at most the first five digits of a non-negative random Int32, implicitly converted to
    ''' Integer: 123456789 gives 12345, and 42 stays 42.
    ''' </summary>
    Public Function GenerarNumeroAleatorioSin() As Integer
        Return Mid((Convert.ToString(New Random().Next())), 1, 5)
    End Function

    ''' <summary>
    ''' Checks the SAFIEL metadata of the branch for a field; returns its name, or "" when absent.
    ''' Quotes are doubled so the names embed in the SQL literal.
    ''' </summary>
    Public Function BuscarCampoTabla(ByVal Tabla As String, ByVal Campo As String) As String
        Dim dts As New DataTable
        Dim Consulta As String
        Consulta = "SELECT fieldname FROM SAFIEL WHERE tablename = '" & Replace(Tabla, "'", "''") & "' AND fieldname = '" & Replace(Campo, "'", "''") & "' "

        dts = HacerQuery(Consulta, CadenaConexSucursal).Copy

        If dts.Rows.Count > 0 Then
            BuscarCampoTabla = dts.Rows(0)("fieldname")
        Else
            BuscarCampoTabla = ""
        End If

        Return (BuscarCampoTabla)
    End Function

    ''' <summary>
    ''' Returns 0 both when the product has no SAPROD_11 row and when Comision is NULL.
    ''' </summary>
    Public Function BuscarComision(ByVal varCodProd As String) As Double
        Dim dts As New DataTable
        Dim Consulta As String


        Consulta = "SELECT Comision FROM SAPROD_11 where CodProd='" & Replace(varCodProd, "'", "''") & "'"

        dts = HacerQuery(Consulta, CadenaConexSucursal).Copy

        If dts.Rows.Count > 0 Then
            If IsDBNull(dts.Rows(0)("Comision")) = True Then
                BuscarComision = 0
            Else
                BuscarComision = dts.Rows(0)("Comision")
            End If
        Else
            BuscarComision = 0
        End If

        Return (BuscarComision)
    End Function
    ''' <summary>
    ''' Same pattern for stock: 0 for an unknown product or a NULL Existen.
    ''' </summary>
    Public Function BuscarExistencia(ByVal varCodProd As String) As Double
        Dim dts As New DataTable
        Dim Consulta As String


        Consulta = "SELECT Existen FROM SAPROD where CodProd='" & Replace(varCodProd, "'", "''") & "'"

        dts = HacerQuery(Consulta, CadenaConexSucursal).Copy

        If dts.Rows.Count > 0 Then
            If IsDBNull(dts.Rows(0)("Existen")) = True Then
                BuscarExistencia = 0
            Else
                BuscarExistencia = dts.Rows(0)("Existen")
            End If
        Else
            BuscarExistencia = 0
        End If

        Return (BuscarExistencia)
    End Function
    ''' <summary>
    ''' Reads from the main database; with several active rows, SQL Server decides which comes
    ''' first, since no ORDER BY is given. Falls back to UrlWeb when none is active.
    ''' </summary>
    Public Function BuscarUrlConex() As String

        Dim dts As New DataTable
        Dim Consulta As String
        Consulta = "SELECT url FROM IxbeLio_Conex WHERE Activo = '1' "
        dts = HacerQuery(Consulta, CadenaConex).Copy

        If dts.Rows.Count > 0 Then

            BuscarUrlConex = dts.Rows(0)("url")

        Else
            BuscarUrlConex = UrlWeb
        End If

        Return (BuscarUrlConex)

    End Function
    ''' <summary>
    ''' Loads SACONF from the given connection and puts NroSerialDsPed into both LicSaint and
    ''' LicSucursal, so later license URLs use the branch serial. DataTable column lookup ignores
    ''' case, which is why "NroserialDsPed" and "Factorm" still resolve.
    ''' </summary>
    Public Sub BuscarDatosSaintSuc(CadenaConexSuc As String)
        Dim dts As New DataTable
        Dim Consulta As String

        Consulta = "SELECT Descrip,NroSerial,NroSerialDsPed,Factor,FactorM,IdVersion FROM SACONF"

        dts = HacerQuery(Consulta, CadenaConexSuc).Copy

        If dts.Rows.Count > 0 Then
            NombreSaint = dts.Rows(0)("Descrip")
            LicSaint = dts.Rows(0)("NroserialDsPed")
            LicSucursal = dts.Rows(0)("NroserialDsPed")
            Factor = dts.Rows(0)("Factor")
            Factorm = dts.Rows(0)("Factorm")
            VersionSaint = dts.Rows(0)("IdVersion")
        End If

    End Sub

End Module
