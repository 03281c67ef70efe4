''' <summary>
''' One AIS server profile: a section of settings.ini other than [AddIn Settings].
''' </summary>
Public Structure ServerProfile
    Public name As String
    Public address As String
    Public port As String
    Public ssl As Boolean
    ''' <summary>Base64 of User:Password, sent as Basic authorization.</summary>
    Public authorization As String
    Public defaultEnvironment As String
    Public defaultRole As String
    ''' <summary>One of the clsUtility.keyOrch... values.</summary>
    Public orchDiscoveryType As String
    Public loadOrchestrationsOnStartup As Boolean
    ''' <summary>Milliseconds, in the order WinHTTP takes them.</summary>
    Public timeoutResolve As Integer
    Public timeoutConnect As Integer
    Public timeoutSend As Integer
    Public timeoutReceive As Integer
    ''' <summary>AIS version that the connection test returned.</summary>
    Public ais As String
End Structure
