' Fetches the orchestration catalogue of a REST server, caches it per server name, and converts
' each entry into an OrchestrationInfo whose inputs and outputs are held as JSON array text.
' Callers reach the class only through the lazily created shared Instance. getOrchestrations first
' requests a token to prove the credentials work and then logs that token out. It then picks one
' of three fetchers from server.orchDiscoveryType. Each fetcher sends a synchronous GET with Basic
' authorization and parses the reply. Failures are logged and shown in message boxes, and the
' fetcher returns whatever entries it had already built. The cached lists are returned as they are
' until refreshCache empties the dictionary.
Imports log4net
Imports Newtonsoft.Json.Linq
Public NotInheritable Class clsOrchestrationManager
    ''' <summary>
    ''' Cache of fetched lists keyed by server.name. getOrchestrations adds an entry only after
    ''' ContainsKey fails, and only refreshCache removes entries. A server whose fetch produced an
    ''' empty list therefore stays empty until the cache is cleared.
    ''' </summary>
    Private orchestrations As Dictionary(Of String, List(Of OrchestrationInfo))
    Private logger As ILog
    ''' <summary>
    ''' ExecutionAndPublication makes the factory run at most once, even when several threads read
    ''' Instance at the same time. Every caller gets the same object and so shares one cache.
    ''' </summary>
    Private Shared ReadOnly _instance As Lazy(Of clsOrchestrationManager) = New Lazy(Of clsOrchestrationManager)(Function() New clsOrchestrationManager(), System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)
    ' Constructor
    Private Sub New()
        orchestrations = New Dictionary(Of String, List(Of OrchestrationInfo))
        logger = log4net.LogManager.GetLogger(Me.GetType())
    End Sub
    ' Property to get the instance of clsOrchestrationManager
    Public Shared ReadOnly Property Instance As clsOrchestrationManager
        Get
            ' The first read runs the private constructor. Later reads return that same object.
            Return _instance.Value
        End Get
    End Property
    ''' <summary>
    ''' Reads the plain discovery endpoint, whose reply is an object holding an "orchestrations"
    ''' array. Each element already carries name, description, optional group, category and format,
    ''' plus inputs and outputs arrays, so only defaults and output deduplication are applied.
    ''' Within this class it is called without suppressMsg, so its message boxes are shown.
    ''' </summary>
    Private Function getOrchestrationsFromDiscovery(ByRef server As ServerProfile, Optional suppressMsg As Boolean = False) As List(Of OrchestrationInfo)
        Dim rtnOrches As List(Of OrchestrationInfo) = New List(Of OrchestrationInfo)
        Dim objHTTP As WinHttp.WinHttpRequest
        Dim orchestration As OrchestrationInfo
        Try
            logger.Debug("getOrchestrationsFromDiscovery - Need to get Orchestrations through Discovery Service for server (" & server.name & ").")
            ' In VB a Nothing string also equals "", so a profile with no stored credentials gets
            ' an empty list and no request is sent.
            If server.authorization = "" Then Return rtnOrches
            objHTTP = New WinHttp.WinHttpRequest
            Dim strURL As String
            If server.ssl = True Then
                strURL = "https://" + server.address + ":" + server.port + "/jderest/discover"
            Else
                strURL = "http://" + server.address + ":" + server.port + "/jderest/discover"
            End If
            ' The third argument False makes the request synchronous, so Send blocks the calling
            ' (UI) thread until a reply arrives or a timeout fires.
            objHTTP.Open("GET", strURL, False)
            objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
            objHTTP.SetRequestHeader("Authorization", "Basic " & server.authorization)
            ' WinHTTP takes these four values in milliseconds, in the order resolve, connect,
            ' send, receive. All four come from the server profile.
            objHTTP.SetTimeouts(server.timeoutResolve, server.timeoutConnect, server.timeoutSend, server.timeoutReceive)
            ' Failures in sending or parsing land in the inner catch, where suppressMsg is
            ' honoured. Failures before this point, such as Open rejecting the URL, reach the
            ' outer catch instead.
            Try
                objHTTP.Send()
                logger.Debug("getOrchestrationsFromDiscovery - Sent Request, HTTP Status: " & objHTTP.Status)
                ' The whole reply body is written to the debug log, so large catalogues produce
                ' large log entries.
                logger.Debug("getOrchestrationsFromDiscovery - Sent Request, HTTP Response: " & objHTTP.ResponseText)
                If objHTTP.Status = 200 Then
                    ' GetValue returns Nothing when the reply has no "orchestrations" member. The
                    ' Count on the next line then throws, the inner catch handles it, and the list
                    ' comes back empty.
                    Dim objPayload As JArray = DirectCast(JObject.Parse(objHTTP.ResponseText).GetValue("orchestrations"), JArray)
                    Dim cnt As Integer = objPayload.Count
                    For i As Integer = 0 To cnt - 1
                        ' Every field of the reused orchestration variable is assigned on each
                        ' pass, so no value carries over from the previous element.
                        orchestration.name = objPayload.Item(i)("name")
                        orchestration.desc = objPayload.Item(i)("description")

                        ' verify udoGroup
                        If objPayload.Item(i)("udoGroup") IsNot Nothing Then
                            orchestration.udoGroup = objPayload.Item(i)("udoGroup")
                        Else
                            orchestration.udoGroup = ""
                        End If

                        ' verify category
                        If objPayload.Item(i)("category") IsNot Nothing Then
                            orchestration.category = objPayload.Item(i)("category")
                        Else
                            orchestration.category = ""
                        End If

                        ' verify inputFormat
                        If objPayload.Item(i)("inputFormat") IsNot Nothing Then
                            orchestration.inputFormat = objPayload.Item(i)("inputFormat")
                        Else
                            orchestration.inputFormat = "JDE Standard"
                        End If

                        ' Inputs are stored as the server sent them. Unlike outputs, they are not
                        ' deduplicated. An absent inputs element is stored as an empty JSON array.
                        orchestration.inputs = If(objPayload.Item(i)("inputs"), New JArray).ToString
                        ' Property Name should be unique in output.  
                        If objPayload.Item(i)("outputs") IsNot Nothing Then
                            ' Output rows are kept in the order received, and only the first row
                            ' with a given name survives. For example, rows named a, b, a become
                            ' a, b.
                            Dim uniqueNames As HashSet(Of String) = New HashSet(Of String)
                            Dim updatedOutputs As JArray = New JArray
                            For Each row As JToken In objPayload.Item(i)("outputs").Children()
                                If Not uniqueNames.Contains(row("name")) Then
                                    uniqueNames.Add(row("name"))
                                    updatedOutputs.Add(row)
                                End If
                            Next
                            ' The deduplicated rows are stored as indented JSON text, because
                            ' JToken.ToString uses indented formatting by default.
                            orchestration.outputs = updatedOutputs.ToString
                        Else
                            ' A missing outputs element is stored as an empty JSON array, matching
                            ' the handling of inputs.
                            orchestration.outputs = "[]"
                        End If

                        ' An exception in a later element ends the loop. Entries added before it
                        ' stay in rtnOrches and are still returned by the catch path.
                        rtnOrches.Add(orchestration)
                    Next
                ElseIf objHTTP.Status = 403 Then
                    Dim objResp As JObject = JObject.Parse(objHTTP.ResponseText)
                    logger.Error("getOrchestrationsFromDiscovery - Recieved HTTP Status 403, Authorization Failure. - " & objResp.Item("message").ToString)
                    If suppressMsg = False Then
                        MessageBox.Show("Failed to get Orchestrations for Server (" & server.name & ") - Server Response: " & objResp.Item("message").ToString)
                    End If
                Else
                    ' Any status other than 200 or 403 only produces the debug log lines above,
                    ' and the list is returned empty.
                    If suppressMsg = False Then
                        MessageBox.Show("Discovery service is not available. Please see log for error.", clsUtility.dialogTitle)
                    End If
                End If
            Catch exSend As Exception
                logger.Error("getOrchestrationsFromDiscovery - " & exSend.Message)
                ' alert user 
                If suppressMsg = False Then
                    MessageBox.Show("Failed to get Orchestrations for Server (" & server.name & ") - " & exSend.Message, clsUtility.dialogTitle)
                End If
            End Try
            Return rtnOrches
        Catch ex As Exception
            logger.Error("getOrchestrationsFromDiscovery - " + ex.Message)
            MessageBox.Show("An error occurred while retrieving orchestrations. Please see log for error.", clsUtility.dialogTitle)
            MessageBox.Show(ex.Message, clsUtility.dialogTitle)
            Return rtnOrches
        Finally
            ' Runs on every exit, including the early return when authorization is empty, where
            ' objHTTP was never created.
            objHTTP = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads an OpenAPI 2.0 catalogue. Each key under "paths" names an orchestration. The first
    ''' parameter of its POST operation points through a $ref to an input definition under
    ''' "definitions", and the 200 response points to an output definition. Both definitions are
    ''' flattened into arrays of {name, type, required}, and array properties are expanded one level
    ''' through their items $ref.
    ''' </summary>
    Private Function getOrchestrationsFromOpenApi2(ByRef server As ServerProfile, Optional suppressMsg As Boolean = False) As List(Of OrchestrationInfo)
        Dim rtnOrches As List(Of OrchestrationInfo) = New List(Of OrchestrationInfo)
        Dim objHTTP As WinHttp.WinHttpRequest
        Dim orchestration As OrchestrationInfo
        Try
            logger.Debug("getOrchestrationsFromOpenApi2 - Need to get Orchestrations through OpenAPI 2.0 Service for server (" & server.name & ").")

            ' Same guard as the discovery fetcher: a Nothing or empty authorization returns an
            ' empty list without any request.
            If server.authorization = "" Then Return rtnOrches

            objHTTP = New WinHttp.WinHttpRequest
            Dim strURL As String
            If server.ssl = True Then
                strURL = "https://" + server.address + ":" + server.port + "/jderest/v3/open-api-catalog"
            Else
                strURL = "http://" + server.address + ":" + server.port + "/jderest/v3/open-api-catalog"
            End If

            ' The environment and role filter is appended only when both values are non-empty. For
            ' example, environment "ENV" with role "" sends no query string at all.
            If server.defaultEnvironment.Length > 0 AndAlso server.defaultRole.Length > 0 Then
                strURL = strURL + "?environment=" + server.defaultEnvironment + "&role=" + server.defaultRole
            End If

            logger.Debug("getOrchestrationsFromOpenApi2 - URL Path (" & strURL & ").")

            objHTTP.Open("GET", strURL, False)
            objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
            objHTTP.SetRequestHeader("Authorization", "Basic " & server.authorization)
            objHTTP.SetTimeouts(server.timeoutResolve, server.timeoutConnect, server.timeoutSend, server.timeoutReceive)
            Try

                objHTTP.Send()

                logger.Debug("getOrchestrationsFromOpenApi2 - Sent Request, HTTP Status: " & objHTTP.Status)
                logger.Debug("getOrchestrationsFromOpenApi2 - Sent Request, HTTP Response: " & objHTTP.ResponseText)

                If objHTTP.Status = 200 Then
                    ' The reply text is parsed twice, once for paths and once for definitions. If
                    ' either member is missing, the Nothing value throws later inside the loop.
                    Dim objPayloadPaths As JObject = DirectCast(JObject.Parse(objHTTP.ResponseText).GetValue("paths"), JObject)
                    Dim objPayloadDefinitions As JObject = DirectCast(JObject.Parse(objHTTP.ResponseText).GetValue("definitions"), JObject)
                    Dim definitionInput As JObject
                    Dim definitionOutput As JObject

                    ' A path missing a required element (description, tags, parameters schema,
                    ' response schema or a referenced definition) raises inside this loop. That
                    ' ends the list at that path, and the paths before it are kept.
                    For Each kvPath As JProperty In objPayloadPaths.Properties()

                        ' Drops the first character of the path key, for example "/MyOrch" becomes
                        ' "MyOrch".
                        orchestration.name = kvPath.Name.Substring(1)

                        ' CType yields Nothing when the path has no "post" member, and such paths
                        ' are skipped below.
                        Dim objPost As JObject = CType(kvPath.Value("post"), JObject)

                        If objPost Is Nothing Then
                            logger.Debug("getOrchestrationsFromOpenApi2 - No Post ( " + orchestration.name + ") will not be added to orchestration list.")
                            Continue For
                        End If

                        orchestration.desc = objPost("description").ToString
                        orchestration.udoGroup = "OpenAPI"
                        orchestration.inputFormat = "Generic"

                        ' Uses only the first tag. A path key "/Sales" tagged "Sales" gets an
                        ' empty category, while one tagged "Orders" gets category "Orders". A
                        ' missing or empty tags array throws.
                        Dim categoryText As String = objPost("tags").ToArray.First
                        If categoryText = orchestration.name Then
                            orchestration.category = ""
                        Else
                            orchestration.category = categoryText
                        End If

                        ' A POST without parameters has no input definition to map and is left out.
                        If objPost("parameters") Is Nothing OrElse Not objPost("parameters").HasValues Then
                            logger.Debug("getOrchestrationsFromOpenApi2 - No Parameters ( " + orchestration.name + ") will not be added to orchestration list.")
                            Continue For
                        End If

                        ' Only the first parameter is mapped, so any further parameters are only
                        ' logged and then ignored.
                        If objPost("parameters").Count > 1 Then
                            logger.Debug("getOrchestrationsFromOpenApi2 - Orchestration has multiple inputs ( " + orchestration.name + ")")
                        End If

                        Dim objInputs As JObject = CType(objPost("parameters").First, JObject)
                        ' A formData parameter has no schema reference to follow, so the path is
                        ' left out.
                        If objInputs("in").ToString = "formData" Then
                            logger.Debug("getOrchestrationsFromOpenApi2 - formData ( " + orchestration.name + ")")
                            Continue For
                        End If

                        Dim definitionKeyInput As String = objInputs("schema").Item("$ref").ToString
                        ' Keeps the text after the last slash, so "#/definitions/OrchIn" becomes
                        ' "OrchIn". With no slash, LastIndexOf gives -1 and the whole string is
                        ' kept.
                        Dim definitionKeyInputSubString = definitionKeyInput.Substring(definitionKeyInput.LastIndexOf("/") + 1)

                        Dim definitionKeyOutput As String = ""
                        ' The 200 response and its schema must exist, and only the $ref inside may
                        ' be absent. In that case the key is built from the input reference, so
                        ' "#/definitions/OrchIn" gives "OrchIn_Output".
                        If objPost("responses").Item("200").Item("schema").Item("$ref") Is Nothing Then
                            logger.Debug("getOrchestrationsFromOpenApi2 - No Response Reference ( " + orchestration.name + ")")
                            definitionKeyOutput = definitionKeyInput + "_Output"
                        Else
                            definitionKeyOutput = objPost("responses").Item("200").Item("schema").Item("$ref").ToString
                        End If
                        Dim definitionKeyOutputSubString = definitionKeyOutput.Substring(definitionKeyOutput.LastIndexOf("/") + 1)

                        ' A key missing from "definitions" gives Nothing here. The GetValue calls
                        ' that follow on it then throw.
                        definitionInput = CType(objPayloadDefinitions.GetValue(definitionKeyInputSubString), JObject)
                        definitionOutput = CType(objPayloadDefinitions.GetValue(definitionKeyOutputSubString), JObject)

                        Dim required As JArray
                        ' The names listed in the input definition's "required" array are gathered
                        ' into a set. When the definition has no required list, every scalar input
                        ' is marked not required.
                        required = DirectCast(definitionInput.GetValue("required"), JArray)
                        Dim allrequired As HashSet(Of String) = New HashSet(Of String)
                        If required IsNot Nothing Then
                            For Each row As JToken In required.Children()
                                allrequired.Add(row.ToString)
                            Next
                        End If

                        ' Property Name should be unique in Inputs. 
                        Dim inputParams As JArray = New JArray
                        ' Emits one entry per input property, in definition order. An array
                        ' property becomes a single entry of type "Array" whose "array" member
                        ' lists the fields of the referenced item definition.
                        For Each row As JProperty In definitionInput.GetValue("properties").Children

                            If row.Value.Item("type") = "array" Then
                                Dim inputNestedArray As JArray = New JArray

                                ' Array items must be a $ref into "definitions". An inline item
                                ' schema has no $ref and throws here.
                                Dim definitionKeyInputNestedArray As String = row.Value.Item("items").Item("$ref").ToString
                                Dim definitionKeyInputNestedArraySubString = definitionKeyInputNestedArray.Substring(definitionKeyInputNestedArray.LastIndexOf("/") + 1)
                                Dim definitionInputNestedArray As JObject = CType(objPayloadDefinitions.GetValue(definitionKeyInputNestedArraySubString), JObject)

                                Dim nestedDefinitionRequired As JArray
                                ' Nested required flags come from the item definition's own
                                ' "required" list, not from the outer definition.
                                nestedDefinitionRequired = DirectCast(definitionInputNestedArray.GetValue("required"), JArray)
                                Dim nestedDefinitionRequired_List As HashSet(Of String) = New HashSet(Of String)
                                If nestedDefinitionRequired IsNot Nothing Then
                                    For Each nestedDefinitionRowValue As JToken In nestedDefinitionRequired.Children()
                                        nestedDefinitionRequired_List.Add(nestedDefinitionRowValue.ToString)
                                    Next
                                End If

                                For Each nestedDefinitionRow As JProperty In definitionInputNestedArray.GetValue("properties").Children
                                    Dim nestedDefinitionReq As Boolean = False
                                    If nestedDefinitionRequired_List.Contains(nestedDefinitionRow.Name) Then
                                        nestedDefinitionReq = True
                                    End If
                                    Dim inputNestedArrayObject = New JObject(New JProperty("name", nestedDefinitionRow.Name),
                                                                             New JProperty("type", nestedDefinitionRow.Value("type")),
                                                                             New JProperty("required", nestedDefinitionReq))

                                    inputNestedArray.Add(inputNestedArrayObject)
                                Next

                                ' The array entry itself is always marked not required. Only its
                                ' nested fields carry flags taken from a required list.
                                Dim inputParamsArrayObject = New JObject(New JProperty("name", row.Name),
                                                                             New JProperty("type", "Array"),
                                                                             New JProperty("required", "false"),
                                                                             New JProperty("array", inputNestedArray))

                                inputParams.Add(inputParamsArrayObject)

                            Else
                                Dim required1 As Boolean = False
                                ' A scalar is required only when its name appears in the outer
                                ' required set. Its type text is copied from the definition as is.
                                If allrequired.Contains(row.Name) Then
                                    required1 = True
                                End If

                                Dim inputParamsObject = New JObject(New JProperty("name", row.Name),
                                                                         New JProperty("type", row.Value("type")),
                                                                         New JProperty("required", required1))

                                inputParams.Add(inputParamsObject)
                            End If

                        Next

                        Dim outputParams As JArray = New JArray
                        ' Output entries follow the same shape as inputs but are never marked
                        ' required. Only properties that are arrays, or objects holding a rowset,
                        ' are expanded.
                        For Each row As JProperty In definitionOutput.GetValue("properties").Children

                            ' Generic property flatten and Output rowset. An inline object without a
                            ' rowset is listed as a plain output.
                            If row.Value.Item("properties")?.Item("rowset") IsNot Nothing Then

                                ' The rowset case, where an inline object property holds
                                ' properties.rowset whose items $ref names the row definition. For
                                ' example, "GridData" with rowset items "#/definitions/Row"
                                ' becomes {name "GridData", type "Array", array of the Row
                                ' fields}. The ?. operator makes a property with no "properties"
                                ' member fall through to the branch below.
                                Dim outputNestedArray As JArray = New JArray
                                Dim definitionKeyOutputNestedArray As String = row.Value.Item("properties").Item("rowset").Item("items").Item("$ref").ToString
                                Dim definitionKeyOutputNestedArraySubString = definitionKeyOutputNestedArray.Substring(definitionKeyOutputNestedArray.LastIndexOf("/") + 1)
                                Dim definitionOutputNestedArray As JObject = CType(objPayloadDefinitions.GetValue(definitionKeyOutputNestedArraySubString), JObject)
                                For Each nestedDefinitionRow As JProperty In definitionOutputNestedArray.GetValue("properties").Children
                                    Dim outputNestedArrayObject = New JObject(New JProperty("name", nestedDefinitionRow.Name),
                                                                             New JProperty("type", nestedDefinitionRow.Value("type")),
                                                                             New JProperty("required", "false"))

                                    outputNestedArray.Add(outputNestedArrayObject)
                                Next

                                Dim outputParamsArrayObject = New JObject(New JProperty("name", row.Name),
                                                                             New JProperty("type", "Array"),
                                                                             New JProperty("required", "false"),
                                                                             New JProperty("array", outputNestedArray))

                                outputParams.Add(outputParamsArrayObject)
                            Else
                                ' A plain array property is expanded through its own items $ref,
                                ' the same way as input arrays.
                                If row.Value.Item("type") = "array" Then
                                    Dim outputNestedArray As JArray = New JArray
                                    Dim definitionKeyOutputNestedArray As String = row.Value.Item("items").Item("$ref").ToString
                                    Dim definitionKeyOutputNestedArraySubString = definitionKeyOutputNestedArray.Substring(definitionKeyOutputNestedArray.LastIndexOf("/") + 1)
                                    Dim definitionOutputNestedArray As JObject = CType(objPayloadDefinitions.GetValue(definitionKeyOutputNestedArraySubString), JObject)
                                    For Each nestedDefinitionRow As JProperty In definitionOutputNestedArray.GetValue("properties").Children
                                        Dim outputNestedArrayObject = New JObject(New JProperty("name", nestedDefinitionRow.Name),
                                                                             New JProperty("type", nestedDefinitionRow.Value("type")),
                                                                             New JProperty("required", "false"))

                                        outputNestedArray.Add(outputNestedArrayObject)
                                    Next

                                    Dim outputParamsArrayObject = New JObject(New JProperty("name", row.Name),
                                                                                 New JProperty("type", "Array"),
                                                                                 New JProperty("required", "false"),
                                                                                 New JProperty("array", outputNestedArray))

                                    outputParams.Add(outputParamsArrayObject)
                                Else
                                    ' Scalars and inline objects without a rowset are listed with
                                    ' the type copied as is.
                                    Dim outputParamsObject = New JObject(New JProperty("name", row.Name),
                                                                             New JProperty("type", row.Value("type")),
                                                                             New JProperty("required", "false"))

                                    outputParams.Add(outputParamsObject)
                                End If
                            End If

                        Next

                        ' Both arrays are stored as indented JSON text, the same form the
                        ' discovery fetcher produces.
                        orchestration.inputs = inputParams.ToString
                        orchestration.outputs = outputParams.ToString

                        rtnOrches.Add(orchestration)
                    Next
                ElseIf objHTTP.Status = 403 Then
                    Dim objResp As JObject = JObject.Parse(objHTTP.ResponseText)
                    logger.Error("getOrchestrationsFromOpenApi2 - Recieved HTTP Status 403, Authorization Failure. - " & objResp.Item("message").ToString)
                    If suppressMsg = False Then
                        MessageBox.Show("Failed to get Orchestrations for Server (" & server.name & ") - Server Response: " & objResp.Item("message").ToString)
                    End If
                Else
                    If suppressMsg = False Then
                        MessageBox.Show("OpenAPI 2.0 service is not available. Please see log for error.", clsUtility.dialogTitle)
                    End If
                End If
            Catch exSend As Exception
                logger.Error("getOrchestrationsFromOpenApi2 - " & exSend.Message)
                ' alert user 
                If suppressMsg = False Then
                    MessageBox.Show("Failed to get Orchestrations for Server (" & server.name & ") - " & exSend.Message, clsUtility.dialogTitle)
                End If
            End Try
            Return rtnOrches
        Catch ex As Exception
            'log error
            logger.Error("getOrchestrationsFromOpenApi2 - " + ex.Message)
            MessageBox.Show("An error occurred while retrieving orchestrations. Please see log for error.", clsUtility.dialogTitle)
            MessageBox.Show(ex.Message, clsUtility.dialogTitle)
            Return rtnOrches
        Finally
            objHTTP = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads an OpenAPI 3.0 catalogue. Definitions come from components.schemas. The input
    ''' definition is found through the POST requestBody's application/json schema $ref, and the
    ''' output definition through the 200 response's application/json schema $ref, with no fallback
    ''' key. Properties are flattened the same way as in the OpenAPI 2.0 fetcher.
    ''' </summary>
    Private Function getOrchestrationsFromOpenApi3(ByRef server As ServerProfile, Optional suppressMsg As Boolean = False) As List(Of OrchestrationInfo)
        Dim rtnOrches As List(Of OrchestrationInfo) = New List(Of OrchestrationInfo)
        Dim objHTTP As WinHttp.WinHttpRequest
        Dim orchestration As OrchestrationInfo
        Try
            logger.Debug("getOrchestrationsFromOpenApi3 - Need to get Orchestrations through OpenAPI 3.0 Service for server (" & server.name & ").")

            If server.authorization = "" Then Return rtnOrches

            objHTTP = New WinHttp.WinHttpRequest
            Dim strURL As String
            If server.ssl = True Then
                strURL = "https://" + server.address + ":" + server.port + "/jderest/v3/open-api-catalog3"
            Else
                strURL = "http://" + server.address + ":" + server.port + "/jderest/v3/open-api-catalog3"
            End If

            ' Same rule as the OpenAPI 2.0 fetcher: the filter is added only when both environment
            ' and role are set.
            If server.defaultEnvironment.Length > 0 AndAlso server.defaultRole.Length > 0 Then
                strURL = strURL + "?environment=" + server.defaultEnvironment + "&role=" + server.defaultRole
            End If

            logger.Debug("getOrchestrationsFromOpenApi3 - URL Path (" & strURL & ").")

            objHTTP.Open("GET", strURL, False)
            objHTTP.SetRequestHeader("Accept", clsUtility.contentType)
            objHTTP.SetRequestHeader("Authorization", "Basic " & server.authorization)
            objHTTP.SetTimeouts(server.timeoutResolve, server.timeoutConnect, server.timeoutSend, server.timeoutReceive)
            Try
                objHTTP.Send()
                logger.Debug("getOrchestrationsFromOpenApi3 - Sent Request, HTTP Status: " & objHTTP.Status)
                logger.Debug("getOrchestrationsFromOpenApi3 - Sent Request, HTTP Response: " & objHTTP.ResponseText)
                If objHTTP.Status = 200 Then
                    Dim objPayloadPaths As JObject = DirectCast(JObject.Parse(objHTTP.ResponseText).GetValue("paths"), JObject)
                    ' A reply without a "components" member throws on Item. The inner catch
                    ' handles it and the list comes back empty.
                    Dim objPayloadDefinitions As JObject = DirectCast(JObject.Parse(objHTTP.ResponseText).GetValue("components").Item("schemas"), JObject)
                    Dim definitionInput As JObject
                    Dim definitionOutput As JObject

                    For Each kvPath As JProperty In objPayloadPaths.Properties()

                        ' The same one-character strip as the OpenAPI 2.0 fetcher, so "/MyOrch"
                        ' becomes "MyOrch".
                        orchestration.name = kvPath.Name.Substring(1)

                        ' There is no missing-POST, form-data or missing-response-reference
                        ' handling here. Any such path raises inside the loop and ends the list at
                        ' that point. A POST without a request body has no input definition to map
                        ' and is left out.
                        Dim objPost As JObject = CType(kvPath.Value("post"), JObject)
                        If objPost("requestBody") Is Nothing Then
                            logger.Debug("getOrchestrationsFromOpenApi3 - No Request Body ( " + orchestration.name + ") will not be added to orchestration list.")
                            Continue For
                        End If

                        orchestration.desc = objPost("description").ToString
                        orchestration.udoGroup = "OpenAPI"
                        orchestration.inputFormat = "Generic"

                        ' The category comes from the first tag and is blanked when it equals the
                        ' orchestration name, exactly as in the OpenAPI 2.0 fetcher.
                        Dim categoryText As String = objPost("tags").ToArray.First
                        If categoryText = orchestration.name Then
                            orchestration.category = ""
                        Else
                            orchestration.category = categoryText
                        End If

                        Dim definitionKeyInput As String = objPost.Item("requestBody").Item("content").Item("application/json").Item("schema").Item("$ref").ToString
                        ' A reference such as "#/components/schemas/OrchIn" reduces to the key
                        ' "OrchIn".
                        Dim definitionKeyInputSubString = definitionKeyInput.Substring(definitionKeyInput.LastIndexOf("/") + 1)

                        ' The response must have 200, content, application/json, schema and $ref
                        ' all present. Any gap throws and ends the list at this path.
                        Dim definitionKeyOutput As String = objPost.Item("responses").Item("200").Item("content").Item("application/json").Item("schema").Item("$ref").ToString
                        Dim definitionKeyOutputSubString = definitionKeyOutput.Substring(definitionKeyOutput.LastIndexOf("/") + 1)

                        definitionInput = CType(objPayloadDefinitions.GetValue(definitionKeyInputSubString), JObject)
                        definitionOutput = CType(objPayloadDefinitions.GetValue(definitionKeyOutputSubString), JObject)

                        Dim required As JArray
                        ' Collects the input definition's required names. Without a required list,
                        ' every scalar input is marked not required.
                        required = DirectCast(definitionInput.GetValue("required"), JArray)
                        Dim allrequired As HashSet(Of String) = New HashSet(Of String)
                        If required IsNot Nothing Then
                            For Each row As JToken In required.Children()
                                allrequired.Add(row.ToString)
                            Next
                        End If

                        ' Property Name should be unique in Inputs. 
                        Dim inputParams As JArray = New JArray
                        For Each row As JProperty In definitionInput.GetValue("properties").Children

                            ' Array inputs expand one level through items $ref, with nested
                            ' required flags taken from the item schema's own list.
                            If row.Value.Item("type") = "array" Then
                                Dim inputNestedArray As JArray = New JArray

                                Dim definitionKeyInputNestedArray As String = row.Value.Item("items").Item("$ref").ToString
                                Dim definitionKeyInputNestedArraySubString = definitionKeyInputNestedArray.Substring(definitionKeyInputNestedArray.LastIndexOf("/") + 1)
                                Dim definitionInputNestedArray As JObject = CType(objPayloadDefinitions.GetValue(definitionKeyInputNestedArraySubString), JObject)

                                Dim nestedDefinitionRequired As JArray
                                nestedDefinitionRequired = DirectCast(definitionInputNestedArray.GetValue("required"), JArray)
                                Dim nestedDefinitionRequired_List As HashSet(Of String) = New HashSet(Of String)
                                If nestedDefinitionRequired IsNot Nothing Then
                                    For Each nestedDefinitionRowValue As JToken In nestedDefinitionRequired.Children()
                                        nestedDefinitionRequired_List.Add(nestedDefinitionRowValue.ToString)
                                    Next
                                End If

                                For Each nestedDefinitionRow As JProperty In definitionInputNestedArray.GetValue("properties").Children
                                    Dim nestedDefinitionReq As Boolean = False
                                    If nestedDefinitionRequired_List.Contains(nestedDefinitionRow.Name) Then
                                        nestedDefinitionReq = True
                                    End If
                                    Dim inputNestedArrayObject = New JObject(New JProperty("name", nestedDefinitionRow.Name),
                                                                             New JProperty("type", nestedDefinitionRow.Value("type")),
                                                                             New JProperty("required", nestedDefinitionReq))

                                    inputNestedArray.Add(inputNestedArrayObject)
                                Next

                                Dim inputParamsArrayObject = New JObject(New JProperty("name", row.Name),
                                                                             New JProperty("type", "Array"),
                                                                             New JProperty("required", "false"),
                                                                             New JProperty("array", inputNestedArray))

                                inputParams.Add(inputParamsArrayObject)

                            Else
                                Dim required1 As Boolean = False
                                If allrequired.Contains(row.Name) Then
                                    required1 = True
                                End If

                                Dim inputParamsObject = New JObject(New JProperty("name", row.Name),
                                                                         New JProperty("type", row.Value("type")),
                                                                         New JProperty("required", required1))

                                inputParams.Add(inputParamsObject)
                            End If

                        Next

                        Dim outputParams As JArray = New JArray
                        ' Only properties typed "array" are expanded here. There is no rowset
                        ' case, so an inline object output is listed as one entry with its own
                        ' type.
                        For Each row As JProperty In definitionOutput.GetValue("properties").Children

                            If row.Value.Item("type") = "array" Then
                                Dim outputNestedArray As JArray = New JArray
                                Dim definitionKeyOutputNestedArray As String = row.Value.Item("items").Item("$ref").ToString
                                Dim definitionKeyOutputNestedArraySubString = definitionKeyOutputNestedArray.Substring(definitionKeyOutputNestedArray.LastIndexOf("/") + 1)
                                Dim definitionOutputNestedArray As JObject = CType(objPayloadDefinitions.GetValue(definitionKeyOutputNestedArraySubString), JObject)
                                For Each nestedDefinitionRow As JProperty In definitionOutputNestedArray.GetValue("properties").Children
                                    Dim outputNestedArrayObject = New JObject(New JProperty("name", nestedDefinitionRow.Name),
                                                                             New JProperty("type", nestedDefinitionRow.Value("type")),
                                                                             New JProperty("required", "false"))

                                    outputNestedArray.Add(outputNestedArrayObject)
                                Next

                                Dim outputParamsArrayObject = New JObject(New JProperty("name", row.Name),
                                                                             New JProperty("type", "Array"),
                                                                             New JProperty("required", "false"),
                                                                             New JProperty("array", outputNestedArray))

                                outputParams.Add(outputParamsArrayObject)
                            Else
                                Dim outputParamsObject = New JObject(New JProperty("name", row.Name),
                                                                         New JProperty("type", row.Value("type")),
                                                                         New JProperty("required", "false"))

                                outputParams.Add(outputParamsObject)
                            End If
                        Next

                        ' Stored as indented JSON text, the same form as the other fetchers.
                        orchestration.inputs = inputParams.ToString
                        orchestration.outputs = outputParams.ToString
                        rtnOrches.Add(orchestration)
                    Next
                ElseIf objHTTP.Status = 403 Then
                    Dim objResp As JObject = JObject.Parse(objHTTP.ResponseText)
                    logger.Error("getOrchestrationsFromOpenApi3 - Recieved HTTP Status 403, Authorization Failure. - " & objResp.Item("message").ToString)
                    If suppressMsg = False Then
                        MessageBox.Show("Failed to get Orchestrations for Server (" & server.name & ") - Server Response: " & objResp.Item("message").ToString)
                    End If
                Else
                    If suppressMsg = False Then
                        MessageBox.Show("OpenAPI 3.0 service is not available. Please see log for error.", clsUtility.dialogTitle)
                    End If
                End If
            Catch exSend As Exception
                logger.Error("getOrchestrationsFromOpenApi3 - " & exSend.Message)
                ' alert user 
                If suppressMsg = False Then
                    MessageBox.Show("Failed to get Orchestrations for Server (" & server.name & ") - " & exSend.Message, clsUtility.dialogTitle)
                End If
            End Try
            Return rtnOrches
        Catch ex As Exception
            'log error
            logger.Error("getOrchestrationsFromOpenApi3 - " + ex.Message)
            MessageBox.Show("An error occurred while retrieving orchestrations. Please see log for error.", clsUtility.dialogTitle)
            MessageBox.Show(ex.Message, clsUtility.dialogTitle)
            Return rtnOrches
        Finally
            objHTTP = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the cached list for server.name, or fetches and caches it first. A profile without a
    ''' name gets a fresh empty list that is not cached. There is no try block here, so exceptions
    ''' from the token and logout requests reach the caller.
    ''' </summary>
    Public Function getOrchestrations(ByRef server As ServerProfile) As List(Of OrchestrationInfo)
        If server.name Is Nothing Then
            Return New List(Of OrchestrationInfo)
        End If
        ' Check if the list is already cached
        If orchestrations.ContainsKey(server.name) Then
            ' The same List instance is returned on each call, so a caller that changes it also
            ' changes the cached copy.
            Return orchestrations(server.name)
        Else
            Dim authToken As String
            Dim objHTTP As WinHttp.WinHttpRequest

            ' The token only proves that the credentials work, and it is logged out straight away.
            ' The fetchers below authenticate with the Basic header, not with this token.
            authToken = getAuthToken(server.address, server.port, server.authorization, server.ssl, server.defaultEnvironment, server.defaultRole)

            ' VB string comparison treats Nothing and "" as equal, so both a failed request and an
            ' empty token take this branch. The function then ends without a Return, so the caller
            ' receives Nothing. Nothing is cached, and the next call tries again.
            If authToken = Nothing Then
                MessageBox.Show("Can not retrieve authroization token. Please check credentials in AIS Server Connection. Check log for additional details.", clsUtility.dialogTitle)
                logger.Info("getOrchestrations - No Authorization Token.")
            Else
                objHTTP = New WinHttp.WinHttpRequest
                Dim strURL As String = ""
                If server.ssl = True Then
                    strURL = "https://" + server.address + ":" + server.port + "/jderest/v2/tokenrequest/logout"
                Else
                    strURL = "http://" + server.address + ":" + server.port + "/jderest/v2/tokenrequest/logout"
                End If
                ' The logout POST carries the token in a JSON body such as {"token": "..."} and
                ' sends no Authorization header. Its reply status is not read.
                objHTTP.Open("POST", strURL, False)
                objHTTP.SetRequestHeader("Content-type", "application/json")
                objHTTP.SetRequestHeader("Accept", "application/json")

                Dim body As JObject = New JObject
                body.Add(New JProperty("token", authToken))
                objHTTP.Send(body.ToString)

                objHTTP = Nothing

                ' Any discovery type other than the two OpenAPI keys, an unset one included, uses
                ' the plain discovery service. The fetched list is cached even when it is empty
                ' because of an error.
                If server.orchDiscoveryType = clsUtility.keyOrchOpenApi3 Then
                    orchestrations.Add(server.name, getOrchestrationsFromOpenApi3(server))
                ElseIf server.orchDiscoveryType = clsUtility.keyOrchSwaggerApi Then
                    orchestrations.Add(server.name, getOrchestrationsFromOpenApi2(server))
                Else
                    orchestrations.Add(server.name, getOrchestrationsFromDiscovery(server))
                End If
                Return orchestrations(server.name)
            End If
        End If
    End Function
    ''' <summary>
    ''' Drops the lists of all servers, so the next getOrchestrations call for each server fetches
    ''' again from the network.
    ''' </summary>
    Public Sub refreshCache()
        ' Implement logic to refresh the cache on link/delink
        orchestrations.Clear()
        logger.Debug("refreshCache - Cleared the Orchestration Cache.")
    End Sub
    ''' <summary>
    ''' Requests a token with Basic credentials and returns userInfo.token from a 200 reply, or
    ''' Nothing for any other status. There is no try block and SetTimeouts is not called, so
    ''' WinHTTP default timeouts apply and network errors propagate to getOrchestrations.
    ''' </summary>
    Private Function getAuthToken(server As String, port As String, basicAuth As String, sslEnabled As Boolean,
                                  defaultEnvironment As String, defaultRole As String) As String
        Dim objHTTP As WinHttp.WinHttpRequest
        Dim URL As String
        Dim body As JObject
        Dim authToken As String = Nothing

        objHTTP = New WinHttp.WinHttpRequest
        If sslEnabled = True Then
            URL = "https://" + server + ":" + port + "/jderest/v2/tokenrequest"
        Else
            URL = "http://" + server + ":" + port + "/jderest/v2/tokenrequest"
        End If
        objHTTP.Open("POST", URL, False)
        objHTTP.SetRequestHeader("Content-type", "application/json")
        objHTTP.SetRequestHeader("Accept", "application/json")
        objHTTP.SetRequestHeader("Authorization", "Basic " & basicAuth)
        body = New JObject
        ' Environment and role are added only when non-empty. Both empty sends {}, and environment
        ' "ENV" with an empty role sends {"environment": "ENV"}.
        If defaultEnvironment.Length > 0 Then body.Add("environment", defaultEnvironment)
        If defaultRole.Length > 0 Then body.Add("role", defaultRole)
        logger.Debug("getAuthToken - Body (" & body.ToString & ")")
        objHTTP.Send(body.ToString)

        If objHTTP.Status = 200 Then
            ' A 200 reply must contain userInfo.token and passwordAboutToExpire. If either is
            ' missing, the ToString calls throw to the caller.
            authToken = JObject.Parse(objHTTP.ResponseText)("userInfo")("token").ToString
            Dim passwordAge As String = JObject.Parse(objHTTP.ResponseText)("passwordAboutToExpire").ToString
            logger.Debug("getAuthToken - Token received.")
            ' A JSON true flag converts to the text "True", so the expiry warning is shown only
            ' when the server sends true.
            If passwordAge = "True" Then
                MessageBox.Show("Warning! Password is about to expire.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                logger.Debug("getAuthToken - Password is about to expire.")
            End If
        Else
            ' Failures are logged at Info level with the status and body, and authToken stays
            ' Nothing.
            logger.Info("getAuthToken - objHTTP.Status: " & objHTTP.Status)
            logger.Info("getAuthToken - objHTTP.ResponseText: " & objHTTP.ResponseText)
        End If

        objHTTP = Nothing

        Return authToken
    End Function
End Class
