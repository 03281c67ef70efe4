' Collects a support request in a form, creates a ticket through clsHubSpotIntegration, then may
' upload the add-in log and a copy of the active Excel workbook and attach them to that ticket. On
' load the form looks up the company from the domain of the saved e-mail address. On submit it
' builds the ticket name, categories, priority and a description header. It keeps the created
' ticket id in a field so later clicks reuse it, and it closes only when the ticket exists and no
' chosen upload failed.
Imports log4net
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Public Class frmContactSupport

    ''' <summary>
    ''' Set in the Load handler and used by the click handler, so the form must have loaded before a
    ''' submit.
    ''' </summary>
    Dim logger As ILog
    Dim companyId As String
    ''' <summary>
    ''' Field initializers run when the form is constructed, so the server's ais value, the saved
    ''' e-mail and the local time are captured then; the time sent with a ticket is when the form
    ''' was created, not when it was submitted.
    ''' </summary>
    Dim aisVersion As Object = clsGlobal.Instance.getSelectedServer.ais
    Dim customerEmail As String = clsIniFile.GetIniValue("AddIn Settings", clsUtility.keyValidEMail, "")
    Dim currentLocalTime As String = DateTime.Now.ToString()
    ''' <summary>The ticket this form has created, or "0" before one is created.</summary>
    Dim ticketId As String = "0"

    Private Sub ContactSupport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any failure here is swallowed: an e-mail without "@", a lookup error, or an empty result
        ' where companies(0) throws. companyId then stays Nothing and the company box keeps its
        ' text.
        Try
            logger = LogManager.GetLogger(Me.GetType())
            Dim customerDomain As String = customerEmail.Split("@"c)(1)
            Dim companies As List(Of clsHubSpotIntegration.HubspotDomain) = clsHubSpotIntegration.Instance.getCompanyIdByDomain(customerDomain)
            ' Only the first matching company is used.
            companyId = companies(0).id
            txtCompany.Text = companies(0).name
        Catch ex As Exception
            'its ok if this fails
        End Try

        ' Outside the Try, so the e-mail shows even when the company lookup fails.
        txtEmail.Text = customerEmail

        Me.BringToFront()
    End Sub
    Private Sub btnReportIssue_Click(sender As Object, e As EventArgs) Handles btnReportIssue.Click
        Dim success As Boolean = True
        ' Disabled to stop repeat submissions while the calls run. Every failure path enables it
        ' again. A later click creates a ticket only if none was created yet, and retries the
        ' attachments.
        btnReportIssue.Enabled = False

        Dim appDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim jdexcelDirectory As String = appDataFolder & "\JDExcelerator"

        Dim ticketName As String = txtTicketName.Text.Trim()
        If ticketName = "" Then
            ticketName = "ADEX Support Issue"
        End If

        ' Each checked box appends ";" and its category, so a non-empty string starts with a
        ' separator that is removed below.
        Dim categories As String = ""
        If chkCategoryProductIssue.Checked Then categories &= ";PRODUCT_ISSUE"
        If chkCategoryFeatureRequest.Checked Then categories &= ";FEATURE_REQUEST"
        If chkCategoryDataIssue.Checked Then categories &= ";Data Issue"
        If chkCategoryOrchestrationIssue.Checked Then categories &= ";Orchestration Issue"

        If categories = "" Then
            categories &= "PRODUCT_ISSUE"
        Else
            ' Mid from position 2 drops the leading ";", e.g. ";PRODUCT_ISSUE;Data Issue" becomes
            ' "PRODUCT_ISSUE;Data Issue".
            categories = Mid(categories, 2)
        End If

        Dim priority As String = cmbBoxPriority.Text.Trim.ToUpper()
        If priority = "" Then
            priority = "MEDIUM"
        End If

        ' The version, time and contact lines go above the user's own description text.
        Dim generatedDescription As String = "AIS Version: " & aisVersion & vbNewLine & "ADEX: " & My.Settings.Version & vbNewLine & "Local DateTime: " & currentLocalTime & vbNewLine & "Contact Name: " & txtFirstName.Text.Trim() & " " & txtLastName.Text.Trim() & vbNewLine & txtTicketDescription.Text
        ' A click after an attachment failure finds the id already set, so no second ticket is
        ' created.
        If ticketId.Equals("0") Then ticketId = clsHubSpotIntegration.Instance.createTicket(companyId, txtCompany.Text, ticketName, generatedDescription, categories, priority)

        ' A "0" from createTicket counts as failure; re-enabling the button lets the user resubmit
        ' with the same fields.
        If ticketId.Equals("0") Then
            MessageBox.Show("Failed to create support ticket number.", clsUtility.dialogTitle)
            btnReportIssue.Enabled = True
        Else
            Dim msg As String = "Your support request has been received and your ticket number is " + ticketId + "." + vbNewLine + "Someone will respond to you within 24 hours."
            MessageBox.Show(msg, clsUtility.dialogTitle)

            Dim yearMonthDay As String = DateTime.Now.ToString("yyyy-MM-dd")

            If chkAttachLog.Checked Then
                logger.Debug("btnReportIssue_Click - Begin Attaching Log.")
                Dim logPath As String = jdexcelDirectory & "\ADEX.log"
                Dim logFilename As String = "ADEX_log_" & yearMonthDay & "_TicketId_" & ticketId & ".log"

                ' A result of "0" counts as a failed upload.
                Dim uploadFileLogId As String = clsHubSpotIntegration.Instance.uploadFile(logPath, logFilename, txtCompany.Text)
                If uploadFileLogId.Equals("0") Then
                    success = False
                    btnReportIssue.Enabled = True
                    MessageBox.Show("Support ticket issued but there was an error attaching the log file to ticket ( " & ticketId & " )", clsUtility.dialogTitle)
                Else
                    clsHubSpotIntegration.Instance.attachFileToTicket(uploadFileLogId, "ADEX log file", ticketId)
                End If
                logger.Debug("btnReportIssue_Click - End Attaching Log.")
            End If

            If chkAttachWorkbook.Checked AndAlso Globals.ThisAddIn.Application.ActiveWorkbook IsNot Nothing Then
                logger.Debug("btnReportIssue_Click - Begin Attaching Excel.")
                Dim activeWorkbook As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
                ' Takes the text after the last ".", lower-cased: "Book1.xlsm" has length 10 and
                ' its last dot at 6, so Right takes 4 characters, giving ".xlsm".
                Dim fileExtension As String = "." & LCase(Microsoft.VisualBasic.Right(activeWorkbook.Name, Len(activeWorkbook.Name) - InStrRev(activeWorkbook.Name, ".", , CompareMethod.Text)))
                ' The copy keeps the workbook's own format, so it takes the workbook's extension, e.g.
                ' "Book1.xlsm" gives "ADEX_workbook_Book1.xlsm_<yyyy-MM-dd>_TicketId_42.xlsm". A workbook
                ' never saved has a name without one, e.g. "Book1", and its copy is an .xlsx.
                Dim workbookFilename As String = "ADEX_workbook_" & activeWorkbook.Name & "_" & yearMonthDay & "_TicketId_" & ticketId & If(InStr(activeWorkbook.Name, ".") > 0, fileExtension, ".xlsx")
                Dim workbookPath As String = jdexcelDirectory + "\" + workbookFilename

                logger.Debug("btnReportIssue_Click - Saving copy of Excel workbook to filepath: " + workbookPath)
                ' The upload below reads the file just written here.
                activeWorkbook.SaveCopyAs(workbookPath)

                Dim uploadFileId As String = clsHubSpotIntegration.Instance.uploadFile(workbookPath, workbookFilename, txtCompany.Text)
                If uploadFileId.Equals("0") Then
                    success = False
                    btnReportIssue.Enabled = True
                    MessageBox.Show("Support ticket issued but there was an error attaching the workbook file to ticket ( " & ticketId & " )", clsUtility.dialogTitle)
                Else
                    clsHubSpotIntegration.Instance.attachFileToTicket(uploadFileId, "ADEX workbook", ticketId)
                End If
                logger.Debug("btnReportIssue_Click - End Attaching Excel.")
            End If

            ' The form stays open after any failed upload so the user can retry the attachments.
            If success Then
                Me.Close()
            End If
        End If
    End Sub

End Class
