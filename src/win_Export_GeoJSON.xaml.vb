' Exports map vector layers as a GeoJSON FeatureCollection text file. On load, the window fills
' cb_Layer with the legend texts of the point, line and polygon layers in run.xMap. A layer is
' later found again by matching its legend text, which sets the shared fields FeatureType and fs
' and one of lpoint, lline or lpolygon. Button_Click asks for a file name, then exports either the
' chosen layer or every visible map layer, calling ExportOneLayer after those fields are set for
' each layer. The whole text is built in memory and written only when every layer succeeded.
Imports DotSpatial.Controls
Imports DotSpatial.Data
Imports DotSpatial.Symbology
Imports DotSpatial.Topology
Imports System.IO

Public Class win_Export_GeoJSON
    ''' <summary>
    ''' Stays True until the first Loaded run finishes, so the selection handlers ignore changes
    ''' made while the combo boxes are being filled, and later Loaded events do not fill the list
    ''' again.
    ''' </summary>
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' Holds "Point", "Line" or "Polygon" and picks the branch in ExportOneLayer; any other value,
    ''' including Nothing, gives an empty block.
    ''' </summary>
    Private FeatureType As String
    ''' <summary>
    ''' Data set of the layer being exported, read by ExportOneLayer together with the matching
    ''' layer field below.
    ''' </summary>
    Private fs As IFeatureSet
    ''' <summary>
    ''' The layer fields are kept for symbology, because colours and widths come from their
    ''' DrawnStates and not from fs.
    ''' </summary>
    Private lpoint As IMapPointLayer
    Private lline As IMapLineLayer
    Private lpolygon As IMapPolygonLayer

    Private Sub win_Export_GeoJSON_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            If firstLoad Then
                Dim Layers As New List(Of String)

                '-------Points-----------
                For Each Layer As IMapPointLayer In run.xMap.GetPointLayers()
                    ' Only legend texts are listed, so the layer is found again later by text
                    ' alone, and two layers with the same text show up twice.
                    Layers.Add(Layer.LegendText.ToString())
                Next

                '----------Lines---------
                For Each Layer As IMapLineLayer In run.xMap.GetLineLayers()
                    Layers.Add(Layer.LegendText.ToString())
                Next

                '---------Polygons--------
                For Each Layer As IMapPolygonLayer In run.xMap.GetPolygonLayers()
                    Layers.Add(Layer.LegendText.ToString())
                Next

                '----Naplnenie Comboboxu
                If Layers.Count > 0 Then
                    ' Sorting changes only the display order, because the later lookup compares
                    ' texts and not positions.
                    Layers.Sort()
                    cb_Layer.ItemsSource = Layers
                    ' Leaves nothing selected, so single-layer export is refused until the user
                    ' picks a layer.
                    cb_Layer.SelectedIndex = -1
                Else
                    MessageBox.Show("No vector layer is available in map.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' With no vector layers the whole window is disabled, so no export can start.
                    Me.IsEnabled = False
                End If
                firstLoad = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' All three loops run even after a match, so if layers of different kinds share a legend text,
    ''' the later kind wins (polygon over line over point); within one kind the first match wins.
    ''' Layer fields set by earlier selections are not cleared.
    ''' </summary>
    Private Sub cb_Layer_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged
        Try
            If Not firstLoad Then
                Dim selectedlayer As IMapLayer = Nothing

                '----------Points-----------
                For Each Layer As IMapPointLayer In run.xMap.GetPointLayers()
                    If Layer.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        FeatureType = "Point"
                        fs = Layer.DataSet
                        lpoint = Layer
                        Exit For
                    End If
                Next

                '---------Lines-----------
                For Each Layer As IMapLineLayer In run.xMap.GetLineLayers()
                    If Layer.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        FeatureType = "Line"
                        fs = Layer.DataSet
                        lline = Layer
                        Exit For
                    End If
                Next


                '---------Polygons--------
                For Each Layer As IMapPolygonLayer In run.xMap.GetPolygonLayers()
                    If Layer.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        FeatureType = "Polygon"
                        fs = Layer.DataSet
                        lpolygon = Layer
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Button_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try
            ' The check applies only to single-layer mode (index 0); the all-visible mode needs no
            ' selection.
            If cb_Layer.SelectedIndex = -1 And cb_ExportMode.SelectedIndex = 0 Then
                MessageBox.Show("Select any layer for export.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            ' FilterIndex is 1-based, so index 1 below selects the GeoJSON entry.
            Dim filter As String = "GeoJSON File (*.geojson)|*.geojson|JSON File (*.json)|*.json|Text File (*.txt)|*.txt|All files (*.*)|*.*"
            Dim dialog As SaveFileDialog = New SaveFileDialog() With {.Filter = filter,
                                                                       .SupportMultiDottedExtensions = True, .DefaultExt = "geojson"}
            dialog.FilterIndex = 1
            dialog.OverwritePrompt = True
            dialog.Title = "Export Map"
            dialog.FileName = "Map"
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The header is written first, and each layer block is appended after the opening
                ' "[" of the features array.
                Dim fsb As New Text.StringBuilder()
                fsb.Append("{")
                fsb.Append("""type"" : ""FeatureCollection""," & vbCrLf)
                fsb.Append("""features"": [" & vbCrLf)

                If cb_ExportMode.SelectedIndex = 0 Then
                    '------------ jedna vrstva ----------------
                    ' The chosen layer is looked up again, as an all-visible export leaves the
                    ' fields on its last layer.
                    cb_Layer_SelectionChanged(Nothing, Nothing)
                    ' Nothing means ExportOneLayer has already shown its error, so the method
                    ' returns without writing a file.
                    Dim export As String = ExportOneLayer()
                    If IsNothing(export) Then Return
                    ' ExportOneLayer drops only the LF of the last feature's CRLF, so trimming the
                    ' CR leaves the block ending in a bare comma.
                    fsb.Append(export.TrimEnd(vbCr))
                Else
                    'vsetky viditelne vrstvy

                    For i As Integer = run.xMap.Layers.Count - 1 To 0 Step -1
                        ' Layers are walked from the highest index down, so the features of
                        ' higher-index layers come first in the file, and hidden layers are
                        ' skipped.
                        If run.xMap.Layers(i).IsVisible = True Then
                            '---------
                            fs = Nothing
                            ' fs was cleared just above, so a visible layer whose text matches no
                            ' point, line or polygon layer leaves fs Nothing and is skipped,
                            ' instead of exporting the previous layer again.
                            Dim selectedlayer As String = run.xMap.Layers(i).LegendText

                            '----------Points-----------
                            For Each Layer As IMapPointLayer In run.xMap.GetPointLayers()
                                If Layer.LegendText.ToString = selectedlayer Then
                                    FeatureType = "Point"
                                    fs = Layer.DataSet
                                    lpoint = Layer
                                    Exit For
                                End If
                            Next

                            '---------Lines-----------
                            For Each Layer As IMapLineLayer In run.xMap.GetLineLayers()
                                If Layer.LegendText.ToString = selectedlayer Then
                                    FeatureType = "Line"
                                    fs = Layer.DataSet
                                    lline = Layer
                                    Exit For
                                End If
                            Next


                            '---------Polygons--------
                            For Each Layer As IMapPolygonLayer In run.xMap.GetPolygonLayers()
                                If Layer.LegendText.ToString = selectedlayer Then
                                    FeatureType = "Polygon"
                                    fs = Layer.DataSet
                                    lpolygon = Layer
                                    Exit For
                                End If
                            Next

                            '--------------
                            If Not IsNothing(fs) Then
                                Dim export As String = ExportOneLayer()
                                ' One failing layer abandons the whole export, even if earlier
                                ' layers were already appended.
                                If IsNothing(export) Then Return
                                fsb.Append(export.TrimEnd(vbCr))
                            End If

                        End If
                    Next
                End If
                ' After the trimming in ExportOneLayer and above, the last character is the comma
                ' after the final feature, or the line break after "[" when none was written.
                fsb.Remove(fsb.Length - 1, 1) 'odstranenie poslednej ciarky
                ' Closes the features array and the collection object opened in the header.
                fsb.Append("]}")

                ' The user has already confirmed the overwrite through OverwritePrompt, so the old
                ' file is removed without asking again, once the new content is built.
                If File.Exists(dialog.FileName) Then
                    File.Delete(dialog.FileName)
                End If
                ' Append is False, and the StreamWriter writes UTF-8 by default.
                Dim sw As New StreamWriter(dialog.FileName, False)
                sw.Write(fsb.ToString)
                sw.Flush()
                sw.Dispose()

                MessageBox.Show("New JSON file was saved.", "Export Finished", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the features of the current layer from FeatureType, fs and the matching layer field,
    ''' each feature as one object followed by ",CRLF". On any exception it shows the message and
    ''' returns Nothing.
    ''' </summary>
    Private Function ExportOneLayer() As String
        Try
            '----------
            Dim fsb As New Text.StringBuilder()

            Select Case FeatureType
                '----------------------------------------------------------------------
                Case "Point"
                    ' When run.isRegistered is False, the loop exits once i exceeds
                    ' run.MaxDemoCount, so at most MaxDemoCount + 1 features are written. With
                    ' MaxDemoCount 10, indexes 0 to 10 are exported.
                    For i As Integer = 0 To fs.Features.Count - 1
                        If run.isRegistered = False Then
                            If i > run.MaxDemoCount Then Exit For
                        End If
                        fsb.Append("{")
                        fsb.Append("""type"":""Feature"",")
                        ' The properties member is written only if at least one box is checked;
                        ' otherwise the feature has just type and geometry.
                        If chb_VisualCharacter.IsChecked = True Or chb_AtributeData.IsChecked = True Then
                            fsb.Append("""properties"": {")

                            '------- vizualizacne vlastnosti---------
                            If chb_VisualCharacter.IsChecked = True Then
                                ' DrawnStates is indexed by the feature index i, so each feature
                                ' gets the colour of its own category.
                                Dim color As Drawing.Color = lpoint.DrawnStates(i).Category.GetColor()
                                ' Argument 0 (alpha) is passed but not used by the format, so only
                                ' RGB is written; A=128, R=255, G=0, B=16 gives "#ff0010".
                                fsb.Append("""marker-color"":""" & String.Format("#{1:X2}{2:X2}{3:X2}", color.A, color.R, color.G, color.B).ToLower() & """,")
                                ' Marker size is fixed and does not follow the symbol size.
                                fsb.Append("""marker-size"":""small"",")
                            End If

                            '--------- atributove vlastnosti -------
                            If chb_AtributeData.IsChecked = True Then
                                ' Columns whose value is DBNull are skipped, so that key is left
                                ' out of the feature and not written as null.
                                For j As Integer = 0 To fs.DataTable.Columns.Count - 1
                                    If IsDBNull(fs.Features(i).DataRow(j)) = False Then
                                        ' Backslashes are escaped before quotes, so the
                                        ' backslashes added for quotes are not doubled; a"b\
                                        ' becomes a\"b\\.
                                        Dim name As String = fs.DataTable.Columns(j).ColumnName.Replace("\", "\\").Replace("""", "\""")
                                        Dim IsNum As Boolean = False

                                        ' IsNumeric also accepts numeric strings and Booleans, so
                                        ' those two types are excluded next; the string "42" stays
                                        ' quoted, while the integer 42 is written bare.
                                        If IsNumeric(fs.Features(i).DataRow(j)) = True Then
                                            IsNum = Not TypeOf fs.Features(i).DataRow(j) Is String And Not TypeOf fs.Features(i).DataRow(j) Is Boolean
                                        End If

                                        If IsNum = True Then
                                            ' Invariant culture keeps a dot as the decimal
                                            ' separator, so 3.5 is written as 3.5 even where the
                                            ' current culture uses a comma.
                                            fsb.Append("""" & name + """:" & Convert.ToString(fs.Features(i).DataRow(j), Globalization.CultureInfo.InvariantCulture) & ",")
                                        Else
                                            fsb.Append("""" & name + """:""" & fs.Features(i).DataRow(j).ToString.Replace("\", "\\").Replace("""", "\""") & """" & ",")
                                        End If
                                    End If
                                Next
                            End If
                            ' Drops the comma after the last property, if any, before closing the
                            ' properties object.
                            If fsb.Chars(fsb.Length - 1) = ","c Then fsb.Remove(fsb.Length - 1, 1)
                            fsb.Append("},")
                        End If


                        '----geometria----
                        fsb.Append("""geometry"":{""type"":""Point"",""coordinates"":")
                        ' A point feature writes only its first coordinate. Replacing commas turns
                        ' a culture-formatted "12,5" into "12.5".
                        fsb.Append("[" & fs.Features.Item(i).Coordinates(0).X.ToString.Replace(",", ".") & "," & fs.Features.Item(i).Coordinates(0).Y.ToString.Replace(",", ".") & "]")
                        ' Closes the geometry and feature objects; the comma and CRLF separate
                        ' this feature from the next one.
                        fsb.Append("}}," & vbCrLf)
                    Next
                    '----------------------------------------------------------------------
                Case "Line"
                    For i As Integer = 0 To fs.Features.Count - 1
                        If run.isRegistered = False Then
                            If i > run.MaxDemoCount Then Exit For
                        End If

                        fsb.Append("{")
                        fsb.Append("""type"":""Feature"",")
                        If chb_VisualCharacter.IsChecked = True Or chb_AtributeData.IsChecked = True Then
                            fsb.Append("""properties"": {")

                            '-------vizualizacne vlastnosti-------
                            If chb_VisualCharacter.IsChecked = True Then
                                'color
                                Dim color As Drawing.Color = lline.DrawnStates(i).Category.GetColor()
                                ' Same RGB-only format as the point colour, with alpha written
                                ' separately as opacity.
                                fsb.Append("""stroke"":""" & String.Format("#{1:X2}{2:X2}{3:X2}", color.A, color.R, color.G, color.B).ToLower() & """,")
                                ' Opacity is alpha scaled to 0 to 1 and rounded to two places;
                                ' alpha 128 gives 0.5.
                                fsb.Append("""stroke-opacity"":" & Math.Round(color.A / 255, 2).ToString(Globalization.CultureInfo.InvariantCulture) & ",")
                                'width
                                Dim sym As LineSymbolizer
                                Dim mystroke As IStroke
                                sym = lline.DrawnStates(i).Category.Symbolizer
                                ' Only the first stroke of the symbolizer is used.
                                mystroke = sym.Strokes(0)
                                Dim width As Double = 1
                                ' Any stroke style other than Simple keeps the default width 1.
                                If mystroke.StrokeStyle = StrokeStyle.Simple Then
                                    Dim myd As SimpleStroke = mystroke
                                    width = myd.Width
                                End If
                                fsb.Append("""stroke-width"":" & width.ToString(Globalization.CultureInfo.InvariantCulture) & ",")
                            End If

                            '-------atributove vlastnosti--------
                            If chb_AtributeData.IsChecked = True Then
                                For j As Integer = 0 To fs.DataTable.Columns.Count - 1
                                    If IsDBNull(fs.Features(i).DataRow(j)) = False Then
                                        Dim name As String = fs.DataTable.Columns(j).ColumnName.Replace("\", "\\").Replace("""", "\""")
                                        Dim IsNum As Boolean = False

                                        If IsNumeric(fs.Features(i).DataRow(j)) = True Then
                                            IsNum = Not TypeOf fs.Features(i).DataRow(j) Is String And Not TypeOf fs.Features(i).DataRow(j) Is Boolean
                                        End If

                                        If IsNum = True Then
                                            fsb.Append("""" & name + """:" & Convert.ToString(fs.Features(i).DataRow(j), Globalization.CultureInfo.InvariantCulture) & ",")
                                        Else
                                            fsb.Append("""" & name + """:""" & fs.Features(i).DataRow(j).ToString.Replace("\", "\\").Replace("""", "\""") & """" & ",")
                                        End If
                                    End If
                                Next
                            End If
                            If fsb.Chars(fsb.Length - 1) = ","c Then fsb.Remove(fsb.Length - 1, 1)
                            fsb.Append("},")
                        End If

                        '----geometria----
                        fsb.Append("""geometry"":{""type"":""" & If(fs.Features(i).NumGeometries > 1, "MultiLineString", "LineString") & """,""coordinates"":[")
                        ' Each part of a multi-part line is written as its own array of points.
                        For p As Integer = 0 To fs.Features(i).NumGeometries - 1
                            ' Two parts of two points each give [[[x,y],[x,y]],[[x,y],[x,y]]],
                            ' while a single part gives [[x,y],[x,y]].
                            Dim part As IBasicGeometry = fs.Features(i).BasicGeometry.GetBasicGeometryN(p)
                            If fs.Features(i).NumGeometries > 1 Then fsb.Append("[")
                            For j As Integer = 0 To part.Coordinates.Count - 1
                                fsb.Append("[" & part.Coordinates(j).X.ToString.Replace(",", ".") & "," & part.Coordinates(j).Y.ToString.Replace(",", ".") & "],")
                            Next
                            ' Removes the comma after the last point of this part.
                            fsb.Remove(fsb.Length - 1, 1)
                            If fs.Features(i).NumGeometries > 1 Then fsb.Append("],")
                        Next
                        ' Removes the comma after the last part's closing bracket, which is only
                        ' written in the multi-part case.
                        If fs.Features(i).NumGeometries > 1 Then fsb.Remove(fsb.Length - 1, 1)
                        fsb.Append("]")
                        fsb.Append("}}," & vbCrLf)
                    Next
                    '-----------------------------------------------------------------------
                Case "Polygon"
                    For i As Integer = 0 To fs.Features.Count - 1
                        If run.isRegistered = False Then
                            If i > run.MaxDemoCount Then Exit For
                        End If

                        fsb.Append("{")
                        fsb.Append("""type"":""Feature"",")
                        If chb_VisualCharacter.IsChecked = True Or chb_AtributeData.IsChecked = True Then
                            fsb.Append("""properties"": {")

                            '-------------vizualizacne vlastnosti---------
                            If chb_VisualCharacter.IsChecked = True Then
                                'color stroke
                                Dim fillcolor As Drawing.Color = lpolygon.DrawnStates(i).Category.GetColor()
                                ' Fill colour comes from the category, while stroke colour and
                                ' width come from the outline symbolizer.
                                Dim polsymb As PolygonSymbolizer = lpolygon.DrawnStates(i).Category.Symbolizer
                                Dim outline As Double = polsymb.GetOutlineWidth()
                                Dim strokecolor As Drawing.Color = polsymb.OutlineSymbolizer.GetFillColor()
                                fsb.Append("""stroke"":""" & String.Format("#{1:X2}{2:X2}{3:X2}", strokecolor.A, strokecolor.R, strokecolor.G, strokecolor.B).ToLower() & """,")
                                fsb.Append("""stroke-opacity"":" & Math.Round(strokecolor.A / 255, 2).ToString(Globalization.CultureInfo.InvariantCulture) & ",")
                                fsb.Append("""stroke-width"":" & outline.ToString(Globalization.CultureInfo.InvariantCulture) & ",")
                                ' Fill uses the same RGB-only format, and its alpha goes to
                                ' fill-opacity; alpha 255 gives 1.
                                fsb.Append("""fill"":""" & String.Format("#{1:X2}{2:X2}{3:X2}", fillcolor.A, fillcolor.R, fillcolor.G, fillcolor.B).ToLower() & """,")
                                fsb.Append("""fill-opacity"":" & Math.Round(fillcolor.A / 255, 2).ToString(Globalization.CultureInfo.InvariantCulture) & ",")
                            End If

                            '---------------atributove vlastnosti---
                            If chb_AtributeData.IsChecked = True Then
                                For j As Integer = 0 To fs.DataTable.Columns.Count - 1
                                    If IsDBNull(fs.Features(i).DataRow(j)) = False Then
                                        Dim name As String = fs.DataTable.Columns(j).ColumnName.Replace("\", "\\").Replace("""", "\""")
                                        Dim IsNum As Boolean = False
                                        If IsNumeric(fs.Features(i).DataRow(j)) = True Then
                                            IsNum = Not TypeOf fs.Features(i).DataRow(j) Is String And Not TypeOf fs.Features(i).DataRow(j) Is Boolean
                                        End If

                                        If IsNum = True Then
                                            fsb.Append("""" & name + """:" & Convert.ToString(fs.Features(i).DataRow(j), Globalization.CultureInfo.InvariantCulture) & ",")
                                        Else
                                            fsb.Append("""" & name + """:""" & fs.Features(i).DataRow(j).ToString.Replace("\", "\\").Replace("""", "\""") & """" & ",")
                                        End If
                                    End If
                                Next
                            End If
                            If fsb.Chars(fsb.Length - 1) = ","c Then fsb.Remove(fsb.Length - 1, 1)
                            fsb.Append("},")
                        End If

                        '----geometria----
                        fsb.Append("""geometry"":{""type"":""" & If(fs.Features(i).NumGeometries > 1, "MultiPolygon", "Polygon") & """,""coordinates"":")
                        Try
                            ' Rings are read through the shape's geometry, and each part is cast
                            ' to Polygon.
                            Dim ts As Shape = fs.Features(i).ToShape()
                            ' A multipolygon's coordinates are an array of its parts' ring arrays.
                            Dim parts As String = ""
                            For p As Integer = 0 To ts.ToGeometry().NumGeometries - 1
                                Dim json As String = ""
                                Dim pol As Polygon = ts.ToGeometry().GetBasicGeometryN(p)
                                ' Each ring point is followed by ", ", and the last separator is
                                ' cut on the next line by dropping two characters.
                                For j As Integer = 0 To pol.ExteriorRing.Coordinates.Count - 1
                                    json += "[" & pol.ExteriorRing.Coordinates(j).X.ToString.Replace(",", ".") & "," & pol.ExteriorRing.Coordinates(j).Y.ToString.Replace(",", ".") & "], "
                                Next
                                ' The exterior ring becomes one array of positions, [[x,y], [x,y],
                                ' ...].
                                json = "[" & json.Substring(0, json.Length - 2) & "]"

                                '-----
                                Dim jsonholes As String = ""
                                ' Each hole becomes its own ring array in the same format,
                                ' separated by ", ".
                                For j As Integer = 0 To pol.NumHoles - 1
                                    jsonholes += "["
                                    For k As Integer = 0 To pol.Holes(j).Coordinates.Count - 1
                                        jsonholes += "[" & pol.Holes(j).Coordinates(k).X.ToString.Replace(",", ".") & "," & pol.Holes(j).Coordinates(k).Y.ToString.Replace(",", ".") & "], "
                                    Next
                                    jsonholes = jsonholes.Substring(0, jsonholes.Length - 2)
                                    jsonholes &= "], "
                                Next
                                ' The polygon's coordinates are the exterior ring followed by any
                                ' holes, as in [[exterior], [hole1]]; without holes the result is
                                ' just [[exterior]].
                                If jsonholes.Length > 0 Then
                                    jsonholes = jsonholes.Substring(0, jsonholes.Length - 2)
                                    json = "[" & json & ", " & jsonholes & "]"
                                Else
                                    json = "[" & json & "]"
                                End If
                                parts &= json & ", "
                            Next
                            ' Drops the ", " after the last part; a multipolygon then gets one
                            ' more bracket level around its parts.
                            parts = parts.Substring(0, parts.Length - 2)
                            fsb.Append(If(ts.ToGeometry().NumGeometries > 1, "[" & parts & "]", parts))


                        Catch ex As Exception
                            ' A feature whose rings can not be read ends the export with its
                            ' error, and no file is written.
                            Throw
                        End Try
                        fsb.Remove(fsb.Length - 1, 1)
                        fsb.Append("]")
                        ' Closes the geometry and feature objects in the same way as the point and
                        ' line branches.
                        fsb.Append("}}," & vbCrLf)
                    Next
            End Select
            ' Only the final LF of the last feature's CRLF is removed here. The caller strips the
            ' CR, so the block ends with a bare comma and blocks from several layers join with
            ' that comma. A layer without features gives an empty block.
            If fsb.Length > 0 Then fsb.Remove(fsb.Length - 1, 1)

            ' Points, lines and polygons all end the same way, so callers can join blocks from
            ' several layers directly.
            Return fsb.ToString()
            '-------------------
        Catch ex As Exception
            ' Falling out of the Catch returns Nothing, which the caller takes as the signal to
            ' stop without saving.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Only index 0 (single layer) needs cb_Layer; any other mode disables it. Changes before the
    ''' first load finishes are ignored.
    ''' </summary>
    Private Sub cb_ExportMode_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles cb_ExportMode.SelectionChanged
        If Not firstLoad Then
            If cb_ExportMode.SelectedIndex = 0 Then
                cb_Layer.IsEnabled = True
            Else
                cb_Layer.IsEnabled = False
            End If
        End If
    End Sub
End Class
