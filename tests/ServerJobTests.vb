Imports Newtonsoft.Json.Linq

''' <summary>
''' The jobs that reach the AIS, ticketing and SSO stand-ins.
''' </summary>
Public Class ServerJobTests
    ''' <summary>
    ''' Returns only the top-level field names of an inputs or outputs JSON array; nested fields sit
    ''' under each field's "array" key.
    ''' </summary>
    Private Function Names(json As String) As IEnumerable(Of String)
        Return JArray.Parse(json).Select(Function(field) CStr(field("name")))
    End Function

    ''' <summary>
    ''' The discovery listing gives ListOrders as well and marks AddOrder "JDE Standard"; the
    ''' Swagger 2 and OpenAPI 3 listings give two orchestrations with the "Generic" input format.
    ''' </summary>
    <Theory>
    <InlineData("Discovery_API", "JDE Standard", "AddOrder ListOrders UpdateCustomer")>
    <InlineData("SWAGGER_2_API", "Generic", "AddOrder UpdateCustomer")>
    <InlineData("OPEN_API_3", "Generic", "AddOrder UpdateCustomer")>
    Public Sub Catalogue_ReadsEachListing_WithNestedArrays_AndOutputsDeduplicatedByName_PastAnOrchestrationWithoutInputs(discoveryType As String, inputFormat As String, listed As String)
        WriteSettings(discoveryType)
        Dim orchestrations As List(Of OrchestrationInfo) = Nothing
        ' No message box means each listing was read without error.
        Assert.Empty(AnswerMessageBoxes(Sub() orchestrations = clsOrchestrationManager.Instance.getOrchestrations(GetServer("Local"))))
        Assert.Equal(listed.Split(" "c), orchestrations.Select(Function(o) o.name))

        Dim addOrder = orchestrations.Single(Function(o) o.name = "AddOrder")
        Assert.Equal(inputFormat, addOrder.inputFormat)
        Assert.Equal("Sales", addOrder.category)
        ' Lines is the third input, index 2, and its nested fields come from its "array" key, as
        ' read on the next line.
        Assert.Equal({"Item", "Quantity", "Lines"}, Names(addOrder.inputs))
        Dim lines = JArray.Parse(addOrder.inputs)(2)("array")
        Assert.Equal({"LineItem", "LineQuantity"}, lines.Select(Function(f) CStr(f("name"))))
        ' Required flags are kept both on nested fields and on top-level fields.
        Assert.True(CBool(lines(0)("required")))
        Assert.False(CBool(lines(1)("required")))
        Assert.True(CBool(JArray.Parse(addOrder.inputs)(0)("required")))
        ' As the test name says, outputs are deduplicated by name, so each output name appears
        ' once.
        Assert.Equal({"OrderNumber", "Item"}, Names(addOrder.outputs))

        Dim updateCustomer = orchestrations.Single(Function(o) o.name = "UpdateCustomer")
        ' An orchestration without a category gets an empty string rather than Nothing.
        Assert.Equal("", updateCustomer.category)
        Assert.Equal({"Result", "Contacts", "Address"}, Names(updateCustomer.outputs))
        ' The nested output array under Contacts is kept like the nested input array under Lines.
        Assert.Equal({"ContactName", "ContactPhone"}, JArray.Parse(updateCustomer.outputs)(1)("array").Select(Function(f) CStr(f("name"))))
    End Sub

    <Fact>
    Public Sub Catalogue_IsCachedPerProfile_UntilRefreshed_ButNotAfterAFailedTokenOrA403()
        ' BadPassword cannot get a token. Viewer gets a token, but the server refuses it
        ' discovery.
        WriteSettings(extra:=Profile("BadPassword", "JDE", "wrong") & vbCrLf & Profile("Viewer", "VIEWER", "viewer"))
        Dim local = GetServer("Local")
        Dim fetches = Requests("GET /jderest/discover").Count
        ' Two calls with one fetch show the catalogue is cached per profile.
        clsOrchestrationManager.Instance.getOrchestrations(local)
        clsOrchestrationManager.Instance.getOrchestrations(local)
        Assert.Equal(fetches + 1, Requests("GET /jderest/discover").Count)
        ' After refreshCache the next call fetches again and returns all 3 orchestrations.
        clsOrchestrationManager.Instance.refreshCache()
        Assert.Equal(3, clsOrchestrationManager.Instance.getOrchestrations(local).Count)
        Assert.Equal(fetches + 2, Requests("GET /jderest/discover").Count)

        Dim badPassword = GetServer("BadPassword")
        Dim tokenRequests = Requests("POST /jderest/v2/tokenrequest").Count
        ' A failed token is not cached: each call asks for a token again, giving two token
        ' requests and two messages, and each call returns Nothing.
        Dim messages = AnswerMessageBoxes(Sub()
                                              Assert.Null(clsOrchestrationManager.Instance.getOrchestrations(badPassword))
                                              Assert.Null(clsOrchestrationManager.Instance.getOrchestrations(badPassword))
                                          End Sub)
        Assert.Equal(2, messages.Count)
        Assert.StartsWith("Can not retrieve authroization token", messages(0))
        Assert.Equal(tokenRequests + 2, Requests("POST /jderest/v2/tokenrequest").Count)

        Dim viewer = GetServer("Viewer")
        ' The refusal returns an empty list rather than Nothing and shows the server's message. A
        ' token count of 0 afterwards shows no token was left on the server.
        messages = AnswerMessageBoxes(Sub() Assert.Empty(clsOrchestrationManager.Instance.getOrchestrations(viewer)))
        Assert.Equal({"Failed to get Orchestrations for Server (Viewer) - Server Response: User (VIEWER) is not authorized to discover orchestrations."}, messages)
        Assert.Equal(0, Server.Ais.Tokens.Count)
    End Sub

    <Fact>
    Public Sub ConnectionTests_ReportVersionAndDefaults_ABadPassword_AnExpiringPassword_AndAClosedPort()
        Dim points = clsServicePoints.Instance
        Dim aisVersion = "", environment = "", role = ""
        ' The version, environment and role are returned through the ByRef arguments.
        Assert.True(points.testConnection("localhost", Port, "JDE", "secret", False, aisVersion, environment, role))
        Assert.Equal({"9.2.8.1", "JDV920", "*ALL"}, {aisVersion, environment, role})
        Assert.Equal(0, Server.Ais.Tokens.Count)

        ' A bad password returns False with the authorization message. The OLDPW user still
        ' connects but is warned that the password will expire.
        Dim messages = AnswerMessageBoxes(Sub() Assert.False(points.testConnection("localhost", Port, "JDE", "wrong", False)))
        Assert.Equal({"Authorization Failure: the user or password is not valid."}, messages)
        messages = AnswerMessageBoxes(Sub() Assert.True(points.testConnection("localhost", Port, "OLDPW", "old", False)))
        Assert.Equal({"Warning! Password is about to expire."}, messages)

        ' The fast test succeeds without credentials; port "1" fails.
        Assert.True(points.testConnectionFast("localhost", Port, "", "", False))
        Assert.False(points.testConnectionFast("localhost", "1", "", "", False))
    End Sub

    <Fact>
    Public Sub RefreshCache_ThroughTheRibbon_RefreshesTheServer_KeepsItsAisVersion_AndFetchesTheCatalogueAgain_OrShowsTheRefusal()
        WriteSettings(extra:=Profile("BadPassword", "JDE", "wrong") & vbCrLf & Profile("Second", "JDE", "secret"))
        Using host = OpenExcel()
            Dim ribbon = Globals.Ribbons.Ribbon1
            ' Selecting Local runs the connection test, which stores the server's version on the
            ' selected profile.
            ribbon.ddServer.SelectedItem = ribbon.ddServer.Items(0)
            ribbon.ddServer.OnSelectionChanged()
            Assert.Equal("9.2.8.1", clsGlobal.Instance.getSelectedServer().ais)
            Assert.Equal({"AddOrder", "ListOrders", "UpdateCustomer"}, ribbon.ddOrchestration.Items.Select(Function(i) i.Label))
            Dim fetches = Requests("GET /jderest/discover").Count

            ' The ribbon refresh shows the orchestration count, fetches the catalogue once more,
            ' refills the drop-down and keeps the stored version.
            Dim messages = AnswerMessageBoxes(Sub() ribbon.btnRefreshCache.PerformClick())

            Assert.Equal({"Cache refreshed for 3 orchestrations."}, messages)
            Assert.Equal(fetches + 1, Requests("GET /jderest/discover").Count)
            Assert.Equal(3, ribbon.ddOrchestration.Items.Count)
            Assert.Equal("9.2.8.1", clsGlobal.Instance.getSelectedServer().ais)

            ' Second has not been selected through the ribbon yet, so it has no stored version.
            clsGlobal.Instance.selectServerDropDown("Second", False)
            Assert.Null(clsGlobal.Instance.getSelectedServer().ais)
        End Using
        Dim refreshed = True
        ' For a bad password, refreshCache returns False and reports the server's answer in one
        ' message.
        Dim refusal = AnswerMessageBoxes(Sub() refreshed = clsServicePoints.Instance.refreshCache(GetServer("BadPassword")))
        Assert.False(refreshed)
        Assert.Equal({"Refresh cache service is not available. Server Response: Authorization Failure: the user or password is not valid."}, refusal)
    End Sub

    <Fact>
    Public Sub LoadBehindTheLicenceCheck_WritesSuccessAndOutputs_OrTheServersError_AndSkipsSuccessRowsNextTime()
        WriteSettings()
        Using host = OpenExcel()
            Dim ribbon = Globals.Ribbons.Ribbon1
            Dim book = Globals.ThisAddIn.Application.ActiveWorkbook
            Dim local = GetServer("Local")
            Dim catalogue = clsOrchestrationManager.Instance.getOrchestrations(local)
            Dim orders = book.Worksheets(0)

            ' The result is 1 here, matching the one failed row. Rows 2 and 3 succeed, and row 4
            ' fails because its Item cell is empty.
            Assert.Equal(1, ribbon.loadRows(orders, local, catalogue.Single(Function(o) o.name = "AddOrder")))
            Assert.Equal("Success", orders.Cells(2, 1).Value)
            Assert.Equal("A100", orders.Cells(2, 2).Value)
            ' Column 4 receives the order number output, which differs between rows.
            Assert.Matches("^\d+$", CStr(orders.Cells(2, 4).Value))
            Assert.Equal("Success", orders.Cells(3, 1).Value)
            Assert.NotEqual(orders.Cells(2, 4).Value, orders.Cells(3, 4).Value)
            Assert.Equal("Input (Item) is required.", orders.Cells(4, 1).Value)

            Dim posts = Requests("POST /jderest/v3/orchestrator/AddOrder").Count
            ' Once row 4 has an item, the next run posts once: rows already marked Success are
            ' skipped, and the result drops to 0.
            orders.Cells(4, 2).Value = "C300"
            Assert.Equal(0, ribbon.loadRows(orders, local, catalogue.Single(Function(o) o.name = "AddOrder")))
            Assert.Equal(posts + 1, Requests("POST /jderest/v3/orchestrator/AddOrder").Count)
            Assert.Equal("Success", orders.Cells(4, 1).Value)

            Dim customers = book.Worksheets(1)
            Assert.Equal(0, ribbon.loadRows(customers, local, catalogue.Single(Function(o) o.name = "UpdateCustomer")))
            Assert.Equal("Success", customers.Cells(2, 1).Value)
            ' On Customers the numeric output lands in column 5.
            Assert.Matches("^\d+$", CStr(customers.Cells(2, 5).Value))
        End Using
    End Sub

    <Fact>
    Public Sub ContactSupport_ReportIssue_CreatesTheTicket_AndUploadsAndLinksTheLogAndTheWorkbookUnderItsOwnExtension_OrNoWorkbookWhenNoneIsOpen()
        WriteSettings()
        Dim tickets = Server.Ticketing.Tickets.Count
        Using host = OpenExcel(), form As New frmContactSupport
            ' The ".xlsm" name is what the uploaded copy's file name must keep as its own
            ' extension.
            Globals.ThisAddIn.Application.ActiveWorkbook.Name = "Book1.xlsm"
            form.Show()
            Assert.Equal("Acme Ltd", form.txtCompany.Text)
            Assert.Equal("jane@acme.example", form.txtEmail.Text)
            form.txtTicketName.Text = "Load fails"
            form.chkCategoryProductIssue.Checked = True
            form.chkCategoryDataIssue.Checked = True
            form.cmbBoxPriority.Text = "High"
            form.chkAttachLog.Checked = True
            form.chkAttachWorkbook.Checked = True

            ' A single box with the ticket number, and the form disposed afterwards, show that the
            ' report completed.
            Dim messages = AnswerMessageBoxes(Sub() form.btnReportIssue.PerformClick())

            Assert.Single(messages)
            Assert.StartsWith("Your support request has been received and your ticket number is ", messages(0))
            Assert.True(form.IsDisposed)
        End Using
        Assert.Equal(tickets + 1, Server.Ticketing.Tickets.Count)
        Dim ticket = Server.Ticketing.Tickets.Values.Last()
        Assert.Equal("Load fails", CStr(ticket("properties")("subject")))
        ' Checked categories are joined with ";" in the order of the two checkboxes, and the
        ' priority is sent in upper case.
        Assert.Equal("PRODUCT_ISSUE;Data Issue", CStr(ticket("properties")("hs_ticket_category")))
        Assert.Equal("HIGH", CStr(ticket("properties")("hs_ticket_priority")))
        Assert.Equal("9001", CStr(ticket("associations")(0)("to")("id")))
        ' Attachments are looked up through their file ids. The log comes first and the workbook
        ' second, both under a folder named after the company.
        Dim files = ticket("attachments").Select(Function(a) Server.Ticketing.Files(CStr(a("fileId")))).ToList()
        Assert.Equal(2, files.Count)
        Assert.All(files, Sub(f) Assert.Equal("/ADEX Support Files/Acme Ltd", CStr(f("folderPath"))))
        Assert.StartsWith("ADEX_log_", CStr(files(0)("name")))
        Assert.Matches("^ADEX_workbook_Book1\.xlsm_.*\.xlsm$", CStr(files(1)("name")))
        ' The workbook upload's content is the base64 of the open book's file, which here is JSON
        ' whose first sheet is Orders.
        Dim workbookCopy = JObject.Parse(Text.Encoding.UTF8.GetString(Convert.FromBase64String(CStr(files(1)("content")))))
        Assert.Equal("Orders", CStr(workbookCopy("sheets")(0)("name")))

        Using host = OpenExcel(), form As New frmContactSupport
            ' With no active workbook, the ticket is still created even though Attach Workbook is
            ' checked, but it has no attachments.
            Globals.ThisAddIn.Application.ActiveWorkbook = Nothing
            form.Show()
            form.chkAttachWorkbook.Checked = True
            Dim messages = AnswerMessageBoxes(Sub() form.btnReportIssue.PerformClick())
            Assert.StartsWith("Your support request has been received", Assert.Single(messages))
            Assert.True(form.IsDisposed)
        End Using
        Assert.Empty(Server.Ticketing.Tickets.Values.Last()("attachments"))
    End Sub

    <Fact>
    Public Sub Sso_GivesTheJdeCredentialsForTheRightPassword_AndTheServersErrorOtherwise()
        Dim cfgPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".cfg")
        ' The config file is copied with its port replaced, so the SSO call reaches the local test
        ' server.
        File.WriteAllText(cfgPath, File.ReadAllText(Path.Combine(Folder, "sso.cfg")).Replace("Port=18080", "Port=" & Port))
        Dim credentials = clsEverestSso.Instance.GetJdeCredentials("jane", "sso-pass", cfgPath)
        ' A right password yields the user and password pair. A wrong one yields the key "Error"
        ' paired with the server's message.
        Assert.Equal(New KeyValuePair(Of String, String)("JDE", "secret"), credentials)
        credentials = clsEverestSso.Instance.GetJdeCredentials("jane", "wrong", cfgPath)
        Assert.Equal(New KeyValuePair(Of String, String)("Error", "Invalid user or password (Error Code: 1)"), credentials)
    End Sub
End Class
