' Stand-in for the SSO server (a sign-in service): /esi/sso/intf/login/<text> decrypts the text with
' AES-ECB under the shared key into user|password|UTC stamp, and answers a known user with the
' encrypted JDE credentials, anyone else with an error result.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json.Linq

Public Class clsSsoService
    Private ReadOnly data As JToken
    Private ReadOnly key As Byte()

    Public Sub New(data As JToken)
        Me.data = data
        Dim hex = CStr(data("key"))
        key = Enumerable.Range(0, hex.Length \ 2).Select(Function(i) Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray()
    End Sub

    Public Function Answer(method As String, path As String) As clsAnswer
        Const loginPath As String = "/esi/sso/intf/login/"
        If method <> "GET" OrElse Not path.StartsWith(loginPath) Then Return clsAnswer.Message(404, "No service at " & path)
        Dim result = "1|Invalid user or password"
        Try
            Dim encrypted = Convert.FromBase64String(WebUtility.UrlDecode(path.Substring(loginPath.Length)))
            Dim parts = Encoding.UTF8.GetString(Transform(encrypted, False)).Split("|"c)
            Dim user = data("users").FirstOrDefault(Function(u) CStr(u("user")) = parts(0) AndAlso CStr(u("password")) = parts(1))
            If user IsNot Nothing Then
                Dim credentials = Convert.ToBase64String(Transform(Encoding.UTF8.GetBytes(CStr(user("jdeUser")) & "|" & CStr(user("jdePassword"))), True))
                result = "0|OK|" & credentials & "|" & CStr(user("environment")) & "|" & CStr(user("role"))
            End If
            Console.WriteLine("  SSO sign-in of " & parts(0) & ": " & result.Substring(0, 1))
        Catch ex As CryptographicException
            Console.WriteLine("  SSO text could not be decrypted")
        End Try
        Return New clsAnswer(200, New JObject From {{"result", New JArray(result)}})
    End Function

    Private Function Transform(input As Byte(), encrypt As Boolean) As Byte()
        Using aes As Aes = Aes.Create()
            aes.Key = key
            aes.Mode = CipherMode.ECB
            aes.Padding = PaddingMode.PKCS7
            Dim transformer = If(encrypt, aes.CreateEncryptor(), aes.CreateDecryptor())
            Return transformer.TransformFinalBlock(input, 0, input.Length)
        End Using
    End Function
End Class
