' Stand-in for the spreadsheet host program: one workbook window ("Book1") with a plain sheet
' grid, whose selected cells are the application's Selection. It loads the add-in, runs its
' startup, shows the add-in's ribbon tabs as tool strips and docks task panes on the right.
Public Class HostWindow
    Inherits Form

    Public ReadOnly Sheet As New DataGridView
    Public ReadOnly DockArea As New Panel
    Public ReadOnly Application As Microsoft.Office.Interop.Excel.Application
    Public ReadOnly Panes As Microsoft.Office.Tools.CustomTaskPaneCollection
    Public ReadOnly AddIn As PRIRIVAN.ThisAddIn
    Public ReadOnly Ribbons As New List(Of RibbonBase)

    ''' <summary>A host of the given version; versions before 15 have one window for all workbooks.</summary>
    Public Sub New(Optional version As String = "16.0")
        Text = "Book1 - Spreadsheet"
        Width = 1100
        Height = 700
        Sheet.Dock = DockStyle.Fill
        Sheet.ColumnCount = 26
        For c = 0 To Sheet.ColumnCount - 1
            Sheet.Columns(c).HeaderText = ChrW(AscW("A"c) + c)
            Sheet.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        Sheet.RowCount = 100
        Sheet.AllowUserToAddRows = False
        DockArea.Dock = DockStyle.Right
        DockArea.Width = 350
        DockArea.AutoScroll = True
        DockArea.Visible = False
        Controls.Add(Sheet)
        Controls.Add(DockArea)

        Application = New Microsoft.Office.Interop.Excel.Application("Book1", Sheet) With {.Version = version}
        Panes = New Microsoft.Office.Tools.CustomTaskPaneCollection(DockArea)
        AddIn = New PRIRIVAN.ThisAddIn(New Microsoft.Office.Tools.Excel.ApplicationFactory, New Services(Me))
        AddIn.OnStartup()
        For Each ribbon As RibbonBase In AddIn.GetRibbons()
            Ribbons.Add(ribbon)
            For Each ribbonTab In ribbon.Tabs
                Controls.Add(MakeStrip(ribbonTab))
            Next
            ribbon.OnLoad()
        Next
    End Sub

    ''' <summary>A tab as a tool strip: each group's label, then its buttons and menus.</summary>
    Private Function MakeStrip(ribbonTab As RibbonTab) As ToolStrip
        Dim strip As New ToolStrip With {.Dock = DockStyle.Top, .Text = ribbonTab.Label, .LayoutStyle = ToolStripLayoutStyle.Flow}
        strip.Items.Add(New ToolStripLabel(ribbonTab.Label) With {.Font = New Drawing.Font(strip.Font, Drawing.FontStyle.Bold)})
        For Each group In ribbonTab.Groups
            strip.Items.Add(New ToolStripSeparator)
            If group.Label <> "" Then strip.Items.Add(New ToolStripLabel(group.Label & ":"))
            For Each item In group.Items
                strip.Items.Add(MakeItem(item))
            Next
        Next
        Return strip
    End Function

    Private Function MakeItem(control As RibbonControl) As ToolStripItem
        If TypeOf control Is RibbonSeparator Then Return New ToolStripSeparator
        If TypeOf control Is RibbonMenu Then
            Dim menu As New ToolStripDropDownButton(control.Label, control.Image) With {.Name = control.Name}
            For Each item In CType(control, RibbonMenu).Items
                menu.DropDownItems.Add(MakeItem(item))
            Next
            Return menu
        End If
        Dim button As New ToolStripMenuItem(control.Label, control.Image) With {.Name = control.Name, .ToolTipText = control.ScreenTip}
        AddHandler button.Click, Sub() ClickButton(CType(control, RibbonButton))
        Return button
    End Function

    ''' <summary>Raises a button's Click; what escapes its handler is shown, not fatal.</summary>
    Public Sub ClickButton(button As RibbonButton)
        Try
            button.PerformClick()
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Add-in error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Finds a ribbon button by its label, as a user finds it on the tab.</summary>
    Public Function FindButton(label As String) As RibbonButton
        For Each ribbon In Ribbons
            For Each ribbonTab In ribbon.Tabs
                For Each group In ribbonTab.Groups
                    For Each item In group.Items
                        Dim found = FindIn(item, label)
                        If found IsNot Nothing Then Return found
                    Next
                Next
            Next
        Next
        Return Nothing
    End Function

    Private Function FindIn(control As RibbonControl, label As String) As RibbonButton
        If TypeOf control Is RibbonButton AndAlso control.Label = label Then Return control
        If TypeOf control Is RibbonMenu Then
            For Each item In CType(control, RibbonMenu).Items
                Dim found = FindIn(item, label)
                If found IsNot Nothing Then Return found
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>What the host hands the add-in: its application and its task panes.</summary>
    Private Class Services
        Implements IServiceProvider
        Private ReadOnly Window As HostWindow
        Public Sub New(window As HostWindow)
            Me.Window = window
        End Sub
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType Is GetType(Microsoft.Office.Interop.Excel.Application) Then Return Window.Application
            If serviceType Is GetType(Microsoft.Office.Tools.CustomTaskPaneCollection) Then Return Window.Panes
            Return Nothing
        End Function
    End Class
End Class

Module Program
    <STAThread>
    Sub Main(args As String())
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.Run(New HostWindow(If(args.Length > 0, args(0), "16.0")))
    End Sub
End Module
