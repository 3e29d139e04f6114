Imports System.Data.SqlClient

''' <summary>
''' Acceso a SQL Server. Cada llamada abre su propia conexión con la cadena recibida y la cierra
''' al terminar.
''' </summary>
Module BaseDatos

    ''' <summary>
    ''' Mensaje del último NonQuery que falló.
    ''' </summary>
    Public UltimoErrorSQL As String = ""

    ''' <summary>
    ''' Ejecuta la consulta y devuelve sus filas; una sentencia sin filas (INSERT) devuelve una
    ''' tabla vacía. Un error llega al llamador.
    ''' </summary>
    Public Function HacerQuery(ByVal Consulta As String, ByVal Cadena As String) As DataTable
        Dim dt As New DataTable
        Using cn As New SqlConnection(Cadena)
            Using da As New SqlDataAdapter(Consulta, cn)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Ejecuta la sentencia con sus parámetros; False si falla, con el mensaje en UltimoErrorSQL.
    ''' </summary>
    Public Function NonQuery(ByVal Consulta As String, ByVal Cadena As String, ByVal ParamArray Parametros() As SqlParameter) As Boolean
        Try
            Using cn As New SqlConnection(Cadena)
                cn.Open()
                Using cmd As New SqlCommand(Consulta, cn)
                    cmd.Parameters.AddRange(Parametros)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            UltimoErrorSQL = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deja en IxbeLio_Log una fila con la descripción y la fecha de ahora.
    ''' </summary>
    Public Sub InsertarLog(ByVal Descripcion As String, ByVal Cadena As String)
        NonQuery("INSERT INTO IxbeLio_Log (Descripcion,Fecha) VALUES (@Descripcion,@Fecha)", Cadena, New SqlParameter("@Descripcion", Descripcion), New SqlParameter("@Fecha", Format(Date.Now, "dd/MM/yyyy HH:mm:ss")))
    End Sub

    Public Function ProbarConexion(ByVal Cadena As String) As Boolean
        Try
            Using cn As New SqlConnection(Cadena)
                cn.Open()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
