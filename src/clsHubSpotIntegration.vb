Option Explicit On
Imports log4net
Imports Newtonsoft.Json.Linq
Imports IoTLoad.clsUtility
Imports System.Net.Http
Imports System.Net
Imports System.IO
''' <summary>
''' Singleton wrapper around HubSpot CRM REST calls. It searches companies by domain, creates a
''' ticket linked to a company, uploads a file into a per-company folder, and adds a note that links
''' an uploaded file to a ticket. attachFileToTicket needs the ids returned by createTicket and
''' uploadFile, and a company id from getCompanyIdByDomain feeds createTicket. No method rethrows:
''' failures are logged and shown in a message box, and the method returns an empty list or the id
''' "0". All requests share ticketingUrl, contentType and dialogTitle from clsUtility and the apiKey
''' field.
''' </summary>
Public NotInheritable Class clsHubSpotIntegration
    Private logger As ILog
    ''' <summary>
    ''' Sent unchanged as the Authorization header value on every request, so it must carry the
    ''' "Bearer " prefix.
    ''' </summary>
    Private apiKey As String = "Bearer <HUBSPOT_PRIVATE_APP_TOKEN>"
    ''' <summary>
    ''' Private constructor
    ''' </summary>
    Private Sub New()
        logger = LogManager.GetLogger(Me.GetType())

    End Sub

    ''' <summary>
    ''' ExecutionAndPublication makes the private constructor run only once, even if several threads
    ''' read Instance at the same moment.
    ''' </summary>
    Private Shared ReadOnly _instance As Lazy(Of clsHubSpotIntegration) = New Lazy(Of clsHubSpotIntegration)(Function() New clsHubSpotIntegration(),
                                                                                           Threading.LazyThreadSafetyMode.ExecutionAndPublication)

    Public Shared ReadOnly Property Instance As clsHubSpotIntegration
        Get
            Return _instance.Value
        End Get
    End Property


    ''' <summary>
    ''' One matched company: the HubSpot record id plus the domain and name properties read from the
    ''' search result.
    ''' </summary>
    Public Structure HubspotDomain
        Public id As String
        Public domain As String
        Public name As String
    End Structure

    ''' <summary>
    ''' Searches companies whose domain property contains the given token and returns each match in
    ''' response order. Only the "results" array of this one response is read, and no further pages
    ''' are requested. The list is empty when nothing matches, when the status is not 200, or when
    ''' an exception occurs before any result is added.
    ''' </summary>
    Public Function getCompanyIdByDomain(domain As String) As List(Of HubspotDomain)
        Dim companiesUri = ticketingUrl & "/crm/v3/objects/companies/search"
        Dim hubspotDomains As List(Of HubspotDomain) = New List(Of HubspotDomain)
        Dim request As WinHttp.WinHttpRequest
        Try
            logger.Debug("clsHubSpotIntegration.getCompanyIdByDomain( " + domain + ")")
            request = New WinHttp.WinHttpRequest
            request.Open("POST", companiesUri, False)
            request.SetRequestHeader("Accept", contentType)
            request.SetRequestHeader("Content-Type", contentType)
            request.SetRequestHeader("Authorization", apiKey)

            ' Builds
            ' {"filterGroups":[{"filters":[{"propertyName":"domain","operator":"CONTAINS_TOKEN","value":domain}]}]},
            ' a single group with a single filter.
            Dim body As New JObject
            Dim filter As New JObject
            filter.Add("propertyName", "domain")
            filter.Add("operator", "CONTAINS_TOKEN")
            filter.Add("value", domain)

            Dim filters As New JArray
            filters.Add(filter)

            Dim filterGroup As New JObject
            filterGroup.Add("filters", filters)
            Dim filterGroups As New JArray
            filterGroups.Add(filterGroup)
            body.Add("filterGroups", filterGroups)

            logger.Debug("clsHubSpotIntegration.getCompanyIdByDomain - Body (" + body.ToString + ")")
            ' The inner Try separates send and parse failures from setup failures so each gets its
            ' own message. Both paths return whatever the list held when the exception occurred,
            ' which can be partly filled if a later result is malformed.
            Try
                request.Send(body.ToString)
                logger.Debug("clsHubSpotIntegration.getCompanyIdByDomain - Sent Request, HTTP Status: " + CStr(request.Status))
                logger.Debug("clsHubSpotIntegration.getCompanyIdByDomain - Sent Request, HTTP Response: " + request.ResponseText)

                If (request.Status = 200) Then

                    Dim rootObject As JObject = JObject.Parse(request.ResponseText)
                    ' The JToken is converted to Integer implicitly, which relies on Option Strict
                    ' being off.
                    Dim total As Integer = rootObject.GetValue("total")
                    If total > 0 Then
                        Dim jArray As JArray = CType(rootObject.GetValue("results"), JArray)
                        For index = 0 To jArray.Count - 1
                            Dim hubSpotDomain As New HubspotDomain
                            ' Each JToken value is converted implicitly to String. If a result has
                            ' no "properties" object, the indexer chain throws and the inner Catch
                            ' takes over.
                            hubSpotDomain.id = jArray(index)("id")
                            hubSpotDomain.name = jArray(index)("properties")("name")
                            hubSpotDomain.domain = jArray(index)("properties")("domain")
                            hubspotDomains.Add(hubSpotDomain)
                        Next
                    End If
                Else
                    logger.Error("clsHubSpotIntegration.getCompanyIdByDomain - failed to get company data, HTTP Status: " + CStr(request.Status))
                    logger.Error("clsHubSpotIntegration.getCompanyIdByDomain - failed to get company data, HTTP Response: " + request.ResponseText)
                    MessageBox.Show("Unsuccessful response while getting Company data from ticketing system.", dialogTitle)
                End If

            Catch ex As Exception
                logger.Error("clsHubSpotIntegration.getCompanyIdByDomain - " + ex.Message)
                MessageBox.Show("Failed to process request for Company data from ticketing system for domain (" + domain + ")", dialogTitle)
                Return hubspotDomains
            End Try

            Return hubspotDomains
        Catch ex As Exception
            logger.Error("clsHubSpotIntegration.getCompanyIdByDomain - " + ex.Message)
            MessageBox.Show("An unknown error occurred while retrieving Company data from ticketing system. Please see log for error.", dialogTitle)
            Return hubspotDomains
        Finally
            request = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a ticket from subject, content, category and priority, with a fixed product,
    ''' pipeline and pipeline stage, associated with companyId. Returns the new ticket id as text,
    ''' or "0" when the status is not 200 or 201 or an exception occurs, so callers should check for
    ''' "0" before using it. companyName is not used in the request.
    ''' </summary>
    Public Function createTicket(companyId As String, companyName As String, subject As String, content As String, categories As String, priority As String) As String
        Dim ticketsURI = ticketingUrl & "/crm/v3/objects/tickets"
        Dim ticketId = "0"
        Dim request As WinHttp.WinHttpRequest

        Try
            logger.Debug("clsHubSpotIntegration.createTicket - Begin method")
            request = New WinHttp.WinHttpRequest
            request.Open("POST", ticketsURI, False)
            request.SetRequestHeader("Accept", contentType)
            request.SetRequestHeader("Content-Type", contentType)
            request.SetRequestHeader("Authorization", apiKey)

            Dim body As New JObject
            Dim properties As New JObject
            properties.Add("subject", subject)
            properties.Add("content", content)
            properties.Add("product", "ADEX")
            ' The pipeline and stage identifiers are fixed literals, so every ticket created here
            ' lands in that same pipeline stage.
            properties.Add("hs_pipeline", "13472347")
            properties.Add("hs_pipeline_stage", "13472348")
            properties.Add("hs_ticket_category", categories)
            properties.Add("hs_ticket_priority", priority)
            body.Add("properties", properties)

            ' Builds the association
            ' {"to":{"id":companyId},"types":[{"associationCategory":"HUBSPOT_DEFINED","associationTypeId":26}]},
            ' which links the new ticket to the company record.
            Dim paramId As New JObject
            paramId.Add("id", companyId)

            Dim paramTypes As New JObject
            paramTypes.Add("associationCategory", "HUBSPOT_DEFINED")
            paramTypes.Add("associationTypeId", 26)

            Dim paramTypesAry As New JArray
            paramTypesAry.Add(paramTypes)

            Dim associationParams As New JObject
            associationParams.Add("to", paramId)
            associationParams.Add("types", paramTypesAry)

            Dim associationParamsAry As New JArray
            associationParamsAry.Add(associationParams)

            body.Add("associations", associationParamsAry)
            logger.Debug("clsHubSpotIntegration.createTicket - Body (" + body.ToString + ")")
            Try
                request.Send(body.ToString)
                logger.Debug("clsHubSpotIntegration.createTicket - Sent Request, HTTP Status: " + CStr(request.Status))
                logger.Debug("clsHubSpotIntegration.createTicket - Sent Request, HTTP Response: " + request.ResponseText)
                ' Both 200 and 201 count as success. The "id" token is converted implicitly to the
                ' String ticketId.
                If (request.Status = 200 Or request.Status = 201) Then
                    ticketId = JObject.Parse(request.ResponseText).GetValue("id")
                Else
                    logger.Error("clsHubSpotIntegration.createTicket - failed to create ticket, HTTP Status: " + CStr(request.Status))
                    logger.Error("clsHubSpotIntegration.createTicket - failed to create ticket, HTTP Response: " + request.ResponseText)
                    MessageBox.Show("Unsuccessful response received while creating support ticket in ticketing system.", dialogTitle)
                End If
            Catch ex As Exception
                logger.Error("clsHubSpotIntegration.createTicket - failed to create ticket on HTTP request send: " + ex.Message)
                MessageBox.Show("Failed to process request while creating support ticket in ticketing system - Please see log for further details.", dialogTitle)
                Return ticketId
            End Try

            Return ticketId
        Catch ex As Exception
            logger.Error("clsHubSpotIntegration.createTicket failed due to an exception - " + ex.Message)
            MessageBox.Show("An unknown error occurred while creating support ticket in ticketing system. Please see log for further details.", dialogTitle)
            Return ticketId
        Finally
            request = Nothing
            logger.Debug("clsHubSpotIntegration.createTicket - End method")
        End Try
    End Function
    ''' <summary>
    ''' Uses HttpClient with multipart form data, not WinHttp, because the upload needs a file part.
    ''' The form sends folderPath "/ADEX Support Files/&lt;companyName&gt;", an options JSON field,
    ''' and the file under the field name "file". With no As clause the function returns Object,
    ''' which holds the first uploaded object's id, or "0" on any failure.
    ''' </summary>
    Public Function uploadFile(filePath As String, fileName As String, companyName As String)
        Dim postUrl As String = ticketingUrl & "/filemanager/api/v3/files/upload"

        ' Create an instance of the HttpClient
        Dim httpClient As New HttpClient()
        Dim formData As New MultipartFormDataContent()

        ' Create a dictionary to hold form fields
        Dim formFields As New Dictionary(Of String, String)()

        Dim fileId = "0"

        Try
            logger.Debug("clsHubSpotIntegration.uploadFile - Begin method")
            formFields.Add("folderPath", "/ADEX Support Files/" & companyName)
            ' Chr(34) supplies the double quotes, producing {"access":
            ' "PRIVATE","overwrite":"False","duplicateValidationStrategy": "NONE"}.
            formFields.Add("options", "{" & Chr(34) & "access" & Chr(34) & ": " & Chr(34) & "PRIVATE" & Chr(34) & "," & Chr(34) & "overwrite" & Chr(34) & ":" & Chr(34) & "False" & Chr(34) & "," & Chr(34) & "duplicateValidationStrategy" & Chr(34) & ": " & Chr(34) & "NONE" & Chr(34) & "}")

            ' Add form fields to the form data
            For Each kvp In formFields
                formData.Add(New StringContent(kvp.Value), kvp.Key)
            Next
            ' FileShare.ReadWrite lets the file be read even while another process holds it open
            ' for writing.
            Dim fileStream As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim fileContent As New StreamContent(fileStream)

            formData.Add(fileContent, "file")
            ' Replacing the Content-Disposition after Add makes the part carry the name "file" and
            ' the caller's fileName, not a name taken from filePath.
            fileContent.Headers.ContentDisposition = New System.Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {
                .Name = "file",
                .FileName = fileName
            }

            Dim request As New HttpRequestMessage(HttpMethod.Post, postUrl)

            ' ServicePointManager.SecurityProtocol is process-wide, so this setting also applies
            ' to every later connection the application makes through that manager.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3 Or SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls13

            request.Headers.Add("accept", "application/json")
            request.Headers.Add("Authorization", apiKey)

            request.Content = formData

            ' GetAwaiter().GetResult() rethrows the original exception rather than wrapping it in
            ' an AggregateException, so the Catch below logs the real message.
            Dim response = httpClient.SendAsync(request).GetAwaiter().GetResult ' Make a synchronous call

            ' Only 200 counts as success here. Any other status, including other 2xx codes, takes
            ' the error branch and leaves fileId at "0".
            If response.StatusCode = HttpStatusCode.OK Then
                Dim responseContent = response.Content.ReadAsStringAsync().GetAwaiter().GetResult()
                Dim rootObject As JObject = JObject.Parse(responseContent)
                Dim fileList = CType(rootObject.GetValue("objects"), JArray)

                ' If "objects" is empty or missing, this indexing throws, the Catch reports it,
                ' and fileId stays "0".
                fileId = fileList(0)("id")
                logger.Debug("clsHubSpotIntegration.uploadFile - Sent file (" + fileName + ")")
            Else
                logger.Error("clsHubSpotIntegration.uploadFile - Failed to send file, received response with status code: " & response.StatusCode)
                Dim responseMsg = response.Content.ReadAsStringAsync().GetAwaiter().GetResult()
                logger.Error("clsHubSpotIntegration.uploadFile - Failed to send file, received response: " + responseMsg)
                MessageBox.Show("Unsuccessful response received while uploading file to ticketing system. Please see log for further details.", dialogTitle)
            End If
            response.Dispose()
        Catch ex As Exception
            logger.Error("clsHubSpotIntegration.uploadFile failed due to an exception - " + ex.Message)
            MessageBox.Show("An unknown error occurred while uploading file to ticketing system. Please see log for further details.", dialogTitle)
        Finally
            ' Disposing the form data disposes the file content and closes the file.
            formData.Dispose()
            httpClient.Dispose()
            httpClient = Nothing
            logger.Debug("clsHubSpotIntegration.uploadFile - End method")
        End Try
        Return fileId

    End Function

    ''' <summary>
    ''' Creates a note whose body is fileNote and whose attachment is fileId, associated with
    ''' ticketId through association type 228. Nothing is returned, so a failure is only visible in
    ''' the log and the message box.
    ''' </summary>
    Public Sub attachFileToTicket(fileId As String, fileNote As String, ticketId As String)
        Dim notesUri = ticketingUrl & "/crm/v3/objects/notes"
        Dim request As WinHttp.WinHttpRequest
        Try
            logger.Debug("clsHubSpotIntegration.attachFileToTicket - Begin method")
            request = New WinHttp.WinHttpRequest
            request.Open("POST", notesUri, False)
            request.SetRequestHeader("Accept", contentType)
            request.SetRequestHeader("Content-Type", contentType)
            request.SetRequestHeader("Authorization", apiKey)

            Dim body As New JObject
            Dim properties As New JObject
            ' The "O" round-trip format includes the local UTC offset, so the timestamp names one
            ' exact moment whatever the server's time zone.
            properties.Add("hs_timestamp", DateTime.Now.ToString("O"))
            properties.Add("hs_note_body", fileNote)
            ' A single attachment id is sent, normally the value returned by uploadFile.
            properties.Add("hs_attachment_ids", fileId)

            Dim paramId As New JObject
            paramId.Add("id", ticketId)

            Dim paramTypes As New JObject
            paramTypes.Add("associationCategory", "HUBSPOT_DEFINED")
            paramTypes.Add("associationTypeId", 228)

            Dim paramTypesAry As New JArray
            paramTypesAry.Add(paramTypes)


            Dim associationParams As New JObject
            associationParams.Add("to", paramId)
            associationParams.Add("types", paramTypesAry)

            Dim associationParamsAry As New JArray
            associationParamsAry.Add(associationParams)
            body.Add("properties", properties)
            body.Add("associations", associationParamsAry)
            logger.Debug("clsHubSpotIntegration.attachFileToTicket - Body (" + body.ToString + ")")

            request.Send(body.ToString)
            logger.Debug("clsHubSpotIntegration.attachFileToTicket - Sent Request, HTTP Status: " + CStr(request.Status))
            logger.Debug("clsHubSpotIntegration.attachFileToTicket - Sent Request, HTTP Response: " + request.ResponseText)
            ' The success branch is empty on purpose, because the debug lines above already record
            ' the outcome.
            If (request.Status = 200 Or request.Status = 201) Then
            Else
                logger.Error("clsHubSpotIntegration.attachFileToTicket - failed to create note, HTTP Status: " + CStr(request.Status))
                logger.Error("clsHubSpotIntegration.attachFileToTicket - failed to create note, HTTP Response: " + request.ResponseText)
                MessageBox.Show("Unsuccessful response received while linking file to support ticket in ticketing system.", dialogTitle)
            End If


        Catch ex As Exception
            logger.Error("clsHubSpotIntegration.attachFileToTicket failed due to an exception - " + ex.Message)
            MessageBox.Show("An unknown error occurred while linking file to ticket in ticketing system. Please see log for further details.", dialogTitle)
        Finally
            request = Nothing
            logger.Debug("clsHubSpotIntegration.attachFileToTicket - End method")
        End Try


    End Sub


End Class
