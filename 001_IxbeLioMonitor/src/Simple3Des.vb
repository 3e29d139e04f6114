Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Cifra y descifra textos con Triple DES. La clave y el vector salen del SHA-256 de la clave
''' recibida, y el texto cifrado viaja en Base64.
''' </summary>
Public NotInheritable Class Simple3Des

    Private ReadOnly TripleDes As New TripleDESCryptoServiceProvider

    Public Sub New(ByVal Clave As String)
        Using sha As SHA256 = SHA256.Create()
            Dim hash As Byte() = sha.ComputeHash(Encoding.UTF8.GetBytes(Clave))
            TripleDes.Key = hash.Take(24).ToArray()
            TripleDes.IV = hash.Skip(24).Take(8).ToArray()
        End Using
    End Sub

    ''' <summary>
    ''' Un texto vacío también da un bloque cifrado, de 12 caracteres en Base64.
    ''' </summary>
    Public Function EncryptData(ByVal Texto As String) As String
        Dim datos As Byte() = Encoding.UTF8.GetBytes(Texto)
        Return Convert.ToBase64String(TripleDes.CreateEncryptor().TransformFinalBlock(datos, 0, datos.Length))
    End Function

    Public Function DecryptData(ByVal Texto As String) As String
        Dim datos As Byte() = Convert.FromBase64String(Texto)
        Return Encoding.UTF8.GetString(TripleDes.CreateDecryptor().TransformFinalBlock(datos, 0, datos.Length))
    End Function

End Class
