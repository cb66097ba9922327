' Computes, for each polygon of a chosen map layer, statistics over the features of a second layer
' that intersect it, and copies the result to the clipboard as tab-separated text. The Loaded
' handler fills the layer list once. Picking a layer fills its identity-column list and the list
' of other layers. Picking that second layer fills the processing-column and group-by lists. The
' mode handler switches which function controls are shown. The button handler checks the choices,
' then for every polygon collects one value per intersecting feature into per-group lists and
' turns each list into one output row. The firstLoad field is shared by the Loaded and mode
' handlers.
Imports System.Data
Imports DotSpatial.Data
Imports DotSpatial.Symbology
Imports DotSpatial.Topology

Partial Public Class win_PolygonStat
    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. It stops the layer list from being refilled
    ''' if Loaded fires again, and it keeps cb_StatMode_SelectionChanged from changing visibility
    ''' before that first pass.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Layers are identified by their LegendText throughout the window. When two layers share a
    ''' legend text, later lookups stop at the first match.
    ''' </summary>
    Private Sub win_PolygonStat_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        'if window is loaded for first time, gather polygon layers
        'and add them to combobox
        If firstLoad = True Then
            Dim polygonLay As New List(Of String)

            'gather polygon layers from map
            For Each lay In run.xMap.GetPolygonLayers
                polygonLay.Add(lay.LegendText.ToString)
            Next

            'check if there is some polygon layer
            If polygonLay.Count > 0 Then
                polygonLay.Sort()
                cb_Layer.ItemsSource = polygonLay
                ' Nothing is preselected, so the user must choose. Button_Click rejects index -1.
                cb_Layer.SelectedIndex = -1
            Else
                MessageBox.Show("No polygon layer is available in map.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' With no polygon layer there is nothing to process, so the whole window is
                ' disabled rather than single controls.
                Me.IsEnabled = False
            End If

            ' Set after both branches, so a map without polygon layers also counts as loaded and
            ' is not checked again.
            firstLoad = False
        End If
    End Sub

    Private Sub cb_Layer_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged
        ' SelectionChanged also fires when the selection is cleared to -1. The guard ignores that
        ' case.
        If cb_Layer.SelectedIndex > -1 Then
            'get combobox with list of feature-layer and fill its column combobox with columns from layer's attribute table
            For Each lay In run.xMap.GetPolygonLayers
                ' SelectedItem holds the legend text string that the Loaded handler placed in the
                ' list, so comparing texts finds the layer again.
                If lay.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                    Dim myfeatureSet As IFeatureSet = lay.DataSet
                    Dim columns As New List(Of String)

                    ' Every attribute column is offered in table order. The chosen identity
                    ' column's value becomes the Item field of each output row.
                    For f As Integer = 0 To myfeatureSet.DataTable.Columns.Count - 1
                        columns.Add(myfeatureSet.DataTable.Columns.Item(f).ColumnName.ToString)
                    Next

                    ' Clearing ItemsSource detaches the earlier layer's columns before the new
                    ' list is bound.
                    cb_LayerColumn.ItemsSource = Nothing
                    cb_LayerColumn.ItemsSource = columns

                    Exit For
                End If
            Next


            'put layer name into "by layer" combobox (every layer but not selected (processed) layer)
            Dim lay_all As New List(Of String)
            ' The processing layer may be any point, line or polygon layer except the one just
            ' chosen. The three loops collect names by geometry type, and the list is sorted
            ' afterwards.
            For Each lay In run.xMap.GetPointLayers
                If lay.LegendText.ToString <> cb_Layer.SelectedItem Then lay_all.Add(lay.LegendText.ToString)
            Next
            For Each lay In run.xMap.GetLineLayers
                If lay.LegendText.ToString <> cb_Layer.SelectedItem Then lay_all.Add(lay.LegendText.ToString)
            Next
            For Each lay In run.xMap.GetPolygonLayers
                If lay.LegendText.ToString <> cb_Layer.SelectedItem Then lay_all.Add(lay.LegendText.ToString)
            Next

            ' Setting SelectedIndex to -1 clears any earlier choice. That raises
            ' cb_ByLayer_SelectionChanged, whose guard ignores -1.
            If lay_all.Count > 0 Then
                lay_all.Sort()
                cb_ByLayer.ItemsSource = lay_all
                cb_ByLayer.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub cb_ByLayer_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles cb_ByLayer.SelectionChanged
        'fill list with defined groups by user
        If cb_ByLayer.SelectedIndex > -1 Then
            ' GetLayers covers every layer type. The match is assigned to an IFeatureSet, so the
            ' chosen layer must hold feature data for DataTable to be read.
            For Each LAY As ILayer In run.xMap.GetLayers
                If LAY.LegendText.ToString = cb_ByLayer.SelectedItem.ToString Then
                    Dim myfeatureSet As IFeatureSet = LAY.DataSet
                    Dim columns As New List(Of String)

                    For f As Integer = 0 To myfeatureSet.DataTable.Columns.Count - 1
                        columns.Add(myfeatureSet.DataTable.Columns.Item(f).ColumnName.ToString)
                    Next

                    ' The processing-column and group-by lists are built from the same column
                    ' names of the processing layer.
                    cb_ProcessingColumn.ItemsSource = Nothing
                    cb_ProcessingColumn.ItemsSource = columns

                    ' The empty first entry means no grouping. Selecting index 0 makes
                    ' Button_Click run ungrouped unless the user picks a column.
                    columns.Insert(0, "")
                    cb_GroupBy.ItemsSource = Nothing
                    cb_GroupBy.ItemsSource = columns
                    cb_GroupBy.SelectedIndex = 0

                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is the spatial distribution mode, which measures the intersections. Any other index
    ''' is the weighted mode, which reads values from an attribute column instead.
    ''' </summary>
    Private Sub cb_StatMode_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles cb_StatMode.SelectionChanged
        'changes in form according to selected statistic mode
        If firstLoad = False Then
            If cb_StatMode.SelectedIndex = 0 Then
                'spatial distribution is selected
                lbl_function.Visibility = Windows.Visibility.Visible
                cb_Function.Visibility = Windows.Visibility.Visible

                lbl_processingColumn.Visibility = Windows.Visibility.Collapsed
                lbl_ProcessingFunction.Visibility = Windows.Visibility.Collapsed
                cb_ProcessingColumn.Visibility = Windows.Visibility.Collapsed
                cb_ProcessingFunction.Visibility = Windows.Visibility.Collapsed
            Else
                lbl_function.Visibility = Windows.Visibility.Collapsed
                cb_Function.Visibility = Windows.Visibility.Collapsed

                lbl_processingColumn.Visibility = Windows.Visibility.Visible
                lbl_ProcessingFunction.Visibility = Windows.Visibility.Visible
                cb_ProcessingColumn.Visibility = Windows.Visibility.Visible
                cb_ProcessingFunction.Visibility = Windows.Visibility.Visible
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs the whole analysis. All work is inside Try, so an exception, such as a failed
    ''' conversion of an attribute value, ends in a message box instead of leaving the window.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try
            'check input combos
            If cb_Layer.SelectedIndex = -1 Then
                MessageBox.Show("Select layer for statistical processing.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If cb_LayerColumn.SelectedIndex = -1 Then
                MessageBox.Show("Select identity column.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If cb_ByLayer.SelectedIndex = -1 Then
                MessageBox.Show("Select processing layer.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'check combos and buttons - based according to selected mode
            If cb_StatMode.SelectedIndex = 0 Then

                ' In spatial mode cb_Function index 0 is count, 1 is length and 2 is area, as the
                ' branches and messages below show.
                If cb_Function.SelectedIndex = -1 Then
                    MessageBox.Show("Select processing function.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                'if processing layer is point, only count is possible
                For Each lay In run.xMap.GetPointLayers
                    If lay.LegendText.ToString = cb_ByLayer.SelectedItem.ToString Then
                        ' Points have neither length nor area, so only index 0 passes for a point
                        ' layer.
                        If cb_Function.SelectedIndex > 0 Then
                            MessageBox.Show("For point layer you can use only Count function.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If
                Next

                'if processing layer is line, area calcualtions is not possible
                For Each lay In run.xMap.GetLineLayers
                    If lay.LegendText.ToString = cb_ByLayer.SelectedItem.ToString Then
                        ' Lines have no area, so for a line layer index 2 is refused, while count
                        ' and length pass.
                        If cb_Function.SelectedIndex = 2 Then
                            MessageBox.Show("For line layer you can not use Area function.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If
                Next

            Else

                ' Weighted mode needs both a function and the column whose values feed it.
                If cb_ProcessingFunction.SelectedIndex = -1 Then
                    MessageBox.Show("Select processing function.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                If cb_ProcessingColumn.SelectedIndex = -1 Then
                    MessageBox.Show("Select processing column.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

            End If

            'get selected layers
            Dim vystup As New System.Text.StringBuilder

            ' Header row. Every data row is appended with a leading newline, so the text ends
            ' without a trailing newline.
            vystup.Append("Item" & vbTab & "Group" & vbTab & "Value")

            Dim myfeatureLayer As IFeatureSet = Nothing

            For Each lay In run.xMap.GetPolygonLayers
                If lay.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                    myfeatureLayer = lay.DataSet
                    Exit For
                End If
            Next


            Dim myfeatureProcLayer As IFeatureSet = Nothing

            For Each LAY As ILayer In run.xMap.GetLayers
                If LAY.LegendText.ToString = cb_ByLayer.SelectedItem.ToString Then
                    myfeatureProcLayer = LAY.DataSet
                    Exit For
                End If
            Next

            'check all features in processed layer for geometry
            For f As Integer = 0 To myfeatureLayer.Features.Count - 1
                ' Every polygon of the chosen layer must report geometry type "polygon", compared
                ' in lower case. One multipolygon stops the run before any row is produced.
                If myfeatureLayer.Features(f).GeometryType.ToLower <> "polygon" Then
                    MessageBox.Show("Your polyon layer contains unsupported geometry colections (e.g. multipolyon). You can use only layers with simple geometries (point, polyline, polygon).", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Next

            ' Counts processing-layer features skipped because they hold more than one geometry.
            ' The count grows once per polygon visited, so one such feature checked against 3
            ' polygons adds 3.
            Dim countFail As Integer = 0

            ' One pass per polygon. Each pass collects values from the whole processing layer and
            ' then writes one row per group.
            For f As Integer = 0 To myfeatureLayer.Features.Count - 1

                'prepare group list
                Dim feature_All As String = ""
                ' processValue holds one list of collected values per group, in the same order as
                ' processGroup. Without grouping it holds a single list.
                Dim processValue As New List(Of List(Of Object))
                Dim processGroup As New List(Of String)

                ' The empty entry inserted at index 0 of the group-by list stands for no grouping.
                If cb_GroupBy.SelectedItem = "" Then
                    'no grouping is exist
                    Dim containerSingle As New List(Of Object)
                    processValue.Add(containerSingle)
                Else
                    'check that group column contains no NULL data
                    For f_pr As Integer = 0 To myfeatureProcLayer.NumRows - 1
                        If IsDBNull(myfeatureProcLayer.DataTable.Rows(f_pr).Item(cb_GroupBy.SelectedItem.ToString)) = True Then
                            MessageBox.Show("Group By column in attribute table can not contains empty cells (DBNull).", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    Next

                    For f_pr As Integer = 0 To myfeatureProcLayer.Features.Count - 1
                        ' Group values are stored as strings. Distinct keeps first-occurrence
                        ' order, so the values A, B, A give the groups A and B.
                        processGroup.Add(myfeatureProcLayer.DataTable.Rows(f_pr).Item(cb_GroupBy.SelectedItem.ToString))
                    Next

                    processGroup = processGroup.Distinct.ToList

                    ' One empty list is made per group, so each polygon gets a row for every
                    ' group, even a group with no intersecting feature.
                    For f_pr As Integer = 0 To processGroup.Count - 1
                        Dim containerGroup As New List(Of Object)
                        processValue.Add(containerGroup)
                    Next
                End If


                'for each feature in processed layer check intersects
                'if with processing layer intersects, process that feature
                For f_proc As Integer = 0 To myfeatureProcLayer.Features.Count - 1

                    'first check feature type of processing layer
                    If myfeatureProcLayer.Features(f_proc).NumGeometries = 1 Then

                        ' Only single-geometry features reach the intersection test. The cheaper
                        ' Intersects check comes first, so the intersection geometry is built only
                        ' for features that touch the polygon.
                        If myfeatureLayer.Features(f).Intersects(myfeatureProcLayer.Features(f_proc)) = True Then
                            'if intersects. get intersection geometry and analyze coordinates

                            Dim coordinates As New List(Of Coordinate)
                            ' The intersection of the processing feature with the current polygon
                            ' supplies the geometry that is measured below. If it has no
                            ' coordinates, it adds nothing to the lists.
                            Dim intersection As IFeature = myfeatureProcLayer.Features(f_proc).Intersection(myfeatureLayer.Features(f))
                            coordinates.AddRange(intersection.Coordinates)


                            If IsNothing(coordinates) = False Then
                                'if some feature has intersection, check coordinates (created from intersection)
                                If coordinates.Count > 0 Then

                                    ' getValue stays Nothing if no branch below sets it, for
                                    ' example a line result with fewer than two coordinates. That
                                    ' Nothing is still added to the group's list.
                                    Dim getValue As Object = Nothing

                                    'get value from coordinates for processing
                                    If cb_StatMode.SelectedIndex = 0 Then
                                        'if function is count, coordinate count is 1
                                        'if other (area or length), create line/polygon and get its value
                                        If myfeatureProcLayer.FeatureType = FeatureType.Point Then
                                            ' Count adds 1 per intersecting feature, and the later
                                            ' sum turns these into a count. For example, 3 points
                                            ' inside a polygon give 3.
                                            If cb_Function.SelectedIndex = 0 Then
                                                getValue = 1
                                            Else
                                                MessageBox.Show("Wrong operation with point feature type.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                Exit Sub
                                            End If
                                        ElseIf myfeatureProcLayer.FeatureType = FeatureType.Line Then
                                            If cb_Function.SelectedIndex = 0 Then
                                                getValue = 1
                                            ElseIf cb_Function.SelectedIndex = 1 Then
                                                ' The intersection geometry is wrapped in a
                                                ' temporary feature set with the map projection so
                                                ' it can be measured. The set is used only for this
                                                ' value.
                                                Dim templayer As New FeatureSet(FeatureType.Line)
                                                templayer.Projection = run.xMap.Projection
                                                Dim templine As IGeometry = intersection.BasicGeometry

                                                Dim tempFeature As IFeature = templayer.AddFeature(templine)

                                                ' A line needs at least two coordinates to have a
                                                ' length. For example, (0,0) to (3,4) gives 5. The
                                                ' parts of an intersection are measured apart.
                                                If tempFeature.ToShape.ToGeometry.Coordinates.Count > 1 Then
                                                    getValue = tempFeature.ToShape.ToGeometry.Length
                                                End If
                                            Else
                                                MessageBox.Show("Wrong operation with line feature type.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                Exit Sub
                                            End If
                                        ElseIf myfeatureProcLayer.FeatureType = FeatureType.Polygon Then
                                            ' Polygon processing layer: index 0 counts, index 1
                                            ' measures the boundary length of the overlap, and any
                                            ' other index measures its area.
                                            If cb_Function.SelectedIndex = 0 Then
                                                getValue = 1
                                            ElseIf cb_Function.SelectedIndex = 1 Then

                                                Dim templayer As New FeatureSet(FeatureType.Polygon)
                                                templayer.Projection = run.xMap.Projection
                                                Dim templine As IGeometry = intersection.BasicGeometry

                                                Dim tempFeature As IFeature = templayer.AddFeature(templine)

                                                If tempFeature.ToShape.ToGeometry.Coordinates.Count > 1 Then
                                                    ' For polygons, Length is the boundary length of the
                                                    ' intersection, its parts and holes included. A 1 x 1
                                                    ' square gives 4.
                                                    getValue = tempFeature.ToShape.ToGeometry.Length
                                                End If
                                            Else
                                                ' Reached for any cb_Function index other than 0 or
                                                ' 1. Validation lets only index 2 get here for a
                                                ' polygon layer.
                                                Dim templayer As New FeatureSet(FeatureType.Polygon)
                                                templayer.Projection = run.xMap.Projection
                                                Dim templine As IGeometry = intersection.BasicGeometry

                                                Dim tempFeature As IFeature = templayer.AddFeature(templine)

                                                ' Area of the intersection, its parts and holes
                                                ' included. A 1 x 1 square gives 1.
                                                getValue = tempFeature.ToShape.ToGeometry.Area
                                            End If
                                        End If
                                    Else
                                        'weighted processing - value is taken from processing column
                                        getValue = myfeatureProcLayer.Features(f_proc).DataRow.Item(cb_ProcessingColumn.SelectedItem)
                                    End If

                                    'if group by is not selected, add new object
                                    'else take group name and find his id in group list
                                    If processGroup.Count = 0 Then
                                        ' Without grouping, every value goes into the single list.
                                        processValue(0).Add(getValue)
                                    Else
                                        For f_pr As Integer = 0 To processGroup.Count - 1
                                            ' The feature's group value is compared as text with
                                            ' the distinct group names. The first equal name takes
                                            ' the value.
                                            If myfeatureProcLayer.Features(f_proc).DataRow.Item(cb_GroupBy.SelectedItem).ToString = processGroup.Item(f_pr) Then
                                                processValue(f_pr).Add(getValue)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                        End If

                    Else
                        'processed shape file contains feature with geometry colections
                        countFail += 1
                    End If

                Next

                'call subroutine for calculations in feature list
                For f_o As Integer = 0 To processValue.Count - 1
                    'variable for export value
                    Dim exportValue As String

                    'in loop is calculated output value and export string is constructed
                    If cb_StatMode.SelectedIndex = 0 Then
                        'spatial distribution - sum of values
                        Dim x As New List(Of Double)
                        ' Spatial mode sums only the numeric entries. For example, overlap areas
                        ' of 2.5 and 1.5 give 4.
                        For f_c As Integer = 0 To processValue(f_o).Count - 1
                            If IsNumeric(processValue(f_o).Item(f_c)) Then
                                x.Add(processValue(f_o).Item(f_c))
                            End If
                        Next

                        ' With no numeric entry the value is an empty string, which chb_AllowEmpty
                        ' can filter out below. A sum is converted to text for the row.
                        If x.Count > 0 Then
                            exportValue = x.Sum
                        Else
                            exportValue = ""
                        End If

                    Else

                        'weighted calculations - according to fanction
                        If cb_ProcessingFunction.SelectedIndex < 4 Then
                            'if statistic is min to sum (number based), value is calculated from manipulated numeric array
                            Dim x As New List(Of Double)
                            ' Min, max, average and sum (indices 0 to 3) use numeric entries only,
                            ' and non-numeric attribute values are dropped. For example, 4, "x"
                            ' and 8 give min 4, max 8, average 6 and sum 12.
                            For f_c As Integer = 0 To processValue(f_o).Count - 1
                                If IsNumeric(processValue(f_o).Item(f_c)) Then
                                    x.Add(processValue(f_o).Item(f_c))
                                End If
                            Next

                            If x.Count > 0 Then
                                If cb_ProcessingFunction.SelectedIndex = 0 Then
                                    exportValue = x.Min
                                ElseIf cb_ProcessingFunction.SelectedIndex = 1 Then
                                    exportValue = x.Max
                                ElseIf cb_ProcessingFunction.SelectedIndex = 2 Then
                                    exportValue = x.Average
                                ElseIf cb_ProcessingFunction.SelectedIndex = 3 Then
                                    exportValue = x.Sum
                                End If
                            Else
                                exportValue = ""
                            End If

                        Else
                            'if statistic is count, first and last, the value is calculated directly 
                            If cb_ProcessingFunction.SelectedIndex = 4 Then
                                ' Count includes non-numeric values. First and Last give an empty
                                ' string when an area has no intersecting features.
                                exportValue = processValue(f_o).Count
                            ElseIf cb_ProcessingFunction.SelectedIndex = 5 Then
                                ' First and Last follow the order in which processing-layer
                                ' features were visited, which is their index order in the layer.
                                exportValue = If(processValue(f_o).Count > 0, processValue(f_o).First.ToString, "")
                            ElseIf cb_ProcessingFunction.SelectedIndex = 6 Then
                                exportValue = If(processValue(f_o).Count > 0, processValue(f_o).Last.ToString, "")
                            End If
                        End If
                    End If

                    'prepare information for export
                    If processGroup.Count > 0 Then
                        ' A row is the polygon's identity value, the group name and the value,
                        ' separated by tabs, for example "P1", "A" and "12".
                        feature_All = myfeatureLayer.Features(f).DataRow.Item(cb_LayerColumn.SelectedItem) & vbTab & processGroup.Item(f_o) & vbTab & exportValue
                    Else
                        ' Ungrouped rows keep the same three columns, with the Group column left
                        ' empty.
                        feature_All = myfeatureLayer.Features(f).DataRow.Item(cb_LayerColumn.SelectedItem) & vbTab & "" & vbTab & exportValue
                    End If

                    'export information from processing with information is checking empty calculations
                    If chb_AllowEmpty.IsChecked = False Then
                        ' With chb_AllowEmpty unchecked every row is written. When it is checked,
                        ' rows whose value is an empty string are left out.
                        vystup.Append(vbNewLine & feature_All)
                    Else
                        If exportValue <> "" Then
                            vystup.Append(vbNewLine & feature_All)
                        End If
                    End If

                Next
            Next

            'info about polygon layer if some features are with geometry collection
            If countFail > 0 Then
                ' Shown after all polygons are processed. It only reports that some features were
                ' skipped, and the output is still produced.
                MessageBox.Show("Your processed shapefile contains features with geometry colections (e.g. multipolygon, multipoints). These features was ingored in statistical processing.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            'put export string into clipboard
            If vystup.Length > 0 Then
                MessageBox.Show("Selected data was exported from layer to your clipboard.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The clipboard is filled only after the message box is closed, as the last step
                ' of the run.
                Windows.Clipboard.SetText(vystup.ToString)
            End If

        Catch ex As Exception
            ' Any exception shows only its message. Because the clipboard is set last, a failure
            ' earlier in the run leaves the clipboard untouched.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


End Class
