' Builds buffer polygons around the features of a vector layer chosen from the main map and adds
' the result to that map as a new polygon layer. On load, the window fills the layer combo box
' with the legend names of every point, line and polygon layer. Choosing an entry looks the name
' up again and keeps that layer's feature set in fs. The OK handler reads fs and makes either one
' buffer per feature, with its attributes, or a single buffer around the convex hull of all
' vertices.
Imports System.Windows

Public Class win_CreateBuffer

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes, so the list is built once and selection
    ''' events raised while it is being filled are ignored.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Dim FeatureType As String
    ''' <summary>
    ''' Feature set of the layer chosen in cb_Layer; Button_Click buffers it.
    ''' </summary>
    Dim fs As DotSpatial.Data.IFeatureSet

    Sub New()
        InitializeComponent()

    End Sub

    Private Sub Button_Click(sender As Object, e As Windows.RoutedEventArgs)

        Try
            ' -1 is the unselected state that the Loaded handler sets, so a layer must be picked
            ' before any geometry work starts.
            If cb_Layer.SelectedIndex = -1 Then
                System.Windows.Forms.MessageBox.Show("Select layer for clipping.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error) : Exit Sub
            End If
            If Not IsNumeric(txt_BufferDistance.Text) Then
                System.Windows.Forms.MessageBox.Show("Bufer distance must be a number.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error) : Exit Sub
            End If

            If txt_Name.Text = "" Then
                System.Windows.Forms.MessageBox.Show("Define name of new layer.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error) : Exit Sub
            End If

            ' Output is always polygons, whatever the source type, and uses the map's projection
            ' so that it lines up with the other layers.
            Dim bufferFeatureSet As New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Polygon)
            bufferFeatureSet.Projection = run.xMap.Projection
            Dim bufferLayer As DotSpatial.Controls.MapPolygonLayer
            ' Unchecked gives one buffer per source feature; checked gives one buffer around the
            ' whole layer.
            Select Case (chb_LayerBuffer.IsChecked = False)

                Case True
                    'kazdy bod vlastny buffer

                    For i = 0 To fs.DataTable.Columns.Count - 1
                        ' Same names and types in the same order, so attribute values can be
                        ' copied below by column index.
                        bufferFeatureSet.DataTable.Columns.Add(New DataColumn(fs.DataTable.Columns(i).ColumnName, fs.DataTable.Columns(i).DataType))
                    Next

                    For i = 0 To fs.Features.Count - 1
                        Dim Cordinates As New List(Of DotSpatial.Topology.Coordinate)
                        ' CDbl is reached only after IsNumeric has accepted the text.
                        Dim bufferShape = DotSpatial.Data.FeatureExt.Buffer(fs.Features(i), CDbl(txt_BufferDistance.Text))
                        Cordinates.AddRange(bufferShape.Coordinates)
                        ' A buffer with no coordinates, for example a point buffered by zero or a
                        ' negative distance, adds no feature, so the output can hold fewer
                        ' polygons than the source has features.
                        If Cordinates.Count > 0 Then
                            ' The buffer is kept as it is, with its holes and parts.
                            Dim buffer = bufferShape.BasicGeometry
                            Dim bufferFeature = bufferFeatureSet.AddFeature(buffer)
                            ' Each value is copied by index j, which relies on the column order
                            ' made above; AcceptChanges then commits the edited row.
                            bufferFeature.DataRow.BeginEdit()
                            For j = 0 To fs.DataTable.Columns.Count - 1
                                bufferFeature.DataRow(j) = fs.Features(i).DataRow(j)
                            Next
                            bufferFeature.DataRow.AcceptChanges()
                        End If
                    Next

                Case Else
                    'okolo obecneho konveknehe obalu

                    'Konversia na rozhranie ivi
                    Dim X As New List(Of NetTopologySuite.Geometries.Coordinate)
                    ' NetTopologySuite's ConvexHull takes its own coordinates, so every vertex is
                    ' copied across. Only X and Y are kept.
                    For i = 0 To fs.Features.Count - 1
                        ' Vertices of every part and ring are pooled; source attributes are not
                        ' carried into this result.
                        For j = 0 To fs.Features(i).Coordinates.Count - 1
                            X.Add(New NetTopologySuite.Geometries.Coordinate(fs.Features(i).Coordinates(j).X, fs.Features(i).Coordinates(j).Y))
                        Next
                    Next

                    Dim pm = New NetTopologySuite.Geometries.PrecisionModel(NetTopologySuite.Geometries.PrecisionModels.Floating)
                    ' Floating precision with SRID 0; the projection is set on the DotSpatial
                    ' feature set, not here.
                    Dim gf = New NetTopologySuite.Geometries.GeometryFactory(pm, 0)
                    Dim cnvhull = New NetTopologySuite.Algorithm.ConvexHull(X.ToArray, gf)
                    Dim convexhull = cnvhull.GetConvexHull
                    Dim fst As New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Polygon)
                    fst.Projection = run.xMap.Projection
                    Dim cords As New List(Of DotSpatial.Topology.Coordinate)
                    ' The hull is copied back vertex by vertex into DotSpatial coordinates so that
                    ' DotSpatial's Buffer can be used.
                    For j = 0 To convexhull.NumPoints - 1
                        cords.Add(New DotSpatial.Topology.Coordinate(convexhull.Coordinates(j).X, convexhull.Coordinates(j).Y))
                    Next
                    Dim konv As New DotSpatial.Topology.Polygon(cords)
                    fst.AddFeature(konv)


                    Dim Cordinates As New List(Of DotSpatial.Topology.Coordinate)
                    ' Only the one hull feature exists, so index 0 is the whole layer's outline.
                    Cordinates.AddRange(DotSpatial.Data.FeatureExt.Buffer(fst.Features(0), CDbl(txt_BufferDistance.Text)).Coordinates)
                    If Cordinates.Count > 0 Then
                        ' All coordinates of the buffer become a single outer ring, so the result
                        ' holds at most one polygon.
                        Dim b As New DotSpatial.Topology.Polygon(Cordinates)
                        bufferFeatureSet.AddFeature(b)

                    End If

            End Select

            ''definsany užívatelom

            If txt_Name.Text = "" Then
                bufferFeatureSet.Name = "New_Layer"
            Else
                bufferFeatureSet.Name = txt_Name.Text
            End If

            ' The returned layer is typed as a polygon layer, which matches the feature type
            ' chosen above.
            bufferLayer = run.xMap.Layers.Add(bufferFeatureSet)
            ' The legend text equals the layer name, so the new layer can be listed by this name
            ' when a window like this one is loaded again.
            bufferLayer.LegendText = bufferFeatureSet.Name

            '' hotovo
            System.Windows.MessageBox.Show("Processing was sucessfully finished. New layer includes " & bufferFeatureSet.Features.Count & " polygons.", "Process Completed", MessageBoxButton.OK, MessageBoxImage.Information) : Exit Sub


        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub win_CreateBuffer_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try

            If firstLoad Then
                Dim List_layer As New List(Of String)

                ' Points, lines and polygons are gathered in that order, and the list is sorted
                ' below, so the combo box shows names alphabetically regardless of type.
                For Each pointLayer As DotSpatial.Controls.IMapPointLayer In run.xMap.GetPointLayers
                    List_layer.Add(pointLayer.LegendText.ToString)
                Next

                For Each polylineLayer As DotSpatial.Controls.IMapLineLayer In run.xMap.GetLineLayers
                    List_layer.Add(polylineLayer.LegendText.ToString)
                Next

                For Each polygonLayer As DotSpatial.Controls.IMapPolygonLayer In run.xMap.GetPolygonLayers
                    List_layer.Add(polygonLayer.LegendText.ToString)
                Next

                'pridelenie polozki combo boxu
                If List_layer.Count > 0 Then
                    List_layer.Sort()
                    cb_Layer.ItemsSource = List_layer
                    ' Leaves nothing selected, so the user has to choose a layer.
                    cb_Layer.SelectedIndex = -1
                Else
                    System.Windows.Forms.MessageBox.Show("No vector layer is available in map.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                    ' With no vector layers the whole window is disabled, which also prevents OK
                    ' from being pressed.
                    Me.IsEnabled = False
                End If

                firstLoad = False
            End If

        Catch ex As Exception
            Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cb_Layer_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged

        Try
            ' While firstLoad is True, events raised by filling the combo box are skipped, when
            ' SelectedItem may be Nothing.
            If firstLoad = False Then

                ' The three loops run in turn and each overwrites fs on a match, so if a point and
                ' a polygon layer share the name "Roads", the polygon layer wins; within one type,
                ' the first match is kept.
                For Each pointLayer As DotSpatial.Controls.IMapPointLayer In run.xMap.GetPointLayers
                    If pointLayer.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        FeatureType = "Point"
                        fs = pointLayer.DataSet
                        Exit For
                    End If
                Next

                For Each polylineLayer As DotSpatial.Controls.IMapLineLayer In run.xMap.GetLineLayers
                    If polylineLayer.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        FeatureType = "Line"
                        fs = polylineLayer.DataSet
                        Exit For
                    End If
                Next

                For Each polygonLayer As DotSpatial.Controls.IMapPolygonLayer In run.xMap.GetPolygonLayers
                    If polygonLayer.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        FeatureType = "Polygon"
                        fs = polygonLayer.DataSet
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try
    End Sub
End Class
