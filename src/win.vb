''' <summary>
''' The form that hosts every dialog, a WPF control, in its ElementHost1.
''' </summary>
Public Class win
    Inherits System.Windows.Forms.Form

    Friend ElementHost1 As New System.Windows.Forms.Integration.ElementHost

    Public Sub New()
        ElementHost1.Dock = DockStyle.Fill
        Controls.Add(ElementHost1)
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
