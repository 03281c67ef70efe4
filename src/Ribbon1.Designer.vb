Imports Microsoft.Office.Tools.Ribbon

Partial Class Ribbon1
    Inherits RibbonBase

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.tabIoTLoad = New RibbonTab With {.Label = "IoTLoad"}
        Me.grpServer = New RibbonGroup With {.Label = "Server"}
        Me.ddServer = New RibbonDropDown With {.Label = "Server"}
        Me.ddOrchestration = New RibbonDropDown With {.Label = "Orchestration"}
        Me.btnRefreshCache = New RibbonButton With {.Label = "Refresh Cache"}
        Me.grpLoad = New RibbonGroup With {.Label = "Load"}
        Me.btnLoadWorksheet = New RibbonButton With {.Label = "Load Worksheet"}
        Me.btnLoadWorksheets = New RibbonButton With {.Label = "Load Worksheets"}
        Me.btnSetWorksheetServer = New RibbonButton With {.Label = "Set Worksheet Server"}
        Me.grpHelp = New RibbonGroup With {.Label = "Help"}
        Me.btnSettings = New RibbonButton With {.Label = "Settings"}
        Me.btnContactSupport = New RibbonButton With {.Label = "Contact Support"}
        Me.grpServer.Items.AddRange({Me.ddServer, Me.ddOrchestration, Me.btnRefreshCache})
        Me.grpLoad.Items.AddRange({Me.btnLoadWorksheet, Me.btnLoadWorksheets, Me.btnSetWorksheetServer})
        Me.grpHelp.Items.AddRange({Me.btnSettings, Me.btnContactSupport})
        Me.tabIoTLoad.Groups.AddRange({Me.grpServer, Me.grpLoad, Me.grpHelp})
        Me.Tabs.Add(Me.tabIoTLoad)
    End Sub

    Friend WithEvents tabIoTLoad As RibbonTab
    Friend WithEvents grpServer As RibbonGroup
    Friend WithEvents ddServer As RibbonDropDown
    Friend WithEvents ddOrchestration As RibbonDropDown
    Friend WithEvents btnRefreshCache As RibbonButton
    Friend WithEvents grpLoad As RibbonGroup
    Friend WithEvents btnLoadWorksheet As RibbonButton
    Friend WithEvents btnLoadWorksheets As RibbonButton
    Friend WithEvents btnSetWorksheetServer As RibbonButton
    Friend WithEvents grpHelp As RibbonGroup
    Friend WithEvents btnSettings As RibbonButton
    Friend WithEvents btnContactSupport As RibbonButton
End Class
