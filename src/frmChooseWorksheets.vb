''' <summary>
''' Lists every worksheet of the active workbook with its "Orchestrations" custom property and a
''' status, then runs the checked ones one at a time through Ribbon1.SuperLoad. The Load handler
''' fills both the list and a name-to-worksheet map, and the run handler uses each checked row's
''' first-column text to find its worksheet in that map. Cancel and form closing set a shared stop
''' flag, which the run loop reads after each sheet.
''' </summary>
Public Class frmChooseWorksheets

    Dim xlsSheetName2ObjMap As New Hashtable
    ''' <summary>
    ''' Set by Cancel or by closing the form, and reset to False on each Load.
    ''' </summary>
    Dim stopProcessing As Boolean = False

    Private Sub FrmChooseWorksheets_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim xlsWorkBookObj As Microsoft.Office.Interop.Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook

        chkListViewWorksheets.Items.Clear()
        xlsSheetName2ObjMap.Clear()
        stopProcessing = False

        For Each worksheet As Microsoft.Office.Interop.Excel.Worksheet In xlsWorkBookObj.Worksheets

            xlsSheetName2ObjMap.Add(worksheet.Name, worksheet)

            Dim theOrchestration As String = ""

            ' CustomProperties is 1-based, and only the first property named "Orchestrations" is
            ' used; a sheet without one shows an empty column.
            For index As Integer = 1 To worksheet.CustomProperties.Count
                If worksheet.CustomProperties(index).Name = "Orchestrations" Then
                    theOrchestration = worksheet.CustomProperties(index).Value
                    Exit For
                End If
            Next

            ' Column order is name, orchestration, status; the run handler writes the status at
            ' index 2.
            Dim listViewItem = New ListViewItem()
            listViewItem.SubItems(0).Text = worksheet.Name
            listViewItem.SubItems.Add(theOrchestration)
            listViewItem.SubItems.Add("Ready")

            chkListViewWorksheets.Items.Add(listViewItem)

        Next

    End Sub

    Private Sub BtnRunOrchestrations_Click(sender As Object, e As EventArgs) Handles btnRunOrchestrations.Click

        If MsgBoxResult.No = MsgBox("Are you sure you want to submit multiple worksheets?", MsgBoxStyle.YesNo) Then
            Return
        End If
        ' Disabled while the run goes on, so a click pumped by Application.DoEvents cannot start a
        ' second run over the same worksheets.
        btnRunOrchestrations.Enabled = False

        For Each eachItem As ListViewItem In chkListViewWorksheets.CheckedItems

            ' A row's Text is its first column, the sheet name, which is the key stored during
            ' Load.
            Dim wrkSheet As Microsoft.Office.Interop.Excel.Worksheet = xlsSheetName2ObjMap.Item(eachItem.Text)

            eachItem.SubItems(2).Text = "Started"

            Application.DoEvents()

            ' Application.DoEvents here and after the job lets the "Started" text paint and lets a
            ' Close click or the window's close button run, which set stopProcessing.
            Globals.Ribbons.Ribbon1.SuperLoad(wrkSheet, False, stopProcessing, eachItem)

            Application.DoEvents()

            ' Checked only after a sheet's job returns, so the sheet in progress finishes and
            ' later checked rows are skipped.
            If stopProcessing Then
                Exit For
            End If

        Next
        btnRunOrchestrations.Enabled = True

        MessageBox.Show(If(stopProcessing, "Worksheets Stopped.", "Worksheets Finished."))

        If chkCloseOnCompletion.Checked Then
            Me.Close()
        End If

    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        stopProcessing = True
        Me.Close()
    End Sub

    Private Sub FrmChooseWorksheets_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        stopProcessing = True
    End Sub

    ''' <summary>
    ''' Sets every row to the box's state, so unchecking it also clears rows that were checked by
    ''' hand.
    ''' </summary>
    Private Sub chkboxSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkboxSelectAll.CheckedChanged
        If chkboxSelectAll.Checked Then
            For Each eachItem As ListViewItem In chkListViewWorksheets.Items
                eachItem.Checked = True
            Next
        Else
            For Each eachItem As ListViewItem In chkListViewWorksheets.Items
                eachItem.Checked = False
            Next
        End If
    End Sub
End Class
