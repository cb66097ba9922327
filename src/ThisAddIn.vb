Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' The host creates the add-in with its factory and hands it the application and the task pane
    ''' collection of its window.
    ''' </summary>
    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.ApplicationFactory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider)
        Globals.Factory = factory
        Globals.ThisAddIn = Me
        Me.Application = serviceProvider.GetService(GetType(Microsoft.Office.Interop.Excel.Application))
        Me.CustomTaskPanes = serviceProvider.GetService(GetType(Microsoft.Office.Tools.CustomTaskPaneCollection))
    End Sub

    Friend Application As Microsoft.Office.Interop.Excel.Application
    Friend CustomTaskPanes As Microsoft.Office.Tools.CustomTaskPaneCollection

    Private Sub ThisAddIn_Startup() Handles Me.Startup
        run.thA = Me
        ' Versions 15 (2013) and later open one window per workbook, so panes are made per workbook.
        run.IsNewExcelVersion = Val(Application.Version) >= 15
    End Sub

End Class
