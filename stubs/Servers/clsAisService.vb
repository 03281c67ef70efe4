' Stand-in for the AIS server under /jderest: default configuration, tokens, the three
' orchestration listings generated from one set of definitions, the cache refresh and the
' orchestrations themselves.
Imports System.Text
Imports Newtonsoft.Json.Linq

Public Class clsAisService
    Private ReadOnly data As JToken
    Public ReadOnly Tokens As New HashSet(Of String)
    Private ReadOnly counters As New Dictionary(Of String, Integer)

    Public Sub New(data As JToken)
        Me.data = data
    End Sub

    Public Function Answer(method As String, path As String, authorization As String, body As Byte()) As clsAnswer
        SyncLock Me
            If method = "GET" AndAlso path = "/jderest/defaultconfig" Then
                Return New clsAnswer(200, New JObject From {{"aisVersion", "EnterpriseOne " & CStr(data("aisVersion"))},
                                                             {"defaultEnvironment", data("defaultEnvironment")}, {"defaultRole", data("defaultRole")}})
            End If
            If method = "POST" AndAlso path = "/jderest/v2/tokenrequest/logout" Then
                Dim token = CStr(JObject.Parse(Encoding.UTF8.GetString(body))("token"))
                If Not Tokens.Remove(token) Then Return clsAnswer.Message(400, "Token is not valid.")
                Console.WriteLine("  token released, " & Tokens.Count & " active")
                Return New clsAnswer(200, New JObject)
            End If
            Dim user = FindUser(authorization)
            If user Is Nothing Then Return clsAnswer.Message(403, "Authorization Failure: the user or password is not valid.")
            Dim listing = path = "/jderest/discover" OrElse path.StartsWith("/jderest/v3/open-api-catalog")
            If listing AndAlso Not CBool(user("orchestrations")) Then Return clsAnswer.Message(403, "User (" & CStr(user("user")) & ") is not authorized to discover orchestrations.")
            Select Case method & " " & path
                Case "POST /jderest/v2/tokenrequest"
                    Dim token = Guid.NewGuid().ToString("N")
                    Tokens.Add(token)
                    Console.WriteLine("  token issued to " & CStr(user("user")) & ", " & Tokens.Count & " active")
                    Return New clsAnswer(200, New JObject From {{"userInfo", New JObject From {{"token", token}}},
                                                                 {"passwordAboutToExpire", user("passwordAboutToExpire")}})
                Case "GET /jderest/discover"
                    Return New clsAnswer(200, New JObject From {{"orchestrations", data("orchestrations").DeepClone()}})
                Case "GET /jderest/v3/open-api-catalog"
                    Return New clsAnswer(200, OpenApi(False))
                Case "GET /jderest/v3/open-api-catalog3"
                    Return New clsAnswer(200, OpenApi(True))
                Case "GET /jderest/adminservice"
                    Return clsAnswer.Message(200, "Cache refreshed for " & data("orchestrations").Count() & " orchestrations.")
            End Select
            If method = "POST" AndAlso path.StartsWith("/jderest/v3/orchestrator/") Then Return RunOrchestration(path.Substring(25), JObject.Parse(Encoding.UTF8.GetString(body)))
            Return clsAnswer.Message(404, "No service at " & path)
        End SyncLock
    End Function

    ''' <summary>The user whose Basic user:password matches, or Nothing.</summary>
    Private Function FindUser(authorization As String) As JToken
        ' Only the exact prefix "Basic " is accepted here, though HTTP treats the scheme name
        ' case-insensitively, so a header starting "basic " finds no user.
        If authorization Is Nothing OrElse Not authorization.StartsWith("Basic ") Then Return Nothing
        Dim pair = Encoding.UTF8.GetString(Convert.FromBase64String(authorization.Substring(6))).Split({":"c}, 2)
        Return data("users").FirstOrDefault(Function(u) CStr(u("user")) = pair(0) AndAlso pair.Length = 2 AndAlso CStr(u("password")) = pair(1))
    End Function

    ''' <summary>The OpenAPI 2.0 (definitions) or 3.0 (components.schemas) listing of the orchestrations.</summary>
    Private Function OpenApi(version3 As Boolean) As JObject
        Dim refPrefix = If(version3, "#/components/schemas/", "#/definitions/")
        Dim schemas As New JObject
        Dim paths As New JObject
        For Each orchestration In data("orchestrations")
            Dim name = CStr(orchestration("name"))
            Dim post As New JObject From {{"description", orchestration("description")},
                                          {"tags", New JArray(If(CStr(orchestration("category")) <> "", CStr(orchestration("category")), name))}}
            Dim inputRef As New JObject From {{"$ref", refPrefix & name & "_Input"}}
            Dim outputRef As New JObject From {{"$ref", refPrefix & name & "_Output"}}
            Dim hasInputs = orchestration("inputs") IsNot Nothing
            If version3 Then
                If hasInputs Then post("requestBody") = New JObject From {{"content", New JObject From {{"application/json", New JObject From {{"schema", inputRef}}}}}}
                post("responses") = New JObject From {{"200", New JObject From {{"content", New JObject From {{"application/json", New JObject From {{"schema", outputRef}}}}}}}}
            Else
                If hasInputs Then post("parameters") = New JArray(New JObject From {{"in", "body"}, {"name", "body"}, {"schema", inputRef}})
                post("responses") = New JObject From {{"200", New JObject From {{"description", "OK"}, {"schema", outputRef}}}}
            End If
            paths("/" & name) = New JObject From {{"post", post}}
            If hasInputs Then AddSchema(schemas, name & "_Input", orchestration("inputs"), refPrefix)
            AddSchema(schemas, name & "_Output", orchestration("outputs"), refPrefix)
        Next
        ' Neither listing carries the info object that OpenAPI 2.0 and 3.0 documents require.
        If version3 Then Return New JObject From {{"openapi", "3.0.1"}, {"paths", paths}, {"components", New JObject From {{"schemas", schemas}}}}
        Return New JObject From {{"swagger", "2.0"}, {"paths", paths}, {"definitions", schemas}}
    End Function

    ''' <summary>An object schema of the fields; an array field refers to a schema of its own fields, an object field holds its own inline.</summary>
    Private Sub AddSchema(schemas As JObject, key As String, fields As JToken, refPrefix As String)
        Dim properties As New JObject
        For Each field In fields
            If field("array") IsNot Nothing Then
                properties(CStr(field("name"))) = New JObject From {{"type", "array"}, {"items", New JObject From {{"$ref", refPrefix & key & "_" & CStr(field("name"))}}}}
                AddSchema(schemas, key & "_" & CStr(field("name")), field("array"), refPrefix)
            ElseIf field("object") IsNot Nothing Then
                properties(CStr(field("name"))) = New JObject From {{"type", "object"}, {"properties", New JObject(field("object").Select(Function(f) New JProperty(CStr(f("name")), New JObject From {{"type", CStr(f("type")).ToLower()}})))}}
            Else
                properties(CStr(field("name"))) = New JObject From {{"type", CStr(field("type")).ToLower()}}
            End If
        Next
        Dim schema As New JObject From {{"type", "object"}, {"properties", properties}}
        Dim required = fields.Where(Function(f) CBool(If(f("required"), False))).Select(Function(f) CStr(f("name"))).ToArray()
        If required.Length > 0 Then schema("required") = New JArray(required)
        schemas(key) = schema
    End Sub

    ''' <summary>
    ''' Takes {"inputs":[{name, value}]} or a flat object. Each output is the input of the same name,
    ''' or else the number this orchestration counts up.
    ''' </summary>
    Private Function RunOrchestration(name As String, body As JObject) As clsAnswer
        Dim orchestration = data("orchestrations").FirstOrDefault(Function(o) CStr(o("name")) = name)
        If orchestration Is Nothing Then Return clsAnswer.Message(404, "Orchestration (" & name & ") was not found.")
        Dim inputs As New Dictionary(Of String, String)
        If TypeOf body("inputs") Is JArray Then
            For Each given In body("inputs")
                inputs(CStr(given("name"))) = CStr(given("value"))
            Next
        Else
            For Each given As JProperty In body.Properties()
                inputs(given.Name) = CStr(given.Value)
            Next
        End If
        For Each field In If(orchestration("inputs"), New JArray).Where(Function(i) CBool(If(i("required"), False)))
            If Not inputs.ContainsKey(CStr(field("name"))) OrElse inputs(CStr(field("name"))) = "" Then
                Return clsAnswer.Message(400, "Input (" & CStr(field("name")) & ") is required.")
            End If
        Next
        Dim counter = If(counters.ContainsKey(name), counters(name), 1000) + 1
        counters(name) = counter
        Dim outputs As New JObject
        For Each output In orchestration("outputs")
            outputs(CStr(output("name"))) = If(inputs.ContainsKey(CStr(output("name"))), New JValue(inputs(CStr(output("name")))), New JValue(counter))
        Next
        Console.WriteLine("  " & name & " ran: " & outputs.ToString(Newtonsoft.Json.Formatting.None))
        Return New clsAnswer(200, outputs)
    End Function
End Class
