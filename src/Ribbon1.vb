Imports log4net
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Newtonsoft.Json.Linq

''' <summary>
''' The add-in's ribbon: server and orchestration choice, the loads, and the dialogs.
''' </summary>
Public Class Ribbon1
    ''' <summary>
    ''' The logger is named after Ribbon1, so its lines in the shared log file carry that name.
    ''' </summary>
    Private logger As ILog = LogManager.GetLogger(GetType(Ribbon1))

    ''' <summary>
    ''' Fills the server list; profiles marked to load on startup get a fast connection test and,
    ''' when it passes, their orchestration catalogue.
    ''' </summary>
    Private Sub Ribbon1_Load(sender As Object, e As RibbonUIEventArgs) Handles MyBase.Load
        ' Both lists are cleared so that a second Load does not add the servers again. The
        ' orchestration list stays empty here and is filled only when a server is chosen.
        ddServer.Items.Clear()
        ddOrchestration.Items.Clear()
        For Each server As ServerProfile In clsServerManager.Instance.GetServers()
            ddServer.Items.Add(New RibbonDropDownItem With {.Label = server.name})
            If server.loadOrchestrationsOnStartup Then
                ' Credentials come from the settings.ini section whose name is the profile name.
                ' getOrchestrations runs only after the fast test passes, and its returned list is
                ' not kept here.
                If clsServicePoints.Instance.testConnectionFast(server.address, server.port, clsIniFile.GetIniValue(server.name, "User"), clsIniFile.GetIniValue(server.name, "Password"), server.ssl) Then
                    clsOrchestrationManager.Instance.getOrchestrations(server)
                Else
                    logger.Info("Ribbon1_Load - Server (" & server.name & ") is not reachable; its orchestrations are not loaded.")
                End If
            End If
        Next
    End Sub

    Private Sub ddServer_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles ddServer.SelectionChanged
        ' Passing True runs the full connection test, so a user's choice of server refreshes its
        ' AIS version, environment and role.
        clsGlobal.Instance.selectServerDropDown(ddServer.SelectedItem.Label, True)
    End Sub

    ''' <summary>
    ''' Both caches are refreshed first. The server is then selected again with False, so the
    ''' profile keeps the AIS version, environment and role from its last test rather than testing
    ''' again.
    ''' </summary>
    Private Sub btnRefreshCache_Click(sender As Object, e As RibbonControlEventArgs) Handles btnRefreshCache.Click
        Dim server As ServerProfile = clsGlobal.Instance.getSelectedServer()
        clsServicePoints.Instance.refreshCache(server)
        clsOrchestrationManager.Instance.refreshCache()
        clsGlobal.Instance.selectServerDropDown(server.name, False)
    End Sub

    Private Sub btnLoadWorksheet_Click(sender As Object, e As RibbonControlEventArgs) Handles btnLoadWorksheet.Click
        Dim stopProcessing As Boolean = False
        ' A single sheet has no batch to stop, so the stopProcessing flag is set up only because
        ' SuperLoad requires it, and it is never read.
        SuperLoad(Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet, True, stopProcessing)
    End Sub

    Private Sub btnLoadWorksheets_Click(sender As Object, e As RibbonControlEventArgs) Handles btnLoadWorksheets.Click
        Using form As New frmChooseWorksheets
            form.ShowDialog()
        End Using
    End Sub

    Private Sub btnSetWorksheetServer_Click(sender As Object, e As RibbonControlEventArgs) Handles btnSetWorksheetServer.Click
        Using form As New frmSetWorksheetServer
            form.ShowDialog()
        End Using
    End Sub

    Private Sub btnSettings_Click(sender As Object, e As RibbonControlEventArgs) Handles btnSettings.Click
        Using form As New frmConfigurationSettings
            form.ShowDialog()
        End Using
    End Sub

    Private Sub btnContactSupport_Click(sender As Object, e As RibbonControlEventArgs) Handles btnContactSupport.Click
        Using form As New frmContactSupport
            form.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Loads a worksheet through the orchestration named by its custom properties, behind the
    ''' licence check. A refused or failed check sets stopProcessing. The result goes into the list
    ''' item's status column where there is one, and into a message with showMessages.
    ''' </summary>
    Public Sub SuperLoad(sheet As Excel.Worksheet, showMessages As Boolean, ByRef stopProcessing As Boolean, Optional listItem As ListViewItem = Nothing)
        Dim serverName As String = ""
        Dim orchestrationName As String = ""
        Dim result As String
        ' If a property name appears twice, the later value wins. A missing property leaves "".
        ' GetServers skips empty section names, so an empty server name matches no profile.
        For index As Integer = 1 To sheet.CustomProperties.Count
            If sheet.CustomProperties(index).Name = "Server" Then serverName = sheet.CustomProperties(index).Value
            If sheet.CustomProperties(index).Name = "Orchestrations" Then orchestrationName = sheet.CustomProperties(index).Value
        Next
        Try
            ' List.Find on a list of structures returns a default ServerProfile when nothing
            ' matches. That is why the checks below test name for Nothing and do not test server
            ' itself.
            Dim server As ServerProfile = clsServerManager.Instance.GetServers().Find(Function(s) s.name = serverName)
            ' orchestration keeps its default value, with name Nothing, when the server is
            ' unknown, when the list is Nothing or when no name matches. All three cases lead to
            ' the "not available" result.
            Dim orchestration As OrchestrationInfo
            If server.name IsNot Nothing Then
                Dim orchestrations As List(Of OrchestrationInfo) = clsOrchestrationManager.Instance.getOrchestrations(server)
                If orchestrations IsNot Nothing Then orchestration = orchestrations.Find(Function(o) o.name = orchestrationName)
            End If
            Dim headers As Dictionary(Of String, Integer) = getHeaders(sheet)
            If server.name Is Nothing Then
                result = "Server (" & serverName & ") is not set up."
            ElseIf orchestration.name Is Nothing Then
                result = "Orchestration (" & orchestrationName & ") is not available on server (" & serverName & ")."
            ElseIf Not headers.ContainsKey("Status") Then
                result = "Worksheet (" & sheet.Name & ") has no Status column."
            Else
                Dim newRows As Long = 0
                Dim retriedRows As Long = 0
                ' Rows start at 2, below the header row. For example, statuses "", "Success" and
                ' "Timeout" give newRows 1 and retriedRows 1. The Success row counts in neither.
                For row As Integer = 2 To sheet.UsedRange.Rows.Count
                    Dim status As String = CStr(sheet.Cells(row, headers("Status")).Value)
                    If status = "" Then
                        newRows += 1
                    ElseIf status <> "Success" Then
                        retriedRows += 1
                    End If
                Next
                ' A False result or an exception from checkLicense sets stopProcessing before
                ' rethrowing, which lets a caller loading several sheets stop the batch. Failures
                ' elsewhere in the outer Try do not set the flag.
                Try
                    If Not clsServicePoints.Instance.checkLicense("Load", clsIniFile.GetIniValue(server.name, "User"), newRows, retriedRows) Then
                        Throw New Exception("License is not valid, please contact ADEX Support.")
                    End If
                Catch ex As Exception
                    stopProcessing = True
                    Throw
                End Try
                Dim errorRows As Integer = loadRows(sheet, server, orchestration)
                ' For example, 3 failed rows give "3 rows with errors".
                result = If(errorRows = 0, "Complete", errorRows & " rows with errors")
            End If
        Catch ex As Exception
            logger.Error("SuperLoad - " & ex.Message)
            result = ex.Message
        End Try
        logger.Info("SuperLoad - Worksheet (" & sheet.Name & "): " & result)
        ' SubItems(2) is the list item's third column, so the item must have at least three
        ' subitems.
        If listItem IsNot Nothing Then listItem.SubItems(2).Text = result
        If showMessages Then MessageBox.Show(result, clsUtility.dialogTitle)
    End Sub

    ''' <summary>
    ''' Posts each row that is not yet a Success to the orchestration, writes the outputs and the
    ''' status back, and returns the count of rows with errors.
    ''' </summary>
    Public Function loadRows(sheet As Excel.Worksheet, server As ServerProfile, orchestration As OrchestrationInfo) As Integer
        ' The headers are read again because this function is public. headers("Status") throws
        ' KeyNotFoundException when the sheet has no Status column, which SuperLoad checks for
        ' first.
        Dim headers As Dictionary(Of String, Integer) = getHeaders(sheet)
        Dim statusColumn As Integer = headers("Status")
        ' Only inputs and outputs that also appear as row-1 headers are used. For example, inputs
        ' [{"name":"A"},{"name":"B"}] with only A in the headers give inputNames ["A"].
        Dim inputNames = JArray.Parse(orchestration.inputs).Select(Function(i) CStr(i("name"))).Where(Function(n) headers.ContainsKey(n)).ToList()
        Dim outputNames = JArray.Parse(orchestration.outputs).Select(Function(o) CStr(o("name"))).Where(Function(n) headers.ContainsKey(n)).ToList()
        Dim url As String = If(server.ssl, "https://", "http://") & server.address & ":" & server.port & "/jderest/v3/orchestrator/" & orchestration.name
        Dim errorRows As Integer = 0

        For row As Integer = 2 To sheet.UsedRange.Rows.Count
            ' Success rows are skipped. This matches SuperLoad's count, so the licence check
            ' covers the same rows that are posted here.
            If CStr(sheet.Cells(row, statusColumn).Value) = "Success" Then Continue For
            Dim body As New JObject
            ' "JDE Standard" gives a body like {"inputs":[{"name":"A","value":"1"}]}. Any other
            ' format gives a flat body like {"A":"1"}.
            If orchestration.inputFormat = "JDE Standard" Then
                Dim inputs As New JArray
                For Each inputName In inputNames
                    inputs.Add(New JObject From {{"name", inputName}, {"value", CStr(sheet.Cells(row, headers(inputName)).Value)}})
                Next
                body.Add("inputs", inputs)
            Else
                For Each inputName In inputNames
                    body.Add(inputName, CStr(sheet.Cells(row, headers(inputName)).Value))
                Next
            End If
            Try
                Dim objHTTP As New WinHttp.WinHttpRequest
                ' The False argument makes the call synchronous, so each row waits for its answer
                ' or for a timeout before the next row starts.
                objHTTP.Open("POST", url, False)
                objHTTP.SetRequestHeader("Content-type", clsUtility.contentType)
                objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
                objHTTP.SetRequestHeader("Authorization", "Basic " & server.authorization)
                ' The profile's millisecond timeouts are passed in WinHTTP's order: resolve,
                ' connect, send, receive.
                objHTTP.SetTimeouts(server.timeoutResolve, server.timeoutConnect, server.timeoutSend, server.timeoutReceive)
                objHTTP.Send(body.ToString)
                logger.Debug("loadRows - Row " & row & ", HTTP Status: " & objHTTP.Status)
                ' Only status 200 counts as success. Any other status is written to the row as an
                ' error.
                If objHTTP.Status = 200 Then
                    Dim answer As JObject = JObject.Parse(objHTTP.ResponseText)
                    For Each outputName In outputNames
                        ' An output missing from the answer leaves its cell unchanged. ToString
                        ' gives a string value's raw text and an object's JSON text.
                        If answer(outputName) IsNot Nothing Then sheet.Cells(row, headers(outputName)).Value = answer(outputName).ToString()
                    Next
                    sheet.Cells(row, statusColumn).Value = "Success"
                Else
                    ' The error text goes into the Status cell. Because that text is not
                    ' "Success", SuperLoad counts the row as a retry on the next load and loadRows
                    ' posts it again.
                    errorRows += 1
                    Dim message As String = objHTTP.ResponseText
                    Try
                        message = JObject.Parse(message)("message").ToString()
                    Catch
                        ' not JSON: the answer's text stands
                    End Try
                    sheet.Cells(row, statusColumn).Value = message
                End If
            Catch ex As Exception
                errorRows += 1
                logger.Error("loadRows - Row " & row & " - " & ex.Message)
                sheet.Cells(row, statusColumn).Value = ex.Message
            End Try
        Next
        Return errorRows
    End Function

    ''' <summary>Row 1's headers and their columns.</summary>
    Private Function getHeaders(sheet As Excel.Worksheet) As Dictionary(Of String, Integer)
        Dim headers As New Dictionary(Of String, Integer)
        ' Blank headers are skipped, and for a repeated header the first column wins. For example,
        ' headers "A", "", "A" give {"A":1}.
        For column As Integer = 1 To sheet.UsedRange.Columns.Count
            Dim header As String = CStr(sheet.Cells(1, column).Value)
            If header <> "" AndAlso Not headers.ContainsKey(header) Then headers.Add(header, column)
        Next
        Return headers
    End Function
End Class
