<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSetWorksheetServer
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
        Me.cmbChooseServer = New System.Windows.Forms.ComboBox()
        Me.chkListBoxWorksheets = New System.Windows.Forms.CheckedListBox()
        Me.btnSetServer = New System.Windows.Forms.Button()
        Me.chkboxSelectAll = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'cmbChooseServer
        '
        Me.cmbChooseServer.FormattingEnabled = True
        Me.cmbChooseServer.Location = New System.Drawing.Point(12, 12)
        Me.cmbChooseServer.Name = "cmbChooseServer"
        Me.cmbChooseServer.Size = New System.Drawing.Size(121, 21)
        Me.cmbChooseServer.TabIndex = 0
        '
        'chkListBoxWorksheets
        '
        Me.chkListBoxWorksheets.CheckOnClick = True
        Me.chkListBoxWorksheets.FormattingEnabled = True
        Me.chkListBoxWorksheets.Location = New System.Drawing.Point(12, 54)
        Me.chkListBoxWorksheets.Name = "chkListBoxWorksheets"
        Me.chkListBoxWorksheets.Size = New System.Drawing.Size(202, 319)
        Me.chkListBoxWorksheets.TabIndex = 1
        '
        'btnSetServer
        '
        Me.btnSetServer.Location = New System.Drawing.Point(139, 10)
        Me.btnSetServer.Name = "btnSetServer"
        Me.btnSetServer.Size = New System.Drawing.Size(75, 23)
        Me.btnSetServer.TabIndex = 2
        Me.btnSetServer.Text = "Set Server"
        Me.btnSetServer.UseVisualStyleBackColor = True
        '
        'chkboxSelectAll
        '
        Me.chkboxSelectAll.AutoSize = True
        Me.chkboxSelectAll.Location = New System.Drawing.Point(15, 35)
        Me.chkboxSelectAll.Name = "chkboxSelectAll"
        Me.chkboxSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkboxSelectAll.TabIndex = 3
        Me.chkboxSelectAll.Text = "Select All"
        Me.chkboxSelectAll.UseVisualStyleBackColor = True
        '
        'frmSetWorksheetServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 381)
        Me.Controls.Add(Me.chkboxSelectAll)
        Me.Controls.Add(Me.btnSetServer)
        Me.Controls.Add(Me.chkListBoxWorksheets)
        Me.Controls.Add(Me.cmbChooseServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetWorksheetServer"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Server"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmbChooseServer As ComboBox
    Friend WithEvents chkListBoxWorksheets As CheckedListBox
    Friend WithEvents btnSetServer As Button
    Friend WithEvents chkboxSelectAll As CheckBox
End Class
