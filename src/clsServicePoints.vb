Imports log4net
Imports Newtonsoft.Json.Linq
Imports System.Convert
Imports System.Threading
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' Single shared client for the back-end and license-server HTTP calls. Every request is
''' synchronous, so each public method blocks the calling thread until its server answers. Results
''' go back as return values and ByRef arguments, and many paths also show a MessageBox.
''' </summary>
Public NotInheritable Class clsServicePoints
    Private logger As ILog = LogManager.GetLogger(Me.GetType)
    ''' <summary>
    ''' With ExecutionAndPublication, the constructor runs exactly once even if several threads read
    ''' Instance at the same moment; later reads get the same object.
    ''' </summary>
    Private Shared ReadOnly _instance As New Lazy(Of clsServicePoints)(Function() New clsServicePoints(), LazyThreadSafetyMode.ExecutionAndPublication)
    Public Shared ReadOnly Property Instance As clsServicePoints
        Get
            Return _instance.Value
        End Get
    End Property

    ''' <summary>
    ''' Private, so Instance is the only way to get an object of this class.
    ''' </summary>
    Private Sub New()

    End Sub


    ''' <summary>
    ''' Cheap reachability probe. It returns True only when the unauthenticated config endpoint
    ''' answers HTTP 200; a timeout, refused connection or any other status gives False and is
    ''' logged.
    ''' </summary>
    Public Function testConnectionFast(server As String, port As String, userName As String, password As String, sslEnabled As Boolean) As Boolean
        Dim connectionTestResult As Boolean = False
        Dim Url As String
        Dim objHTTP As WinHttp.WinHttpRequest

        Try
            objHTTP = New WinHttp.WinHttpRequest
            If sslEnabled Then
                Url = "https://" & server & ":" & port & "/jderest/defaultconfig"
            Else
                Url = "http://" & server & ":" & port & "/jderest/defaultconfig"
            End If

            objHTTP.Open("GET", Url, False)
            objHTTP.SetRequestHeader("Content-type", clsUtility.contentType)
            objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
            ' Resolve, connect, send and receive timeouts are each 2000 ms, so an unreachable host
            ' fails within a few seconds. This is the difference from testConnection, which keeps
            ' the library defaults.
            objHTTP.SetTimeouts(2000, 2000, 2000, 2000)
            objHTTP.Send()

            logger.Info("testConnectionFast objHTTP.Status - " & objHTTP.Status)
            ' Only exactly 200 counts as success; a redirect or error status that WinHttp does not
            ' follow leaves the result False.
            If objHTTP.Status = 200 Then
                connectionTestResult = True
            End If
        Catch ex As Exception
            connectionTestResult = False
            logger.Error("testConnectionFast - " & ex.Message)
        Finally
            objHTTP = Nothing
        End Try

        Return connectionTestResult
    End Function


    ''' <summary>
    ''' Full check in three steps on one request object: read the server config, log in for a token
    ''' with Basic credentials, then log the token out. It returns True only after the login
    ''' succeeds. As a side effect it fills the ByRef aisVersion and, when the caller passed
    ''' neither, environment and role with the server defaults.
    ''' </summary>
    Public Function testConnection(server As String, port As String, userName As String, password As String, sslEnabled As Boolean, Optional ByRef aisVersion As String = "", Optional ByRef environment As String = "", Optional ByRef role As String = "") As Boolean
        Dim connectionTestResult As Boolean = False
        Dim Url As String
        Dim objHTTP As WinHttp.WinHttpRequest

        Try
            objHTTP = New WinHttp.WinHttpRequest
            If sslEnabled Then
                Url = "https://" & server & ":" & port & "/jderest/defaultconfig"
            Else
                Url = "http://" & server & ":" & port & "/jderest/defaultconfig"
            End If

            objHTTP.Open("GET", Url, False)
            objHTTP.SetRequestHeader("Content-type", clsUtility.contentType)
            objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
            objHTTP.Send()

            If objHTTP.Status = 200 Then
                Dim jd As JObject = JObject.Parse(objHTTP.ResponseText)

                aisVersion = jd("aisVersion").ToString()
                ' Strips a fixed 13-character prefix. Example: for a 20-character value that
                ' starts with it, Mid from position 14 with length 7 keeps characters 14 to 20,
                ' and Trim removes the separating space.
                If Left(aisVersion, 13) = "EnterpriseOne" Then aisVersion = Trim(Mid(aisVersion, 14, Len(aisVersion) - 13))
                ' The defaults replace the values only when both are empty. If the caller supplies
                ' just one of them, neither is filled and the login is sent with the partial pair.
                If environment.Length = 0 And role.Length = 0 Then
                    environment = jd("defaultEnvironment").ToString()
                    role = jd("defaultRole").ToString()
                End If

                Dim serverUrl As String
                If sslEnabled Then
                    serverUrl = "https://" & server & ":" & port & "/jderest/v2/tokenrequest"
                Else
                    serverUrl = "http://" & server & ":" & port & "/jderest/v2/tokenrequest"
                End If
                Dim logoutUrl As String = serverUrl & "/logout"
                ' Builds the standard Basic scheme: the UTF-8 bytes of "user:password",
                ' Base64-encoded. A colon inside the user name would shift the split on the server
                ' side.
                Dim b() As Byte = Encoding.UTF8.GetBytes(userName & ":" & password)
                Dim Base64 As String = Convert.ToBase64String(b)

                ' The same WinHttpRequest is reused. Open resets it for the new call, so the
                ' headers must be set again after each Open.
                objHTTP.Open("POST", serverUrl, False)
                objHTTP.SetRequestHeader("Content-type", "application/json")
                objHTTP.SetRequestHeader("Accept", "application/json")
                objHTTP.SetRequestHeader("Authorization", "Basic " & Base64)

                Dim loginJson As New JObject
                loginJson.Add("environment", environment)
                loginJson.Add("role", role)

                ' The body names the environment and role to sign in to. The Basic header carries
                ' the credentials, so the server's answer decides whether those credentials work
                ' for that pair.
                objHTTP.Send(loginJson.ToString())

                If objHTTP.Status = 200 Then
                    ' A 200 answer must carry userInfo.token and passwordAboutToExpire. If either
                    ' is missing, ToString on Nothing throws, and the catch reports the error and
                    ' leaves the result False.
                    Dim token As String = JObject.Parse(objHTTP.ResponseText).Item("userInfo")("token").ToString()
                    Dim passwordAboutToExpire As String = JObject.Parse(objHTTP.ResponseText).Item("passwordAboutToExpire").ToString()
                    logger.Debug("testConnection - Token received.")

                    ' A JSON true turns into the text "True" through JValue.ToString, so this
                    ' compare matches the boolean form of the flag.
                    If passwordAboutToExpire = "True" Then
                        MessageBox.Show("Warning! Password is about to expire.", "Warning",
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                    ' LOGOUT - Use Token to logout
                    objHTTP.Open("POST", logoutUrl, False)
                    objHTTP.SetRequestHeader("Content-type", "application/json")
                    objHTTP.SetRequestHeader("Accept", "application/json")
                    ' Releasing the token right away means the test leaves no session open on the
                    ' server. The logout response is not checked, so a failed logout still counts
                    ' as a successful test.
                    Dim logoutJson As New JObject
                    logoutJson.Add(New JProperty("token", token))
                    objHTTP.Send(logoutJson.ToString())
                    logger.Debug("testConnection - Token released.")

                    connectionTestResult = True
                Else
                    logger.Info("testConnection - Token Request - objHTTP.Status: " & objHTTP.Status)
                    logger.Info("testConnection - Token Request - objHTTP.ResponseText: " & objHTTP.ResponseText)
                    ' Assumes the error body is JSON with a message field. A non-JSON body makes
                    ' Parse throw, and the outer catch then shows the parser's text instead.
                    MessageBox.Show(JObject.Parse(objHTTP.ResponseText).Item("message").ToString())
                End If
            Else
                ' Covers any non-200 answer from the config endpoint, not only network failure;
                ' network errors themselves throw and reach the catch.
                MessageBox.Show("Server is not reachable.")
            End If
        Catch ex As Exception
            connectionTestResult = False
            logger.Error("testConnection - " & ex.Message)
            MessageBox.Show(ex.Message)
        Finally
            objHTTP = Nothing
        End Try

        Return connectionTestResult
    End Function


    ''' <summary>
    ''' Asks the admin service to refresh the server's cache, using the profile's stored Basic
    ''' value. It returns True only on HTTP 200 and shows the server's message in either case.
    ''' </summary>
    Public Function refreshCache(ByRef server As ServerProfile) As Boolean
        Dim Url As String
        Dim objHTTP As WinHttp.WinHttpRequest
        Dim isRefreshSuccessful As Boolean = False

        Try
            ' authorization holds a ready Base64 credential. A blank value skips the request
            ' entirely, so the method returns False with only a log entry and no dialog.
            If server.authorization <> "" Then
                objHTTP = New WinHttp.WinHttpRequest
                If server.ssl Then
                    Url = "https://" & server.address & ":" & server.port & "/jderest/adminservice"
                Else
                    Url = "http://" & server.address & ":" & server.port & "/jderest/adminservice"
                End If
                objHTTP.Open("GET", Url, False)
                objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
                objHTTP.SetRequestHeader("Authorization", "Basic " & server.authorization)
                objHTTP.Send()

                logger.Debug("refreshCache - Sent Request, HTTP Status: " & objHTTP.Status)
                logger.Debug("refreshCache - Sent Request, HTTP Response: " & objHTTP.ResponseText)

                ' Both branches expect a JSON body with message. A missing field or a non-JSON
                ' body throws into the catch, which shows the generic dialog and returns False.
                If objHTTP.Status = 200 Then
                    Dim jd As JObject = JObject.Parse(objHTTP.ResponseText)
                    isRefreshSuccessful = True
                    MessageBox.Show(jd("message").ToString)
                Else
                    isRefreshSuccessful = False
                    Dim jd As JObject = JObject.Parse(objHTTP.ResponseText)
                    logger.Error("refreshCache - Recieved HTTP status: " & objHTTP.Status)
                    logger.Error("refreshCache - Recieved HTTP status: " & jd("message").ToString())
                    MessageBox.Show("Refresh cache service is not available. Server Response: " + jd("message").ToString(), clsUtility.dialogTitle)
                End If
            Else
                logger.Error("refreshCache - Authorization key was blank. Can't connect to server.")
            End If
        Catch ex As Exception
            logger.Error("refreshCache - " & ex.Message)
            MessageBox.Show("Error encountered while refreshing cache, please check logs for more details.", clsUtility.dialogTitle)
        Finally
            objHTTP = Nothing
        End Try

        Return isRefreshSuccessful
    End Function

    ''' <summary>
    ''' Asks the license server whether this user may perform action, passing the row counts along.
    ''' True means the server reported Valid; False means it answered 200 with another status. Every
    ''' other failure arrives as an exception whose message gathers the inner details, so callers
    ''' must catch rather than test for False.
    ''' </summary>
    Public Function checkLicense(action As String, username As String, Optional newRows As Long = 0, Optional retriedRows As Long = 0) As Boolean
        Dim licenseGood As Boolean = False

        Try
            Dim licenseServerUrl As String
            Dim encryptedRedirectedUrl As String = ""
            If Not encryptedRedirectedUrl = "" Then
                ' Decrypt the redirected URL then try checking license with it
                Dim Crypto3Des As New Simple3Des(clsUtility.LicenseServerUrlPwd)
                licenseServerUrl = Crypto3Des.DecryptData(encryptedRedirectedUrl)
                Try
                    licenseGood = IssueLicenseCheckToServer(licenseServerUrl, action, username, newRows, retriedRows)
                Catch ex As Exception
                    ' If we failed, try fetching the redirected URL
                    logger.Error("checkLicense - Error while checking license with saved URL. - " & ex.Message)
                    logger.Info("checkLicense - Will try getting URL based on https://license.vendor.example/")
                    licenseServerUrl = GetLicenseServerUrl()

                    ' If we have a redirected URL try checking license again with it
                    If licenseServerUrl IsNot Nothing Then
                        Try
                            ' Test the license with the redirected URL
                            logger.Info("checkLicense - License Server URL is " & licenseServerUrl)
                            licenseGood = IssueLicenseCheckToServer(licenseServerUrl, action, username, newRows, retriedRows)
                        Catch ex2 As Exception
                            ' Redirected Url failed
                            logger.Error("checkLicense - Unexpected error while checking license with redirected URL. - " & ex2.Message)
                            Throw New Exception("Failed to get proper response from License Server with redirected URL.")
                        End Try
                        Try
                            ' Redirected URL check out ok, save it to the settings.ini file
                            Dim Crypto3Des2 As New Simple3Des(clsUtility.LicenseServerUrlPwd)
                            Dim encryptedUrl As String = Crypto3Des2.EncryptData(licenseServerUrl)
                            clsIniFile.SetIniValue("AddIn Settings", "License Server", encryptedUrl)
                        Catch ex3 As Exception
                            ' Problem saving URL into the settings.ini file
                            logger.Error("checkLicense - Unexpected error while saving fresh URL to settings.ini file - " & ex3.Message)
                            Throw New Exception("Failed to save License Server URL to setting.ini file.")
                        End Try
                    Else
                        Throw New Exception("URL for license server is blank.")
                    End If
                End Try
            Else
                ' Checks the license against the fixed server address. Only after that call
                ' returns does it store the address, encrypted, in settings.ini.
                licenseServerUrl = "https://license.vendor.example/"
                If licenseServerUrl IsNot Nothing Then
                    Try
                        logger.Info("checkLicense - License Server URL is " & licenseServerUrl)
                        licenseGood = IssueLicenseCheckToServer(licenseServerUrl, action, username, newRows, retriedRows)
                    Catch ex2 As Exception
                        logger.Error("checkLicense - Unexpected error while checking license. - " & ex2.Message)
                        Throw New Exception("Failed to get proper response from License Server." & vbNewLine + vbNewLine + "Details: " & vbNewLine + ex2.Message)
                    End Try
                    ' This runs even when the license came back not Valid. A failure to write the
                    ' ini aborts the whole check with an exception, and the license result is
                    ' discarded.
                    Try
                        ' Save the URL to the settings.ini file
                        Dim Crypto3Des2 As New Simple3Des(clsUtility.LicenseServerUrlPwd)
                        Dim encryptedUrl As String = Crypto3Des2.EncryptData(licenseServerUrl)
                        clsIniFile.SetIniValue("AddIn Settings", "License Server", encryptedUrl)
                    Catch ex3 As Exception
                        ' Problem saving URL into the settings.ini file
                        logger.Error("checkLicense - Unexpected error while saving fresh URL to settings.ini file - " & ex3.Message)
                        Throw New Exception("Failed to save License Server URL to setting.ini file.")
                    End Try
                Else
                    Throw New Exception("URL for license server is blank.")
                End If
            End If
        Catch ex As Exception
            ' Entire license check failed, don't let this continue
            logger.Error("checkLicense - Caught an unexpected error while sending request to license server. - " & ex.Message)
            ' Wraps every inner failure once more, so the caller's message carries the outer text,
            ' a blank line, then the inner message.
            Throw New Exception("License check failed, please contact ADEX Support." & vbNewLine + vbNewLine + ex.Message)
        End Try
        Return licenseGood
    End Function

    ''' <summary>
    ''' Finds where the license host address finally resolves to. It returns that absolute URI, or
    ''' Nothing when the request fails; the error is logged, not thrown.
    ''' </summary>
    Private Function GetLicenseServerUrl() As String
        Dim WReq As HttpWebRequest
        Dim WResp As HttpWebResponse = Nothing
        Dim address As String = Nothing

        Try
            WReq = CType(HttpWebRequest.Create("http://license.vendor.example/"), HttpWebRequest)
            ' HEAD fetches headers only, which is enough because only the final address is needed.
            WReq.Method = "HEAD"
            WResp = CType(WReq.GetResponse(), HttpWebResponse)
            logger.Info("GetLicenseServerUrl - WebReponse.StatusCode - " & CInt(WResp.StatusCode))
            ' HttpWebRequest follows redirects by default, so ResponseUri is the address after the
            ' last redirect rather than the one requested.
            address = WResp.ResponseUri.AbsoluteUri
        Catch ex As Exception
            logger.Error("GetLicenseServerUrl - Error while getting redirected URL - " & ex.Message)
        Finally
            If WResp IsNot Nothing Then
                WResp.Close()
                WResp.Dispose()
            End If
        End Try

        Return address
    End Function

    ''' <summary>
    ''' Performs one license query against url and also records the returned expiration. It throws
    ''' on any non-200 answer, so callers can tell an unreachable or failing server apart from a
    ''' license that is not valid.
    ''' </summary>
    Private Function IssueLicenseCheckToServer(url As String, action As String, username As String, newRows As Long, retriedRows As Long) As Boolean
        Dim licenseOk As Boolean = False
        Dim objHTTP As WinHttp.WinHttpRequest = Nothing
        Dim serverUrl As String = String.Empty

        ' The license key and e-mail come from settings.ini; when absent they default to empty
        ' strings, which are sent as empty query values.
        Dim userLicense As String = clsIniFile.GetIniValue("AddIn Settings", clsUtility.keyValidLicense, "")
        Dim userEMail As String = clsIniFile.GetIniValue("AddIn Settings", clsUtility.keyValidEMail, "")
        Dim Crypto3Des As New Simple3Des(clsUtility.UserKey)
        ' The user name is sent 3DES-encrypted with UserKey rather than as plain text.
        Dim encryptUser As String = Crypto3Des.EncryptData(username)

        Dim urlParameter As String = "search=" & userLicense & "&email=" & userEMail & "&type=" & action & "&user=" & encryptUser & "&newRows=" & newRows & "&retriedRows=" & retriedRows
        ' url is joined directly to "license?", so it must already end with a slash; otherwise the
        ' path runs into the host or the previous segment.
        serverUrl = url & "license?" & urlParameter
        logger.Info("IssueLicenseCheckToServer - Sending request: " & serverUrl)
        objHTTP = New WinHttp.WinHttpRequest
        objHTTP.Open("GET", serverUrl, False)
        objHTTP.SetRequestHeader("Content-type", clsUtility.contentType)
        objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
        objHTTP.Send()

        logger.Debug("IssueLicenseCheckToServer - Response: " & objHTTP.ResponseText)
        ' A 200 body must contain Expiration Date, Status and License. Any missing key makes
        ' ToString throw, and the exception reaches checkLicense.
        If objHTTP.Status = 200 Then
            Dim jd As JObject = JObject.Parse(objHTTP.ResponseText)
            logger.Debug("IssueLicenseCheckToServer - Parsed out Expiration Date: " & jd("Expiration Date").ToString())
            logger.Debug("IssueLicenseCheckToServer - Parsed out Status: " & jd("Status").ToString())
            logger.Debug("IssueLicenseCheckToServer - Parsed out License: " & jd("License").ToString())
            ' The expiration is kept both in the shared clsUtility field and in settings.ini, and
            ' it is updated whatever the Status turns out to be.
            clsUtility.expiration = jd("Expiration Date").ToString()
            logger.Debug("IssueLicenseCheckToServer - Begin Setting Expiration Date in ini file.")
            clsIniFile.SetIniValue("AddIn Settings", clsUtility.keyExpiration, clsUtility.expiration)
            logger.Debug("IssueLicenseCheckToServer - End Setting Expiration Date in settings.ini file.")

            ' Check license result
            If CType(jd("Status"), String) = "Valid" Then
                licenseOk = True
            End If

        Else
            logger.Error("IssueLicenseCheckToServer - Failed to get successful response from license server. HTTP Status: " & objHTTP.Status & " " & objHTTP.StatusText)
            ' The message carries both the numeric status and the status text, for example "404
            ' Not Found".
            Throw New Exception("IssueLicenseCheckToServer - Failed to get successful response from license server. HTTP Status: " & objHTTP.Status & " " & objHTTP.StatusText)
        End If

        objHTTP = Nothing

        Return licenseOk
    End Function


    ''' <summary>
    ''' Downloads the server profiles registered for the stored license key and maps each JSON
    ''' object to a ServerProfile. Failures are logged and shown, never thrown, so callers always
    ''' get a list, possibly empty.
    ''' </summary>
    Public Function GetServerProfilesFromLicenseServer() As List(Of ServerProfile)
        Dim licenseProfiles As New List(Of ServerProfile)
        Dim objHTTP As WinHttp.WinHttpRequest = Nothing
        Dim serverUrl As String = String.Empty

        Try
            Dim userLicense As String = clsIniFile.GetIniValue("AddIn Settings", clsUtility.keyValidLicense, "")
            Dim userEMail As String = clsIniFile.GetIniValue("AddIn Settings", clsUtility.keyValidEMail, "")
            Dim userName As String = "adex"
            Dim password As String = "<LICENSE_SERVER_PASSWORD>"
            Dim userPass As Byte() = Encoding.UTF8.GetBytes(userName + ":" + password)
            Dim userBase64 As String = Convert.ToBase64String(userPass)

            Dim licenseServerUrl As String = "https://license.vendor.example/serverProfilesAdex/"
            ' The license key is appended as the last path segment; an empty key requests the bare
            ' collection path.
            serverUrl = licenseServerUrl + userLicense
            logger.Info("GetServerProfilesFromLicenseServer - Sending request: " + serverUrl)

            objHTTP = New WinHttp.WinHttpRequest
            objHTTP.Open("GET", serverUrl, False)
            objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
            objHTTP.SetRequestHeader("Authorization", "Basic " + userBase64)
            objHTTP.Send()

            logger.Debug("GetServerProfilesFromLicenseServer - Response: " + objHTTP.ResponseText)

            If objHTTP.Status = 200 Then
                ' The body must be a JSON array. If an element fails to convert partway through,
                ' the profiles added before it stay in the returned list.
                Dim jsonArrayServerProfiles As JArray = JArray.Parse(objHTTP.ResponseText)
                For i As Integer = 0 To jsonArrayServerProfiles.Count - 1
                    Dim serverProfile As ServerProfile
                    serverProfile.name = CType(jsonArrayServerProfiles(i)("profileName"), String)
                    serverProfile.address = CType(jsonArrayServerProfiles(i)("servAdd"), String)
                    serverProfile.ssl = CType(jsonArrayServerProfiles(i)("useSsl"), Boolean)
                    serverProfile.port = CType(jsonArrayServerProfiles(i)("port"), String)
                    serverProfile.loadOrchestrationsOnStartup = CType(jsonArrayServerProfiles(i)("loadOrc"), Boolean)
                    Dim orcDiscoveryType As String = CType(jsonArrayServerProfiles(i)("orcDiscoveryType"), String)

                    ' Maps the server's discovery-type names to the local keys. An unknown or
                    ' missing value (Nothing) falls back to the Discovery API key.
                    Select Case orcDiscoveryType
                        Case "Discovery_API"
                            serverProfile.orchDiscoveryType = clsUtility.keyOrchDiscoveryApi
                        Case "SWAGGER_2_API"
                            serverProfile.orchDiscoveryType = clsUtility.keyOrchSwaggerApi
                        Case "OPEN_API_3"
                            serverProfile.orchDiscoveryType = clsUtility.keyOrchOpenApi3
                        Case Else
                            serverProfile.orchDiscoveryType = clsUtility.keyOrchDiscoveryApi
                    End Select

                    licenseProfiles.Add(serverProfile)
                Next
            Else
                Throw New Exception("GetServerProfilesFromLicenseServer - Failed to get successful response from license server. HTTP Status: " & objHTTP.Status & " " & objHTTP.StatusText)
            End If
        Catch ex As Exception
            logger.Error("GetServerProfilesFromLicenseServer - " & ex.Message)
            ' Runs for both network errors and non-200 answers, since the Else branch above throws
            ' into this catch.
            MessageBox.Show("Failed to get successful response from license server. " & ex.Message)
        Finally
            objHTTP = Nothing
        End Try

        Return licenseProfiles
    End Function

    ''' <summary>
    ''' Reads the current product version and its download address from the license server and
    ''' returns them joined by "|". On any failure both parts stay empty, so the result is just "|".
    ''' </summary>
    Public Function GetAdexVersionFromLicenseServer() As String
        Dim objHTTP As WinHttp.WinHttpRequest = Nothing
        Dim adexDownloadUrl As String = String.Empty

        Dim adexCurrentVersion As String = String.Empty

        Try
            Dim userEMail As String = clsIniFile.GetIniValue("AddIn Settings", clsUtility.keyValidEMail, "")
            Dim userName As String = "adex"
            Dim password As String = "<LICENSE_SERVER_PASSWORD>"
            Dim userPass As Byte() = Encoding.UTF8.GetBytes(userName + ":" + password)
            Dim userBase64 As String = Convert.ToBase64String(userPass)

            Dim licenseServerUrl As String = "https://license.vendor.example/rest-api/product-info/current-version/ADEX"
            logger.Info("GetAdexVersionFromLicenseServer - Sending request: " + licenseServerUrl)

            objHTTP = New WinHttp.WinHttpRequest
            objHTTP.Open("GET", licenseServerUrl, False)
            objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
            objHTTP.SetRequestHeader("Authorization", "Basic " + userBase64)
            objHTTP.Send()

            logger.Debug("GetAdexVersionFromLicenseServer - Response: " + objHTTP.ResponseText)
            If objHTTP.Status = 200 Then
                Dim jd As JObject = JObject.Parse(objHTTP.ResponseText)
                ' CType from a JToken gives Nothing for a missing key, so a partial answer still
                ' returns without throwing.
                adexCurrentVersion = CType(jd("version"), String)
                adexDownloadUrl = CType(jd("downloadUrl"), String)
                logger.Debug("GetAdexVersionFromLicenseServer - Parsed out Current ADEX Version: " + adexCurrentVersion)
                logger.Debug("GetAdexVersionFromLicenseServer - Parsed out Current ADEX Download URL: " + adexDownloadUrl)
            Else
                Throw New Exception("GetAdexVersionFromLicenseServer - Failed to get successful response from license server. HTTP Status: " & objHTTP.Status & " " & objHTTP.StatusText)
            End If
        Catch ex As Exception
            logger.Error("GetAdexVersionFromLicenseServer - " & ex.Message)
        Finally
            objHTTP = Nothing
        End Try

        ' Callers split on the first "|". Example: version 2.1 with download address D returns
        ' "2.1|D", so a version containing "|" would break that split.
        Return adexCurrentVersion + "|" + adexDownloadUrl
    End Function
End Class
