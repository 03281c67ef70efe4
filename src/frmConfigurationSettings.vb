''' <summary>
''' Lets the user edit the add-in's header colours, template logo path, support email and date/time
''' format. On Load it reads the current values from clsUtility into the controls, and on Save it
''' writes each one back to clsUtility and to the "AddIn Settings" section of the INI file through
''' clsIniFile. The four colour combo boxes hold their chosen colour only in their BackColor, which
''' ColorDialog1 changes and colorConv converts to and from invariant strings. Set Defaults only
''' refills the controls, nothing is stored until Save, and Cancel closes without writing.
''' </summary>
Public Class frmConfigurationSettings
    Dim colorConv As New ColorConverter
    ''' <summary>
    ''' Captured once when the form is created, so every format preview shows this same instant and
    ''' different formats can be compared on one value.
    ''' </summary>
    Dim currentTime As Date = DateTime.Now
    Private Sub frmConfigurationSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BringToFront()
        ' The stored strings are parsed with the invariant converter, which matches the
        ' ConvertToInvariantString form Save writes, so saved colours reload unchanged.
        cmbBoxSystemBackColor.BackColor = colorConv.ConvertFromInvariantString(clsUtility.headerBackColorSystem)
        cmbBoxInputsBackColor.BackColor = colorConv.ConvertFromInvariantString(clsUtility.headerBackColorInputs)
        cmbBoxReqInputsBackColor.BackColor = colorConv.ConvertFromInvariantString(clsUtility.headerBackColorReqInputs)
        cmbBoxOutputsBackColor.BackColor = colorConv.ConvertFromInvariantString(clsUtility.headerBackColorOutputs)
        picBoxLogo.ImageLocation = clsUtility.templateLogoPath
        txtLogoFilePath.Text = clsUtility.templateLogoPath
        ' Known addresses are shown by region name and any other address goes into the combo's
        ' Text as free text; because Save also stores the default address for "APAC", an APAC
        ' choice reloads as "Americas".
        Select Case clsUtility.supportEmail
            Case clsUtility.defaultSupportEmail
                cmbBoxSupportEmail.SelectedIndex = cmbBoxSupportEmail.FindStringExact("Americas")
            Case clsUtility.emeaSupportEmail
                cmbBoxSupportEmail.SelectedIndex = cmbBoxSupportEmail.FindStringExact("EMEA")
            Case Else
                cmbBoxSupportEmail.Text = clsUtility.supportEmail
        End Select
        lblTimePreview.Text = "Date/Time Format: " & currentTime
        ' An empty string means the system default; a stored format that is not a list item makes
        ' FindStringExact return -1, which leaves no item selected.
        If clsUtility.dateTimeFormat = "" Then
            cmbBoxDateFormat.SelectedIndex = cmbBoxDateFormat.FindStringExact("System Default")
        Else
            ' Changing SelectedIndex raises cmbBoxDateFormat_SelectedIndexChanged, which replaces
            ' the preview text set just above with the chosen format.
            cmbBoxDateFormat.SelectedIndex = cmbBoxDateFormat.FindStringExact(clsUtility.dateTimeFormat)
        End If
    End Sub

    Private Sub CmbBoxSystemBackColor_Click(sender As Object, e As EventArgs) Handles cmbBoxSystemBackColor.Click
        ' When the dialog is cancelled, the box keeps its colour; the one ColorDialog1 serves all
        ' four boxes.
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            cmbBoxSystemBackColor.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub CmbBoxInputsBackColor_Click(sender As Object, e As EventArgs) Handles cmbBoxInputsBackColor.Click
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            cmbBoxInputsBackColor.BackColor = ColorDialog1.Color
        End If
    End Sub
    Private Sub CmbBoxReqInputsBackColor_Click(sender As Object, e As EventArgs) Handles cmbBoxReqInputsBackColor.Click
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            cmbBoxReqInputsBackColor.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub CmbBoxOutputsBackColor_Click(sender As Object, e As EventArgs) Handles cmbBoxOutputsBackColor.Click
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            cmbBoxOutputsBackColor.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub BtnBrowseLogoPath_Click(sender As Object, e As EventArgs) Handles btnBrowseLogoPath.Click
        ' The picture box previews the file through ImageLocation, but only the text box value is
        ' what Save stores.
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtLogoFilePath.Text = OpenFileDialog1.FileName
            picBoxLogo.ImageLocation = txtLogoFilePath.Text
        End If
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Each setting updates the clsUtility field before the INI write, so the running add-in
        ' uses the new value without rereading the file.
        clsUtility.headerBackColorSystem = colorConv.ConvertToInvariantString(cmbBoxSystemBackColor.BackColor)
        clsIniFile.SetIniValue("AddIn Settings", "HeaderBackColorSystem", clsUtility.headerBackColorSystem)
        clsUtility.headerBackColorInputs = colorConv.ConvertToInvariantString(cmbBoxInputsBackColor.BackColor)
        clsIniFile.SetIniValue("AddIn Settings", "HeaderBackColorInputs", clsUtility.headerBackColorInputs)
        clsUtility.headerBackColorReqInputs = colorConv.ConvertToInvariantString(cmbBoxReqInputsBackColor.BackColor)
        clsIniFile.SetIniValue("AddIn Settings", "HeaderBackColorReqInputs", clsUtility.headerBackColorReqInputs)
        clsUtility.headerBackColorOutputs = colorConv.ConvertToInvariantString(cmbBoxOutputsBackColor.BackColor)
        clsIniFile.SetIniValue("AddIn Settings", "HeaderBackColorOutputs", clsUtility.headerBackColorOutputs)
        clsUtility.templateLogoPath = txtLogoFilePath.Text
        clsIniFile.SetIniValue("AddIn Settings", "TemplateLogoPath", clsUtility.templateLogoPath)
        'the redundant select case statement checks for the default support email and replaces it imported regions
        Select Case cmbBoxSupportEmail.Text
            ' "Americas" and "APAC" both store defaultSupportEmail, and any text that is not a
            ' region name is stored as typed, which lets the user enter their own address.
            Case "Americas"
                clsUtility.supportEmail = clsUtility.defaultSupportEmail
            Case "EMEA"
                clsUtility.supportEmail = clsUtility.emeaSupportEmail
            Case "APAC"
                clsUtility.supportEmail = clsUtility.defaultSupportEmail
            Case Else
                clsUtility.supportEmail = cmbBoxSupportEmail.Text
        End Select
        clsIniFile.SetIniValue("AddIn Settings", "SupportEmail", clsUtility.supportEmail)
        Select Case cmbBoxDateFormat.Text
            ' "System Default" is stored as an empty string, the same value Load checks for.
            Case "System Default"
                clsUtility.dateTimeFormat = ""
            Case Else
                clsUtility.dateTimeFormat = cmbBoxDateFormat.Text
        End Select
        clsIniFile.SetIniValue("AddIn Settings", "DateTimeFormat", clsUtility.dateTimeFormat)
        MessageBox.Show("Save Successful.", clsUtility.dialogTitle)
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub BtnSetDefaults_Click(sender As Object, e As EventArgs) Handles btnSetDefaults.Click
        ' Only the colours, logo and date format are reset; the support email keeps its current
        ' value.
        cmbBoxSystemBackColor.BackColor = colorConv.ConvertFromInvariantString(clsUtility.headerDefaultBackColorSystem)
        cmbBoxInputsBackColor.BackColor = colorConv.ConvertFromInvariantString(clsUtility.headerDefaultBackColorInputs)
        cmbBoxReqInputsBackColor.BackColor = colorConv.ConvertFromInvariantString(clsUtility.headerDefaultBackColorReqInputs)
        cmbBoxOutputsBackColor.BackColor = colorConv.ConvertFromInvariantString(clsUtility.headerDefaultBackColorOutputs)
        picBoxLogo.ImageLocation = clsUtility.defaultLogoPath
        txtLogoFilePath.Text = clsUtility.defaultLogoPath
        ' Setting the index raises SelectedIndexChanged, which refreshes the preview.
        cmbBoxDateFormat.SelectedIndex = cmbBoxDateFormat.FindStringExact("System Default")
    End Sub

    Private Sub cmbBoxDateFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBoxDateFormat.SelectedIndexChanged
        Select Case cmbBoxDateFormat.Text
            Case "System Default"
                ' The Date is joined with VB's default string conversion for the current culture.
                lblTimePreview.Text = "Date/Time Format: " & currentTime
            Case Else
                ' Custom format strings are applied to the fixed currentTime, so "MM/dd" shows its
                ' month and day as two digits each; a pattern DateTime cannot use makes ToString
                ' throw.
                lblTimePreview.Text = "Date/Time Format: " & currentTime.ToString(cmbBoxDateFormat.Text)
        End Select
    End Sub

End Class
