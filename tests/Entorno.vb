Imports Stubs

''' <summary>
''' The stand-ins run inside the test process. Each test works on a database of its own, made
''' from the project's schema script and the ERP stand-in data.
''' </summary>
Friend Module Entorno

    Public Const PuertoSql As Integer = 14330
    Public ReadOnly Carpeta As String = Path.Combine(Path.GetTempPath(), "ixbelio-tests-" & Process.GetCurrentProcess().Id)
    Private Servidor As ServidorSql

    Public Function Datos(ByVal archivo As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(Entorno).Assembly.Location), "datos", archivo)
    End Function

    ''' <summary>
    ''' A new database with IxbeLio.sql and erp.sql loaded; returns its connection string.
    ''' </summary>
    Public Function NuevaBase() As String
        SyncLock Carpeta
            If Servidor Is Nothing Then
                Servidor = New ServidorSql(PuertoSql, Carpeta, "sa", "clave")
                Servidor.Iniciar()
            End If
        End SyncLock
        Dim nombre As String = "B" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Servidor.CargarScript(nombre, Datos("IxbeLio.sql"))
        Servidor.CargarScript(nombre, Datos("erp.sql"))
        Return "Data Source=127.0.0.1," & PuertoSql & ";Initial Catalog=" & nombre & ";User ID =sa;Password=clave"
    End Function

End Module
