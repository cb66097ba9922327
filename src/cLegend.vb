''' <summary>
''' The legend pane.
''' </summary>
Public Class cLegend
    Inherits System.Windows.Forms.UserControl

    Friend Legend1 As New DotSpatial.Controls.Legend

    Public Sub New()
        ' Docking to fill makes the legend resize with its task pane.
        Legend1.Dock = DockStyle.Fill
        Controls.Add(Legend1)
    End Sub
End Class
