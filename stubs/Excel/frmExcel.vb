' Stand-in for Excel, the host program: opens a workbook file, creates and starts the add-in as
' Excel would, and shows one window with the ribbon's controls, a choice of the active sheet and
' the active sheet's cells, refreshed after each ribbon action. It writes the workbook back to its
' file when the window closes.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Ribbon

Public Class frmExcel
    Inherits Form
    Private ReadOnly excelApplication As New Excel.Application
    Private ReadOnly addIn As AddInBase
    Private ReadOnly ribbonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    Private ReadOnly cmbSheet As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly grdCells As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
    Private ReadOnly dropDowns As New Dictionary(Of RibbonDropDown, ComboBox)

    Public Shared Sub Main(args As String())
        Application.Run(New frmExcel(args(0)))
    End Sub

    Public Sub New(workbookPath As String)
        excelApplication.ActiveWorkbook = Excel.Workbook.Open(workbookPath)
        Text = excelApplication.ActiveWorkbook.Name & " - Excel"
        Size = New Size(1000, 600)
        Controls.Add(grdCells)
        Controls.Add(ribbonPanel)
        addIn = New IoTLoad.ThisAddIn With {.HostApplication = excelApplication}
        addIn.OnStartup()
        For Each ribbon As RibbonBase In addIn.CreateRibbonObjects()
            For Each group As RibbonGroup In ribbon.Tabs.SelectMany(Function(t) t.Groups)
                ribbonPanel.Controls.Add(New Label With {.Text = group.Label & ":", .AutoSize = True, .Font = New Font(Font, FontStyle.Bold), .Margin = New Padding(8, 8, 0, 0)})
                For Each control As RibbonControl In group.Items
                    AddRibbonControl(control)
                Next
            Next
            ribbon.OnLoad()
        Next
        ribbonPanel.Controls.Add(New Label With {.Text = "Sheet:", .AutoSize = True, .Font = New Font(Font, FontStyle.Bold), .Margin = New Padding(8, 8, 0, 0)})
        ribbonPanel.Controls.Add(cmbSheet)
        AddHandler cmbSheet.SelectionChangeCommitted, Sub()
                                                          excelApplication.ActiveWorkbook.ActiveSheet = excelApplication.ActiveWorkbook.Worksheets(cmbSheet.SelectedIndex)
                                                          RefreshView()
                                                      End Sub
        RefreshView()
    End Sub

    Private Sub AddRibbonControl(control As RibbonControl)
        If TypeOf control Is RibbonButton Then
            Dim button As New Button With {.Text = control.Label, .AutoSize = True}
            AddHandler button.Click, Sub()
                                         DirectCast(control, RibbonButton).PerformClick()
                                         RefreshView()
                                     End Sub
            ribbonPanel.Controls.Add(button)
        ElseIf TypeOf control Is RibbonDropDown Then
            Dim dropDown = DirectCast(control, RibbonDropDown)
            Dim combo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
            AddHandler combo.SelectionChangeCommitted, Sub()
                                                           dropDown.SelectedItem = dropDown.Items(combo.SelectedIndex)
                                                           dropDown.OnSelectionChanged()
                                                           RefreshView()
                                                       End Sub
            dropDowns.Add(dropDown, combo)
            ribbonPanel.Controls.Add(New Label With {.Text = control.Label, .AutoSize = True, .Margin = New Padding(3, 8, 0, 0)})
            ribbonPanel.Controls.Add(combo)
        End If
    End Sub

    ''' <summary>Shows the ribbon's drop-downs, the sheets and the active sheet's cells as they are now.</summary>
    Private Sub RefreshView()
        For Each pair In dropDowns
            pair.Value.Items.Clear()
            pair.Value.Items.AddRange(pair.Key.Items.Select(Function(i) i.Label).ToArray())
            pair.Value.SelectedIndex = pair.Key.Items.IndexOf(pair.Key.SelectedItem)
        Next
        Dim book = excelApplication.ActiveWorkbook
        cmbSheet.Items.Clear()
        cmbSheet.Items.AddRange(book.Worksheets.Select(Function(s) s.Name).ToArray())
        cmbSheet.SelectedIndex = book.Worksheets.IndexOf(book.ActiveSheet)
        Dim used = book.ActiveSheet.UsedRange
        grdCells.Rows.Clear()
        grdCells.ColumnCount = used.Columns.Count
        For column As Integer = 1 To used.Columns.Count
            ' After 26 columns this stub labels headers with the characters that follow Z, unlike
            ' Excel, which continues with AA.
            grdCells.Columns(column - 1).HeaderText = ChrW(AscW("A"c) + column - 1)
        Next
        For row As Integer = 1 To used.Rows.Count
            Dim sheetRow = row
            Dim index = grdCells.Rows.Add(Enumerable.Range(1, used.Columns.Count).Select(Function(c) book.ActiveSheet.Cells(sheetRow, c).Value).ToArray())
            grdCells.Rows(index).HeaderCell.Value = CStr(row)
        Next
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        addIn.OnShutdown()
        ' Closing always saves the workbook to its file without asking, unlike Excel, which
        ' prompts before saving changes.
        excelApplication.ActiveWorkbook.Save()
        MyBase.OnFormClosed(e)
    End Sub
End Class
