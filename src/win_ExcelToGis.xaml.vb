''' <summary>
''' Excel To GIS - Create New Layer: a point layer from the X and Y columns of the selected table.
''' </summary>
Public Class win_ExcelToGis
    ''' <summary>
    ''' One definition per header cell of the selection, filled by NacitajDefinicieStlpcov; Exportuj
    ''' matches it to the cells of each row by index and reads each definition's Format and IsUsed.
    ''' </summary>
    Dim SelectionColumn As New List(Of DataClass.DataColumnDefinition)
    ''' <summary>
    ''' Clipboard rows split on carriage return. Every element after the first starts with the line
    ''' feed of the previous line break, which is why cells are trimmed of vbLf. The final element
    ''' is the remainder after the last break, so the row loops stop at Count - 2.
    ''' </summary>
    Dim a() As String
    ''' <summary>
    ''' Loaded can fire again when the window is shown again, and reading the selection twice would
    ''' add every column to the X and Y lists a second time.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Reads the selection as win_FromWKT does: header row first, the same demo cap, the same
    ''' format detection. Numeric columns are offered for X and Y.
    ''' </summary>
    Private Sub NacitajDefinicieStlpcov()
        SelectionColumn.Clear()
        ' Copying the selection puts its tab-separated text on the clipboard, replacing whatever
        ' the user had there.
        Call Globals.ThisAddIn.Application.Selection.copy
        a = System.Windows.Clipboard.GetText.Split(vbCr)
        ' The cut keeps the header and the trailing remainder inside the cap. With a cap of 10,
        ' elements 0 to 9 are kept and rows 1 to 8 are read as data.
        If run.isRegistered = False And a.Length > run.MaxDemoCount Then ReDim Preserve a(run.MaxDemoCount - 1)

        ' More than two elements means a header, at least one data row and the trailing remainder.
        If a.Length > 2 Then
            Dim b() As String = a(0).Split(vbTab)
            For i = 0 To b.Count - 1
                SelectionColumn.Add(New DataClass.DataColumnDefinition(b(i).Trim(vbLf), True, ""))
                ' Blank headers are named by their 1-based position, so an empty third header
                ' becomes "Column 3".
                If SelectionColumn(i).Name = "" Then SelectionColumn(i).Name = "Column " & (i + 1)
            Next

            For i = 1 To a.Count - 2
                b = a(i).Trim(vbLf).Split(vbTab)
                ' Rows whose cell count differs from the header are left out of format detection.
                If b.Count = SelectionColumn.Count Then
                    For j = 0 To SelectionColumn.Count - 1
                        ' Once a column is String it stays String. Otherwise the last non-empty
                        ' cell decides, so "12", "abc", "5" gives String, while "1.1.2020" then
                        ' "7" gives Numeric. A column with no non-empty cells keeps the format it
                        ' was created with.
                        If b(j) <> "" And SelectionColumn(j).Format <> "String" Then
                            If IsNumeric(b(j)) Then
                                SelectionColumn(j).Format = "Numeric"
                            ElseIf IsDate(b(j)) Then
                                SelectionColumn(j).Format = "Date"
                            Else
                                SelectionColumn(j).Format = "String"
                            End If
                        End If
                    Next
                End If
            Next

            grd_ColumnDefinition.ItemsSource = SelectionColumn

            ' X takes a column named "x" or starting with "long"; Y takes "y" or "lat*".
            For Each c In SelectionColumn.Where(Function(d) d.Format = "Numeric")
                cb_X.Items.Add(c.Name)
                cb_Y.Items.Add(c.Name)
                If cb_X.SelectedIndex = -1 And (c.Name.ToLower = "x" Or c.Name.ToLower.StartsWith("long")) Then cb_X.SelectedIndex = cb_X.Items.Count - 1
                If cb_Y.SelectedIndex = -1 And (c.Name.ToLower = "y" Or c.Name.ToLower.StartsWith("lat")) Then cb_Y.SelectedIndex = cb_Y.Items.Count - 1
            Next
        Else
            MessageBox.Show("In selection you must have minimaly one row with header and one row with data", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The window stays open but disabled, so Exportuj cannot run on an empty selection.
            Me.IsEnabled = False
        End If
    End Sub

    Private Sub win_ExcelToGis_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            Call NacitajDefinicieStlpcov()
            lbl_Proj.Text = run.xMap.Projection.ToString
        End If
        ' This is set after the first read, so later Loaded events skip the reading.
        firstLoad = False
    End Sub

    Sub Exportuj()
        Try
            If cb_X.SelectedIndex = -1 Or cb_Y.SelectedIndex = -1 Then
                MessageBox.Show("Select table columns for X and Y coordinates.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If txt_LayerName.Text = "" Then
                MessageBox.Show("Layer name can not be empty.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txt_LayerName.Focus()
                Exit Sub
            End If
            ' The comparison with existing legend texts is exact and case-sensitive.
            For Each L In run.xMap.GetAllLayers
                If L.LegendText = txt_LayerName.Text Then
                    MessageBox.Show("The layer name must be unique", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txt_LayerName.Focus()
                    txt_LayerName.SelectAll()
                    Exit Sub
                End If
            Next

            ' The typed table of the selection, as in win_FromWKT.
            Dim DT As New DataTable
            For i = 0 To SelectionColumn.Count - 1
                Dim Col As New DataColumn(SelectionColumn(i).Name)
                ' A column whose Format is none of the three keeps the default String type of a
                ' new DataColumn.
                If SelectionColumn(i).Format = "String" Then
                    Col.DataType = GetType(String)
                ElseIf SelectionColumn(i).Format = "Date" Then
                    Col.DataType = GetType(Date)
                ElseIf SelectionColumn(i).Format = "Numeric" Then
                    Col.DataType = GetType(Double)
                End If
                DT.Columns.Add(Col)
            Next
            ' Rows are split again without the cell-count check used during detection. A row with
            ' fewer cells raises an exception at b(j), and the Catch below reports it.
            For i = 1 To a.Count - 2
                Dim b() As String = a(i).Trim(vbLf).Split(vbTab)
                Dim dtRow As DataRow = DT.NewRow
                For j = 0 To SelectionColumn.Count - 1
                    ' Empty cells and values that fail to parse for their column type stay DBNull
                    ' in the row.
                    If b(j) <> "" Then
                        Dim d As Date, n As Double
                        If SelectionColumn(j).Format = "String" Then
                            dtRow(j) = b(j)
                        ElseIf SelectionColumn(j).Format = "Date" And Date.TryParse(b(j), d) Then
                            dtRow(j) = d
                        ElseIf SelectionColumn(j).Format = "Numeric" And Double.TryParse(b(j), n) Then
                            dtRow(j) = n
                        End If
                    End If
                Next
                DT.Rows.Add(dtRow)
            Next

            ' One point a row that has both coordinates, with the used columns.
            Dim FSp As New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Point)
            FSp.Projection = run.xMap.Projection
            For i = 0 To SelectionColumn.Count - 1
                ' The layer gets only the columns marked IsUsed, with the same names and types as
                ' in DT.
                If SelectionColumn(i).IsUsed Then FSp.DataTable.Columns.Add(New DataColumn(DT.Columns(i).ColumnName, DT.Columns(i).DataType))
            Next
            For Each r As DataRow In DT.Rows
                ' The selected combo items are column names, used here to index the row by name. A
                ' row missing either coordinate produces no feature.
                If Not IsDBNull(r(cb_X.SelectedItem)) And Not IsDBNull(r(cb_Y.SelectedItem)) Then
                    Dim feat = FSp.AddFeature(New DotSpatial.Topology.Point(r(cb_X.SelectedItem), r(cb_Y.SelectedItem)))
                    For c = 0 To SelectionColumn.Count - 1
                        ' Attribute values are copied by column name, so they rely on the header
                        ' names being distinct.
                        If SelectionColumn(c).IsUsed Then feat.DataRow.Item(SelectionColumn(c).Name) = r(SelectionColumn(c).Name)
                    Next
                    ' Commits the assigned values on the new feature's row.
                    feat.DataRow.AcceptChanges()
                End If
            Next

            FSp.Name = txt_LayerName.Text
            Dim mpl As DotSpatial.Controls.MapPointLayer = run.xMap.Layers.Add(FSp)
            mpl.LegendText = txt_LayerName.Text
            run.xMap.Refresh()

            System.Windows.MessageBox.Show("Data export was successful.", "Process Completed", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub
End Class
