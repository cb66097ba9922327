' Copies the features of one map layer into a new layer, keeping only those that touch a feature
' of a second layer, and can cut lines and polygons to the second layer's polygons. On load the
' window lists the legend texts of all point, line and polygon layers in run.xMap. Choosing a
' source layer fills the comparing list with the other layers and stores the source's feature set
' and geometry type in fs and FeatureType. Choosing a comparing layer stores fs2 and FeatureType2.
' Button_Click reads this shared state, builds the result with the map's projection and the
' source's columns, and adds it to the map under the name from txt_Name.
Imports DotSpatial.Controls
Imports DotSpatial.Data
Imports DotSpatial.Symbology
Imports DotSpatial.Topology
Imports System.Windows
Imports System.Windows.Controls

Public Class win_ClipLayer
    ''' <summary>
    ''' Stays True until the first Loaded run has filled cb_Layer. While it is True both selection
    ''' handlers do nothing, and after that it stops later Loaded events from refilling the list.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Holds "Point", "Line" or "Polygon" for the layer chosen in cb_Layer and is set together with
    ''' fs. Button_Click branches on it, and any other value makes the click do nothing after
    ''' validation.
    ''' </summary>
    Dim FeatureType As String
    Dim fs As IFeatureSet

    ''' <summary>
    ''' Geometry type of the comparing layer. It is reset when the source changes, and shapes are
    ''' cut only when it is "Polygon".
    ''' </summary>
    Dim FeatureType2 As String
    Dim fs2 As IFeatureSet

    ''' <summary>
    ''' Checks the three inputs, then runs the branch for FeatureType. Each branch copies column
    ''' names and types in order, so attribute values can later be copied by index. An exception
    ''' thrown before Layers.Add shows its message and adds nothing to the map.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Try
            If cb_Layer.SelectedIndex = -1 Then
                Forms.MessageBox.Show("Select layer for clipping.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                Exit Sub
            End If

            If cb_ByLayer.SelectedIndex = -1 Then
                Forms.MessageBox.Show("Select comparing layer for clipping.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                Exit Sub
            End If

            If txt_Name.Text = "" Then
                Forms.MessageBox.Show("Define name of new layer.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Points are never cut. A match copies only a point and its attributes.
            If FeatureType = "Point" Then
                Dim new_Layer As New FeatureSet(DotSpatial.Topology.FeatureType.Point)
                new_Layer.Projection = run.xMap.Projection

                Dim Ap_Layer As MapPointLayer

                For i As Integer = 0 To fs.DataTable.Columns.Count - 1
                    new_Layer.DataTable.Columns.Add(New DataColumn(fs.DataTable.Columns(i).ColumnName, fs.DataTable.Columns(i).DataType))
                Next

                For k As Integer = 0 To fs.Features.Count - 1
                    For l As Integer = 0 To fs2.Features.Count - 1

                        ' Each source feature is tested against every comparing feature. Because
                        ' of the Exit For, only the first feature it touches is used, and each
                        ' source feature is copied at most once. When lines or polygons are cut,
                        ' each comparing polygon they touch gives its own piece.
                        If fs.Features(k).Intersects(fs2.Features(l)) Then
                            ' Only Coordinates(0) is read, so a source feature with several
                            ' coordinates gives a single point.
                            Dim selectedPoint As New DotSpatial.Topology.Point
                            selectedPoint.X = fs.Features(k).Coordinates(0).X
                            selectedPoint.Y = fs.Features(k).Coordinates(0).Y

                            Dim newFeature As IFeature = new_Layer.AddFeature(selectedPoint)

                            ' Index i reaches the same column in both rows because new_Layer's
                            ' columns were added in fs's order.
                            newFeature.DataRow.BeginEdit()
                            For i As Integer = 0 To fs.DataTable.Columns.Count - 1
                                newFeature.DataRow(i) = fs.Features(k).DataRow(i)
                            Next
                            newFeature.DataRow.AcceptChanges()

                            Exit For

                        End If
                    Next

                Next

                If txt_Name.Text = "" Then
                    new_Layer.Name = "New_Layer"
                Else
                    new_Layer.Name = txt_Name.Text
                End If

                ' Layers.Add returns the layer the map creates for the feature set. The cast
                ' relies on new_Layer being a Point set, and LegendText is set so this window can
                ' find the layer by name later.
                Ap_Layer = CType(run.xMap.Layers.Add(new_Layer), MapPointLayer)
                Ap_Layer.LegendText = new_Layer.Name

                MessageBox.Show("Processing was sucessfully finished. New layer includes " & new_Layer.Features.Count & " points.",
                                "Process Completed", MessageBoxButton.OK, MessageBoxImage.Information)

            ElseIf FeatureType = "Line" Then

                Dim new_Layer As New FeatureSet(DotSpatial.Topology.FeatureType.Line)
                new_Layer.Projection = run.xMap.Projection

                Dim Ln_layer As MapLineLayer

                For i As Integer = 0 To fs.DataTable.Columns.Count - 1
                    new_Layer.DataTable.Columns.Add(New DataColumn(fs.DataTable.Columns(i).ColumnName, fs.DataTable.Columns(i).DataType))
                Next

                For k As Integer = 0 To fs.Features.Count - 1
                    For l As Integer = 0 To fs2.Features.Count - 1

                        If fs.Features(k).Intersects(fs2.Features(l)) Then
                            Dim newLineString As IGeometry

                            ' A line is cut only when chb_Clip is checked and the comparing layer
                            ' holds polygons. For example, with cutting on, a line that crosses
                            ' two polygons gives two features, each the part inside one polygon,
                            ' and both carry the same attributes. With cutting off the same line
                            ' is copied once, whole.
                            If chb_Clip.IsChecked = True AndAlso FeatureType2 = "Polygon" Then
                                ' The intersection is kept as it is, so a result made of several
                                ' parts stays a multi-part line.
                                newLineString = fs.Features(k).Intersection(fs2.Features(l)).BasicGeometry
                            Else
                                newLineString = fs.Features(k).BasicGeometry
                            End If

                            ' An intersection that is only a point has no length and is skipped.
                            If newLineString.Length > 0 Then
                                Dim newFeature As IFeature = new_Layer.AddFeature(newLineString)

                                newFeature.DataRow.BeginEdit()
                                For i As Integer = 0 To fs.DataTable.Columns.Count - 1
                                    newFeature.DataRow(i) = fs.Features(k).DataRow(i)
                                Next
                                newFeature.DataRow.AcceptChanges()
                            End If

                            ' Without cutting, the loop stops at the first feature the line
                            ' touches so the line is not copied twice. With cutting it goes on, so
                            ' every polygon the line touches adds its own piece.
                            If chb_Clip.IsChecked = False OrElse FeatureType2 <> "Polygon" Then Exit For

                        End If
                    Next

                Next

                If txt_Name.Text = "" Then
                    new_Layer.Name = "New_Layer"
                Else
                    new_Layer.Name = txt_Name.Text
                End If

                ' The cast to MapLineLayer holds because new_Layer was created as a Line set.
                Ln_layer = CType(run.xMap.Layers.Add(new_Layer), MapLineLayer)
                Ln_layer.LegendText = new_Layer.Name

                MessageBox.Show("Processing was sucessfully finished. New layer includes " & new_Layer.Features.Count & " Lines.",
                                "Process Completed", MessageBoxButton.OK, MessageBoxImage.Information)

            ElseIf FeatureType = "Polygon" Then

                ' Follows the line branch step for step, but a piece is kept by its area instead
                ' of its length.
                Dim new_Layer As New FeatureSet(DotSpatial.Topology.FeatureType.Polygon)
                new_Layer.Projection = run.xMap.Projection

                Dim Ap_Layer As MapPolygonLayer

                For i As Integer = 0 To fs.DataTable.Columns.Count - 1
                    new_Layer.DataTable.Columns.Add(New DataColumn(fs.DataTable.Columns(i).ColumnName, fs.DataTable.Columns(i).DataType))
                Next

                For k As Integer = 0 To fs.Features.Count - 1
                    For l As Integer = 0 To fs2.Features.Count - 1

                        If fs.Features(k).Intersects(fs2.Features(l)) Then
                            Dim newArea As IGeometry

                            ' For example, a 10 by 10 source square that overlaps a comparing
                            ' square in a 5 by 10 strip gives, with cutting on, a piece of area
                            ' 50. With cutting off the whole square, area 100, is copied.
                            If chb_Clip.IsChecked = True AndAlso FeatureType2 = "Polygon" Then
                                ' The intersection is kept as it is, with its holes and parts.
                                newArea = fs.Features(k).Intersection(fs2.Features(l)).BasicGeometry
                            Else
                                newArea = fs.Features(k).BasicGeometry
                            End If

                            ' An intersection that is only an edge or a point has no area and is
                            ' skipped.
                            If newArea.Area > 0 Then
                                Dim newFeature As IFeature = new_Layer.AddFeature(newArea)

                                newFeature.DataRow.BeginEdit()
                                For i As Integer = 0 To fs.DataTable.Columns.Count - 1
                                    newFeature.DataRow(i) = fs.Features(k).DataRow(i)
                                Next
                                newFeature.DataRow.AcceptChanges()
                            End If

                            ' Same stopping rule as for lines: one copy when not cutting, one
                            ' piece per touching polygon when cutting.
                            If chb_Clip.IsChecked = False OrElse FeatureType2 <> "Polygon" Then Exit For

                        End If
                    Next

                Next

                If txt_Name.Text = "" Then
                    new_Layer.Name = "New_Layer"
                Else
                    new_Layer.Name = txt_Name.Text
                End If

                ' The cast to MapPolygonLayer holds because new_Layer was created as a Polygon
                ' set.
                Ap_Layer = CType(run.xMap.Layers.Add(new_Layer), MapPolygonLayer)
                Ap_Layer.LegendText = new_Layer.Name

                MessageBox.Show("Processing was sucessfully finished. New layer includes " & new_Layer.Features.Count & " Polygons.",
                                "Process Completed", MessageBoxButton.OK, MessageBoxImage.Information)

            End If

        Catch ex As Exception
            Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs its body only on the first load. When the map has no point, line or polygon layers the
    ''' whole window is disabled, so no selection can follow.
    ''' </summary>
    Private Sub win_ClipLayer_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            If firstLoad = True Then

                Dim apList As New List(Of String)

                ' Names are gathered by type and then sorted, so the list is alphabetical and not
                ' grouped by type.
                For Each lyr As IMapPointLayer In run.xMap.GetPointLayers
                    apList.Add(lyr.LegendText.ToString)
                Next
                For Each lyr As IMapLineLayer In run.xMap.GetLineLayers
                    apList.Add(lyr.LegendText.ToString)
                Next
                For Each lyr As IMapPolygonLayer In run.xMap.GetPolygonLayers
                    apList.Add(lyr.LegendText.ToString)
                Next

                If apList.Count > 0 Then
                    apList.Sort()
                    cb_Layer.ItemsSource = apList
                    ' No source is preselected, so the user's first choice is what raises
                    ' cb_Layer_SelectionChanged.
                    cb_Layer.SelectedIndex = -1
                Else
                    Forms.MessageBox.Show("No vector layer is available in map.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                    Me.IsEnabled = False
                End If

                ' Set even when no layers were found, which lets the selection handlers run from
                ' here on.
                firstLoad = False
            End If

        Catch ex As Exception
            Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the comparing list each time the source changes and works out the source's feature
    ''' set from its legend text.
    ''' </summary>
    Private Sub cb_Layer_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged
        Try
            If firstLoad = False Then

                ' Clearing the list and fs2 stops a comparing layer picked for the previous source
                ' from being used. Any SelectionChanged this raises on cb_ByLayer finds
                ' SelectedItem Nothing and is skipped.
                cb_ByLayer.ItemsSource = Nothing
                fs2 = Nothing
                FeatureType2 = ""

                Dim apList As New List(Of String)

                For Each lyr As IMapPointLayer In run.xMap.GetPointLayers
                    ' Every layer whose legend text equals the source's is left out, so a source
                    ' is never offered as its own comparing layer.
                    If Not lyr.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        apList.Add(lyr.LegendText.ToString)
                    End If
                Next
                For Each lyr As IMapLineLayer In run.xMap.GetLineLayers
                    If Not lyr.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        apList.Add(lyr.LegendText.ToString)
                    End If
                Next
                For Each lyr As IMapPolygonLayer In run.xMap.GetPolygonLayers
                    If Not lyr.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        apList.Add(lyr.LegendText.ToString)
                    End If
                Next

                ' When no other layer exists, cb_ByLayer stays empty, and Button_Click then asks
                ' for a comparing layer.
                If apList.Count > 0 Then
                    apList.Sort()
                    cb_ByLayer.ItemsSource = apList
                    cb_ByLayer.SelectedIndex = -1
                End If

                ' The point, line and polygon searches all run, and each match overwrites fs and
                ' FeatureType. So if layers of different types share a legend text, a polygon
                ' match wins over a line match, and a line match wins over a point match.
                For Each lyr As IMapPointLayer In run.xMap.GetPointLayers
                    If lyr.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                        FeatureType = "Point"
                        fs = lyr.DataSet
                        Exit For
                    End If
                Next

                For Each lyr As IMapLineLayer In run.xMap.GetLineLayers
                    If lyr.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                        FeatureType = "Line"
                        fs = lyr.DataSet
                        Exit For
                    End If
                Next

                For Each lyr As IMapPolygonLayer In run.xMap.GetPolygonLayers
                    If lyr.LegendText.ToString = cb_Layer.SelectedItem.ToString Then

                        FeatureType = "Polygon"
                        fs = lyr.DataSet
                        Exit For
                    End If
                Next

            End If

        Catch ex As Exception
            Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The null check skips the event raised when cb_Layer_SelectionChanged clears this list.
    ''' </summary>
    Private Sub cb_ByLayer_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_ByLayer.SelectionChanged
        Try
            If firstLoad = False AndAlso cb_ByLayer.SelectedItem IsNot Nothing Then

                For Each lyr As IMapPointLayer In run.xMap.GetPointLayers
                    If lyr.LegendText.ToString = cb_ByLayer.SelectedItem.ToString Then
                        FeatureType2 = "Point"

                        fs2 = lyr.DataSet
                        Exit For
                    End If
                Next

                For Each lyr As IMapLineLayer In run.xMap.GetLineLayers
                    If lyr.LegendText.ToString = cb_ByLayer.SelectedItem.ToString Then
                        FeatureType2 = "Line"

                        fs2 = lyr.DataSet
                        Exit For
                    End If
                Next

                ' As with the source, a later match overwrites earlier ones, so a polygon layer
                ' with the chosen legend text decides fs2 and FeatureType2.
                For Each lyr As IMapPolygonLayer In run.xMap.GetPolygonLayers
                    If lyr.LegendText.ToString = cb_ByLayer.SelectedItem.ToString Then
                        FeatureType2 = "Polygon"

                        fs2 = lyr.DataSet
                        Exit For
                    End If
                Next

            End If

        Catch ex As Exception
            Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try
    End Sub
End Class
