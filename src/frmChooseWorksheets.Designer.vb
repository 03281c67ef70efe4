<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmChooseWorksheets
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnRunOrchestrations = New System.Windows.Forms.Button()
        Me.chkListViewWorksheets = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chkCloseOnCompletion = New System.Windows.Forms.CheckBox()
        Me.chkboxSelectAll = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.Location = New System.Drawing.Point(346, 315)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnRunOrchestrations
        '
        Me.btnRunOrchestrations.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnRunOrchestrations.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnRunOrchestrations.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRunOrchestrations.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRunOrchestrations.ForeColor = System.Drawing.Color.Black
        Me.btnRunOrchestrations.Location = New System.Drawing.Point(12, 315)
        Me.btnRunOrchestrations.Name = "btnRunOrchestrations"
        Me.btnRunOrchestrations.Size = New System.Drawing.Size(137, 30)
        Me.btnRunOrchestrations.TabIndex = 8
        Me.btnRunOrchestrations.Text = "Run Orchestrations"
        Me.btnRunOrchestrations.UseVisualStyleBackColor = False
        '
        'chkListViewWorksheets
        '
        Me.chkListViewWorksheets.CheckBoxes = True
        Me.chkListViewWorksheets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.chkListViewWorksheets.GridLines = True
        Me.chkListViewWorksheets.HideSelection = False
        Me.chkListViewWorksheets.Location = New System.Drawing.Point(12, 26)
        Me.chkListViewWorksheets.Name = "chkListViewWorksheets"
        Me.chkListViewWorksheets.Size = New System.Drawing.Size(414, 283)
        Me.chkListViewWorksheets.TabIndex = 9
        Me.chkListViewWorksheets.UseCompatibleStateImageBehavior = False
        Me.chkListViewWorksheets.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Worksheet"
        Me.ColumnHeader1.Width = 120
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Orchestration"
        Me.ColumnHeader2.Width = 230
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Status"
        '
        'chkCloseOnCompletion
        '
        Me.chkCloseOnCompletion.AutoSize = True
        Me.chkCloseOnCompletion.Location = New System.Drawing.Point(164, 323)
        Me.chkCloseOnCompletion.Name = "chkCloseOnCompletion"
        Me.chkCloseOnCompletion.Size = New System.Drawing.Size(152, 17)
        Me.chkCloseOnCompletion.TabIndex = 10
        Me.chkCloseOnCompletion.Text = "Close dialog on completion"
        Me.chkCloseOnCompletion.UseVisualStyleBackColor = True
        '
        'chkboxSelectAll
        '
        Me.chkboxSelectAll.AutoSize = True
        Me.chkboxSelectAll.Location = New System.Drawing.Point(17, 5)
        Me.chkboxSelectAll.Name = "chkboxSelectAll"
        Me.chkboxSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkboxSelectAll.TabIndex = 11
        Me.chkboxSelectAll.Text = "Select All"
        Me.chkboxSelectAll.UseVisualStyleBackColor = True
        '
        'frmChooseWorksheets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(438, 357)
        Me.Controls.Add(Me.chkboxSelectAll)
        Me.Controls.Add(Me.chkCloseOnCompletion)
        Me.Controls.Add(Me.chkListViewWorksheets)
        Me.Controls.Add(Me.btnRunOrchestrations)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmChooseWorksheets"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Choose Worksheets"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnRunOrchestrations As Button
    Friend WithEvents chkListViewWorksheets As ListView
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents chkCloseOnCompletion As CheckBox
    Friend WithEvents chkboxSelectAll As CheckBox
End Class
