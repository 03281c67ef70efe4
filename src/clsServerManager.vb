Imports System.Runtime.InteropServices
Imports System.Text
Imports log4net

''' <summary>
''' Reads the server profiles from settings.ini: every section but [AddIn Settings] is one profile.
''' </summary>
Public NotInheritable Class clsServerManager
    Private logger As ILog = LogManager.GetLogger(Me.GetType)
    ''' <summary>
    ''' ExecutionAndPublication creates the single instance only once, even when several threads ask
    ''' for it first at the same time.
    ''' </summary>
    Private Shared ReadOnly _instance As New Lazy(Of clsServerManager)(Function() New clsServerManager(), Threading.LazyThreadSafetyMode.ExecutionAndPublication)

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Instance As clsServerManager
        Get
            Return _instance.Value
        End Get
    End Property

    ''' <summary>
    ''' settings.ini is read again on every call, so edits show up on the next call. Callers get
    ''' copies of structures, and changing one does not change the file or later lists.
    ''' </summary>
    Public Function GetServers() As List(Of ServerProfile)
        Dim servers As New List(Of ServerProfile)
        Dim bufferSize As Integer = 32767
        Dim buffer As IntPtr = Marshal.AllocHGlobal(bufferSize)
        Try
            ' The buffer receives section names separated by nulls. For example, "A\0AddIn
            ' Settings\0B\0" yields profiles A and B, and the empty entries from the trailing null
            ' are skipped below.
            Dim length As Integer = clsIniFile.GetPrivateProfileSectionNames(buffer, bufferSize, clsIniFile.iniFilePath)
            For Each sectionName As String In Marshal.PtrToStringAnsi(buffer, length).Split(ControlChars.NullChar)
                ' The comparison ignores case, so a section written as [addin settings] is
                ' excluded too.
                If sectionName = "" OrElse String.Equals(sectionName, "AddIn Settings", StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim server As ServerProfile
                server.name = sectionName
                server.address = clsIniFile.GetIniValue(sectionName, "Address")
                server.port = clsIniFile.GetIniValue(sectionName, "Port")
                ' CBool accepts "True" or "False" text. Any other value throws out of GetServers,
                ' and the Finally block still frees the buffer.
                server.ssl = CBool(clsIniFile.GetIniValue(sectionName, "SSL", "False"))
                ' For example, User "u" and Password "p" give the Base64 of "u:p", which loadRows
                ' sends as Basic authorization.
                server.authorization = Convert.ToBase64String(Encoding.UTF8.GetBytes(clsIniFile.GetIniValue(sectionName, "User") & ":" & clsIniFile.GetIniValue(sectionName, "Password")))
                server.defaultEnvironment = clsIniFile.GetIniValue(sectionName, "Environment")
                server.defaultRole = clsIniFile.GetIniValue(sectionName, "Role")
                server.orchDiscoveryType = clsIniFile.GetIniValue(sectionName, "DiscoveryType", clsUtility.keyOrchDiscoveryApi)
                server.loadOrchestrationsOnStartup = CBool(clsIniFile.GetIniValue(sectionName, "LoadOrchestrations", "False"))
                ' WinHTTP's own defaults where a profile names no timeout.
                server.timeoutResolve = CInt(clsIniFile.GetIniValue(sectionName, "TimeoutResolve", "0"))
                server.timeoutConnect = CInt(clsIniFile.GetIniValue(sectionName, "TimeoutConnect", "60000"))
                server.timeoutSend = CInt(clsIniFile.GetIniValue(sectionName, "TimeoutSend", "30000"))
                server.timeoutReceive = CInt(clsIniFile.GetIniValue(sectionName, "TimeoutReceive", "30000"))
                servers.Add(server)
            Next
        Finally
            ' The buffer is freed in Finally because unmanaged memory is not reclaimed by garbage
            ' collection.
            Marshal.FreeHGlobal(buffer)
        End Try
        logger.Debug("GetServers - " & servers.Count & " server profiles in " & clsIniFile.iniFilePath)
        Return servers
    End Function
End Class
