Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Servers

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The stand-in servers on a free local port, the settings and workbook files the tests start
''' from, and the answer to the message boxes that the add-in shows.
''' </summary>
Public Module clsTestEnvironment
    Public ReadOnly Port As Integer = FreePort()
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Server As New clsStandInServer(Port, Path.Combine(Folder, "servers.json"))

    Private Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim freeOne = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return freeOne
    End Function

    ''' <summary>A fresh settings.ini: [AddIn Settings] and the profile Local on the stand-in, then the extra text.</summary>
    Public Sub WriteSettings(Optional discoveryType As String = "Discovery_API", Optional loadOrchestrations As Boolean = False, Optional extra As String = "")
        Directory.CreateDirectory(Path.GetDirectoryName(clsIniFile.iniFilePath))
        File.WriteAllText(clsIniFile.iniFilePath, String.Join(vbCrLf,
            "[AddIn Settings]", "TicketingUrl=http://localhost:" & Port, "EMail=jane@acme.example",
            "[Local]", "Address=localhost", "Port=" & Port, "SSL=False", "User=JDE", "Password=secret",
            "DiscoveryType=" & discoveryType, "LoadOrchestrations=" & loadOrchestrations, extra))
        clsOrchestrationManager.Instance.refreshCache()
    End Sub

    ''' <summary>A profile section on the stand-in with other credentials.</summary>
    Public Function Profile(name As String, user As String, password As String, Optional discoveryType As String = "Discovery_API") As String
        Return String.Join(vbCrLf, "[" & name & "]", "Address=localhost", "Port=" & Port, "User=" & user, "Password=" & password, "DiscoveryType=" & discoveryType)
    End Function

    Public Function GetServer(name As String) As ServerProfile
        Return clsServerManager.Instance.GetServers().Find(Function(s) s.name = name)
    End Function

    ''' <summary>The Excel stand-in with a copy of the example workbook, the add-in started in it.</summary>
    Public Function OpenExcel() As ExcelHost.frmExcel
        Dim bookPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".json")
        File.Copy(Path.Combine(Folder, "Book1.json"), bookPath)
        Return New ExcelHost.frmExcel(bookPath)
    End Function

    Public Function Requests(Optional startingWith As String = "") As List(Of String)
        SyncLock Server.Requests
            Return Server.Requests.Where(Function(r) r.StartsWith(startingWith)).ToList()
        End SyncLock
    End Function

    ''' <summary>Runs the action, pressing the first button of every message box it shows; returns their texts.</summary>
    Public Function AnswerMessageBoxes(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                       Dim boxType = box.GetType()
                                       Dim buttons = CType(boxType.GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box), Button())
                                       If buttons(0) Is Nothing Then Continue For
                                       texts.Add(CStr(boxType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                       buttons(0).PerformClick()
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return texts
    End Function
End Module
