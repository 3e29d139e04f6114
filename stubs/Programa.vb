' The stand-ins' console program: it starts, on 127.0.0.1, the SQL Server stand-in
' (ServidorSql.vb), the web service and the licence server (ServidorWeb.vb), and keeps running
' until it is stopped.
'
'   mono Stubs.exe --datos CARPETA [--sql PUERTO] [--login USUARIO:CLAVE] [--script BASE=ARCHIVO]...
'                  [--web PUERTO] [--licencia PUERTO]
Module Programa

    Sub Main(ByVal args As String())
        Dim opciones As New Dictionary(Of String, List(Of String))
        For i As Integer = 0 To args.Length - 2 Step 2
            If Not opciones.ContainsKey(args(i)) Then opciones(args(i)) = New List(Of String)
            opciones(args(i)).Add(args(i + 1))
        Next
        Dim Opcion = Function(nombre As String, defecto As String) If(opciones.ContainsKey(nombre), opciones(nombre)(0), defecto)

        Dim datos As String = Path.GetFullPath(Opcion("--datos", "datos-stub"))
        Dim login As String() = Opcion("--login", ":").Split(New Char() {":"c}, 2)
        Dim sql As New ServidorSql(CInt(Opcion("--sql", "1433")), Path.Combine(datos, "sql"), login(0), login(1))
        If opciones.ContainsKey("--script") Then
            For Each s As String In opciones("--script")
                Dim partes As String() = s.Split(New Char() {"="c}, 2)
                sql.CargarScript(partes(0), partes(1))
            Next
        End If
        sql.Iniciar()
        Dim web As New ServidorWeb(CInt(Opcion("--web", "8080")), Path.Combine(datos, "web"), False)
        web.Iniciar()
        Dim licencia As New ServidorWeb(CInt(Opcion("--licencia", "8081")), Path.Combine(datos, "licencia"), True)
        licencia.Iniciar()
        Console.WriteLine("Web service stand-in on http://127.0.0.1:" & Opcion("--web", "8080") & "/, licence server stand-in on http://127.0.0.1:" & Opcion("--licencia", "8081") & "/")
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & Opcion("--sql", "1433") & ", data in " & datos)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
