' Lets the user pick a map layer, choose which of its attribute and computed columns to keep, and
' copies the chosen values to the clipboard as tab-separated text. The Loaded handler fills
' cb_Layer once with the legend texts of all map layers. The SelectionChanged handler finds the
' layer by legend text and rebuilds SelectionColumn, the list bound to the column grid. The button
' handler walks the same layer again and writes one line per feature, per vertex or per raster
' cell for the entries flagged IsUsed. Both handlers search point, line, polygon and raster layers
' in that order, and the first legend-text match wins. Button_Click relies on the layout
' SelectionChanged builds: attribute columns first, at their DataTable indexes, then the computed
' "Kind$Field" entries.
Imports DotSpatial.Controls
Imports DotSpatial.Data
Imports DotSpatial.Symbology
Imports DotSpatial.Topology
Imports System.Windows.Controls
Imports System.Text

Public Class win_ExportGISData
    ''' <summary>
    ''' Column choices for the current layer, shared by three parties: cb_Layer_SelectionChanged
    ''' rebuilds it, the grid shows it and lets the user toggle IsUsed, and Button_Click reads it.
    ''' Its order is a contract, because Button_Click maps entry i to DataTable column i for
    ''' attributes and reads raster entries by the fixed positions 0 to 4.
    ''' </summary>
    Dim SelectionColumn As New List(Of DataClass.DataColumnDefinition)
    ''' <summary>
    ''' True until the first Loaded run has filled cb_Layer. While it is True, SelectionChanged does
    ''' nothing, so events raised while ItemsSource and SelectedIndex are being set build no
    ''' columns, and a later Loaded event does not refill the list.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Runs on every Loaded event but does its work only once, guarded by firstLoad.
    ''' </summary>
    Private Sub win_ExportGISData_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            If firstLoad = True Then

                Dim LayerList As New List(Of String)
                ' Legend texts are the only link between the combo box and the layers. Both other
                ' handlers match on LegendText again, so two layers with the same text resolve to
                ' whichever is found first in the point, line, polygon, raster search.
                For Each l As ILayer In run.xMap.GetAllLayers
                    LayerList.Add(l.LegendText.ToString)
                Next

                If LayerList.Count > 0 Then
                    LayerList.Sort()
                    cb_Layer.ItemsSource = LayerList
                    ' No layer is preselected, so the column grid stays empty until the user picks
                    ' one.
                    cb_Layer.SelectedIndex = -1
                Else
                    MessageBox.Show("No layer is available in map.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' With no layers, the whole window is disabled, so neither the combo box nor
                    ' the export button can be used.
                    Me.IsEnabled = False

                End If

                ' If building the list throws, execution jumps to the catch before this line, so
                ' firstLoad stays True and the next Loaded event tries again.
                firstLoad = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds SelectionColumn for the newly selected layer by checking point, line, polygon and
    ''' raster layers in that order until one has a matching legend text.
    ''' </summary>
    Private Sub cb_Layer_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged
        Try
            If firstLoad = False Then
                SelectionColumn.Clear()
                ' The grid is unbound before the list is cleared and refilled. Assigning the same
                ' List instance again later would not make the grid refresh, because a plain List
                ' raises no change notifications.
                grd_ColumnDefinition.ItemsSource = Nothing

                ' B_found stops later layer kinds from being searched once one matched. A selected
                ' text that matches no layer of these four kinds leaves the list empty and the
                ' grid bound to nothing.
                Dim B_found As Boolean = False
                For Each l As IMapPointLayer In run.xMap.GetPointLayers
                    If l.LegendText = cb_Layer.SelectedItem Then
                        B_found = True

                        Dim fs As IFeatureSet = l.DataSet

                        ' Attribute columns go first, in DataTable order, so index i in
                        ' SelectionColumn equals column i of the DataTable; Button_Click's
                        ' fallback branch depends on that. They are added with True as the second
                        ' argument, and the computed entries after them with False.
                        For i As Integer = 0 To fs.DataTable.Columns.Count - 1
                            SelectionColumn.Add(New DataClass.DataColumnDefinition(fs.DataTable.Columns(i).ColumnName, True, ""))
                        Next

                        ' Computed entries are recognised in Button_Click only by these exact
                        ' names, so a rename here must be repeated there. Feature$ID is exported
                        ' as the zero-based row index, not as any attribute.
                        SelectionColumn.Add(New DataClass.DataColumnDefinition("Feature$ID", False, ""))
                        SelectionColumn.Add(New DataClass.DataColumnDefinition("Point$CoordinateX", False, ""))
                        SelectionColumn.Add(New DataClass.DataColumnDefinition("Point$CoordinateY", False, ""))
                        SelectionColumn.Add(New DataClass.DataColumnDefinition("Point$String", False, ""))
                        SelectionColumn.Add(New DataClass.DataColumnDefinition("Point$WKT", False, ""))
                        SelectionColumn.Add(New DataClass.DataColumnDefinition("Point$GeoJSON", False, ""))

                        Exit For
                    End If
                Next

                If B_found = False Then
                    For Each l As IMapLineLayer In run.xMap.GetLineLayers
                        If l.LegendText = cb_Layer.SelectedItem Then
                            B_found = True

                            Dim fs As IFeatureSet = l.DataSet

                            ' Same attribute-first layout as for points, so the positional lookup
                            ' in Button_Click holds for line layers too.
                            For i As Integer = 0 To fs.DataTable.Columns.Count - 1
                                SelectionColumn.Add(New DataClass.DataColumnDefinition(fs.DataTable.Columns(i).ColumnName, True, ""))
                            Next

                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Feature$ID", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Line$CentroidX", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Line$CentroidY", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Line$Length", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Line$String", False, ""))
                            ' Line$String_LONG changes the export to one output line per vertex
                            ' instead of one per feature.
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Line$String_LONG", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Line$WKT", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Line$GeoJSON", False, ""))

                            Exit For
                        End If
                    Next
                End If

                If B_found = False Then
                    For Each l As IMapPolygonLayer In run.xMap.GetPolygonLayers
                        If l.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                            B_found = True

                            Dim fs As IFeatureSet = l.DataSet

                            ' The polygon layout follows the same rule: attributes at their
                            ' DataTable indexes, computed names after them.
                            For i As Integer = 0 To fs.DataTable.Columns.Count - 1
                                SelectionColumn.Add(New DataClass.DataColumnDefinition(fs.DataTable.Columns(i).ColumnName.ToString, True, ""))
                            Next

                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Feature$ID", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Polygon$CentroidX", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Polygon$CentroidY", False, ""))
                            ' In Button_Click, Perimeter and Area are both taken from the
                            ' DotSpatial.Topology geometry built from the feature's shape.
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Polygon$Perimeter", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Polygon$Area", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Polygon$String", False, ""))
                            ' Like the line variant, Polygon$String_LONG switches the export to
                            ' one line per vertex.
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Polygon$String_LONG", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Polygon$WKT", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Polygon$GeoJSON", False, ""))

                            Exit For
                        End If
                    Next
                End If

                If B_found = False Then
                    For Each l As IMapRasterLayer In run.xMap.GetRasterLayers
                        If l.LegendText = cb_Layer.SelectedItem Then
                            B_found = True

                            ' Raster layers have no attribute table, so these five entries are
                            ' fixed. Button_Click reads them by position 0 to 4, so the order X,
                            ' Y, Z, Row, Column must not change. X, Y and Z start as True, and Row
                            ' and Column as False.
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Grid$X", True, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Grid$Y", True, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Grid$Z", True, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Grid$Row", False, ""))
                            SelectionColumn.Add(New DataClass.DataColumnDefinition("Grid$Column", False, ""))
                            Exit For
                        End If
                    Next
                End If

                ' Rebinding only after the list is complete makes the grid show the new entries.
                ' If an exception was thrown above, the grid stays unbound and only the message
                ' appears.
                grd_ColumnDefinition.ItemsSource = SelectionColumn
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Builds the export text in sb for the selected layer, using the same point, line, polygon,
    ''' raster search order as the column list, and copies it to the clipboard only if anything was
    ''' written.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try
            ' sb collects the header line and every data line. An exception anywhere jumps to the
            ' catch before the clipboard is touched, so a partly built export is never copied.
            Dim sb As New StringBuilder
            Dim B_found As Boolean = False

            For Each l As IMapPointLayer In run.xMap.GetPointLayers
                If l.LegendText = cb_Layer.SelectedItem Then
                    B_found = True
                    Dim i As Integer

                    ' The header lists each used entry name followed by a tab, so every line,
                    ' header included, ends with a trailing tab.
                    For i = 0 To SelectionColumn.Count - 1
                        If SelectionColumn(i).IsUsed = True Then
                            sb.Append(SelectionColumn(i).Name & vbTab)
                        End If
                    Next

                    Dim fs As IFeatureSet = l.DataSet
                    Dim StrBuilder As String = ""
                    For row = 0 To fs.DataTable.Rows.Count - 1
                        If run.isRegistered = False Then
                            ' When run.isRegistered is False, the loop stops once row exceeds
                            ' run.MaxDemoCount. Because row starts at 0, rows 0 to MaxDemoCount
                            ' are written; for example, MaxDemoCount 10 gives 11 data lines.
                            If row > run.MaxDemoCount Then   'just allows to export first rows
                                Exit For
                            End If
                        End If
                        ' StrBuilder is reset for each feature and holds that feature's one line
                        ' of tab-separated values.
                        StrBuilder = ""
                        For i = 0 To SelectionColumn.Count - 1
                            If SelectionColumn(i).IsUsed = True Then
                                If SelectionColumn(i).Name = "Feature$ID" Then
                                    ' Feature$ID is the feature's position in the DataTable,
                                    ' counted from 0.
                                    StrBuilder += row & vbTab
                                ElseIf SelectionColumn(i).Name = "Point$CoordinateX" Then
                                    ' A point's position is its first coordinate. ToString follows
                                    ' the current culture, so a comma decimal separator is
                                    ' replaced with a dot; for example, 12,5 becomes 12.5.
                                    StrBuilder += fs.Features(row).BasicGeometry.Coordinates(0).X.ToString.Replace(",", ".") & vbTab

                                ElseIf SelectionColumn(i).Name = "Point$CoordinateY" Then
                                    StrBuilder += fs.Features(row).BasicGeometry.Coordinates(0).Y.ToString.Replace(",", ".") & vbTab

                                ElseIf SelectionColumn(i).Name = "Point$String" Then
                                    ' Point$String writes X and Y separated by a comma and a
                                    ' space, for example 3.5, 7.
                                    StrBuilder += fs.Features(row).BasicGeometry.Coordinates(0).X.ToString.Replace(",", ".") & ", " &
                                    fs.Features(row).BasicGeometry.Coordinates(0).Y.ToString.Replace(",", ".") & vbTab

                                ElseIf SelectionColumn(i).Name = "Point$WKT" Then
                                    StrBuilder += "POINT (" & fs.Features(row).BasicGeometry.Coordinates(0).X.ToString.Replace(",", ".") & " " &
                                    fs.Features(row).BasicGeometry.Coordinates(0).Y.ToString.Replace(",", ".") & ")" & vbTab

                                ElseIf SelectionColumn(i).Name = "Point$GeoJSON" Then
                                    ' For X 3.5 and Y 7 this writes { "type": "Point",
                                    ' "coordinates" : [ 3.5,7 ]} followed by a tab.
                                    StrBuilder += "{ ""type"": ""Point"",  ""coordinates"" : [ " & fs.Features(row).BasicGeometry.Coordinates(0).X.ToString.Replace(",", ".") & "," &
                                    fs.Features(row).BasicGeometry.Coordinates(0).Y.ToString.Replace(",", ".") & " ]}" & vbTab
                                Else
                                    ' Any other used entry is an attribute. Index i of
                                    ' SelectionColumn is used directly as the DataTable column
                                    ' index, which is correct because SelectionChanged put the
                                    ' attribute columns first, in table order.
                                    StrBuilder &= fs.DataTable.Rows(row).Item(i) & vbTab
                                End If
                            End If
                        Next

                        ' Each data line is prefixed with a newline, so the header needs no
                        ' terminator and the text ends without a final newline.
                        sb.Append(vbNewLine & StrBuilder)
                    Next

                    Exit For
                End If
            Next

            If B_found = False Then

                Dim LineLayer As IMapLineLayer() = run.xMap.GetLineLayers
                For Each line In LineLayer
                    If line.LegendText = cb_Layer.SelectedItem Then
                        B_found = True
                        Dim i As Integer
                        ' Set when Line$String_LONG is used. It selects the per-vertex branch
                        ' below for every feature of the layer.
                        Dim LineString_LongCoord As Boolean = False

                        For i = 0 To SelectionColumn.Count - 1
                            If SelectionColumn(i).IsUsed = True Then
                                If SelectionColumn(i).Name <> "Line$String_LONG" Then
                                    sb.Append(SelectionColumn(i).Name & vbTab)
                                Else
                                    LineString_LongCoord = True
                                    ' The single Line$String_LONG entry becomes two header cells,
                                    ' one for the vertex X and one for the vertex Y.
                                    sb.Append("Line$String_X" & vbTab & "Line$String_Y" & vbTab)
                                End If
                            End If
                        Next

                        If LineString_LongCoord = True Then
                            ' The per-vertex branch ends each line with a newline instead of
                            ' starting with one. The header is ended here so the first vertex line
                            ' does not join the header line.
                            sb.Append(vbNewLine)
                        End If

                        Dim fs As IFeatureSet = line.DataSet
                        Dim StrBuilder As String = ""

                        For row = 0 To fs.DataTable.Rows.Count - 1
                            If run.isRegistered = False Then
                                ' Same unregistered limit as for points: rows 0 to
                                ' run.MaxDemoCount are exported.
                                If row > run.MaxDemoCount Then   'just allows to export first rows
                                    Exit For
                                End If
                            End If

                            StrBuilder = ""
                            If LineString_LongCoord = False Then
                                For i = 0 To SelectionColumn.Count - 1
                                    If SelectionColumn(i).IsUsed = True Then
                                        If SelectionColumn(i).Name = "Feature$ID" Then
                                            StrBuilder += row & vbTab

                                        ElseIf SelectionColumn(i).Name = "Line$CentroidX" Then
                                            ' Centroid returns a point geometry, and its first
                                            ' coordinate supplies the centroid X and Y.
                                            StrBuilder += fs.Features(row).Centroid.Coordinates(0).X.ToString.Replace(",", ".") & vbTab

                                        ElseIf SelectionColumn(i).Name = "Line$CentroidY" Then
                                            StrBuilder += fs.Features(row).Centroid.Coordinates(0).Y.ToString.Replace(",", ".") & vbTab

                                        ElseIf SelectionColumn(i).Name = "Line$Length" Then
                                            ' The length comes from the topology geometry built
                                            ' from the feature's shape; multi-part lines give the
                                            ' total of their parts.
                                            StrBuilder += fs.Features(row).ToShape.ToGeometry.Length.ToString.Replace(",", ".") & vbTab

                                        ElseIf SelectionColumn(i).Name = "Line$String" Then
                                            Dim SB_Poly As String = ""
                                            For n = 0 To fs.Features(row).Coordinates.Count - 1
                                                ' Each vertex is written as " x y, " with the
                                                ' trailing comma kept; for example, vertices (1,2)
                                                ' and (3,4) give " 1 2,  3 4, ".
                                                SB_Poly &= " " & fs.Features(row).Coordinates(n).X.ToString.Replace(",", ".") & " " & fs.Features(row).Coordinates(n).Y.ToString.Replace(",", ".") & ", "
                                            Next
                                            StrBuilder &= SB_Poly & vbTab

                                        ElseIf SelectionColumn(i).Name = "Line$String_LONG" Then
                                        ElseIf SelectionColumn(i).Name = "Line$WKT" Then
                                            Dim sh As Shape = fs.Features(row).ToShape
                                            ' Any geometry, a multi-part line too, gives its
                                            ' well-known text.
                                            Dim ring As IGeometry = sh.ToGeometry

                                            StrBuilder += ring.ToString & vbTab

                                        ElseIf SelectionColumn(i).Name = "Line$GeoJSON" Then
                                            ' Each part's vertices become "[x, y], " pairs. Both
                                            ' the per-part and the final trailing ", " are cut
                                            ' with Substring, so a part or feature with no
                                            ' coordinates gives a negative length, which throws
                                            ' and ends the export in the catch.
                                            Dim SB_Poly As String = ""
                                            ' Each part of a multi-part line is written as its own
                                            ' array of points.
                                            For p = 0 To fs.Features(row).NumGeometries - 1
                                                Dim SB_Part As String = ""
                                                Dim part As IBasicGeometry = fs.Features(row).BasicGeometry.GetBasicGeometryN(p)
                                                For n = 0 To part.Coordinates.Count - 1
                                                    SB_Part &= "[" & part.Coordinates(n).X.ToString.Replace(",", ".") & ", " & part.Coordinates(n).Y.ToString.Replace(",", ".") & "], "
                                                Next
                                                ' For a multi-part line, each part is wrapped in its
                                                ' own brackets with its trailing ", " removed. A
                                                ' single part is appended unchanged, and its
                                                ' trailing ", " is cut by the final Substring.
                                                SB_Poly &= If(fs.Features(row).NumGeometries > 1, "[ " & SB_Part.Substring(0, SB_Part.Length - 2) & " ], ", SB_Part)
                                            Next
                                            ' A single part (1,2),(3,4) gives
                                            ' {"type":"LineString","coordinates" : [ [1, 2], [3,
                                            ' 4] ]}. Two parts give MultiLineString with one
                                            ' bracketed list per part inside the outer brackets.
                                            StrBuilder &= "{""type"":""" & If(fs.Features(row).NumGeometries > 1, "MultiLineString", "LineString") & """,""coordinates"" : [ " & SB_Poly.Substring(0, SB_Poly.Length - 2) & " ]}" & vbTab
                                        Else
                                            ' Attribute fallback, relying on the same
                                            ' attribute-first index layout as for points.
                                            StrBuilder &= fs.DataTable.Rows(row).Item(i) & vbTab
                                        End If
                                    End If
                                Next

                                sb.Append(vbNewLine & StrBuilder)
                            Else
                                ' One output line is written per vertex n of the feature. Every
                                ' other used entry is repeated on each line, and only
                                ' Line$String_LONG changes, giving that vertex's X and Y. A line
                                ' with 3 vertices yields 3 lines that share the same Feature$ID,
                                ' length and other values.
                                For n = 0 To fs.Features(row).Coordinates.Count - 1
                                    For i = 0 To SelectionColumn.Count - 1
                                        If SelectionColumn(i).IsUsed = True Then
                                            If SelectionColumn(i).Name = "Feature$ID" Then
                                                StrBuilder += row & vbTab

                                            ElseIf SelectionColumn(i).Name = "Line$CentroidX" Then
                                                StrBuilder += fs.Features(row).Centroid.Coordinates(0).X.ToString.Replace(",", ".") & vbTab

                                            ElseIf SelectionColumn(i).Name = "Line$CentroidY" Then
                                                StrBuilder += fs.Features(row).Centroid.Coordinates(0).Y.ToString.Replace(",", ".") & vbTab

                                            ElseIf SelectionColumn(i).Name = "Line$Length" Then
                                                StrBuilder += fs.Features(row).ToShape.ToGeometry.Length.ToString.Replace(",", ".") & vbTab

                                            ElseIf SelectionColumn(i).Name = "Line$String" Then
                                                Dim SB_Poly As String = ""
                                                For m = 0 To fs.Features(row).Coordinates.Count - 1
                                                    SB_Poly &= " " & fs.Features(row).Coordinates(m).X.ToString.Replace(",", ".") & " " & fs.Features(row).Coordinates(m).Y.ToString.Replace(",", ".") & ", "
                                                Next
                                                StrBuilder &= SB_Poly & vbTab

                                            ElseIf SelectionColumn(i).Name = "Line$String_LONG" Then
                                                ' Only this entry depends on n; it writes the vertex
                                                ' X and Y as two tab-separated cells, matching the
                                                ' two header cells.
                                                StrBuilder &= fs.Features(row).Coordinates(n).X.ToString.Replace(",", ".") & vbTab & fs.Features(row).Coordinates(n).Y.ToString.Replace(",", ".") & vbTab

                                            ElseIf SelectionColumn(i).Name = "Line$WKT" Then
                                                Dim sh As Shape = fs.Features(row).ToShape
                                                Dim ring As IGeometry = sh.ToGeometry

                                                StrBuilder += ring.ToString & vbTab

                                            ElseIf SelectionColumn(i).Name = "Line$GeoJSON" Then
                                                Dim SB_Poly As String = ""
                                                For p = 0 To fs.Features(row).NumGeometries - 1
                                                    Dim SB_Part As String = ""
                                                    Dim part As IBasicGeometry = fs.Features(row).BasicGeometry.GetBasicGeometryN(p)
                                                    For m = 0 To part.Coordinates.Count - 1
                                                        SB_Part &= "[" & part.Coordinates(m).X.ToString.Replace(",", ".") & ", " & part.Coordinates(m).Y.ToString.Replace(",", ".") & "], "
                                                    Next
                                                    SB_Poly &= If(fs.Features(row).NumGeometries > 1, "[ " & SB_Part.Substring(0, SB_Part.Length - 2) & " ], ", SB_Part)
                                                Next
                                                StrBuilder &= "{""type"":""" & If(fs.Features(row).NumGeometries > 1, "MultiLineString", "LineString") & """,""coordinates"" : [ " & SB_Poly.Substring(0, SB_Poly.Length - 2) & " ]}" & vbTab
                                            Else
                                                StrBuilder &= fs.DataTable.Rows(row).Item(i) & vbTab
                                            End If

                                        End If
                                    Next
                                    ' Lines in this branch end with a newline, matching the
                                    ' newline added after the header.
                                    StrBuilder &= vbNewLine
                                Next
                                ' The whole block of vertex lines for this feature is appended at
                                ' once; StrBuilder was reset before the vertex loop, not inside
                                ' it.
                                sb.Append(StrBuilder)
                            End If
                        Next

                        Exit For
                    End If
                Next

            End If

            If B_found = False Then


                Dim PolygonLayer As IMapPolygonLayer() = run.xMap.GetPolygonLayers
                For Each poly In PolygonLayer

                    If poly.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        B_found = True
                        Dim i As Integer
                        ' Set when Polygon$String_LONG is used. It selects the per-vertex branch
                        ' for every feature, as LineString_LongCoord does for lines.
                        Dim PolyString_LongCoord As Boolean = False

                        For i = 0 To SelectionColumn.Count - 1
                            If SelectionColumn(i).IsUsed = True Then
                                If SelectionColumn(i).Name <> "Polygon$String_LONG" Then
                                    sb.Append(SelectionColumn(i).Name & vbTab)
                                Else
                                    PolyString_LongCoord = True
                                    ' Polygon$String_LONG likewise becomes two header cells, and
                                    ' the header then gets its own terminating newline below.
                                    sb.Append("Polygon$String_X" & vbTab & "Polygon$String_Y" & vbTab)
                                End If

                            End If
                        Next
                        If PolyString_LongCoord = True Then
                            sb.Append(vbNewLine)
                        End If

                        Dim fs As IFeatureSet = poly.DataSet
                        Dim StrBuilder As String = ""
                        For row = 0 To fs.DataTable.Rows.Count - 1

                            If run.isRegistered = False Then
                                ' Same unregistered row limit as for the other feature layers.
                                If row > run.MaxDemoCount Then   'just allows to export first rows
                                    Exit For
                                End If
                            End If
                            StrBuilder = ""
                            If PolyString_LongCoord = False Then
                                For i = 0 To SelectionColumn.Count - 1
                                    If SelectionColumn(i).IsUsed = True Then
                                        If SelectionColumn(i).Name = "Feature$ID" Then
                                            StrBuilder += row & vbTab
                                        ElseIf SelectionColumn(i).Name = "Polygon$CentroidX" Then
                                            ' As for lines, the centroid is the first coordinate
                                            ' of the Centroid geometry.
                                            StrBuilder += fs.Features(row).Centroid.Coordinates(0).X.ToString.Replace(",", ".") & vbTab

                                        ElseIf SelectionColumn(i).Name = "Polygon$CentroidY" Then
                                            StrBuilder += fs.Features(row).Centroid.Coordinates(0).Y.ToString.Replace(",", ".") & vbTab

                                        ElseIf SelectionColumn(i).Name = "Polygon$Perimeter" Then
                                            ' For a polygon, the Length of the topology geometry
                                            ' is exported as the perimeter.
                                            StrBuilder += fs.Features(row).ToShape.ToGeometry.Length.ToString.Replace(",", ".") & vbTab

                                        ElseIf SelectionColumn(i).Name = "Polygon$Area" Then
                                            ' The area is measured in the squared units of the
                                            ' layer's coordinates.
                                            StrBuilder += fs.Features(row).ToShape.ToGeometry.Area.ToString.Replace(",", ".") & vbTab

                                        ElseIf SelectionColumn(i).Name = "Polygon$String" Then
                                            Dim SB_Poly As String = ""
                                            For n = 0 To fs.Features(row).Coordinates.Count - 1
                                                ' Lists the feature's Coordinates in their stored
                                                ' order as " x y, ", with nothing inserted between
                                                ' rings or parts.
                                                SB_Poly &= " " & fs.Features(row).Coordinates(n).X.ToString.Replace(",", ".") & " " & fs.Features(row).Coordinates(n).Y.ToString.Replace(",", ".") & ", "
                                            Next
                                            StrBuilder &= SB_Poly & vbTab
                                        ElseIf SelectionColumn(i).Name = "Polygon$String_LONG" Then
                                        ElseIf SelectionColumn(i).Name = "Polygon$WKT" Then
                                            Dim sh As Shape = fs.Features(row).ToShape
                                            ' Any geometry, a multipolygon too, gives its
                                            ' well-known text.
                                            Dim ring As IGeometry = sh.ToGeometry

                                            StrBuilder += ring.ToString & vbTab

                                        ElseIf SelectionColumn(i).Name = "Polygon$GeoJSON" Then
                                            ' The GeoJSON text is assembled by hand from the
                                            ' topology geometry of the shape; each part must be a
                                            ' Polygon.
                                            Dim sh As Shape = fs.Features(row).ToShape
                                            ' A multipolygon is written with each part as its own
                                            ' array of rings.
                                            Dim SB_Parts As String = ""
                                            For p = 0 To sh.ToGeometry.NumGeometries - 1
                                                Dim SB_Poly As String = ""
                                                ' Each part is converted to Polygon. A part of
                                                ' another type fails this conversion, and the export
                                                ' stops in the catch.
                                                Dim ring As Polygon = sh.ToGeometry.GetBasicGeometryN(p)

                                                For n = 0 To ring.ExteriorRing.Coordinates.Count - 1
                                                    SB_Poly &= "[" & ring.ExteriorRing.Coordinates(n).X.ToString.Replace(",", ".") & "," & ring.ExteriorRing.Coordinates(n).Y.ToString.Replace(",", ".") & "], "
                                                Next
                                                ' The exterior ring becomes one bracketed list of
                                                ' [x,y] pairs with its trailing ", " cut; for
                                                ' example, (0,0),(1,0),(1,1) gives [[0,0], [1,0],
                                                ' [1,1]].
                                                SB_Poly = "[" & SB_Poly.Substring(0, SB_Poly.Length - 2) & "]"


                                                Dim SB_HoleCoord As String = ""

                                                ' Each hole is opened with "[", filled with [x,y]
                                                ' pairs, cut of its trailing ", " and closed with
                                                ' "], ", so two holes give "[h1], [h2], ".
                                                For h = 0 To ring.NumHoles - 1
                                                    SB_HoleCoord &= "["
                                                    For n = 0 To ring.Holes(h).Coordinates.Count - 1
                                                        SB_HoleCoord &= "[" & ring.Holes(h).Coordinates(n).X.ToString.Replace(",", ".") & "," & ring.Holes(h).Coordinates(n).Y.ToString.Replace(",", ".") & "], "
                                                    Next
                                                    SB_HoleCoord = SB_HoleCoord.Substring(0, SB_HoleCoord.Length - 2)
                                                    SB_HoleCoord &= "], "
                                                Next

                                                ' Only when there are holes is the last ", " trimmed
                                                ' and the hole list appended after the exterior,
                                                ' giving [exterior], [hole1], [hole2] for this part.
                                                If SB_HoleCoord.Length > 0 Then
                                                    SB_HoleCoord = SB_HoleCoord.Substring(0, SB_HoleCoord.Length - 2)
                                                    SB_Poly &= ", " & SB_HoleCoord
                                                End If
                                                ' Each part's rings are wrapped once more and
                                                ' followed by ", ", which the Substring after the
                                                ' loop removes from the last part.
                                                SB_Parts &= "[" & SB_Poly & "], "
                                            Next
                                            SB_Parts = SB_Parts.Substring(0, SB_Parts.Length - 2)
                                            ' Several parts give MultiPolygon with an extra outer
                                            ' bracket. One part gives Polygon, whose coordinates
                                            ' are that part's ring list; the triangle above yields
                                            ' "coordinates" : [[[0,0], [1,0], [1,1]]].
                                            If sh.ToGeometry.NumGeometries > 1 Then
                                                StrBuilder &= "{""type"":""MultiPolygon"",""coordinates"" : [" & SB_Parts & "]}" & vbTab
                                            Else
                                                StrBuilder &= "{""type"":""Polygon"",""coordinates"" : " & SB_Parts & "}" & vbTab
                                            End If
                                        Else
                                            ' Attribute fallback by the same positional index as
                                            ' in the other layer kinds.
                                            StrBuilder &= fs.DataTable.Rows(row).Item(i) & vbTab
                                        End If

                                    End If
                                Next

                                sb.Append(vbNewLine & StrBuilder)
                            Else
                                ' Per-vertex output as for lines: one line per entry of the
                                ' feature's Coordinates, with every other used entry repeated on
                                ' each line.
                                For n = 0 To fs.Features(row).Coordinates.Count - 1
                                    For i = 0 To SelectionColumn.Count - 1
                                        If SelectionColumn(i).IsUsed = True Then
                                            If SelectionColumn(i).Name = "Feature$ID" Then
                                                StrBuilder += row & vbTab
                                            ElseIf SelectionColumn(i).Name = "Polygon$CentroidX" Then
                                                StrBuilder += fs.Features(row).Centroid.Coordinates(0).X.ToString.Replace(",", ".") & vbTab

                                            ElseIf SelectionColumn(i).Name = "Polygon$CentroidY" Then
                                                StrBuilder += fs.Features(row).Centroid.Coordinates(0).Y.ToString.Replace(",", ".") & vbTab

                                            ElseIf SelectionColumn(i).Name = "Polygon$Perimeter" Then
                                                StrBuilder += fs.Features(row).ToShape.ToGeometry.Length.ToString.Replace(",", ".") & vbTab

                                            ElseIf SelectionColumn(i).Name = "Polygon$Area" Then
                                                StrBuilder += fs.Features(row).ToShape.ToGeometry.Area.ToString.Replace(",", ".") & vbTab

                                            ElseIf SelectionColumn(i).Name = "Polygon$String" Then
                                                Dim SB_Poly As String = ""
                                                For m = 0 To fs.Features(row).Coordinates.Count - 1
                                                    SB_Poly &= " " & fs.Features(row).Coordinates(m).X.ToString.Replace(",", ".") & " " & fs.Features(row).Coordinates(m).Y.ToString.Replace(",", ".") & ", "
                                                Next
                                                StrBuilder &= SB_Poly & vbTab
                                            ElseIf SelectionColumn(i).Name = "Polygon$String_LONG" Then
                                                ' Only this entry varies between the vertex lines of
                                                ' a feature, giving the X and Y of vertex n.
                                                StrBuilder &= fs.Features(row).Coordinates(n).X.ToString.Replace(",", ".") & vbTab & fs.Features(row).Coordinates(n).Y.ToString.Replace(",", ".") & vbTab
                                            ElseIf SelectionColumn(i).Name = "Polygon$WKT" Then
                                                Dim sh As Shape = fs.Features(row).ToShape
                                                Dim ring As IGeometry = sh.ToGeometry

                                                StrBuilder += ring.ToString & vbTab

                                            ElseIf SelectionColumn(i).Name = "Polygon$GeoJSON" Then
                                                ' Same ring and part assembly as in the per-feature
                                                ' branch, so every vertex line of the feature
                                                ' carries identical GeoJSON text.
                                                Dim sh As Shape = fs.Features(row).ToShape
                                                ' A multipolygon is written with each part as its own
                                            ' array of rings.
                                                Dim SB_Parts As String = ""
                                                For p = 0 To sh.ToGeometry.NumGeometries - 1
                                                    Dim SB_Poly As String = ""
                                                    Dim ring As Polygon = sh.ToGeometry.GetBasicGeometryN(p)

                                                    For m = 0 To ring.ExteriorRing.Coordinates.Count - 1
                                                        SB_Poly &= "[" & ring.ExteriorRing.Coordinates(m).X.ToString.Replace(",", ".") & "," & ring.ExteriorRing.Coordinates(m).Y.ToString.Replace(",", ".") & "], "
                                                    Next
                                                    SB_Poly = "[" & SB_Poly.Substring(0, SB_Poly.Length - 2) & "]"


                                                    Dim SB_HoleCoord As String = ""

                                                    For h = 0 To ring.NumHoles - 1
                                                        SB_HoleCoord &= "["
                                                        For m = 0 To ring.Holes(h).Coordinates.Count - 1
                                                            SB_HoleCoord &= "[" & ring.Holes(h).Coordinates(m).X.ToString.Replace(",", ".") & "," & ring.Holes(h).Coordinates(m).Y.ToString.Replace(",", ".") & "], "
                                                        Next
                                                        SB_HoleCoord = SB_HoleCoord.Substring(0, SB_HoleCoord.Length - 2)
                                                        SB_HoleCoord &= "], "
                                                    Next

                                                    If SB_HoleCoord.Length > 0 Then
                                                        SB_HoleCoord = SB_HoleCoord.Substring(0, SB_HoleCoord.Length - 2)
                                                        SB_Poly &= ", " & SB_HoleCoord
                                                    End If
                                                    SB_Parts &= "[" & SB_Poly & "], "
                                                Next
                                                SB_Parts = SB_Parts.Substring(0, SB_Parts.Length - 2)
                                                If sh.ToGeometry.NumGeometries > 1 Then
                                                    StrBuilder &= "{""type"":""MultiPolygon"",""coordinates"" : [" & SB_Parts & "]}" & vbTab
                                                Else
                                                    StrBuilder &= "{""type"":""Polygon"",""coordinates"" : " & SB_Parts & "}" & vbTab
                                                End If
                                            Else
                                                StrBuilder &= fs.DataTable.Rows(row).Item(i) & vbTab
                                            End If

                                        End If
                                    Next
                                    ' Each vertex line ends with a newline, consistent with the
                                    ' header newline written when the LONG entry is used.
                                    StrBuilder &= vbNewLine
                                Next
                                ' All vertex lines of this feature are appended together after the
                                ' vertex loop finishes.
                                sb.Append(StrBuilder)
                            End If
                        Next

                        Exit For
                    End If
                Next

            End If

            If B_found = False Then

                Dim RasterLayer As IMapRasterLayer() = run.xMap.GetRasterLayers
                For Each rast In RasterLayer
                    If rast.LegendText = cb_Layer.SelectedItem Then
                        B_found = True

                        Dim str_Builder As String = ""

                        ' Header cells are chosen by position, which holds only while
                        ' SelectionChanged adds the grid entries as X, Y, Z, Row, Column.
                        If SelectionColumn(0).IsUsed = True Then
                            sb.Append("Grid$X" & vbTab)
                        End If
                        If SelectionColumn(1).IsUsed = True Then
                            sb.Append("Grid$Y" & vbTab)
                        End If
                        If SelectionColumn(2).IsUsed = True Then
                            sb.Append("Grid$Z" & vbTab)
                        End If
                        If SelectionColumn(3).IsUsed = True Then
                            sb.Append("Grid$Row" & vbTab)
                        End If
                        If SelectionColumn(4).IsUsed = True Then
                            sb.Append("Grid$Column" & vbTab)
                        End If

                        ' When run.isRegistered is False, R_count counts visited cells, NoData
                        ' cells included, and is raised before the check. With MaxDemoCount 100,
                        ' cells 1 to 100 in scan order are considered, and once the count passes
                        ' the limit no further cell is written in any row.
                        Dim R_count As Integer = 0
                        Dim fs As IRaster = rast.DataSet
                        For row = 0 To rast.NumRows - 1
                            For col = 0 To rast.NumColumns - 1
                                If run.isRegistered = False Then
                                    R_count += 1
                                    If R_count > run.MaxDemoCount Then   'just allows to export first rows
                                        Exit For
                                    End If
                                End If

                                ' Cells equal to the layer's NoDataValue produce no line. Cells
                                ' are scanned row by row, and columns from 0 within each row.
                                If fs.Value(row, col) <> rast.NoDataValue Then
                                    str_Builder = ""
                                    If SelectionColumn(0).IsUsed = True Then
                                        ' CellToProj turns the row and column index into map
                                        ' coordinates, so Grid$X and Grid$Y are map positions
                                        ' while Grid$Row and Grid$Column are zero-based indexes.
                                        str_Builder &= fs.CellToProj(New RcIndex(row, col)).X.ToString.Replace(",", ".") & vbTab
                                    End If
                                    If SelectionColumn(1).IsUsed = True Then
                                        str_Builder &= fs.CellToProj(New RcIndex(row, col)).Y.ToString.Replace(",", ".") & vbTab
                                    End If
                                    If SelectionColumn(2).IsUsed = True Then
                                        ' Grid$Z is the cell value, with the same comma-to-dot
                                        ' decimal conversion.
                                        str_Builder &= fs.Value(row, col).ToString.Replace(",", ".") & vbTab
                                    End If
                                    If SelectionColumn(3).IsUsed = True Then
                                        str_Builder &= row & vbTab
                                    End If
                                    If SelectionColumn(4).IsUsed = True Then
                                        str_Builder &= col & vbTab
                                    End If

                                    ' As with features, each cell line starts with a newline, so
                                    ' the header line written above stays separate.
                                    sb.Append(vbNewLine & str_Builder)
                                End If
                            Next
                        Next

                        Exit For
                    End If
                Next
            End If

            ' sb stays empty when no layer matched the selected text or nothing was written, and
            ' then no message appears. The message is shown before SetText, so if setting the
            ' clipboard throws, the catch reports it after the information box.
            If sb.Length > 0 Then
                MessageBox.Show("Selected data was exported from layer to your clipboard.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Windows.Clipboard.SetText(sb.ToString)
            End If

        Catch ex As Exception
            ' Any failure in the lookup, the string assembly or the clipboard call ends up here,
            ' and only the exception message is shown.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
