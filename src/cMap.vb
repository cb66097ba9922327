''' <summary>
''' The map pane: the map with its tool strip and status strip.
''' </summary>
Public Class cMap
    Inherits System.Windows.Forms.UserControl

    Friend Map1 As New DotSpatial.Controls.Map
    Friend AppManager1 As New DotSpatial.Controls.AppManager
    Friend SpatialToolStrip1 As New DotSpatial.Controls.SpatialToolStrip
    Friend SpatialStatusStrip1 As New DotSpatial.Controls.SpatialStatusStrip

    Public Sub New()
        Map1.Dock = DockStyle.Fill
        SpatialToolStrip1.Dock = DockStyle.Top
        SpatialStatusStrip1.Dock = DockStyle.Bottom
        Controls.Add(Map1)
        Controls.Add(SpatialToolStrip1)
        Controls.Add(SpatialStatusStrip1)
    End Sub

    ''' <summary>
    ''' Runs the tool strip's function of that name, e.g. "Add Data" or "Attribute Table".
    ''' </summary>
    Public Sub ZavolajFunkciu(ByVal nazov As String)
        SpatialToolStrip1.Items(nazov).PerformClick()
    End Sub
End Class
