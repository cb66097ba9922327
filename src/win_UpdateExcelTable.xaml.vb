''' <summary>
''' GIS To Excel - Update Excel Table: the selected table gets, for each row, the values of the layer
''' feature whose key matches the row's key. The updated table goes to the clipboard, ready to paste
''' over the selection.
''' </summary>
Public Class win_UpdateExcelTable
    ''' <summary>Clipboard text split into rows, as win_UpdateAtributeTable splits it. Index 0 holds the headers.</summary>
    Dim Pole() As String
    ''' <summary>
    ''' Rebuilt from the chosen layer each time cb_Layer changes, and bound to the grid.
    ''' Button_Click reads IsUsed from it.
    ''' </summary>
    Dim LayerColumns As New List(Of DataClass.DataColumnDefinition)
    Dim firstLoad As Boolean = True

    Private Sub win_UpdateExcelTable_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If Not firstLoad Then Exit Sub
        ' This is cleared before the work starts, so a failure below is not retried on the next
        ' Loaded.
        firstLoad = False
        Try
            Globals.ThisAddIn.Application.Selection.copy()
            Pole = Windows.Clipboard.GetText().Split(vbCrLf)
            ' Indices 0 to MaxDemoCount are kept, which is MaxDemoCount + 1 elements. With a cap
            ' of 10, the header, rows 1 to 9 and a trailing element remain.
            If run.isRegistered = False And Pole.Length > run.MaxDemoCount Then ReDim Preserve Pole(0 To run.MaxDemoCount)
            If Pole.Length < 3 Then
                MessageBox.Show("In selection you must have minimaly one row with header and one row with data", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.IsEnabled = False
                Exit Sub
            End If
            ' The header cells are listed in order, so the selected index of this combo is the key
            ' cell's position in every row.
            cb_TableKey.ItemsSource = Pole(0).Split(vbTab)

            Dim Vrstvy = run.xMap.GetFeatureLayers.Select(Function(l) l.LegendText).ToList
            If Vrstvy.Count = 0 Then
                MessageBox.Show("No vector layer is available in map.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.IsEnabled = False
                Exit Sub
            End If
            ' Sorting breaks any tie between combo position and layer order, so Vrstva looks the
            ' layer up by legend text.
            Vrstvy.Sort()
            cb_Layer.ItemsSource = Vrstvy
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function Vrstva() As DotSpatial.Data.IFeatureSet
        ' Takes the first layer with the selected legend text, so with duplicate names the earlier
        ' layer is used.
        Return run.xMap.GetFeatureLayers.First(Function(l) l.LegendText = cb_Layer.SelectedItem.ToString).DataSet
    End Function

    Private Sub cb_Layer_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged
        If cb_Layer.SelectedIndex = -1 Then Exit Sub
        LayerColumns = Vrstva.GetColumns.Select(Function(c) New DataClass.DataColumnDefinition(c.ColumnName, False, c.DataType.Name)).ToList
        cb_LayerKey.ItemsSource = LayerColumns.Select(Function(c) c.Name).ToList
        grd_ColumnDefinition.ItemsSource = LayerColumns
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Try
            If cb_Layer.SelectedIndex = -1 Then
                MessageBox.Show("Select GIS layer.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If cb_TableKey.SelectedIndex = -1 Then
                MessageBox.Show("Select table column for connection.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If cb_LayerKey.SelectedIndex = -1 Then
                MessageBox.Show("Select GIS layer column for connection.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Dim used = LayerColumns.Where(Function(c) c.IsUsed).Select(Function(c) c.Name).ToList
            If used.Count = 0 Then
                MessageBox.Show("Select layer columns for update.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' The clipboard copied from the selection is replaced with the updated table.
            Windows.Clipboard.SetText(Aktualizuj(Pole, cb_TableKey.SelectedIndex, Vrstva, cb_LayerKey.SelectedItem.ToString, used))
            MessageBox.Show("Selected data was exported from layer to your clipboard.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The table with the layer's values: a layer column whose name is a table header updates that
    ''' column, any other is added at the end. A row whose key matches no feature keeps its values.
    ''' </summary>
    Friend Shared Function Aktualizuj(rows() As String, tableKey As Integer, fs As DotSpatial.Data.IFeatureSet, layerKey As String, used As List(Of String)) As String
        Dim header As New List(Of String)(rows(0).Split(vbTab))
        ' Used columns missing from the header, in the order of used.
        Dim added = used.Where(Function(c) Not header.Contains(c)).ToList
        ' This gives the target cell index for each used column. For header [ID, Name] and used
        ' [Name, Area], added is [Area], target is [1, 2] and width is 3.
        Dim target = used.Select(Function(c) If(header.Contains(c), header.IndexOf(c), header.Count + added.IndexOf(c))).ToList
        Dim width = header.Count + added.Count
        Dim sb As New System.Text.StringBuilder
        sb.Append(String.Join(vbTab, header.Concat(added)) & vbCrLf)
        ' Rows 1 to Count - 2 skip the header and the trailing remainder after the last line
        ' break.
        For i = 1 To rows.Count - 2
            Dim cells As New List(Of String)(rows(i).Trim(vbLf).Split(vbTab))
            ' Padding gives every target index a cell, so a short row gets empty cells up to the
            ' new columns.
            Do While cells.Count < width
                cells.Add("")
            Loop
            Dim key = cells(tableKey)
            ' Keys are compared as text, so "1" and "01" do not match. The scan is repeated for
            ' every row, and the first matching feature is used.
            Dim feature = fs.Features.FirstOrDefault(Function(f) f.DataRow(layerKey).ToString = key)
            If feature IsNot Nothing Then
                For c = 0 To used.Count - 1
                    cells(target(c)) = feature.DataRow(used(c)).ToString
                Next
            End If
            ' Take(width) drops any cells beyond the header and added columns.
            sb.Append(String.Join(vbTab, cells.Take(width)) & vbCrLf)
        Next
        Return sb.ToString
    End Function
End Class
