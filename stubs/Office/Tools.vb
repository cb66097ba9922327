' Stand-in for the VSTO runtime (Microsoft.Office.Tools, Microsoft.Office.Tools.Excel): the add-in
' base with its Startup event, the factory that hands out the ribbon factory, and the custom task
' panes, which dock their control on the right of the host's window while they are Visible.
Namespace Microsoft.Office.Tools
    Public Class AddInBase
        Public Sub New(factory As Microsoft.Office.Tools.Excel.ApplicationFactory, serviceProvider As IServiceProvider)
            Me.ServiceProvider = serviceProvider
        End Sub
        Protected ReadOnly Property ServiceProvider As IServiceProvider
        Public Event Startup As EventHandler

        ''' <summary>Called by the host when it loads the add-in.</summary>
        Public Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The host asks the add-in for its ribbons; the add-in makes them.</summary>
        Public Function GetRibbons() As Microsoft.Office.Tools.Ribbon.IRibbonExtension()
            Return CreateRibbonObjects()
        End Function
        Protected Overridable Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.IRibbonExtension()
            Return New Microsoft.Office.Tools.Ribbon.IRibbonExtension() {}
        End Function
    End Class

    Public Class CustomTaskPane
        Private _visible As Boolean
        Friend Sub New(owner As CustomTaskPaneCollection, control As System.Windows.Forms.UserControl, title As String)
            Me.Owner = owner
            Me.Control = control
            Me.Title = title
        End Sub
        Private ReadOnly Owner As CustomTaskPaneCollection
        Public ReadOnly Property Control As System.Windows.Forms.UserControl
        Public ReadOnly Property Title As String
        ''' <summary>
        ''' Setting this has no effect here, because every visible pane goes into the host's
        ''' right-hand dock area. In VSTO, the dock position moves the pane to that edge or makes it
        ''' float.
        ''' </summary>
        Public Property DockPosition As Microsoft.Office.Core.MsoCTPDockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Owner.Show(Me, value)
            End Set
        End Property
    End Class

    ''' <summary>The panes of one host window; their controls go into the host's dock area.</summary>
    Public Class CustomTaskPaneCollection
        Implements IEnumerable(Of CustomTaskPane)
        Private ReadOnly Panes As New List(Of CustomTaskPane)
        Private ReadOnly DockArea As System.Windows.Forms.Control

        Public Sub New(dockArea As System.Windows.Forms.Control)
            Me.DockArea = dockArea
        End Sub
        ''' <summary>
        ''' Panes are only ever added: this collection has no Remove or RemoveAt, unlike VSTO's, so
        ''' a pane stays in the list once it is added.
        ''' </summary>
        Public Function Add(control As System.Windows.Forms.UserControl, title As String) As CustomTaskPane
            Dim pane As New CustomTaskPane(Me, control, title)
            Panes.Add(pane)
            Return pane
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Panes.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As CustomTaskPane
            Get
                Return Panes(index)
            End Get
        End Property
        Friend Sub Show(pane As CustomTaskPane, visible As Boolean)
            If DockArea Is Nothing Then Return
            If visible Then
                pane.Control.Dock = System.Windows.Forms.DockStyle.Top
                pane.Control.Height = Math.Max(pane.Control.Height, 300)
                If Not DockArea.Controls.Contains(pane.Control) Then DockArea.Controls.Add(pane.Control)
                DockArea.Visible = True
            Else
                DockArea.Controls.Remove(pane.Control)
                DockArea.Visible = DockArea.Controls.Count > 0
            End If
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of CustomTaskPane) Implements IEnumerable(Of CustomTaskPane).GetEnumerator
            Return Panes.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Panes.GetEnumerator()
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Excel
    Public Class ApplicationFactory
        Private ReadOnly Ribbons As New Microsoft.Office.Tools.Ribbon.RibbonFactory
        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return Ribbons
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Interop.Excel
    ''' <summary>The spreadsheet application: its version, workbook and the selected cells.</summary>
    Public Class Application
        Public Sub New(workbookName As String, sheet As System.Windows.Forms.DataGridView)
            ActiveWorkbook = New Workbook With {.Name = workbookName}
            Me.Sheet = sheet
        End Sub
        Public Property Version As String = "16.0"
        Public ReadOnly Property ActiveWorkbook As Workbook
        Private ReadOnly Sheet As System.Windows.Forms.DataGridView
        Public ReadOnly Property Selection As Object
            Get
                Return New Range(Sheet)
            End Get
        End Property
    End Class

    Public Class Workbook
        Public Property Name As String
    End Class

    ''' <summary>The selected cells of the sheet grid.</summary>
    Public Class Range
        Private ReadOnly Sheet As System.Windows.Forms.DataGridView
        Friend Sub New(sheet As System.Windows.Forms.DataGridView)
            Me.Sheet = sheet
        End Sub
        ''' <summary>The selected block as the spreadsheet copies it: cells joined by a tab, each row ended by CR LF.</summary>
        Public Function Text() As String
            Dim cells = Sheet.SelectedCells.Cast(Of System.Windows.Forms.DataGridViewCell)().ToList()
            If cells.Count = 0 Then Return ""
            Dim sb As New System.Text.StringBuilder
            For r = cells.Min(Function(c) c.RowIndex) To cells.Max(Function(c) c.RowIndex)
                Dim row As New List(Of String)
                For c = cells.Min(Function(x) x.ColumnIndex) To cells.Max(Function(x) x.ColumnIndex)
                    row.Add(If(Sheet.Rows(r).Cells(c).Value, "").ToString())
                Next
                sb.Append(String.Join(vbTab, row)).Append(vbCrLf)
            Next
            Return sb.ToString()
        End Function
        ''' <summary>
        ''' Only plain text goes on the clipboard here, and an empty selection clears the clipboard.
        ''' Excel's Range.Copy puts the cells on the clipboard in several formats.
        ''' </summary>
        Public Sub Copy()
            Dim copied = Text()
            If copied = "" Then System.Windows.Forms.Clipboard.Clear() Else System.Windows.Forms.Clipboard.SetText(copied)
        End Sub
    End Class
End Namespace
