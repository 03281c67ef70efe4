Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports log4net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Singleton that trades a user's login and password for JDE credentials from an SSO web endpoint.
''' The request is encrypted and the reply decrypted with one shared key, which is read as hex text
''' from the INI file at configFilePath.
''' </summary>
Public NotInheritable Class clsEverestSso
    Private logger As ILog

    ''' <summary>
    ''' Win32 INI reader: copies at most size-1 characters of the value into retVal, falls back to
    ''' def when the key is missing, and returns the number of characters copied.
    ''' </summary>
    <DllImport("kernel32")>
    Private Shared Function GetPrivateProfileString(ByVal [section] As String, ByVal [key] As String, ByVal def As String, ByVal retVal As StringBuilder, ByVal size As Integer, ByVal filePath As String) As Integer
    End Function

    ''' <summary>
    ''' ExecutionAndPublication makes the private constructor run only once, even if several threads
    ''' read Instance at the same moment.
    ''' </summary>
    Private Shared ReadOnly _instance As Lazy(Of clsEverestSso) = New Lazy(Of clsEverestSso)(Function() New clsEverestSso(),
                                                                                           Threading.LazyThreadSafetyMode.ExecutionAndPublication)

    Private Sub New()
        logger = LogManager.GetLogger(Me.GetType())
    End Sub

    Public Shared ReadOnly Property Instance As clsEverestSso
        Get
            Return _instance.Value
        End Get
    End Property

    ''' <summary>
    ''' A return count of zero means nothing was copied, so an empty value in the file is treated
    ''' the same as a missing key. Values longer than 499 characters are cut short by the
    ''' 500-character buffer.
    ''' </summary>
    Private Function GetCfgValue(cfgFilePath As String, section As String, key As String, Optional defaultValue As String = "") As String
        Dim temp As StringBuilder = New StringBuilder(500)
        Dim i = GetPrivateProfileString(section, key, defaultValue, temp, temp.Capacity, cfgFilePath)

        If i > 0 Then
            Return temp.ToString()
        Else
            Return defaultValue
        End If
    End Function

    ''' <summary>
    ''' The payload "username|password|utcStamp" is encrypted, Base64-encoded, URL-encoded and
    ''' appended to the login URL, then sent with a GET. On success the pair holds the JDE username
    ''' and password. Otherwise the key is "Error" and the value is a message, so callers must test
    ''' the key. Parse, cast and crypto exceptions are not caught here and reach the caller.
    ''' </summary>
    Public Function GetJdeCredentials(username As String, password As String, configFilePath As String) As KeyValuePair(Of String, String)
        Dim ssoServer = GetCfgValue(configFilePath, "SSO Settings", "Server", "")
        Dim ssoPort = GetCfgValue(configFilePath, "SSO Settings", "Port", "")
        Dim ssoKey = GetCfgValue(configFilePath, "SSO Settings", "Key", "")

        ' Each pair of hex digits gives one key byte, so 32 digits give a 16-byte key and 64
        ' digits give a 32-byte key. A length Rijndael does not accept makes setting Key throw.
        Dim byteKey = FromHex(ssoKey)

        Dim url = "http://" & ssoServer & ":" & ssoPort & "/esi/sso/intf/login/"
        ' The 24-hour UTC format always yields 19 characters in the form year-month-day
        ' hour:minute:second.
        Dim dateStamp As String = DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")

        Dim plainText = username & "|" & password & "|" & dateStamp
        Dim plainTextBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
        Dim encryptedBytes As Byte() = Encrypt(plainTextBytes, byteKey)
        Dim encryptedText As String = Convert.ToBase64String(encryptedBytes)
        ' Base64 text can contain '+', '/' and '=', so it is URL-encoded to survive as the final
        ' path segment.
        Dim encryptedUrlEncodedText = WebUtility.UrlEncode(encryptedText)

        url += encryptedUrlEncodedText

        ' The encrypted segment is cut off by its own length and replaced with *** so the log
        ' shows only the server and port part of the URL.
        logger.Debug("Final Url: " + url.Substring(0, url.Length - encryptedUrlEncodedText.Length) + "***")

        ' The False argument makes Open synchronous, so Send blocks until the whole response has
        ' arrived.
        Dim winhttp As New WinHttp.WinHttpRequest
        winhttp.Open("GET", url, False)
        winhttp.Send()

        If winhttp.Status = 200 Then
            logger.Debug("SSO response received, HTTP Status: " + CStr(winhttp.Status))
            Dim rootObject As JObject = JObject.Parse(winhttp.ResponseText)
            Dim result = rootObject.GetValue("result")

            Dim resultAsJArray = CType(result, JArray)

            ' The reply's "result" array holds one pipe-delimited string: index 0 is the code and
            ' index 1 the text. When the code is 0, index 2 holds the encrypted credentials, 3 the
            ' default environment and 4 the default role.
            Dim results = resultAsJArray(0).ToString.Split("|")

            ' CInt throws if the first field is not numeric.
            Dim resultCode As Integer = CInt(results(0))
            Dim resultText As String = results(1)

            If resultCode = 0 Then
                Dim encryptedResult = results(2)
                Dim defaultEnv = results(3)
                Dim defaultRole = results(4)

                logger.Debug("Result Code: " + CStr(resultCode))
                logger.Debug("Result Text: " + resultText)
                logger.Debug("Default Environment: " + defaultEnv)
                logger.Debug("Default Role: " + defaultRole)

                ' The same key and cipher settings as the request are used, and the decrypted text
                ' must have the form "jdeUser|jdePassword".
                Dim byteEncryptedValue = Convert.FromBase64String(encryptedResult)
                Dim byteDecryptedValue = Decrypt(byteEncryptedValue, byteKey)

                Dim byteConvertedString = Encoding.UTF8.GetString(byteDecryptedValue)

                Dim jdeCredentials = byteConvertedString.Split("|")
                Dim jdeUsername = jdeCredentials(0)
                Dim jdePassword = jdeCredentials(1)

                Return New KeyValuePair(Of String, String)(jdeUsername, jdePassword)
            Else
                logger.Debug("Failed to get JDE credentials from Everest SSO, see error code and description.")
                logger.Debug("Result Code: " + CStr(resultCode))
                logger.Debug("Result Text: " + resultText)
                Return New KeyValuePair(Of String, String)("Error", resultText + " (Error Code: " + CStr(resultCode) + ")")
            End If
        Else
            ' Any status other than 200 returns the raw response body as the error text.
            Return New KeyValuePair(Of String, String)("Error", winhttp.ResponseText)
        End If

    End Function

    ''' <summary>
    ''' Dashes and spaces are removed first, so "0A-1B" and "0A 1B" both parse. For "0A1B" the
    ''' length is 4, so 4 / 2 - 1 = 1 is the upper bound, giving two bytes: 0x0A and 0x1B.
    ''' </summary>
    Private Function FromHex(ByVal hex As String) As Byte()
        hex = hex.Replace("-", "")
        hex = hex.Replace(" ", "")
        Dim raw = New Byte(hex.Length / 2 - 1) {}
        For i = 0 To raw.Length - 1
            raw(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
        Next
        Return raw
    End Function

    ''' <summary>
    ''' Rijndael with its default 128-bit block and PKCS7 padding, so a 20-byte input grows to 32
    ''' bytes. ECB mode uses no IV, so only the key has to match Decrypt and the server.
    ''' </summary>
    Private Function Encrypt(ByVal input As Byte(), ByVal key As Byte()) As Byte()
        'code for encryption using AES or in C++ environment Rijndael
        Dim csp = New RijndaelManaged()
        csp.Key = key
        csp.Padding = PaddingMode.PKCS7
        csp.Mode = CipherMode.ECB

        Dim enc = csp.CreateEncryptor()
        Return enc.TransformFinalBlock(input, 0, input.Length)
    End Function

    ''' <summary>
    ''' Mirrors Encrypt. A wrong key or corrupted input normally fails the PKCS7 padding check, and
    ''' TransformFinalBlock then throws a CryptographicException.
    ''' </summary>
    Private Function Decrypt(ByVal input As Byte(), ByVal key As Byte()) As Byte()
        'code for decryption using AES or in C++ environment Rijndael
        Dim csp = New RijndaelManaged()
        csp.Key = key
        csp.Padding = PaddingMode.PKCS7
        csp.Mode = CipherMode.ECB

        Dim enc = csp.CreateDecryptor()
        Return enc.TransformFinalBlock(input, 0, input.Length)
    End Function

End Class
