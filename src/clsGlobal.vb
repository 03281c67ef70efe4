Imports log4net
Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' The server and orchestration chosen in the ribbon.
''' </summary>
Public NotInheritable Class clsGlobal
    Private logger As ILog = LogManager.GetLogger(Me.GetType)
    Private Shared ReadOnly _instance As New Lazy(Of clsGlobal)(Function() New clsGlobal(), Threading.LazyThreadSafetyMode.ExecutionAndPublication)
    Private selectedServer As ServerProfile

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Instance As clsGlobal
        Get
            Return _instance.Value
        End Get
    End Property

    Public Function getSelectedServer() As ServerProfile
        Return selectedServer
    End Function

    ''' <summary>
    ''' Chooses the profile in the ribbon. With testConnection, the connection test's AIS version,
    ''' default environment and role are kept on the profile; without it, the profile already
    ''' selected keeps those of its last test. Then the orchestration list is filled.
    ''' </summary>
    Public Sub selectServerDropDown(name As String, testConnection As Boolean)
        Dim ribbon As Ribbon1 = Globals.Ribbons.Ribbon1
        Dim previousServer As ServerProfile = selectedServer
        selectedServer = clsServerManager.Instance.GetServers().Find(Function(s) s.name = name)
        ribbon.ddServer.SelectedItem = ribbon.ddServer.Items.Find(Function(i) i.Label = name)
        logger.Debug("selectServerDropDown - Server (" & name & ")")
        If testConnection Then
            clsServicePoints.Instance.testConnection(selectedServer.address, selectedServer.port, clsIniFile.GetIniValue(name, "User"), clsIniFile.GetIniValue(name, "Password"), selectedServer.ssl,
                                                     selectedServer.ais, selectedServer.defaultEnvironment, selectedServer.defaultRole)
        ElseIf previousServer.name = name Then
            selectedServer.ais = previousServer.ais
            selectedServer.defaultEnvironment = previousServer.defaultEnvironment
            selectedServer.defaultRole = previousServer.defaultRole
        End If
        ribbon.ddOrchestration.Items.Clear()
        ribbon.ddOrchestration.SelectedItem = Nothing
        Try
            Dim orchestrations As List(Of OrchestrationInfo) = clsOrchestrationManager.Instance.getOrchestrations(selectedServer)
            If orchestrations IsNot Nothing Then
                For Each orchestration As OrchestrationInfo In orchestrations
                    ribbon.ddOrchestration.Items.Add(New RibbonDropDownItem With {.Label = orchestration.name})
                Next
            End If
        Catch ex As Exception
            ' A server that cannot be reached leaves the orchestration list empty.
            logger.Error("selectServerDropDown - " & ex.Message)
            MessageBox.Show("Failed to get Orchestrations for Server (" & name & ") - " & ex.Message, clsUtility.dialogTitle)
        End Try
    End Sub

    Public Sub selectOrchestrationInUi(name As String)
        Dim ribbon As Ribbon1 = Globals.Ribbons.Ribbon1
        ribbon.ddOrchestration.SelectedItem = ribbon.ddOrchestration.Items.Find(Function(i) i.Label = name)
    End Sub
End Class
