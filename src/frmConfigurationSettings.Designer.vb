<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigurationSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpBoxHeaders = New System.Windows.Forms.GroupBox()
        Me.cmbBoxReqInputsBackColor = New System.Windows.Forms.ComboBox()
        Me.lblHeaderColorReqInputs = New System.Windows.Forms.Label()
        Me.cmbBoxOutputsBackColor = New System.Windows.Forms.ComboBox()
        Me.cmbBoxInputsBackColor = New System.Windows.Forms.ComboBox()
        Me.cmbBoxSystemBackColor = New System.Windows.Forms.ComboBox()
        Me.lblHeaderColorOutputs = New System.Windows.Forms.Label()
        Me.lblHeaderColorInputs = New System.Windows.Forms.Label()
        Me.lblHeaderColorSystem = New System.Windows.Forms.Label()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.grpBoxLogo = New System.Windows.Forms.GroupBox()
        Me.picBoxLogo = New System.Windows.Forms.PictureBox()
        Me.btnBrowseLogoPath = New System.Windows.Forms.Button()
        Me.txtLogoFilePath = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.cmbBoxSupportEmail = New System.Windows.Forms.ComboBox()
        Me.grpBoxSupportEmail = New System.Windows.Forms.GroupBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnSetDefaults = New System.Windows.Forms.Button()
        Me.grpBoxDate = New System.Windows.Forms.GroupBox()
        Me.lblTimePreview = New System.Windows.Forms.Label()
        Me.cmbBoxDateFormat = New System.Windows.Forms.ComboBox()
        Me.grpBoxHeaders.SuspendLayout()
        Me.grpBoxLogo.SuspendLayout()
        CType(Me.picBoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxSupportEmail.SuspendLayout()
        Me.grpBoxDate.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpBoxHeaders
        '
        Me.grpBoxHeaders.Controls.Add(Me.cmbBoxReqInputsBackColor)
        Me.grpBoxHeaders.Controls.Add(Me.lblHeaderColorReqInputs)
        Me.grpBoxHeaders.Controls.Add(Me.cmbBoxOutputsBackColor)
        Me.grpBoxHeaders.Controls.Add(Me.cmbBoxInputsBackColor)
        Me.grpBoxHeaders.Controls.Add(Me.cmbBoxSystemBackColor)
        Me.grpBoxHeaders.Controls.Add(Me.lblHeaderColorOutputs)
        Me.grpBoxHeaders.Controls.Add(Me.lblHeaderColorInputs)
        Me.grpBoxHeaders.Controls.Add(Me.lblHeaderColorSystem)
        Me.grpBoxHeaders.Location = New System.Drawing.Point(439, 12)
        Me.grpBoxHeaders.Name = "grpBoxHeaders"
        Me.grpBoxHeaders.Size = New System.Drawing.Size(212, 149)
        Me.grpBoxHeaders.TabIndex = 0
        Me.grpBoxHeaders.TabStop = False
        Me.grpBoxHeaders.Text = "Column Headers"
        '
        'cmbBoxReqInputsBackColor
        '
        Me.cmbBoxReqInputsBackColor.DropDownHeight = 1
        Me.cmbBoxReqInputsBackColor.FormattingEnabled = True
        Me.cmbBoxReqInputsBackColor.IntegralHeight = False
        Me.cmbBoxReqInputsBackColor.Location = New System.Drawing.Point(114, 56)
        Me.cmbBoxReqInputsBackColor.Name = "cmbBoxReqInputsBackColor"
        Me.cmbBoxReqInputsBackColor.Size = New System.Drawing.Size(86, 21)
        Me.cmbBoxReqInputsBackColor.TabIndex = 12
        '
        'lblHeaderColorReqInputs
        '
        Me.lblHeaderColorReqInputs.AutoSize = True
        Me.lblHeaderColorReqInputs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderColorReqInputs.Location = New System.Drawing.Point(10, 57)
        Me.lblHeaderColorReqInputs.Name = "lblHeaderColorReqInputs"
        Me.lblHeaderColorReqInputs.Size = New System.Drawing.Size(111, 16)
        Me.lblHeaderColorReqInputs.TabIndex = 11
        Me.lblHeaderColorReqInputs.Text = "Required Inputs   "
        '
        'cmbBoxOutputsBackColor
        '
        Me.cmbBoxOutputsBackColor.DropDownHeight = 1
        Me.cmbBoxOutputsBackColor.FormattingEnabled = True
        Me.cmbBoxOutputsBackColor.IntegralHeight = False
        Me.cmbBoxOutputsBackColor.Location = New System.Drawing.Point(114, 110)
        Me.cmbBoxOutputsBackColor.Name = "cmbBoxOutputsBackColor"
        Me.cmbBoxOutputsBackColor.Size = New System.Drawing.Size(86, 21)
        Me.cmbBoxOutputsBackColor.TabIndex = 10
        '
        'cmbBoxInputsBackColor
        '
        Me.cmbBoxInputsBackColor.DropDownHeight = 1
        Me.cmbBoxInputsBackColor.FormattingEnabled = True
        Me.cmbBoxInputsBackColor.IntegralHeight = False
        Me.cmbBoxInputsBackColor.Location = New System.Drawing.Point(114, 83)
        Me.cmbBoxInputsBackColor.Name = "cmbBoxInputsBackColor"
        Me.cmbBoxInputsBackColor.Size = New System.Drawing.Size(86, 21)
        Me.cmbBoxInputsBackColor.TabIndex = 9
        '
        'cmbBoxSystemBackColor
        '
        Me.cmbBoxSystemBackColor.DropDownHeight = 1
        Me.cmbBoxSystemBackColor.FormattingEnabled = True
        Me.cmbBoxSystemBackColor.IntegralHeight = False
        Me.cmbBoxSystemBackColor.Location = New System.Drawing.Point(114, 29)
        Me.cmbBoxSystemBackColor.Name = "cmbBoxSystemBackColor"
        Me.cmbBoxSystemBackColor.Size = New System.Drawing.Size(86, 21)
        Me.cmbBoxSystemBackColor.TabIndex = 8
        '
        'lblHeaderColorOutputs
        '
        Me.lblHeaderColorOutputs.AutoSize = True
        Me.lblHeaderColorOutputs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderColorOutputs.Location = New System.Drawing.Point(10, 111)
        Me.lblHeaderColorOutputs.Name = "lblHeaderColorOutputs"
        Me.lblHeaderColorOutputs.Size = New System.Drawing.Size(53, 16)
        Me.lblHeaderColorOutputs.TabIndex = 4
        Me.lblHeaderColorOutputs.Text = "Outputs"
        '
        'lblHeaderColorInputs
        '
        Me.lblHeaderColorInputs.AutoSize = True
        Me.lblHeaderColorInputs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderColorInputs.Location = New System.Drawing.Point(10, 84)
        Me.lblHeaderColorInputs.Name = "lblHeaderColorInputs"
        Me.lblHeaderColorInputs.Size = New System.Drawing.Size(96, 16)
        Me.lblHeaderColorInputs.TabIndex = 2
        Me.lblHeaderColorInputs.Text = "Optional Inputs"
        '
        'lblHeaderColorSystem
        '
        Me.lblHeaderColorSystem.AutoSize = True
        Me.lblHeaderColorSystem.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderColorSystem.Location = New System.Drawing.Point(10, 30)
        Me.lblHeaderColorSystem.Name = "lblHeaderColorSystem"
        Me.lblHeaderColorSystem.Size = New System.Drawing.Size(53, 16)
        Me.lblHeaderColorSystem.TabIndex = 0
        Me.lblHeaderColorSystem.Text = "System"
        '
        'grpBoxLogo
        '
        Me.grpBoxLogo.Controls.Add(Me.picBoxLogo)
        Me.grpBoxLogo.Controls.Add(Me.btnBrowseLogoPath)
        Me.grpBoxLogo.Controls.Add(Me.txtLogoFilePath)
        Me.grpBoxLogo.Location = New System.Drawing.Point(12, 12)
        Me.grpBoxLogo.Name = "grpBoxLogo"
        Me.grpBoxLogo.Size = New System.Drawing.Size(409, 199)
        Me.grpBoxLogo.TabIndex = 1
        Me.grpBoxLogo.TabStop = False
        Me.grpBoxLogo.Text = "Customize Logo"
        '
        'picBoxLogo
        '
        Me.picBoxLogo.Location = New System.Drawing.Point(18, 19)
        Me.picBoxLogo.Name = "picBoxLogo"
        Me.picBoxLogo.Size = New System.Drawing.Size(372, 130)
        Me.picBoxLogo.TabIndex = 4
        Me.picBoxLogo.TabStop = False
        '
        'btnBrowseLogoPath
        '
        Me.btnBrowseLogoPath.Location = New System.Drawing.Point(315, 162)
        Me.btnBrowseLogoPath.Name = "btnBrowseLogoPath"
        Me.btnBrowseLogoPath.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseLogoPath.TabIndex = 3
        Me.btnBrowseLogoPath.Text = "Browse"
        Me.btnBrowseLogoPath.UseVisualStyleBackColor = True
        '
        'txtLogoFilePath
        '
        Me.txtLogoFilePath.Location = New System.Drawing.Point(18, 165)
        Me.txtLogoFilePath.Name = "txtLogoFilePath"
        Me.txtLogoFilePath.Size = New System.Drawing.Size(291, 20)
        Me.txtLogoFilePath.TabIndex = 2
        '
        'cmbBoxSupportEmail
        '
        Me.cmbBoxSupportEmail.FormattingEnabled = True
        Me.cmbBoxSupportEmail.Items.AddRange(New Object() {"Americas", "EMEA", "APAC"})
        Me.cmbBoxSupportEmail.Location = New System.Drawing.Point(19, 19)
        Me.cmbBoxSupportEmail.Name = "cmbBoxSupportEmail"
        Me.cmbBoxSupportEmail.Size = New System.Drawing.Size(181, 21)
        Me.cmbBoxSupportEmail.TabIndex = 2
        '
        'grpBoxSupportEmail
        '
        Me.grpBoxSupportEmail.Controls.Add(Me.cmbBoxSupportEmail)
        Me.grpBoxSupportEmail.Location = New System.Drawing.Point(439, 217)
        Me.grpBoxSupportEmail.Name = "grpBoxSupportEmail"
        Me.grpBoxSupportEmail.Size = New System.Drawing.Size(212, 51)
        Me.grpBoxSupportEmail.TabIndex = 3
        Me.grpBoxSupportEmail.TabStop = False
        Me.grpBoxSupportEmail.Text = "Support Region"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.Location = New System.Drawing.Point(571, 280)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnSave.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Black
        Me.btnSave.Location = New System.Drawing.Point(474, 280)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 30)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnSetDefaults
        '
        Me.btnSetDefaults.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnSetDefaults.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnSetDefaults.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetDefaults.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetDefaults.ForeColor = System.Drawing.Color.Black
        Me.btnSetDefaults.Location = New System.Drawing.Point(362, 280)
        Me.btnSetDefaults.Name = "btnSetDefaults"
        Me.btnSetDefaults.Size = New System.Drawing.Size(94, 30)
        Me.btnSetDefaults.TabIndex = 8
        Me.btnSetDefaults.Text = "Set Defaults"
        Me.btnSetDefaults.UseVisualStyleBackColor = False
        '
        'grpBoxDate
        '
        Me.grpBoxDate.Controls.Add(Me.lblTimePreview)
        Me.grpBoxDate.Controls.Add(Me.cmbBoxDateFormat)
        Me.grpBoxDate.Location = New System.Drawing.Point(12, 218)
        Me.grpBoxDate.Name = "grpBoxDate"
        Me.grpBoxDate.Size = New System.Drawing.Size(409, 50)
        Me.grpBoxDate.TabIndex = 9
        Me.grpBoxDate.TabStop = False
        Me.grpBoxDate.Text = "Date/Time Format"
        '
        'lblTimePreview
        '
        Me.lblTimePreview.AutoSize = True
        Me.lblTimePreview.Location = New System.Drawing.Point(177, 24)
        Me.lblTimePreview.Name = "lblTimePreview"
        Me.lblTimePreview.Size = New System.Drawing.Size(99, 13)
        Me.lblTimePreview.TabIndex = 1
        Me.lblTimePreview.Text = "Date/Time Format: "
        '
        'cmbBoxDateFormat
        '
        Me.cmbBoxDateFormat.FormattingEnabled = True
        Me.cmbBoxDateFormat.Items.AddRange(New Object() {"System Default", "M/d/yyyy hh:mm:ss tt", "MM/dd/yyyy hh:mm:ss tt", "M/d/yyyy HH:mm:ss", "MM/dd/yyyy HH:mm:ss", "d/M/yyyy hh:mm:ss tt", "dd/MM/yyyy hh:mm:ss tt", "d/M/yyyy HH:mm:ss", "dd/MM/yyyy HH:mm:ss", "yyyy/M/d hh:mm:ss tt", "yyyy/MM/dd hh:mm:ss tt", "yyyy/M/d HH:mm:ss", "yyyy/MM/dd HH:mm:ss"})
        Me.cmbBoxDateFormat.Location = New System.Drawing.Point(18, 20)
        Me.cmbBoxDateFormat.Name = "cmbBoxDateFormat"
        Me.cmbBoxDateFormat.Size = New System.Drawing.Size(150, 21)
        Me.cmbBoxDateFormat.TabIndex = 0
        '
        'frmConfigurationSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(663, 322)
        Me.Controls.Add(Me.grpBoxDate)
        Me.Controls.Add(Me.btnSetDefaults)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpBoxSupportEmail)
        Me.Controls.Add(Me.grpBoxLogo)
        Me.Controls.Add(Me.grpBoxHeaders)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmConfigurationSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuration Settings"
        Me.grpBoxHeaders.ResumeLayout(False)
        Me.grpBoxHeaders.PerformLayout()
        Me.grpBoxLogo.ResumeLayout(False)
        Me.grpBoxLogo.PerformLayout()
        CType(Me.picBoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxSupportEmail.ResumeLayout(False)
        Me.grpBoxDate.ResumeLayout(False)
        Me.grpBoxDate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpBoxHeaders As GroupBox
    Friend WithEvents lblHeaderColorOutputs As Label
    Friend WithEvents lblHeaderColorInputs As Label
    Friend WithEvents lblHeaderColorSystem As Label
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents grpBoxLogo As GroupBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents picBoxLogo As PictureBox
    Friend WithEvents btnBrowseLogoPath As Button
    Friend WithEvents txtLogoFilePath As TextBox
    Friend WithEvents cmbBoxSupportEmail As ComboBox
    Friend WithEvents grpBoxSupportEmail As GroupBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents cmbBoxSystemBackColor As ComboBox
    Friend WithEvents cmbBoxOutputsBackColor As ComboBox
    Friend WithEvents cmbBoxInputsBackColor As ComboBox
    Friend WithEvents btnSetDefaults As Button
    Friend WithEvents grpBoxDate As GroupBox
    Friend WithEvents lblTimePreview As Label
    Friend WithEvents cmbBoxDateFormat As ComboBox
    Friend WithEvents cmbBoxReqInputsBackColor As ComboBox
    Friend WithEvents lblHeaderColorReqInputs As Label
End Class
