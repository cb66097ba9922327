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
        ' Older versions have one window, so the one map and legend pair is made here, and the
        ' ribbon's Map and Legend buttons only show it.
        If Not run.IsNewExcelVersion Then
            run.conLegend = New cLegend
            run.conMap = New cMap
            run.axLegend = CustomTaskPanes.Add(run.conLegend, "Legend")
            run.axMap = CustomTaskPanes.Add(run.conMap, "Map")
            run.xMap = run.conMap.Map1
            run.xLeg = run.conLegend.Legend1
            run.xMap.Legend = run.xLeg
            run.xMap.FunctionMode = DotSpatial.Controls.FunctionMode.Pan
            run.xMap.Projection = DotSpatial.Projections.KnownCoordinateSystems.Geographic.World.WGS1984
            run.conMap.AppManager1.Map = run.xMap
            run.conMap.AppManager1.Legend = run.xLeg
            run.conMap.AppManager1.ProgressHandler = run.conMap.SpatialStatusStrip1
            run.conMap.SpatialToolStrip1.Map = run.xMap
            run.conMap.SpatialToolStrip1.ApplicationManager = run.conMap.AppManager1
        End If
    End Sub

    ''' <summary>
    ''' The add-in makes its ribbons when the host asks for them.
    ''' </summary>
    Protected Overrides Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.IRibbonExtension()
        Return New Microsoft.Office.Tools.Ribbon.IRibbonExtension() {New Ribbon1()}
    End Function

End Class
