''' <summary>
''' Pide los datos de conexión cuando falta configuracion.ini o no se puede leer.
''' </summary>
Public Class frmBdConex

    Private Sub cmdProbar_Click(sender As Object, e As EventArgs) Handles cmdProbar.Click
        CadenaConexProbar = "Data Source=" & txtServidor.Text & ";Initial Catalog=" & txtBaseDatos.Text & ";User ID =" & txtUsuario.Text & ";Password=" & txtClave.Text & ""
        If BaseDatos.ProbarConexion(CadenaConexProbar) Then
            MessageBox.Show("Conexión exitosa.", "Informe de Sistemas", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Problemas de Comunicación con la BD. Verifique.", "Informe de Sistemas", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Guarda configuracion.ini y lo vuelve a leer, así el inicio sigue con esta conexión.
    ''' </summary>
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        CrearArchivoConfiguracionBD(txtServidor.Text, txtBaseDatos.Text, txtUsuario.Text, txtClave.Text, txtUrl.Text)
        LeerArchivoConfiguracionBD()
        Me.Close()
    End Sub

End Class
