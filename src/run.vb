''' <summary>
''' State shared by the ribbon, the panes and the dialogs.
''' </summary>
Module run
    Public thA As ThisAddIn
    ''' <summary>True from version 15 on, where each workbook gets its own pair of panes.</summary>
    Public IsNewExcelVersion As Boolean
    Public axMap As Microsoft.Office.Tools.CustomTaskPane
    Public axLegend As Microsoft.Office.Tools.CustomTaskPane
    ''' <summary>The map and legend of the pane pair created or shown last.</summary>
    Public xMap As DotSpatial.Controls.Map
    Public xLeg As DotSpatial.Controls.Legend
    Public conMap As cMap
    Public conLegend As cLegend
    Public xTab As Microsoft.Office.Tools.Ribbon.RibbonTab
    Public xwin As win

    ''' <summary>Set only when the licence server accepts a registration.</summary>
    Public isRegistered As Boolean = False
    ''' <summary>How many rows or features the demo version handles.</summary>
    Public Const MaxDemoCount As Integer = 10

    Public Function CheckServer() As Boolean
        Return LicenseServer.Server.IsOnline()
    End Function

    Public Sub RegisterLicense(ByVal email As String, ByVal code As String)
        isRegistered = LicenseServer.Server.Register(email, code)
        If Not isRegistered Then
            System.Windows.Forms.MessageBox.Show("The license server refused the registration.", "License", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If
    End Sub

    Public Sub DetachLicense(ByVal email As String, ByVal code As String)
        If LicenseServer.Server.Detach(email, code) Then
            isRegistered = False
        Else
            System.Windows.Forms.MessageBox.Show("The license server refused to detach the license.", "License", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If
    End Sub
End Module
