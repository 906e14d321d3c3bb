''' <summary>
''' The add-in's entry point. Excel's add-in runtime creates it with its Application and ribbon
''' factory, then asks it for its ribbons.
''' </summary>
Public NotInheritable Class ThisAddIn
    Public ReadOnly Application As Microsoft.Office.Interop.Excel.Application

    Public Sub New(application As Microsoft.Office.Interop.Excel.Application, factory As Microsoft.Office.Tools.Excel.ApplicationFactory)
        Me.Application = application
        Globals.ThisAddIn = Me
        Globals.Factory = factory
        Globals.Ribbons = New ThisRibbonCollection(factory.GetRibbonFactory())
    End Sub

    Public Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.RibbonBase()
        Return {New MainRibbon()}
    End Function
End Class

Friend NotInheritable Class Globals
    Friend Shared ThisAddIn As ThisAddIn
    Friend Shared Factory As Microsoft.Office.Tools.Excel.ApplicationFactory
    Friend Shared Ribbons As ThisRibbonCollection
End Class
