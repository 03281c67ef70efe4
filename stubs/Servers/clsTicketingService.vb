' Stand-in for the ticketing service: company search by domain, tickets, file upload and notes that
' link a file to a ticket. Every call needs a Bearer authorization. What it stores is kept in memory.
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

Public Class clsTicketingService
    Private ReadOnly companies As JToken
    Public ReadOnly Tickets As New Dictionary(Of String, JObject)
    Public ReadOnly Files As New Dictionary(Of String, JObject)
    Private nextId As Integer = 5000

    Public Sub New(data As JToken)
        companies = data("companies")
    End Sub

    Public Function Answer(method As String, path As String, authorization As String, contentType As String, body As Byte()) As clsAnswer
        SyncLock Me
            ' The scheme must be written exactly as "Bearer ", though HTTP matches scheme names
            ' case-insensitively, and any non-empty text after it is accepted without being
            ' checked as a token.
            If authorization Is Nothing OrElse Not authorization.StartsWith("Bearer ") OrElse authorization.Length <= 7 Then
                Return clsAnswer.Message(401, "Authentication credentials not found.")
            End If
            If method <> "POST" Then Return clsAnswer.Message(404, "No service at " & path)
            Select Case path
                Case "/crm/v3/objects/companies/search"
                    Return SearchCompanies(JObject.Parse(Encoding.UTF8.GetString(body)))
                Case "/crm/v3/objects/tickets"
                    Dim ticket = JObject.Parse(Encoding.UTF8.GetString(body))
                    If CStr(ticket("properties")?("subject")) = "" Then Return clsAnswer.Message(400, "Property (subject) is required.")
                    ticket("id") = NewId()
                    ticket("attachments") = New JArray
                    Tickets.Add(CStr(ticket("id")), ticket)
                    Console.WriteLine("  ticket stored: " & ticket.ToString(Newtonsoft.Json.Formatting.None))
                    Return New clsAnswer(201, New JObject From {{"id", ticket("id")}, {"properties", ticket("properties")}})
                Case "/filemanager/api/v3/files/upload"
                    Return Upload(contentType, body)
                Case "/crm/v3/objects/notes"
                    Dim note = JObject.Parse(Encoding.UTF8.GetString(body))
                    Dim ticketId = CStr(note("associations")?(0)?("to")?("id"))
                    Dim fileId = CStr(note("properties")?("hs_attachment_ids"))
                    If ticketId Is Nothing OrElse Not Tickets.ContainsKey(ticketId) Then Return clsAnswer.Message(404, "Ticket (" & ticketId & ") was not found.")
                    If fileId Is Nothing OrElse Not Files.ContainsKey(fileId) Then Return clsAnswer.Message(404, "File (" & fileId & ") was not found.")
                    DirectCast(Tickets(ticketId)("attachments"), JArray).Add(New JObject From {{"fileId", fileId}, {"note", note("properties")("hs_note_body")}})
                    Console.WriteLine("  file " & fileId & " linked to ticket " & ticketId)
                    Return New clsAnswer(201, New JObject From {{"id", NewId()}})
            End Select
            Return clsAnswer.Message(404, "No service at " & path)
        End SyncLock
    End Function

    Private Function NewId() As String
        nextId += 1
        Return CStr(nextId)
    End Function

    ''' <summary>A company matches a filter group when every CONTAINS_TOKEN filter finds its value among the property's words.</summary>
    Private Function SearchCompanies(search As JObject) As clsAnswer
        Dim results As New JArray
        For Each company In companies
            Dim matches = search("filterGroups").Any(Function(g) g("filters").All(
                Function(f) CStr(f("operator")) = "CONTAINS_TOKEN" AndAlso
                            CStr(company(CStr(f("propertyName")))).Split({" "c, ";"c, ","c}, StringSplitOptions.RemoveEmptyEntries).Contains(CStr(f("value")), StringComparer.OrdinalIgnoreCase)))
            If matches Then results.Add(New JObject From {{"id", company("id")}, {"properties", New JObject From {{"name", company("name")}, {"domain", company("domain")}}}})
        Next
        Return New clsAnswer(200, New JObject From {{"total", results.Count}, {"results", results}})
    End Function

    ''' <summary>Takes the multipart form of folderPath, options and file, and keeps the file under its folder.</summary>
    Private Function Upload(contentType As String, body As Byte()) As clsAnswer
        Dim boundary = contentType.Substring(contentType.IndexOf("boundary=") + 9).Trim(""""c)
        Dim fields As New Dictionary(Of String, Byte())
        Dim fileName As String = Nothing
        Dim raw = Encoding.GetEncoding(28591).GetString(body)
        For Each part In raw.Split({"--" & boundary}, StringSplitOptions.None)
            Dim headerEnd = part.IndexOf(vbCrLf & vbCrLf)
            If headerEnd < 0 Then Continue For
            Dim headers = part.Substring(0, headerEnd)
            Dim name = Regex.Match(headers, "name=""?([^"";]+)").Groups(1).Value
            Dim file = Regex.Match(headers, "filename=""?([^"";\r\n]+)")
            If file.Success Then fileName = file.Groups(1).Value
            Dim content = part.Substring(headerEnd + 4, part.Length - headerEnd - 6)
            fields(name) = Encoding.GetEncoding(28591).GetBytes(content)
        Next
        If Not fields.ContainsKey("file") OrElse fileName Is Nothing Then Return clsAnswer.Message(400, "Part (file) is required.")
        Dim folderPath = If(fields.ContainsKey("folderPath"), Encoding.UTF8.GetString(fields("folderPath")), "/")
        Dim stored As New JObject From {{"id", NewId()}, {"name", fileName}, {"folderPath", folderPath}, {"size", fields("file").Length},
                                        {"content", Convert.ToBase64String(fields("file"))}}
        Files.Add(CStr(stored("id")), stored)
        Console.WriteLine("  file stored: " & folderPath & "/" & fileName & " (" & fields("file").Length & " bytes)")
        Return New clsAnswer(200, New JObject From {{"objects", New JArray(New JObject From {{"id", stored("id")}, {"name", fileName}})}})
    End Function
End Class
