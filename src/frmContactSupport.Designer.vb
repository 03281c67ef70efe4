<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmContactSupport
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
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.chkAttachLog = New System.Windows.Forms.CheckBox()
        Me.chkAttachWorkbook = New System.Windows.Forms.CheckBox()
        Me.txtTicketDescription = New System.Windows.Forms.TextBox()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.btnReportIssue = New System.Windows.Forms.Button()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.lblTicketName = New System.Windows.Forms.Label()
        Me.txtTicketName = New System.Windows.Forms.TextBox()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.lblTicketDescription = New System.Windows.Forms.Label()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.chkCategoryProductIssue = New System.Windows.Forms.CheckBox()
        Me.chkCategoryFeatureRequest = New System.Windows.Forms.CheckBox()
        Me.chkCategoryDataIssue = New System.Windows.Forms.CheckBox()
        Me.chkCategoryOrchestrationIssue = New System.Windows.Forms.CheckBox()
        Me.cmbBoxPriority = New System.Windows.Forms.ComboBox()
        Me.lblPriority = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtEmail
        '
        Me.txtEmail.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtEmail.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtEmail.Location = New System.Drawing.Point(17, 200)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.ReadOnly = True
        Me.txtEmail.Size = New System.Drawing.Size(441, 20)
        Me.txtEmail.TabIndex = 22
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblEmail.Location = New System.Drawing.Point(14, 180)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(32, 13)
        Me.lblEmail.TabIndex = 21
        Me.lblEmail.Text = "Email"
        '
        'chkAttachLog
        '
        Me.chkAttachLog.AutoSize = True
        Me.chkAttachLog.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.chkAttachLog.Location = New System.Drawing.Point(133, 355)
        Me.chkAttachLog.Name = "chkAttachLog"
        Me.chkAttachLog.Size = New System.Drawing.Size(78, 17)
        Me.chkAttachLog.TabIndex = 10
        Me.chkAttachLog.Text = "Attach Log"
        Me.chkAttachLog.UseVisualStyleBackColor = True
        '
        'chkAttachWorkbook
        '
        Me.chkAttachWorkbook.AutoSize = True
        Me.chkAttachWorkbook.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.chkAttachWorkbook.Location = New System.Drawing.Point(17, 355)
        Me.chkAttachWorkbook.Name = "chkAttachWorkbook"
        Me.chkAttachWorkbook.Size = New System.Drawing.Size(110, 17)
        Me.chkAttachWorkbook.TabIndex = 9
        Me.chkAttachWorkbook.Text = "Attach Workbook"
        Me.chkAttachWorkbook.UseVisualStyleBackColor = True
        '
        'txtTicketDescription
        '
        Me.txtTicketDescription.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtTicketDescription.Location = New System.Drawing.Point(17, 250)
        Me.txtTicketDescription.Multiline = True
        Me.txtTicketDescription.Name = "txtTicketDescription"
        Me.txtTicketDescription.Size = New System.Drawing.Size(441, 95)
        Me.txtTicketDescription.TabIndex = 8
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblCompany.Location = New System.Drawing.Point(14, 80)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(55, 9)
        Me.lblCompany.TabIndex = 19
        Me.lblCompany.Text = "Company Name"
        '
        'txtCompany
        '
        Me.txtCompany.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtCompany.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtCompany.Location = New System.Drawing.Point(17, 100)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.ReadOnly = True
        Me.txtCompany.Size = New System.Drawing.Size(441, 20)
        Me.txtCompany.TabIndex = 20
        '
        'btnReportIssue
        '
        Me.btnReportIssue.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnReportIssue.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnReportIssue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReportIssue.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReportIssue.ForeColor = System.Drawing.Color.Black
        Me.btnReportIssue.Location = New System.Drawing.Point(12, 490)
        Me.btnReportIssue.Name = "btnReportIssue"
        Me.btnReportIssue.Size = New System.Drawing.Size(80, 30)
        Me.btnReportIssue.TabIndex = 18
        Me.btnReportIssue.Text = "Submit"
        Me.btnReportIssue.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(37, 5)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(396, 18)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "Fill Out the Form Below to create a support ticket for ADEX"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTicketName
        '
        Me.lblTicketName.AutoSize = True
        Me.lblTicketName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblTicketName.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblTicketName.Location = New System.Drawing.Point(14, 30)
        Me.lblTicketName.Name = "lblTicketName"
        Me.lblTicketName.Size = New System.Drawing.Size(68, 13)
        Me.lblTicketName.TabIndex = 1
        Me.lblTicketName.Text = "Ticket Name"
        '
        'txtTicketName
        '
        Me.txtTicketName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtTicketName.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtTicketName.Location = New System.Drawing.Point(17, 50)
        Me.txtTicketName.Name = "txtTicketName"
        Me.txtTicketName.Size = New System.Drawing.Size(441, 20)
        Me.txtTicketName.TabIndex = 2
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblFirstName.Location = New System.Drawing.Point(14, 130)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(55, 13)
        Me.lblFirstName.TabIndex = 3
        Me.lblFirstName.Text = "First name"
        '
        'txtFirstName
        '
        Me.txtFirstName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtFirstName.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtFirstName.Location = New System.Drawing.Point(17, 150)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(216, 20)
        Me.txtFirstName.TabIndex = 4
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblLastName.Location = New System.Drawing.Point(239, 130)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(56, 13)
        Me.lblLastName.TabIndex = 5
        Me.lblLastName.Text = "Last name"
        '
        'txtLastName
        '
        Me.txtLastName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtLastName.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtLastName.Location = New System.Drawing.Point(242, 150)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(216, 20)
        Me.txtLastName.TabIndex = 6
        '
        'lblTicketDescription
        '
        Me.lblTicketDescription.AutoSize = True
        Me.lblTicketDescription.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblTicketDescription.Location = New System.Drawing.Point(14, 230)
        Me.lblTicketDescription.Name = "lblTicketDescription"
        Me.lblTicketDescription.Size = New System.Drawing.Size(91, 13)
        Me.lblTicketDescription.TabIndex = 7
        Me.lblTicketDescription.Text = "Ticket description"
        '
        'lblCategory
        '
        Me.lblCategory.AutoSize = True
        Me.lblCategory.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblCategory.Location = New System.Drawing.Point(14, 385)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(49, 13)
        Me.lblCategory.TabIndex = 11
        Me.lblCategory.Text = "Category"
        '
        'chkCategoryProductIssue
        '
        Me.chkCategoryProductIssue.AutoSize = True
        Me.chkCategoryProductIssue.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.chkCategoryProductIssue.Location = New System.Drawing.Point(17, 405)
        Me.chkCategoryProductIssue.Name = "chkCategoryProductIssue"
        Me.chkCategoryProductIssue.Size = New System.Drawing.Size(90, 17)
        Me.chkCategoryProductIssue.TabIndex = 12
        Me.chkCategoryProductIssue.Text = "Product issue"
        Me.chkCategoryProductIssue.UseVisualStyleBackColor = True
        '
        'chkCategoryFeatureRequest
        '
        Me.chkCategoryFeatureRequest.AutoSize = True
        Me.chkCategoryFeatureRequest.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.chkCategoryFeatureRequest.Location = New System.Drawing.Point(133, 405)
        Me.chkCategoryFeatureRequest.Name = "chkCategoryFeatureRequest"
        Me.chkCategoryFeatureRequest.Size = New System.Drawing.Size(100, 17)
        Me.chkCategoryFeatureRequest.TabIndex = 13
        Me.chkCategoryFeatureRequest.Text = "Feature request"
        Me.chkCategoryFeatureRequest.UseVisualStyleBackColor = True
        '
        'chkCategoryDataIssue
        '
        Me.chkCategoryDataIssue.AutoSize = True
        Me.chkCategoryDataIssue.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.chkCategoryDataIssue.Location = New System.Drawing.Point(242, 405)
        Me.chkCategoryDataIssue.Name = "chkCategoryDataIssue"
        Me.chkCategoryDataIssue.Size = New System.Drawing.Size(76, 17)
        Me.chkCategoryDataIssue.TabIndex = 14
        Me.chkCategoryDataIssue.Text = "Data issue"
        Me.chkCategoryDataIssue.UseVisualStyleBackColor = True
        '
        'chkCategoryOrchestrationIssue
        '
        Me.chkCategoryOrchestrationIssue.AutoSize = True
        Me.chkCategoryOrchestrationIssue.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.chkCategoryOrchestrationIssue.Location = New System.Drawing.Point(335, 405)
        Me.chkCategoryOrchestrationIssue.Name = "chkCategoryOrchestrationIssue"
        Me.chkCategoryOrchestrationIssue.Size = New System.Drawing.Size(116, 17)
        Me.chkCategoryOrchestrationIssue.TabIndex = 15
        Me.chkCategoryOrchestrationIssue.Text = "Orchestration issue"
        Me.chkCategoryOrchestrationIssue.UseVisualStyleBackColor = True
        '
        'cmbBoxPriority
        '
        Me.cmbBoxPriority.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cmbBoxPriority.FormattingEnabled = True
        Me.cmbBoxPriority.Items.AddRange(New Object() {"Low", "Medium", "High"})
        Me.cmbBoxPriority.Location = New System.Drawing.Point(12, 455)
        Me.cmbBoxPriority.Name = "cmbBoxPriority"
        Me.cmbBoxPriority.Size = New System.Drawing.Size(446, 21)
        Me.cmbBoxPriority.TabIndex = 17
        Me.cmbBoxPriority.Text = "Low"
        '
        'lblPriority
        '
        Me.lblPriority.AutoSize = True
        Me.lblPriority.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblPriority.Location = New System.Drawing.Point(14, 435)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(38, 13)
        Me.lblPriority.TabIndex = 16
        Me.lblPriority.Text = "Priority"
        '
        'frmContactSupport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(470, 530)
        Me.Controls.Add(Me.lblPriority)
        Me.Controls.Add(Me.cmbBoxPriority)
        Me.Controls.Add(Me.chkCategoryDataIssue)
        Me.Controls.Add(Me.chkCategoryOrchestrationIssue)
        Me.Controls.Add(Me.chkCategoryProductIssue)
        Me.Controls.Add(Me.chkCategoryFeatureRequest)
        Me.Controls.Add(Me.lblCategory)
        Me.Controls.Add(Me.lblTicketDescription)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.txtTicketName)
        Me.Controls.Add(Me.lblTicketName)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.btnReportIssue)
        Me.Controls.Add(Me.txtCompany)
        Me.Controls.Add(Me.lblCompany)
        Me.Controls.Add(Me.txtTicketDescription)
        Me.Controls.Add(Me.chkAttachWorkbook)
        Me.Controls.Add(Me.chkAttachLog)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.txtEmail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmContactSupport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Contact Suppot"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtEmail As TextBox
    Friend WithEvents lblEmail As Label
    Friend WithEvents chkAttachLog As CheckBox
    Friend WithEvents chkAttachWorkbook As CheckBox
    Friend WithEvents txtTicketDescription As TextBox
    Friend WithEvents lblCompany As Label
    Friend WithEvents txtCompany As TextBox
    Friend WithEvents btnReportIssue As Button
    Friend WithEvents lblHeader As Label
    Friend WithEvents lblTicketName As Label
    Friend WithEvents txtTicketName As TextBox
    Friend WithEvents lblFirstName As Label
    Friend WithEvents txtFirstName As TextBox
    Friend WithEvents lblLastName As Label
    Friend WithEvents txtLastName As TextBox
    Friend WithEvents lblTicketDescription As Label
    Friend WithEvents lblCategory As Label
    Friend WithEvents chkCategoryProductIssue As CheckBox
    Friend WithEvents chkCategoryFeatureRequest As CheckBox
    Friend WithEvents chkCategoryDataIssue As CheckBox
    Friend WithEvents chkCategoryOrchestrationIssue As CheckBox
    Friend WithEvents cmbBoxPriority As ComboBox
    Friend WithEvents lblPriority As Label
End Class
