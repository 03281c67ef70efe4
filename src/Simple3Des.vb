Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' TripleDES with the key and IV taken from a SHA-256 hash of the key text; Base64 text out.
''' </summary>
Public NotInheritable Class Simple3Des
    Private tripleDes As New TripleDESCryptoServiceProvider

    Public Sub New(key As String)
        Dim hash As Byte() = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(key))
        tripleDes.Key = hash.Take(24).ToArray()
        tripleDes.IV = hash.Skip(24).Take(8).ToArray()
    End Sub

    Public Function EncryptData(plaintext As String) As String
        Dim plaintextBytes As Byte() = Encoding.Unicode.GetBytes(plaintext)
        Return Convert.ToBase64String(tripleDes.CreateEncryptor().TransformFinalBlock(plaintextBytes, 0, plaintextBytes.Length))
    End Function

    Public Function DecryptData(encryptedtext As String) As String
        Dim encryptedBytes As Byte() = Convert.FromBase64String(encryptedtext)
        Return Encoding.Unicode.GetString(tripleDes.CreateDecryptor().TransformFinalBlock(encryptedBytes, 0, encryptedBytes.Length))
    End Function
End Class
