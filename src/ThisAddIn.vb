Imports System.IO
Imports log4net
Imports log4net.Appender
Imports log4net.Layout

''' <summary>
''' The add-in's start: logging to the log file that Contact Support attaches, then the settings
''' that Configuration Settings saves, read back into clsUtility.
''' </summary>
Public Class ThisAddIn
    Private logger As ILog

    Private Sub ThisAddIn_Startup() Handles Me.Startup
        ' The log file sits beside settings.ini.
        Dim logFolder As String = Path.GetDirectoryName(clsIniFile.iniFilePath)
        ' CreateDirectory does nothing when the folder already exists. It is needed so the
        ' appender can create the log file on first use.
        Directory.CreateDirectory(logFolder)
        Dim appender As New FileAppender With {
            .File = logFolder & "\ADEX.log",
            .AppendToFile = True,
            .LockingModel = New FileAppender.MinimalLock(),
            .Layout = New PatternLayout("%date [%thread] %-5level %logger - %message%newline")}
        ' ActivateOptions must run after the properties are set in code, or the appender does not
        ' open its file.
        appender.ActivateOptions()
        ' BasicConfigurator attaches the appender to the root logger, so the loggers of all
        ' classes write to this file.
        log4net.Config.BasicConfigurator.Configure(appender)
        logger = LogManager.GetLogger(Me.GetType())
        logger.Info("ThisAddIn_Startup - Settings file: " & clsIniFile.iniFilePath)

        ' Each setting falls back to its clsUtility default when the key is absent from [AddIn
        ' Settings].
        clsUtility.headerBackColorSystem = clsIniFile.GetIniValue("AddIn Settings", "HeaderBackColorSystem", clsUtility.headerDefaultBackColorSystem)
        clsUtility.headerBackColorInputs = clsIniFile.GetIniValue("AddIn Settings", "HeaderBackColorInputs", clsUtility.headerDefaultBackColorInputs)
        clsUtility.headerBackColorReqInputs = clsIniFile.GetIniValue("AddIn Settings", "HeaderBackColorReqInputs", clsUtility.headerDefaultBackColorReqInputs)
        clsUtility.headerBackColorOutputs = clsIniFile.GetIniValue("AddIn Settings", "HeaderBackColorOutputs", clsUtility.headerDefaultBackColorOutputs)
        clsUtility.templateLogoPath = clsIniFile.GetIniValue("AddIn Settings", "TemplateLogoPath", clsUtility.defaultLogoPath)
        clsUtility.supportEmail = clsIniFile.GetIniValue("AddIn Settings", "SupportEmail", clsUtility.defaultSupportEmail)
        ' The default here is "", which clsUtility treats as the system date and time format.
        clsUtility.dateTimeFormat = clsIniFile.GetIniValue("AddIn Settings", "DateTimeFormat", "")
        clsUtility.ticketingUrl = clsIniFile.GetIniValue("AddIn Settings", "TicketingUrl", clsUtility.defaultTicketingUrl)
    End Sub

    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
        logger.Info("ThisAddIn_Shutdown")
    End Sub
End Class
