''' <summary>
''' The add-in as the Excel stand-in starts it: startup, the ribbon, the dialogs and the licence check.
''' </summary>
Public Class AddInTests
    <Fact>
    Public Sub Startup_LogsToTheSupportLog_FillsTheRibbon_AndLoadsTheCatalogueOfReachableStartupProfiles()
        ' The Local profile loads its catalogue at startup, and the Offline profile points at port
        ' 1; the assertions below expect Offline to be reported unreachable. The discover count is
        ' taken first because Requests reads a log that keeps every request made during the whole
        ' test run.
        WriteSettings(loadOrchestrations:=True, extra:="[Offline]" & vbCrLf & "Address=localhost" & vbCrLf & "Port=1" & vbCrLf & "LoadOrchestrations=True")
        Dim discoveries = Requests("GET /jderest/discover").Count

        Using host = OpenExcel()
            Dim ribbon = Globals.Ribbons.Ribbon1
            Assert.Equal({"Local", "Offline"}, ribbon.ddServer.Items.Select(Function(i) i.Label))
            ' Startup fetched Local's catalogue exactly once; the same count after
            ' getOrchestrations below shows that call was answered from the cache.
            Assert.Equal(discoveries + 1, Requests("GET /jderest/discover").Count)
            Assert.Contains("AddOrder", clsOrchestrationManager.Instance.getOrchestrations(GetServer("Local")).Select(Function(o) o.name))
            Assert.Equal(discoveries + 1, Requests("GET /jderest/discover").Count)

            ' Items(1) is Offline, in the order asserted above; OnSelectionChanged is raised
            ' directly, and the resulting message box is answered so the call can return.
            ribbon.ddServer.SelectedItem = ribbon.ddServer.Items(1)
            Dim messages = AnswerMessageBoxes(Sub() ribbon.ddServer.OnSelectionChanged())
            Assert.StartsWith("Failed to get Orchestrations for Server (Offline)", messages.Last())
            Assert.Empty(ribbon.ddOrchestration.Items)
        End Using
        ' The log is opened with FileShare.ReadWrite, so reading still works if the add-in keeps
        ' the file open for writing.
        Dim logPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\JDExcelerator\ADEX.log"
        Using log As New FileStream(logPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), reader As New StreamReader(log)
            Assert.Contains("Ribbon1_Load - Server (Offline) is not reachable", reader.ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub ConfigurationSettings_Save_WritesTheIni_AndTheNextStartupReadsItBack()
        ' supportEmail is reset before the form opens, so the combo starts on Americas, as the
        ' next assertion expects.
        WriteSettings()
        clsUtility.supportEmail = clsUtility.defaultSupportEmail
        Using form As New frmConfigurationSettings
            form.Show()
            Assert.Equal("Americas", form.cmbBoxSupportEmail.Text)
            ' Save stores the colour's name, which OnStartup later reads back as "Red".
            form.cmbBoxSystemBackColor.BackColor = Color.Red
            form.cmbBoxSupportEmail.SelectedIndex = form.cmbBoxSupportEmail.FindStringExact("EMEA")
            form.cmbBoxDateFormat.SelectedIndex = form.cmbBoxDateFormat.FindStringExact("yyyy/MM/dd HH:mm:ss")
            Assert.Equal({"Save Successful."}, AnswerMessageBoxes(Sub() form.btnSave.PerformClick()))
        End Using
        ' Resetting the shared clsUtility fields before a fresh OnStartup means the values checked
        ' below can only have come from the ini the form saved.
        clsUtility.headerBackColorSystem = clsUtility.headerDefaultBackColorSystem
        clsUtility.supportEmail = clsUtility.defaultSupportEmail
        clsUtility.dateTimeFormat = ""

        Dim addIn As New ThisAddIn
        addIn.OnStartup()

        Assert.Equal("Red", clsUtility.headerBackColorSystem)
        Assert.Equal(clsUtility.headerDefaultBackColorInputs, clsUtility.headerBackColorInputs)
        Assert.Equal(clsUtility.emeaSupportEmail, clsUtility.supportEmail)
        Assert.Equal("yyyy/MM/dd HH:mm:ss", clsUtility.dateTimeFormat)
        Assert.Equal(clsUtility.defaultLogoPath, clsUtility.templateLogoPath)
    End Sub

    <Fact>
    Public Sub ConfigurationSettings_SetDefaultsResetsOnlyTheControls_AndCancelStoresNothing()
        WriteSettings()
        ' These are set in memory only; the ini from WriteSettings has no such keys, so the form
        ' fills its controls from the clsUtility fields.
        clsUtility.headerBackColorOutputs = "Red"
        clsUtility.dateTimeFormat = "HH:mm"
        clsUtility.supportEmail = "help@acme.example"
        Using form As New frmConfigurationSettings
            form.Show()
            Assert.Equal(Color.Red.ToArgb(), form.cmbBoxOutputsBackColor.BackColor.ToArgb())
            Assert.Equal("help@acme.example", form.cmbBoxSupportEmail.Text)
            ' "HH:mm" is not one of the date format choices, so no item is selected.
            Assert.Equal(-1, form.cmbBoxDateFormat.SelectedIndex)
            Assert.NotNull(form.picBoxLogo.Image)

            ' Set Defaults resets the colour and date format controls, but leaves the support
            ' email as it was.
            form.btnSetDefaults.PerformClick()
            Assert.Equal(Color.LightBlue.ToArgb(), form.cmbBoxOutputsBackColor.BackColor.ToArgb())
            Assert.Equal("System Default", form.cmbBoxDateFormat.Text)
            Assert.Equal("help@acme.example", form.cmbBoxSupportEmail.Text)
            form.btnCancel.PerformClick()
        End Using
        ' Cancel leaves the in-memory value unchanged and writes nothing, so the ini key stays
        ' empty.
        Assert.Equal("Red", clsUtility.headerBackColorOutputs)
        Assert.Equal("", clsIniFile.GetIniValue("AddIn Settings", "HeaderBackColorOutputs"))
    End Sub

    <Fact>
    Public Sub SetWorksheetServer_AssignsTheCheckedSheets_EvenOneWithoutAServer_AndTheActiveSheetSelectsServerAndOrchestration()
        WriteSettings(extra:=Profile("Second", "JDE", "secret"))
        Using host = OpenExcel(), form As New frmSetWorksheetServer
            Dim bookPath = Path.GetTempFileName()
            ' The replacement drops the Server property from the Customers sheet only, giving one
            ' checked sheet that has no server.
            File.WriteAllText(bookPath, File.ReadAllText(Path.Combine(Folder, "Book1.json")).Replace("""Server"": ""Local"", ""Orchestrations"": ""UpdateCustomer""", """Orchestrations"": ""UpdateCustomer"""))
            Dim book = Microsoft.Office.Interop.Excel.Workbook.Open(bookPath)
            Globals.ThisAddIn.Application.ActiveWorkbook = book
            form.Show()
            Assert.Equal({"Orders", "Customers"}, form.chkListBoxWorksheets.Items.Cast(Of String)())
            ' The server is validated before the worksheet selection: first no server, then no
            ' checked sheets.
            Assert.Equal({"Please select a Server."}, AnswerMessageBoxes(Sub() form.btnSetServer.PerformClick()))
            form.cmbChooseServer.SelectedItem = "Second"
            Assert.Equal({"No worksheets selected."}, AnswerMessageBoxes(Sub() form.btnSetServer.PerformClick()))

            form.chkboxSelectAll.Checked = True
            Assert.Equal({"Server has been assigned to selected worksheets."}, AnswerMessageBoxes(Sub() form.btnSetServer.PerformClick()))

            ' On Orders the Server property is first, so it is overwritten; Customers keeps
            ' Orchestrations first and gets Server added as its second property.
            Assert.Equal("Second", book.Worksheets(0).CustomProperties(1).Value)
            Dim customers = book.Worksheets(1).CustomProperties
            Assert.Equal({"Orchestrations", "Server"}, {customers(1).Name, customers(2).Name})
            Assert.Equal("Second", customers(2).Value)
            Dim ribbon = Globals.Ribbons.Ribbon1
            ' The active sheet is Orders, so the ribbon and the global selection follow its new
            ' server and its AddOrder orchestration.
            Assert.Equal("Second", ribbon.ddServer.SelectedItem.Label)
            Assert.Equal("AddOrder", ribbon.ddOrchestration.SelectedItem.Label)
            Assert.Equal("Second", clsGlobal.Instance.getSelectedServer().name)
        End Using
    End Sub

    <Fact>
    Public Sub LoadWorksheets_TheFirstCheckedSheetShowsTheLicenceRefusal_AndTheRunStopsThere()
        WriteSettings()
        Dim orchestrationCalls = Requests("POST /jderest/v3/orchestrator").Count
        Using host = OpenExcel(), form As New frmChooseWorksheets
            form.Show()
            Dim items = form.chkListViewWorksheets.Items.Cast(Of ListViewItem)().ToList()
            Assert.Equal({"AddOrder", "UpdateCustomer"}, items.Select(Function(i) i.SubItems(1).Text))
            form.chkboxSelectAll.Checked = True
            Assert.True(items.All(Function(i) i.Checked))

            ' Two boxes are answered: the confirmation for more than one sheet, then the stop
            ' notice after the first sheet is refused.
            Dim messages = AnswerMessageBoxes(Sub() form.btnRunOrchestrations.PerformClick())

            Assert.Equal({"Are you sure you want to submit multiple worksheets?", "Worksheets Stopped."}, messages)
            ' Only the first sheet is attempted. The second stays "Ready", no orchestration is
            ' posted, and the Orders status cell stays empty.
            Assert.StartsWith("License check failed", items(0).SubItems(2).Text)
            Assert.Equal("Ready", items(1).SubItems(2).Text)
            Assert.Equal(orchestrationCalls, Requests("POST /jderest/v3/orchestrator").Count)
            Assert.Null(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(0).Cells(2, 1).Value)
        End Using
    End Sub

    <Fact>
    Public Sub LoadWorksheet_ShowsTheLicenceRefusal_AndReportsAMissingServerOrOrchestrationBeforeTheCheck()
        WriteSettings()
        Using host = OpenExcel()
            Dim ribbon = Globals.Ribbons.Ribbon1
            Dim messages = AnswerMessageBoxes(Sub() ribbon.btnLoadWorksheet.PerformClick())
            Assert.Single(messages)
            Assert.StartsWith("License check failed", messages(0))

            Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet
            Dim stopProcessing = False
            Dim item As New ListViewItem({"Orders", "", ""})
            ' On Orders, property 2 holds the orchestration and property 1 the server.
            sheet.CustomProperties(2).Value = "NoSuchOrchestration"
            ' Problems found before the licence check are written to the item's third column
            ' instead of a message box.
            ribbon.SuperLoad(sheet, False, stopProcessing, item)
            Assert.Equal("Orchestration (NoSuchOrchestration) is not available on server (Local).", item.SubItems(2).Text)
            ' With both values wrong, the message now names the server, so the server is checked
            ' before the orchestration; neither problem sets stopProcessing.
            sheet.CustomProperties(1).Value = "Gone"
            ribbon.SuperLoad(sheet, False, stopProcessing, item)
            Assert.Equal("Server (Gone) is not set up.", item.SubItems(2).Text)
            Assert.False(stopProcessing)
        End Using
    End Sub

    <Fact>
    Public Sub Licence_TheUnreachableLicenceServerRefusesEveryCall()
        WriteSettings()
        ' Every call is refused here, because the settings written by WriteSettings name no
        ' licence server.
        Dim refusal = Assert.ThrowsAny(Of Exception)(Sub() clsServicePoints.Instance.checkLicense("Load", "JDE", 3, 1))
        Assert.StartsWith("License check failed", refusal.Message)
        Assert.Equal("", clsIniFile.GetIniValue("AddIn Settings", "License Server"))
        ' With no reachable licence server, the version call returns just "|".
        Assert.Equal("|", clsServicePoints.Instance.GetAdexVersionFromLicenseServer())
        Dim profiles As List(Of ServerProfile) = Nothing
        ' The profile request shows one message box and returns an empty list, not Nothing.
        Dim messages = AnswerMessageBoxes(Sub() profiles = clsServicePoints.Instance.GetServerProfilesFromLicenseServer())
        Assert.Empty(profiles)
        Assert.Single(messages)
    End Sub
End Class
