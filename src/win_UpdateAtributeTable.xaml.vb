' Copies the host application's current selection as tab-separated text, works out a format for
' each column, and uses those rows to fill attributes of a vector layer in the map xMap. Loading
' reads the selection into Pole and SelectionColumn and fills the pickers. Both fields are kept
' for the update step, so an update must follow a load. The update step rebuilds the rows as a
' typed DataTable and links rows to each feature of the chosen layer by coordinates, by a key
' column or by feature position. It then writes one aggregate of the linked values into the chosen
' attribute column.
Imports DotSpatial.Controls
Imports DotSpatial.Data
Imports DotSpatial.Projections
Imports DotSpatial.Serialization
Imports DotSpatial.Symbology
Imports DotSpatial.Topology
Imports Microsoft.Office.Interop

Public Class win_UpdateAtributeTable

    ''' <summary>
    ''' Column definitions read from the header row, in copied column order. The DataTable columns
    ''' and the cb_TableColumn items are built in this same order, so cb_TableColumn.SelectedIndex
    ''' indexes this list directly. cb_X, cb_Y and cb_GroupingColumn3 hold only the Numeric subset,
    ''' so their indices do not line up with it.
    ''' </summary>
    Dim SelectionColumn As New List(Of DataClass.DataColumnDefinition)
    ''' <summary>
    ''' Lines of the copied text, kept from loading so that the update step rebuilds its rows from
    ''' the same snapshot instead of copying the selection again. Element 0 is the header, and data
    ''' rows run from 1 to the next-to-last element.
    ''' </summary>
    Dim Pole() As String
    ''' <summary>
    ''' Stays True until the first Loaded handler has filled the controls, so the selection handlers
    ''' return at once for events raised while the lists are being populated.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Splits the copied selection into lines and tab-separated cells, turns the header row into
    ''' column definitions, and works out each column's format from the data rows. It then fills the
    ''' column pickers and preselects likely X and Y columns. When the selection has too few rows or
    ''' columns, it shows an error and disables the window.
    ''' </summary>
    Private Sub NacitajDefinicieStlpcov()

        Try
            SelectionColumn.Clear()
            '-------------------------------------------------------------------------------------------------------
            ' nacita hlavicku s definiciami stlpcov
            ' nacitaju sa len prve dva riadky
            '-------------------------------------------------------------------------------------------------------

            Globals.ThisAddIn.Application.Selection.copy()
            ' Copying the selection replaces the previous clipboard content. The code expects
            ' GetText to return cells separated by tabs and rows separated by CR LF.
            Dim Zadanie As String = Windows.Clipboard.GetText()
            ' StringSplitOptions.None keeps empty lines, so text ending in a line break yields a
            ' final empty element, and the data loops stop at Count - 2 for that reason. Example:
            ' a header and two rows, each ending in a break, give four elements: header at 0, data
            ' at 1 and 2, and an empty element at 3.
            Pole = Zadanie.Split(New String() {vbCrLf}, StringSplitOptions.None)
            If run.isRegistered = False Then
                If Pole.Length > run.MaxDemoCount Then
                    ' Caps unregistered use. ReDim Preserve keeps indices 0 to MaxDemoCount, which
                    ' is MaxDemoCount + 1 elements. Because the last element is skipped as the
                    ' trailing line, at most MaxDemoCount - 1 data rows follow the header.
                    ReDim Preserve Pole(0 To run.MaxDemoCount)
                End If
            End If

            ' Needs more than two elements: the header, at least one data row and the trailing
            ' element. A single copied row plus its line break gives only two elements and is
            ' refused.
            If Pole.Length > 2 Then

                Dim VZ() As String = Pole(0).Split(vbTab)
                ' The header's cell count sets the number of columns, and fewer than two is
                ' refused with the window disabled.
                If VZ.Count < 2 Then
                    MessageBox.Show("In selection you must have minimaly two columns.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.IsEnabled = False
                    Exit Sub
                End If

                ' najde definicie stlpcov a naplni datovu strukturu
                For i As Integer = 0 To VZ.Count - 1
                    ' Each header cell becomes one definition, in header order. Format may then be
                    ' changed by the inference loop below.
                    Dim StlpecDef As New DataClass.DataColumnDefinition(VZ(i), True, "")
                    SelectionColumn.Add(StlpecDef)
                Next

                ' pomenuje prazdne stlpce
                For i As Integer = 0 To SelectionColumn.Count - 1
                    ' Gives blank header cells a positional name, so an empty third header becomes
                    ' Column 3. Names must still be distinct, because the DataTable built later
                    ' rejects a second column with the same name.
                    If SelectionColumn(i).Name = "" Then
                        SelectionColumn(i).Name = "Column " & (i + 1)

                    End If
                Next

                ' zisti formaty stlpcov
                For x As Integer = 1 To Pole.Count - 2
                    ' Only rows with exactly as many cells as the header are examined, and empty
                    ' cells are skipped. Once a column is String it stays String. Otherwise each
                    ' non-empty cell sets Numeric or Date, so the last such cell decides: 5 then a
                    ' date text give Date, while 5, abc, 7 give String. IsNumeric is tested first,
                    ' so text passing both checks counts as Numeric. A column whose cells are all
                    ' empty keeps the Format it was created with.
                    VZ = Pole(x).Split(vbTab)

                    If VZ.Count = SelectionColumn.Count Then
                        For i As Integer = 0 To SelectionColumn.Count - 1
                            If VZ(i) <> "" Then
                                If SelectionColumn(i).Format <> "String" Then
                                    If IsNumeric(VZ(i)) Then
                                        SelectionColumn(i).Format = "Numeric"
                                    ElseIf IsDate(VZ(i)) Then
                                        SelectionColumn(i).Format = "Date"
                                    Else
                                        SelectionColumn(i).Format = "String"
                                    End If
                                End If

                            End If
                        Next
                    End If
                Next

                ' The grid shows the same definition objects that the update step later reads.
                grd_ColumnDefinition.ItemsSource = SelectionColumn

                ' Clearing first keeps repeated loads from duplicating entries.
                cb_X.Items.Clear()
                cb_Y.Items.Clear()
                cb_GroupingColumn.Items.Clear()
                cb_GroupingColumn3.Items.Clear()
                cb_TableColumn.Items.Clear()
                ' naplni comboboxy pre vyber stpcov pre kordinaty
                For i As Integer = 0 To SelectionColumn.Count - 1
                    ' Only Numeric columns are offered for X, Y and the position index, because
                    ' the update step reads those values as Doubles or compares them with feature
                    ' positions. Every column is offered as a key column or as the value column.
                    If SelectionColumn(i).Format = "Numeric" Then
                        cb_X.Items.Add(SelectionColumn(i).Name.ToString())
                        cb_Y.Items.Add(SelectionColumn(i).Name.ToString())
                        cb_GroupingColumn3.Items.Add(SelectionColumn(i).Name.ToString())
                    End If
                    cb_GroupingColumn.Items.Add(SelectionColumn(i).Name.ToString())
                    cb_TableColumn.Items.Add(SelectionColumn(i).Name.ToString())
                Next

                ' The coordinates read later are used as given, with no reprojection, so they only
                ' line up with features in this projection.
                lbl_Proj.Content = (xMap.Projection.ToString())

                If SelectionColumn.Count < 2 Then
                    MessageBox.Show("Data reading error occured.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.IsEnabled = False
                    Exit Sub
                End If

                ' X is preselected as the first Numeric column named x in any case, or starting
                ' with long. Y below uses y or a lat prefix. With no match the picker stays
                ' unselected, and the update step then asks for it.
                For i As Integer = 0 To cb_X.Items.Count - 1
                    If cb_X.Items(i).ToString.ToLower = "x" Or cb_X.Items(i).ToString.ToLower.StartsWith("long") Then
                        cb_X.SelectedIndex = i
                        Exit For
                    End If
                Next

                For i As Integer = 0 To cb_Y.Items.Count - 1
                    If cb_Y.Items(i).ToString.ToLower = "y" Or cb_Y.Items(i).ToString.ToLower.StartsWith("lat") Then
                        cb_Y.SelectedIndex = i
                        Exit For
                    End If
                Next

            Else
                MessageBox.Show("In selection you must have minimaly one row with header and one row with data", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.IsEnabled = False
                Exit Sub
            End If
        Catch ex As Exception
            ' Unexpected failures are only reported, and unlike the checks above they leave the
            ' window enabled.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Collects the legend texts of all point, line and polygon layers in the map, sorted, as the
    ''' choices of target layer. Layers are later found again only by legend text, so a name is the
    ''' sole link between this list and the map. With no vector layer the window is disabled.
    ''' </summary>
    Private Sub NacitajVrstvy()
        Try
            Dim Vrstvy As New List(Of String)
            For Each pl As IMapPointLayer In xMap.GetPointLayers
                Vrstvy.Add(pl.LegendText.ToString)
            Next

            For Each pl As IMapLineLayer In xMap.GetLineLayers
                Vrstvy.Add(pl.LegendText.ToString)
            Next

            For Each pl As IMapPolygonLayer In xMap.GetPolygonLayers
                Vrstvy.Add(pl.LegendText.ToString)
            Next

            If Vrstvy.Count > 0 Then
                Vrstvy.Sort()
                cb_Layer.ItemsSource = Vrstvy
                ' Clears both choices. During the first load firstLoad is still True, so the
                ' SelectionChanged raised here does nothing.
                cb_Layer.SelectedIndex = -1
                cb_LayerColumn.SelectedIndex = -1
            Else
                MessageBox.Show("No vector layer is available in map.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.IsEnabled = False
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the layer column pickers from the attribute columns of the layer whose legend text
    ''' equals the chosen item. Point, line and polygon layers are searched in that order, and each
    ''' search stops at its first match. A later match of another kind rebuilds the lists again, so
    ''' with a shared legend text the last matching kind supplies the columns.
    ''' </summary>
    Private Sub NacitajStlpce()
        Try
            For Each pl As IMapPointLayer In xMap.GetPointLayers
                If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                    cb_LayerColumn.Items.Clear()
                    cb_GroupingColumn2.Items.Clear()
                    ' Adds the same columns to both lists in the same order. One list picks the
                    ' column to write, the other the key column for key matching.
                    For i As Integer = 0 To pl.DataSet.GetColumns.Count - 1
                        cb_LayerColumn.Items.Add(pl.DataSet.GetColumns(i).ColumnName.ToString())
                        cb_GroupingColumn2.Items.Add(pl.DataSet.GetColumns(i).ColumnName.ToString())
                    Next
                    Exit For
                End If
            Next

            For Each pl As IMapLineLayer In xMap.GetLineLayers
                If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                    cb_LayerColumn.Items.Clear()
                    cb_GroupingColumn2.Items.Clear()
                    For i As Integer = 0 To pl.DataSet.GetColumns.Count - 1
                        cb_LayerColumn.Items.Add(pl.DataSet.GetColumns(i).ColumnName.ToString())
                        cb_GroupingColumn2.Items.Add(pl.DataSet.GetColumns(i).ColumnName.ToString())
                    Next
                    Exit For
                End If
            Next

            For Each pl As IMapPolygonLayer In xMap.GetPolygonLayers
                If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                    cb_LayerColumn.Items.Clear()
                    cb_GroupingColumn2.Items.Clear()
                    For i As Integer = 0 To pl.DataSet.GetColumns.Count - 1
                        cb_LayerColumn.Items.Add(pl.DataSet.GetColumns(i).ColumnName.ToString())
                        cb_GroupingColumn2.Items.Add(pl.DataSet.GetColumns(i).ColumnName.ToString())
                    Next
                    Exit For
                End If
            Next

            ' After each rebuild the target column must be chosen again before the update step
            ' will run.
            cb_LayerColumn.SelectedIndex = -1

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each load re-reads the selection and the layer list, and both steps run even when the first
    ''' one disables the window. firstLoad is cleared only after both, so the combo box handlers
    ''' ignore the events raised while these lists are filled.
    ''' </summary>
    Private Sub win_UpdateAtributeTable_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        NacitajDefinicieStlpcov()
        NacitajVrstvy()
        If firstLoad Then
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the panel for the chosen way of linking table rows to features: 0 by coordinates, 1 by
    ''' a key column, any other index by feature position. The same indices select the matching
    ''' branch in the update step.
    ''' </summary>
    Private Sub cb_ConnectMethod_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_ConnectMethod.SelectionChanged
        If firstLoad Then Exit Sub
        If cb_ConnectMethod.SelectedIndex = 0 Then
            stk_coordinates.Visibility = Windows.Visibility.Visible
            stk_ColumnConnection.Visibility = Windows.Visibility.Collapsed
            stk_RowConnection.Visibility = Windows.Visibility.Collapsed
        ElseIf cb_ConnectMethod.SelectedIndex = 1 Then
            stk_coordinates.Visibility = Windows.Visibility.Collapsed
            stk_ColumnConnection.Visibility = Windows.Visibility.Visible
            stk_RowConnection.Visibility = Windows.Visibility.Collapsed
        Else
            stk_coordinates.Visibility = Windows.Visibility.Collapsed
            stk_ColumnConnection.Visibility = Windows.Visibility.Collapsed
            stk_RowConnection.Visibility = Windows.Visibility.Visible
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the layer column lists whenever the target layer changes, except during the first
    ''' load.
    ''' </summary>
    Private Sub cb_Layer_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged
        If firstLoad Then Exit Sub
        NacitajStlpce()


    End Sub

    ''' <summary>
    ''' Opens a modal window hosting win_AddAtributeTableColumn and passes this window to it through
    ''' prntC. ShowDialog blocks until the dialog closes, so the column lists rebuilt afterwards
    ''' reflect the layer's columns at that moment.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)

        Try
            Dim MyWin As New win
            Dim Control As New win_AddAtributeTableColumn
            MyWin.ElementHost1.Child = Control
            MyWin.Text = "Create New Column"
            MyWin.Width = 300
            MyWin.Height = 120
            Control.prntC = Me
            MyWin.MinimizeBox = False
            MyWin.MaximizeBox = False
            MyWin.ShowDialog()

            ' Without a chosen layer there is nothing to rebuild, and NacitajStlpce would fail on
            ' the missing selection.
            If cb_Layer.SelectedIndex <> -1 Then NacitajStlpce()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the update. It checks every choice, rebuilds a typed DataTable from the stored lines,
    ''' and then, for each feature of the chosen layer, gathers the value cells of the rows linked
    ''' to it and writes one aggregate into the chosen attribute column. Features with no linked
    ''' non-empty value keep their old attribute.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try

            If cb_Layer.SelectedIndex = -1 Then
                MessageBox.Show("Select GIS layer for update.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Each link method needs its own columns: X and Y for coordinates, a table key and a
            ' layer key for key matching, and a Numeric index column for position matching.
            If cb_ConnectMethod.SelectedIndex = 0 Then

                If cb_X.SelectedIndex = -1 Then
                    MessageBox.Show("Select table column for X coordinates.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                If cb_Y.SelectedIndex = -1 Then
                    MessageBox.Show("Select table column for Y coordinates", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' Compared by name. Equal names mean the same column, since the DataTable cannot
                ' hold two columns with one name.
                If cb_X.SelectedItem.ToString = cb_Y.SelectedItem.ToString Then
                    MessageBox.Show("For XY coordinates definition you can not use the same column.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cb_X.Focus()
                    Exit Sub
                End If
            ElseIf cb_ConnectMethod.SelectedIndex = 1 Then
                If cb_GroupingColumn.SelectedIndex = -1 Then
                    MessageBox.Show("Select table column for connection.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                If cb_GroupingColumn2.SelectedIndex = -1 Then
                    MessageBox.Show("Select GIS layer column for connection.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

            Else
                If cb_GroupingColumn3.SelectedIndex = -1 Then
                    MessageBox.Show("Select table column for connection.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If


            If cb_LayerColumn.SelectedIndex = -1 Then
                MessageBox.Show("Select GIS layer column for update.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If cb_TableColumn.SelectedIndex = -1 Then
                MessageBox.Show("Select table column that will be used for updating.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Function indices: 0 Min, 1 Max, 2 Average, 3 Sum, 4 writes the count, 5 the first
            ' gathered value, 6 the last. For a String value column the checks below allow only 4,
            ' 5 and 6.
            If cb_ProcessingFunction.SelectedIndex = -1 Then
                MessageBox.Show("Select processing function", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If SelectionColumn(cb_TableColumn.SelectedIndex).Format = "String" And cb_ProcessingFunction.SelectedIndex = 0 Then
                MessageBox.Show("Selected processing function can not be Min for String data type column.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If SelectionColumn(cb_TableColumn.SelectedIndex).Format = "String" And cb_ProcessingFunction.SelectedIndex = 1 Then
                MessageBox.Show("Selected processing function can not be Max for String data type column.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If SelectionColumn(cb_TableColumn.SelectedIndex).Format = "String" And cb_ProcessingFunction.SelectedIndex = 2 Then
                MessageBox.Show("Selected processing function can not be Average for String data type column.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If SelectionColumn(cb_TableColumn.SelectedIndex).Format = "String" And cb_ProcessingFunction.SelectedIndex = 3 Then
                MessageBox.Show("Selected processing function can not be Sum for String data type column.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If


            '-------------------------------------------------------------------------------------------
            ' vytvorime datatable
            '-------------------------------------------------------------------------------------------
            Dim dt As New DataTable

            ' pridame stlpce do datatable
            For i As Integer = 0 To SelectionColumn.Count - 1
                ' Each definition becomes a column typed by its Format: String, DateTime or
                ' Double. A column with any other Format keeps the DataColumn default type. Since
                ' the fill loop writes only the three known formats, that column stays empty.
                Dim column As New DataColumn(SelectionColumn(i).Name)
                If SelectionColumn(i).Format = "String" Then
                    column.DataType = GetType(String)
                ElseIf SelectionColumn(i).Format = "Date" Then
                    column.DataType = GetType(DateTime)
                ElseIf SelectionColumn(i).Format = "Numeric" Then
                    column.DataType = GetType(Double)
                End If

                dt.Columns.Add(column)
            Next

            ' do datatable pridame data
            For i As Integer = 1 To Pole.Count - 2

                ' Rows are split exactly as during format inference, so cell j belongs to column
                ' j. Unlike inference, rows are not filtered by cell count here.
                Dim VZ() As String = Pole(i).Split(vbTab)
                If VZ.Count > 0 Then
                    Dim row As DataRow = dt.NewRow
                    For j As Integer = 0 To SelectionColumn.Count - 1
                        ' Empty cells stay DBNull, and so do cells that do not parse as the
                        ' column's type, such as n/a in a Numeric column. DBNull value cells are
                        ' never gathered later.
                        If VZ(j) <> "" Then
                            If SelectionColumn(j).Format = "String" Then
                                row(SelectionColumn(j).Name) = (VZ(j).ToString.Replace(vbCrLf, ""))
                            ElseIf SelectionColumn(j).Format = "Date" Then
                                Dim xd As Date
                                If Date.TryParse(VZ(j).ToString.Replace(vbCrLf, ""), xd) Then
                                    Date.TryParse(VZ(j).ToString.Replace(vbCrLf, ""), xd)
                                    row(SelectionColumn(j).Name) = xd
                                End If
                            ElseIf SelectionColumn(j).Format = "Numeric" Then
                                Dim xd As Double
                                If Double.TryParse(VZ(j).ToString.Replace(vbCrLf, ""), xd) Then
                                    Double.TryParse(VZ(j).ToString.Replace(vbCrLf, ""), xd)
                                    row(SelectionColumn(j).Name) = xd
                                End If
                            End If
                        End If
                    Next
                    dt.Rows.Add(row)
                End If

            Next


            '-------------------------------------------------------------------------------------------
            ' aktualizujeme atributy vector layer-a
            '-------------------------------------------------------------------------------------------

            If cb_ConnectMethod.SelectedIndex = 0 Then
                '-------------------------------------------------------------------------------------------
                ' pre vrstvy prepojovane na zaklade suradnic bodov sfx datoveho riadku
                ' urcime, ktore objekty pre dany zaznam prislusaju
                '------------------------------------------------------------------------------------------------

                ' aktualizuje atributy bodov
                For Each pl As IMapPointLayer In xMap.GetPointLayers

                    ' Coordinate matching tests every feature of the matching layer against every
                    ' table row, so the work grows with features times rows. Each of the three
                    ' layer kinds is searched separately and each search stops at its first match,
                    ' so layers of different kinds sharing the chosen legend text are all updated.
                    If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                        Dim fs As IFeatureSet = pl.DataSet

                        ' prechadzaj objekty vectorovej vrstvy
                        For central As Integer = 0 To fs.Features.Count - 1

                            ' vypocita priemer pre kazdy zaznam
                            Dim xListStore As New List(Of Object)
                            For i As Integer = 0 To dt.Rows.Count - 1
                                ' X and Y are read from the chosen Numeric columns and tested with
                                ' Intersects. A row is gathered for every feature that contains or
                                ' touches its point, so one row can feed several features, such as
                                ' a point on the shared edge of two polygons. For a point feature
                                ' this means the same coordinate.
                                Dim cx As Double = dt.Rows(i).Item(cb_X.SelectedItem)
                                Dim cy As Double = dt.Rows(i).Item(cb_Y.SelectedItem)
                                Dim coordinateExt As New Coordinate(cx, cy)
                                If fs.Features(central).Intersects(coordinateExt) And IsDBNull(dt.Rows(i).Item(cb_TableColumn.SelectedItem)) = False Then
                                    xListStore.Add(dt.Rows(i).Item(cb_TableColumn.SelectedItem))
                                End If
                            Next
                            ' ak existuje aspon jede hodnota, priradi prislusny element

                            If xListStore.Count > 0 Then
                                ' BeginEdit followed by AcceptChanges writes the value on the
                                ' feature's own row and commits it, leaving the row marked
                                ' unchanged.
                                fs.Features(central).DataRow.BeginEdit()

                                If cb_ProcessingFunction.SelectedIndex = 0 Then
                                    ' Min and Max compare the gathered objects directly. All of
                                    ' them come from one typed column, so Doubles compare
                                    ' numerically and DateTimes chronologically.
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Min
                                ElseIf cb_ProcessingFunction.SelectedIndex = 1 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Max
                                ElseIf cb_ProcessingFunction.SelectedIndex = 2 Then
                                    ' Average and Sum work on Double copies of the gathered
                                    ' values, each converted through its text form. A value
                                    ' that does not parse is left out.
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    ' Example: gathered 2, 4 and 9 give an average of 5.
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Average
                                ElseIf cb_ProcessingFunction.SelectedIndex = 3 Then
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    ' Example: gathered 2, 4 and 9 give 15. If no gathered value
                                    ' parses, the sum written is 0.
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Sum
                                ElseIf cb_ProcessingFunction.SelectedIndex = 4 Then
                                    ' The count of linked rows whose value cell is not empty,
                                    ' whatever the column type.
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Count
                                ElseIf cb_ProcessingFunction.SelectedIndex = 5 Then
                                    ' First and Last follow table row order: with rows holding 3,
                                    ' 7 and 1 linked, First writes 3 and Last writes 1.
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.First
                                ElseIf cb_ProcessingFunction.SelectedIndex = 6 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Last
                                End If


                                fs.Features(central).DataRow.AcceptChanges()
                            End If

                        Next

                        ' Stops at the first point layer with this legend text. The line and
                        ' polygon searches below still run.
                        Exit For
                    End If

                Next

                ' aktualizuje atributy ciary
                For Each pl As IMapLineLayer In xMap.GetLineLayers

                    ' The same coordinate matching as for point layers, applied to the first line
                    ' layer with the chosen legend text.
                    If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                        Dim fs As IFeatureSet = pl.DataSet

                        ' prechadzaj objekty vectorovej vrstvy
                        For central As Integer = 0 To fs.Features.Count - 1

                            ' vypocita priemer pre kazdy zaznam
                            Dim xListStore As New List(Of Object)
                            For i As Integer = 0 To dt.Rows.Count - 1
                                Dim cx As Double = dt.Rows(i).Item(cb_X.SelectedItem)
                                Dim cy As Double = dt.Rows(i).Item(cb_Y.SelectedItem)
                                Dim coordinateExt As New Coordinate(cx, cy)
                                If fs.Features(central).Intersects(coordinateExt) And IsDBNull(dt.Rows(i).Item(cb_TableColumn.SelectedItem)) = False Then
                                    xListStore.Add(dt.Rows(i).Item(cb_TableColumn.SelectedItem))
                                End If
                            Next
                            ' ak existuje aspon jede hodnota, priradi prislusny element

                            If xListStore.Count > 0 Then
                                fs.Features(central).DataRow.BeginEdit()

                                If cb_ProcessingFunction.SelectedIndex = 0 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Min
                                ElseIf cb_ProcessingFunction.SelectedIndex = 1 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Max
                                ElseIf cb_ProcessingFunction.SelectedIndex = 2 Then
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Average
                                ElseIf cb_ProcessingFunction.SelectedIndex = 3 Then
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Sum
                                ElseIf cb_ProcessingFunction.SelectedIndex = 4 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Count
                                ElseIf cb_ProcessingFunction.SelectedIndex = 5 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.First
                                ElseIf cb_ProcessingFunction.SelectedIndex = 6 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Last
                                End If

                                fs.Features(central).DataRow.AcceptChanges()
                            End If


                        Next
                        Exit For
                    End If

                Next

                ' aktualizuje atributy polygonov
                For Each pl As IMapPolygonLayer In xMap.GetPolygonLayers

                    ' The same coordinate matching again, applied to the first polygon layer with
                    ' the chosen legend text.
                    If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                        Dim fs As IFeatureSet = pl.DataSet

                        ' prechadzaj objekty vectorovej vrstvy
                        For central As Integer = 0 To fs.Features.Count - 1

                            ' vypocita priemer pre kazdy zaznam
                            Dim xListStore As New List(Of Object)
                            For i As Integer = 0 To dt.Rows.Count - 1
                                Dim cx As Double = dt.Rows(i).Item(cb_X.SelectedItem)
                                Dim cy As Double = dt.Rows(i).Item(cb_Y.SelectedItem)
                                Dim coordinateExt As New Coordinate(cx, cy)
                                If fs.Features(central).Intersects(coordinateExt) And IsDBNull(dt.Rows(i).Item(cb_TableColumn.SelectedItem)) = False Then
                                    xListStore.Add(dt.Rows(i).Item(cb_TableColumn.SelectedItem))
                                End If
                            Next
                            ' ak existuje aspon jede hodnota, priradi prislusny element

                            If xListStore.Count > 0 Then
                                fs.Features(central).DataRow.BeginEdit()

                                If cb_ProcessingFunction.SelectedIndex = 0 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Min
                                ElseIf cb_ProcessingFunction.SelectedIndex = 1 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Max
                                ElseIf cb_ProcessingFunction.SelectedIndex = 2 Then
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Average
                                ElseIf cb_ProcessingFunction.SelectedIndex = 3 Then
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Sum
                                ElseIf cb_ProcessingFunction.SelectedIndex = 4 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Count
                                ElseIf cb_ProcessingFunction.SelectedIndex = 5 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.First
                                ElseIf cb_ProcessingFunction.SelectedIndex = 6 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Last
                                End If

                                fs.Features(central).DataRow.AcceptChanges()
                            End If


                        Next
                        Exit For

                    End If

                Next

            ElseIf cb_ConnectMethod.SelectedIndex = 1 Then

                ' Unlike the coordinate branch, key matching picks a single feature set. The
                ' point, line and polygon searches run in turn, and each match overwrites fs, so
                ' with a shared legend text the polygon layer wins, then the line layer. Errors
                ' here are shown by the inner handler, and the completion message still follows.
                Try
                    ' aktualizuje atributy
                    Dim fs As IFeatureSet = Nothing
                    For Each pl As IMapPointLayer In xMap.GetPointLayers

                        If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                            fs = pl.DataSet

                            Exit For
                        End If

                    Next

                    For Each pl As IMapLineLayer In xMap.GetLineLayers

                        If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                            fs = pl.DataSet

                            Exit For
                        End If

                    Next

                    For Each pl As IMapPolygonLayer In xMap.GetPolygonLayers

                        If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                            fs = pl.DataSet

                            Exit For
                        End If

                    Next

                    ' When no layer has the chosen legend text, nothing is updated, but the
                    ' completion message is still shown.
                    If Not IsNothing(fs) Then

                        ' prechadzaj objekty vectorovej vrstvy
                        For central As Integer = 0 To fs.Features.Count - 1

                            ' vypocita priemer pre kazdy zaznam
                            Dim xListStore As New List(Of Object)
                            For i As Integer = 0 To dt.Rows.Count - 1

                                ' Both keys are compared as trimmed text with line breaks removed.
                                ' Numeric table keys are Doubles, so a table key 5 becomes the
                                ' text 5 and matches a layer value 5 but not 005 or 5.0. DBNull
                                ' turns into an empty string on both sides, so a row with an empty
                                ' key matches features whose key is empty or null.
                                Dim tableKey As String = dt.Rows(i).Item(cb_GroupingColumn.SelectedItem).ToString.Replace(vbCrLf, "").Trim
                                Dim layerKey As String = fs.Features(central).DataRow.Item(cb_GroupingColumn2.SelectedItem).ToString.Replace(vbCrLf, "").Trim
                                ' Rows whose value cell is DBNull are never gathered, as in the
                                ' other modes.
                                If tableKey = layerKey And IsDBNull(dt.Rows(i).Item(cb_TableColumn.SelectedItem)) = False Then
                                    xListStore.Add(dt.Rows(i).Item(cb_TableColumn.SelectedItem))
                                End If
                            Next
                            ' ak existuje aspon jede hodnota, priradi prislusny element

                            If xListStore.Count > 0 Then
                                fs.Features(central).DataRow.BeginEdit()

                                If cb_ProcessingFunction.SelectedIndex = 0 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Min
                                ElseIf cb_ProcessingFunction.SelectedIndex = 1 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Max
                                ElseIf cb_ProcessingFunction.SelectedIndex = 2 Then
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Average
                                ElseIf cb_ProcessingFunction.SelectedIndex = 3 Then
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Sum
                                ElseIf cb_ProcessingFunction.SelectedIndex = 4 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Count
                                ElseIf cb_ProcessingFunction.SelectedIndex = 5 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.First
                                ElseIf cb_ProcessingFunction.SelectedIndex = 6 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Last
                                End If

                                fs.Features(central).DataRow.AcceptChanges()
                            End If

                        Next
                    Else

                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try

            ElseIf cb_ConnectMethod.SelectedIndex = 2 Then

                ' Picks the feature set the same way as key matching, so with a shared legend text
                ' the last matching layer kind wins.
                Try

                    ' aktualizuje atributy
                    Dim fs As IFeatureSet = Nothing
                    For Each pl As IMapPointLayer In xMap.GetPointLayers

                        If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                            fs = pl.DataSet

                            Exit For
                        End If

                    Next

                    For Each pl As IMapLineLayer In xMap.GetLineLayers

                        If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                            fs = pl.DataSet

                            Exit For
                        End If

                    Next

                    For Each pl As IMapPolygonLayer In xMap.GetPolygonLayers

                        If pl.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                            fs = pl.DataSet

                            Exit For
                        End If

                    Next

                    If Not IsNothing(fs) Then

                        ' prechadzaj objekty vectorovej vrstvy
                        For central As Integer = 0 To fs.Features.Count - 1

                            ' vypocita priemer pre kazdy zaznam
                            Dim xListStore As New List(Of Object)
                            For i As Integer = 0 To dt.Rows.Count - 1
                                ' The index column holds Doubles compared with the zero-based
                                ' feature position. 3 selects the fourth feature, and a value such
                                ' as 2.5 or an empty cell matches no feature. Empty value cells
                                ' are not gathered.
                                If IsDBNull(dt.Rows(i).Item(cb_GroupingColumn3.SelectedItem)) = False AndAlso dt.Rows(i).Item(cb_GroupingColumn3.SelectedItem) = central AndAlso IsDBNull(dt.Rows(i).Item(cb_TableColumn.SelectedItem)) = False Then
                                    xListStore.Add(dt.Rows(i).Item(cb_TableColumn.SelectedItem))
                                End If

                            Next
                            ' ak existuje aspon jede hodnota, priradi prislusny element

                            If xListStore.Count > 0 Then
                                fs.Features(central).DataRow.BeginEdit()

                                If cb_ProcessingFunction.SelectedIndex = 0 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Min
                                ElseIf cb_ProcessingFunction.SelectedIndex = 1 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Max
                                ElseIf cb_ProcessingFunction.SelectedIndex = 2 Then
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Average
                                ElseIf cb_ProcessingFunction.SelectedIndex = 3 Then
                                    Dim temp As New List(Of Double)
                                    Dim vx As Double
                                    For Each value As Object In xListStore
                                        If Double.TryParse(value, vx) Then
                                            temp.Add(vx)
                                        End If
                                    Next
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = temp.Sum
                                ElseIf cb_ProcessingFunction.SelectedIndex = 4 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Count
                                ElseIf cb_ProcessingFunction.SelectedIndex = 5 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.First
                                ElseIf cb_ProcessingFunction.SelectedIndex = 6 Then
                                    fs.Features(central).DataRow(cb_LayerColumn.SelectedItem.ToString) = xListStore.Last
                                End If

                                fs.Features(central).DataRow.AcceptChanges()
                            End If

                        Next

                    Else

                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try

            End If


            ' Shown whenever the run gets this far, including when no feature received a value or
            ' an inner handler has already reported an error.
            MessageBox.Show("GIS layer atribute table updating was finished.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' Failures outside the inner handlers, such as during the checks or the table
            ' building, end the run here. Features already written before the failure keep their
            ' new values.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
