Imports System.Net

Module ModuleInternet
    Public Function Descargar_Archivo(ByVal Url As String, ByVal Path_Destino As String) As Boolean

        Try
            'Creamos una instancia de la clase WebClient
            Using cliente As New WebClient()
                'Con el método DownloadFile descargamos el archivo, pasándole el Url y el destino
                cliente.DownloadFile(Url, Path_Destino)
            End Using

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function
End Module
