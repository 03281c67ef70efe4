' Stand-in for the Office add-in and ribbon types (Microsoft.Office.Tools): the host sets the
' add-in's application, raises Startup and Shutdown, shows the ribbons' controls and raises their events.
Namespace Microsoft.Office.Tools
    Public MustInherit Class AddInBase
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        ''' <summary>The host's application object, set by the host before startup.</summary>
        Public Property HostApplication As Object

        Public MustOverride Function CreateRibbonObjects() As Ribbon.RibbonBase()

        Public Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Public Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Ribbon
    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public MustInherit Class RibbonBase
        Public Event Load As EventHandler(Of RibbonUIEventArgs)
        Public ReadOnly Property Tabs As New List(Of RibbonTab)

        Public Sub OnLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs())
        End Sub
    End Class

    Public Class RibbonTab
        Public Property Label As String
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Public Property Label As String
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public MustInherit Class RibbonControl
        Public Property Label As String
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Event Click As EventHandler(Of RibbonControlEventArgs)

        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs())
        End Sub
    End Class

    Public Class RibbonDropDownItem
        Public Property Label As String
    End Class

    ''' <summary>Setting SelectedItem in code raises no event; the host raises SelectionChanged for a user's choice.</summary>
    Public Class RibbonDropDown
        Inherits RibbonControl
        Public Event SelectionChanged As EventHandler(Of RibbonControlEventArgs)
        Public ReadOnly Property Items As New List(Of RibbonDropDownItem)
        Public Property SelectedItem As RibbonDropDownItem

        Public Sub OnSelectionChanged()
            RaiseEvent SelectionChanged(Me, New RibbonControlEventArgs())
        End Sub
    End Class
End Namespace
