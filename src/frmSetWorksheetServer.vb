' Lets the user write one server profile's name into a "Server" custom property on chosen
' worksheets of the active workbook. On load, the form lists each worksheet and keeps a
' name-to-sheet map, then fills the server box with a blank entry and the profile names. Clicking
' the set button checks the choices, updates each checked sheet and, if the active sheet is among
' them, refreshes the add-in's server and orchestration selection.
Imports Microsoft.Office.Interop

Public Class frmSetWorksheetServer

    ''' <summary>
    ''' Filled on load so the click handler can turn the checked names back into worksheet objects.
    ''' </summary>
    Private xlsSheetName2ObjMap As New Hashtable

    Private Sub frmSetWorksheetServer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim xlsWb As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
        chkListBoxWorksheets.Items.Clear()
        xlsSheetName2ObjMap.Clear()
        For Each xlsSheet As Excel.Worksheet In xlsWb.Worksheets
            xlsSheetName2ObjMap.Add(xlsSheet.Name, xlsSheet)
            chkListBoxWorksheets.Items.Add(xlsSheet.Name)
        Next xlsSheet
        ' If loading servers fails, the error is shown, only the blank entry remains and no server
        ' can be assigned.
        Try
            cmbChooseServer.Items.Clear()
            ' The blank entry at index 0 is the "no server chosen" state, which the click handler
            ' rejects.
            cmbChooseServer.Items.Add("")
            cmbChooseServer.SelectedIndex = 0
            Dim serverList As List(Of ServerProfile) = clsServerManager.Instance.GetServers()
            For Each serverProfile As ServerProfile In serverList
                cmbChooseServer.Items.Add(serverProfile.name)
            Next serverProfile
        Catch ex As Exception
            MessageBox.Show("Failed to load the servers. " & ex.Message, clsUtility.dialogTitle)
        End Try

    End Sub

    Private Sub btnSetServer_Click(sender As Object, e As EventArgs) Handles btnSetServer.Click
        If cmbChooseServer.SelectedItem Is Nothing OrElse cmbChooseServer.SelectedItem.ToString() = "" Then
            MessageBox.Show("Please select a Server.", clsUtility.dialogTitle)
            Exit Sub
        End If
        If chkListBoxWorksheets.CheckedItems.Count = 0 Then
            MessageBox.Show("No worksheets selected.", clsUtility.dialogTitle)
            Exit Sub
        End If
        Dim activeSheet As Excel.Worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet
        For Each xlsSheetName In chkListBoxWorksheets.CheckedItems
            Dim xlsSheet As Excel.Worksheet = xlsSheetName2ObjMap.Item(xlsSheetName.ToString())
            ' Only the active sheet drives the shared UI. Its stored "Orchestrations" value is
            ' re-selected after the server dropdown changes.
            If (xlsSheet.Name = activeSheet.Name) Then
                clsGlobal.Instance.selectServerDropDown(cmbChooseServer.SelectedItem.ToString(), False)
                ' CustomProperties is 1-based, so the loop runs from 1 to Count.
                For idx As Integer = 1 To activeSheet.CustomProperties.Count
                    If activeSheet.CustomProperties(idx).Name = "Orchestrations" Then
                        clsGlobal.Instance.selectOrchestrationInUi(activeSheet.CustomProperties(idx).Value)
                    End If
                Next idx
            End If

            Dim serverPropFound As Boolean = False
            ' The loop does not stop at the first match, so a sheet holding several "Server"
            ' properties has each one overwritten.
            For propIdx As Integer = 1 To xlsSheet.CustomProperties.Count
                ' An existing "Server" custom property is overwritten. A sheet without one gets one
                ' added below.
                If xlsSheet.CustomProperties(propIdx).Name = "Server" Then
                    xlsSheet.CustomProperties(propIdx).Value = cmbChooseServer.SelectedItem.ToString()
                    serverPropFound = True
                End If
            Next
            If Not serverPropFound Then xlsSheet.CustomProperties.Add("Server", cmbChooseServer.SelectedItem.ToString())
        Next
        MessageBox.Show("Server has been assigned to selected worksheets.", clsUtility.dialogTitle)
        Me.Close()
    End Sub

    Private Sub chkboxSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkboxSelectAll.CheckedChanged
        ' Unchecking "select all" clears every item, including ones that were checked one by one.
        If chkboxSelectAll.Checked = True Then
            For i As Integer = 0 To chkListBoxWorksheets.Items.Count - 1
                chkListBoxWorksheets.SetItemChecked(i, True)
            Next
        Else
            For i As Integer = 0 To chkListBoxWorksheets.Items.Count - 1
                chkListBoxWorksheets.SetItemChecked(i, False)
            Next
        End If
    End Sub
End Class
