' Stand-in for the web service that varUrl points at (the 5th line of configuracion.ini) and for
' the licence server that UrlWeb points at (the url of the active IxbeLio_Conex row), neither of
' which can be reached from here. Both listen on 127.0.0.1, each on its own port.
Imports System.Net
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class ServidorWeb

    Private ReadOnly Carpeta As String
    Private ReadOnly EsLicencia As Boolean
    Private ReadOnly Escucha As New HttpListener

    ''' <summary>
    ''' As the licence server it refuses every call; as the web service it keeps what is posted
    ''' and serves the orders of pedidos.json, both in carpeta.
    ''' </summary>
    Public Sub New(ByVal puerto As Integer, ByVal carpeta As String, ByVal esLicencia As Boolean)
        Me.Carpeta = carpeta
        Me.EsLicencia = esLicencia
        Directory.CreateDirectory(carpeta)
        Escucha.Prefixes.Add("http://127.0.0.1:" & puerto & "/")
    End Sub

    Public Sub Iniciar()
        Escucha.Start()
        Dim hilo As New Thread(Sub()
                                   Do
                                       Dim ctx As HttpListenerContext = Escucha.GetContext()
                                       ThreadPool.QueueUserWorkItem(Sub(o) Atender(ctx))
                                   Loop
                               End Sub) With {.IsBackground = True}
        hilo.Start()
    End Sub

    Private Sub Atender(ByVal ctx As HttpListenerContext)
        Dim estado As Integer = 200
        Dim respuesta As String
        Dim nombre As String = ctx.Request.Url.AbsolutePath.Trim("/"c)
        SyncLock Carpeta
            If EsLicencia Then
                estado = 403
                respuesta = "[{""Error"":""True"",""ErrorMensaje"":""Licencia no registrada: " & nombre & """}]"
            ElseIf ctx.Request.HttpMethod = "POST" AndAlso nombre.EndsWith("Ws") Then
                respuesta = Recibir(nombre, New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd())
            ElseIf nombre = "DownloadPedidosWs" Then
                respuesta = New JArray(Leer("pedidos").Where(Function(p) p("procesado") Is Nothing)).ToString(Formatting.None)
            ElseIf nombre = "getUpdatePedido" Then
                respuesta = Confirmar(ctx.Request.QueryString("tipofac"), ctx.Request.QueryString("numerod"))
            Else
                estado = 404
                respuesta = "{""success"":""CODE_000"",""mensaje"":""No existe " & nombre & """}"
            End If
        End SyncLock
        Dim b As Byte() = Encoding.UTF8.GetBytes(respuesta)
        ctx.Response.StatusCode = estado
        ctx.Response.KeepAlive = False
        ctx.Response.ContentType = "application/json"
        ctx.Response.ContentLength64 = b.Length
        ctx.Response.OutputStream.Write(b, 0, b.Length)
        ctx.Response.Close()
    End Sub

    ''' <summary>
    ''' Adds the posted rows to &lt;Tabla&gt;Ws.json; a body that is not a JSON array, or rows that
    ''' cannot be kept, get CODE_000 with the reason.
    ''' </summary>
    Private Function Recibir(ByVal nombre As String, ByVal cuerpo As String) As String
        Try
            Dim filas As JArray = JArray.Parse(cuerpo)
            Dim todas As JArray = Leer(nombre)
            For Each f As JToken In filas
                todas.Add(f)
            Next
            File.WriteAllText(Path.Combine(Carpeta, nombre & ".json"), todas.ToString())
            Return New JObject(New JProperty("success", "COD_000"), New JProperty("mensaje", filas.Count & " filas recibidas en " & nombre)).ToString(Formatting.None)
        Catch ex As Exception
            Return New JObject(New JProperty("success", "CODE_000"), New JProperty("mensaje", "No se recibió " & nombre & ": " & ex.Message)).ToString(Formatting.None)
        End Try
    End Function

    ''' <summary>
    ''' The rows kept in &lt;nombre&gt;.json; none while it does not exist.
    ''' </summary>
    Private Function Leer(ByVal nombre As String) As JArray
        Dim archivo As String = Path.Combine(Carpeta, nombre & ".json")
        Return If(File.Exists(archivo), JArray.Parse(File.ReadAllText(archivo)), New JArray())
    End Function

    ''' <summary>
    ''' Marks the order done, so DownloadPedidosWs no longer serves it.
    ''' </summary>
    Private Function Confirmar(ByVal tipofac As String, ByVal numerod As String) As String
        Dim lista As JArray = Leer("pedidos")
        Dim pedido As JToken = lista.FirstOrDefault(Function(p) CStr(p("tipofac")) = tipofac AndAlso CStr(p("numerod")) = numerod)
        If pedido Is Nothing Then Return "{""success"":""CODE_000"",""mensaje"":""Pedido no encontrado""}"
        pedido("procesado") = True
        File.WriteAllText(Path.Combine(Carpeta, "pedidos.json"), lista.ToString())
        Return "{""success"":""COD_000""}"
    End Function

End Class
