Imports System.IO

''' <summary>
''' Constants and the add-in settings shared by every part. The settings start from their defaults
''' and are read from [AddIn Settings] at startup.
''' </summary>
Public NotInheritable Class clsUtility
    Public Const contentType As String = "application/json"
    Public Const dialogTitle As String = "IoTLoad"

    ' Orchestration discovery types of a server profile.
    Public Const keyOrchDiscoveryApi As String = "Discovery_API"
    Public Const keyOrchSwaggerApi As String = "SWAGGER_2_API"
    Public Const keyOrchOpenApi3 As String = "OPEN_API_3"

    ' Keys of [AddIn Settings] in settings.ini.
    Public Const keyValidLicense As String = "License"
    Public Const keyValidEMail As String = "EMail"
    Public Const keyExpiration As String = "Expiration"

    Public Const headerDefaultBackColorSystem As String = "LightGray"
    Public Const headerDefaultBackColorInputs As String = "LightGreen"
    Public Const headerDefaultBackColorReqInputs As String = "Orange"
    Public Const headerDefaultBackColorOutputs As String = "LightBlue"
    Public Shared ReadOnly defaultLogoPath As String = Path.Combine(Path.GetDirectoryName(GetType(clsUtility).Assembly.Location), "logo.png")
    Public Const defaultSupportEmail As String = "support@iotload.example"
    Public Const emeaSupportEmail As String = "support-emea@iotload.example"
    Public Const defaultTicketingUrl As String = "https://api.hubapi.com"

    Public Const LicenseServerUrlPwd As String = "<LICENSE_SERVER_URL_PASSWORD>"
    Public Const UserKey As String = "<LICENSE_USER_KEY>"

    Public Shared headerBackColorSystem As String = headerDefaultBackColorSystem
    Public Shared headerBackColorInputs As String = headerDefaultBackColorInputs
    Public Shared headerBackColorReqInputs As String = headerDefaultBackColorReqInputs
    Public Shared headerBackColorOutputs As String = headerDefaultBackColorOutputs
    Public Shared templateLogoPath As String = defaultLogoPath
    Public Shared supportEmail As String = defaultSupportEmail
    ''' <summary>Empty stands for the system default format.</summary>
    Public Shared dateTimeFormat As String = ""
    Public Shared ticketingUrl As String = defaultTicketingUrl
    Public Shared expiration As String = ""
End Class
