Imports Microsoft.Office.Tools.Ribbon

Partial Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Public Sub New()
        Globals.ThisAddIn = Me
    End Sub

    Friend ReadOnly Property Application As Microsoft.Office.Interop.Excel.Application
        Get
            Return HostApplication
        End Get
    End Property

    Public Overrides Function CreateRibbonObjects() As RibbonBase()
        Return New RibbonBase() {Globals.Ribbons.Ribbon1}
    End Function
End Class

''' <summary>
''' The add-in and its ribbons, for every part of the add-in.
''' </summary>
Friend NotInheritable Class Globals
    Friend Shared ThisAddIn As ThisAddIn
    Friend Shared ReadOnly Ribbons As New ThisRibbonCollection
End Class

Friend NotInheritable Class ThisRibbonCollection
    Friend ReadOnly Ribbon1 As New Ribbon1
End Class
