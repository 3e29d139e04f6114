Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Service1
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Sube hasta 1000 cambios de la cola DsPedSsUsrs a SsusrsWs; las filas salen de la cola
    ''' cuando el servicio web las acepta, como en las demás colas.
    ''' </summary>
    Private Sub Upload_Ssusrs()
        Dim dt As DataTable = BaseDatos.HacerQuery("SELECT TOP 1000 Id,CodUsua,Descrip,SData1,SData2,SData3,CodVend,Evento FROM DsPedSsUsrs ", CadenaConex)
        If dt.Rows.Count > 0 Then
            Dim lista As New List(Of SsusrsDetails)
            For i As Integer = 0 To dt.Rows.Count - 1
                lista.Add(New SsusrsDetails With {.CodUsua = dt.Rows(i)("CodUsua"), .Descrip = dt.Rows(i)("Descrip"),
                          .SData1 = dt.Rows(i)("SData1"), .SData2 = dt.Rows(i)("SData2"), .SData3 = dt.Rows(i)("SData3"),
                          .CodVend = IIf(IsDBNull(dt.Rows(i)("CodVend")), "", dt.Rows(i)("CodVend")), .Evento = dt.Rows(i)("Evento")})
            Next
            EnviarCola("SsusrsWs", "SSUSRS", JsonConvert.SerializeObject(lista), "DsPedSsUsrs", dt)
        End If
    End Sub 'TABLA SSUSRS

    ''' <summary>
    ''' Sube hasta 1000 cambios de la cola DsPedSaDepo a SadepoWs.
    ''' </summary>
    Private Sub Upload_Sadepo()
        Dim dt As DataTable = BaseDatos.HacerQuery("SELECT TOP 1000 Id,CodUbic,Descrip,Activo,Evento FROM DsPedSaDepo ", CadenaConex)
        If dt.Rows.Count > 0 Then
            Dim lista As New List(Of SadepoDetails)
            For i As Integer = 0 To dt.Rows.Count - 1
                lista.Add(New SadepoDetails With {.CodUbic = dt.Rows(i)("CodUbic"), .Descrip = dt.Rows(i)("Descrip"),
                          .Activo = dt.Rows(i)("Activo"), .Evento = dt.Rows(i)("Evento")})
            Next
            EnviarCola("SadepoWs", "SADEPO", JsonConvert.SerializeObject(lista), "DsPedSaDepo", dt)
        End If
    End Sub 'TABLA SADEPO

    ''' <summary>
    ''' Envía el JSON al servicio web y deja en IxbeLio_Log la respuesta: la subida aceptada, el
    ''' mensaje del servicio o el texto de la excepción. Solo si el servicio aceptó las filas salen
    ''' de la cola.
    ''' </summary>
    Private Sub EnviarCola(ByVal servicio As String, ByVal tabla As String, ByVal json As String, ByVal cola As String, ByVal filas As DataTable)
        Dim texto As String
        Try
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
            Dim datos As Byte() = New Text.UTF8Encoding().GetBytes(json)
            Dim request As HttpWebRequest = WebRequest.Create(varUrl & servicio)
            request.Method = "POST"
            request.KeepAlive = True
            request.Timeout = 1000000
            request.ContentType = "application/json"
            request.ContentLength = datos.Length
            Using st As Stream = request.GetRequestStream()
                st.Write(datos, 0, datos.Length)
            End Using
            Dim respuesta As JObject
            Using r As WebResponse = request.GetResponse()
                respuesta = JObject.Parse(New StreamReader(r.GetResponseStream()).ReadToEnd())
            End Using
            If CStr(respuesta("success")) = "COD_000" Then
                For Each fila As DataRow In filas.Rows
                    BaseDatos.NonQuery("DELETE " & cola & " WHERE Id=@Id", CadenaConex, New SqlParameter("@Id", fila("Id")))
                Next
                texto = "UPLOAD TABLA " & tabla
            Else
                texto = respuesta("mensaje").ToString()
            End If
        Catch ex As Exception
            texto = ex.Message
        End Try
        BaseDatos.InsertarLog(texto, CadenaConex)
    End Sub

End Class
