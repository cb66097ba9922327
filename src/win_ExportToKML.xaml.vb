' Lets the user export vector layers of the map to a KML file, either the one layer chosen in
' cb_Layer or every visible layer. The Loaded handler fills cb_Layer once with the legend texts of
' point, line and polygon layers. It disables the control when there are no such layers or the map
' is not in lat/lon. Choosing a layer looks it up by legend text and stores its feature set, its
' kind and the layer itself in shared fields. ExportOneLayer then reads those fields to write one
' Placemark per feature, and Button_Click wraps the returned fragments in a KML Document, writes
' the file and can open it.
Imports System.IO
Imports System.Text
Imports System.Windows.Controls
Imports DotSpatial.Symbology

''' <summary>
''' Interaction logic for win_ExportToKML.xaml
''' </summary>
Partial Public Class win_ExportToKML
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. Both SelectionChanged handlers ignore
    ''' events while it is True, so selection changes raised while the lists are being filled do
    ''' nothing.
    ''' </summary>
    Dim firstLoad As Boolean = True
    ''' <summary>
    ''' Holds "Point", "Line" or "Polygon" for the layer last matched by legend text. ExportOneLayer
    ''' picks its branch by this exact string, and any other value, including Nothing, matches no
    ''' branch.
    ''' </summary>
    Dim FeatureType As String
    ''' <summary>
    ''' Feature set of the last matched layer. Its Features and DataTable supply geometry and
    ''' attributes, indexed in step with the DrawnStates of the matching layer field below.
    ''' </summary>
    Dim fs As DotSpatial.Data.IFeatureSet

    ''' <summary>
    ''' ExportOneLayer reads only the field that matches FeatureType, for DrawnStates(i) styling;
    ''' the other two may still point to layers matched earlier.
    ''' </summary>
    Private lpoint As DotSpatial.Controls.IMapPointLayer
    Private lline As DotSpatial.Controls.IMapLineLayer
    Private lpolygon As DotSpatial.Controls.IMapPolygonLayer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on every Loaded event, which WPF can raise more than once for the same control, so the
    ''' real work is guarded by firstLoad.
    ''' </summary>
    Private Sub win_ExportToKML_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            If firstLoad Then
                ' Collects the legend texts of all three vector layer kinds into one list. These
                ' texts are the only key used later to find a layer again, so two layers with the
                ' same legend text cannot be told apart.
                Dim retList As New List(Of String)

                'Save to main layer list
                For Each l1 As DotSpatial.Controls.IMapPointLayer In run.xMap.GetPointLayers
                    retList.Add(l1.LegendText.ToString)
                Next
                For Each l2 As DotSpatial.Controls.IMapLineLayer In run.xMap.GetLineLayers
                    retList.Add(l2.LegendText.ToString)
                Next
                For Each l3 As DotSpatial.Controls.IMapPolygonLayer In run.xMap.GetPolygonLayers
                    retList.Add(l3.LegendText.ToString)
                Next

                If retList.Count > 0 Then
                    ' Sorting gives an alphabetical list regardless of layer kind. With
                    ' SelectedIndex -1 nothing is preselected, so a single-layer export needs an
                    ' explicit choice.
                    retList.Sort()
                    cb_Layer.ItemsSource = retList
                    cb_Layer.SelectedIndex = -1
                Else
                    MessageBox.Show("No vector layer is available in map.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Disabling the whole control blocks every button and combo box, since there
                    ' is nothing to export.
                    Me.IsEnabled = False
                End If

                'check projection
                If Not run.xMap.Projection.IsLatLon Then
                    ' Coordinates are later written as raw X and Y values, which KML reads as
                    ' longitude and latitude. A projected map would therefore give wrong
                    ' positions, so the control is disabled instead of reprojecting.
                    MessageBox.Show("For map data eport you need to set your map projection to Lat / Lon coordinates. You currently use " & run.xMap.Projection.ToString & " projection.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.IsEnabled = False
                End If

                'mark any form load event is done
                firstLoad = False
            End If
        Catch ex As Exception
            ' A failure here is shown but leaves firstLoad True, so the next Loaded event runs the
            ' whole setup again.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the chosen legend text to a layer and fills cb_Label with that layer's column
    ''' names. It also stores FeatureType, fs and the matching layer field for ExportOneLayer.
    ''' </summary>
    Private Sub cb_Layer_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged
        Try
            If firstLoad = False Then
                For Each lpointtmp As DotSpatial.Controls.IMapPointLayer In run.xMap.GetPointLayers
                    ' Layers are searched in the order point, line, polygon. Exit For keeps the
                    ' first match within one kind, but a later kind with the same legend text
                    ' overwrites FeatureType and fs, so a polygon layer wins over a line or point
                    ' layer of the same name.
                    If lpointtmp.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        cb_Label.Items.Clear()
                        For i = 0 To lpointtmp.DataSet.GetColumns.Count - 1
                            cb_Label.Items.Add(lpointtmp.DataSet.GetColumns(i).ColumnName)
                        Next
                        FeatureType = "Point"
                        fs = lpointtmp.DataSet
                        lpoint = lpointtmp
                        Exit For
                    End If
                Next
                For Each lline1 As DotSpatial.Controls.IMapLineLayer In run.xMap.GetLineLayers
                    If lline1.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        cb_Label.Items.Clear()
                        For i = 0 To lline1.DataSet.GetColumns.Count - 1
                            cb_Label.Items.Add(lline1.DataSet.GetColumns(i).ColumnName)
                        Next
                        FeatureType = "Line"
                        fs = lline1.DataSet
                        lline = lline1
                        Exit For
                    End If
                Next
                For Each lpolygon1 As DotSpatial.Controls.IMapPolygonLayer In run.xMap.GetPolygonLayers
                    If lpolygon1.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        cb_Label.Items.Clear()
                        For i = 0 To lpolygon1.DataSet.GetColumns.Count - 1
                            cb_Label.Items.Add(lpolygon1.DataSet.GetColumns(i).ColumnName)
                        Next
                        FeatureType = "Polygon"
                        fs = lpolygon1.DataSet
                        lpolygon = lpolygon1
                        Exit For
                    End If
                Next

                ' Resetting the label column means placemark names default to feature indices
                ' until the user picks a column of the newly chosen layer.
                cb_Label.SelectedIndex = -1

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the whole KML text in memory first and replaces the target file only afterwards, so
    ''' an exception while building leaves any existing file untouched.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try

            ' Only single-layer mode (index 0) needs a layer choice; the all-visible mode does not
            ' use cb_Layer.
            If cb_Layer.SelectedIndex = -1 And cb_ExportMode.SelectedIndex = 0 Then
                MessageBox.Show("Select any layer for export.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Dim shpFilter As String = "Google Earth File (*.KML)|*.kml"

            'create save dialog for KML file
            Dim savedialog As SaveFileDialog = New SaveFileDialog With {
                .Filter = shpFilter,
                .SupportMultiDottedExtensions = True, .DefaultExt = "kml"}

            With savedialog
                .FilterIndex = 1
                .OverwritePrompt = True
                .Title = "Export Map Layer"

                'set default file name
                .FileName = "Map"

                ' Cancelling the dialog skips everything below, so nothing is written.
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                    Dim doc As New System.Text.StringBuilder
                    ' The declared utf-8 encoding matches the StreamWriter below, whose default
                    ' encoding is UTF-8.
                    doc.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
                    doc.Append("" & vbCrLf & "<kml xmlns=""http://www.opengis.net/kml/2.2"">")
                    doc.Append("" & vbCrLf & "<Document  id=""root_doc"">")

                    ' Index 0 of cb_ExportMode means the layer chosen in cb_Layer, whose fs,
                    ' FeatureType and layer field were set when it was selected. Any other index
                    ' exports each visible layer.
                    If cb_ExportMode.SelectedIndex = 0 Then
                        'selected layer
                        doc.Append(ExportOneLayer)
                    Else
                        'all visible layers
                        For iLayer = run.xMap.Layers.Count - 1 To 0 Step -1
                            ' Walks the layers from the last index down to the first, so in the
                            ' KML they appear in reverse of their order in the Layers collection.
                            If run.xMap.Layers(iLayer).IsVisible Then
                                ' Cleared so that a visible layer whose legend text matches no
                                ' point, line or polygon layer is skipped by the IsNothing check
                                ' below. Without this, the previous layer's data would be exported
                                ' again.
                                fs = Nothing
                                Dim layerName As String = run.xMap.Layers(iLayer).LegendText
                                For Each lpointtmp As DotSpatial.Controls.IMapPointLayer In run.xMap.GetPointLayers
                                    If lpointtmp.LegendText.ToString = layerName Then
                                        ' Uses the same lookup as cb_Layer_SelectionChanged.
                                        ' Clearing cb_Label also drops its selection, so
                                        ' placemarks in this mode are named by feature index.
                                        cb_Label.Items.Clear()
                                        For i = 0 To lpointtmp.DataSet.GetColumns.Count - 1
                                            cb_Label.Items.Add(lpointtmp.DataSet.GetColumns(i).ColumnName)
                                        Next
                                        FeatureType = "Point"
                                        fs = lpointtmp.DataSet
                                        lpoint = lpointtmp
                                        Exit For
                                    End If
                                Next
                                For Each lline1 As DotSpatial.Controls.IMapLineLayer In run.xMap.GetLineLayers
                                    If lline1.LegendText.ToString = layerName Then
                                        cb_Label.Items.Clear()
                                        For i = 0 To lline1.DataSet.GetColumns.Count - 1
                                            cb_Label.Items.Add(lline1.DataSet.GetColumns(i).ColumnName)
                                        Next
                                        FeatureType = "Line"
                                        fs = lline1.DataSet
                                        lline = lline1
                                        Exit For
                                    End If
                                Next
                                For Each lpolygon1 As DotSpatial.Controls.IMapPolygonLayer In run.xMap.GetPolygonLayers
                                    If lpolygon1.LegendText.ToString = layerName Then
                                        cb_Label.Items.Clear()
                                        For i = 0 To lpolygon1.DataSet.GetColumns.Count - 1
                                            cb_Label.Items.Add(lpolygon1.DataSet.GetColumns(i).ColumnName)
                                        Next
                                        FeatureType = "Polygon"
                                        fs = lpolygon1.DataSet
                                        lpolygon = lpolygon1
                                        Exit For
                                    End If
                                Next

                                If Not IsNothing(fs) Then
                                    doc.Append(ExportOneLayer)
                                End If

                            End If
                        Next
                    End If

                    ' The closing tags are added once, after all layer fragments, so each fragment
                    ' holds only Placemark elements.
                    doc.Append("" & vbCrLf & "</Document>")
                    doc.Append("" & vbCrLf & "</kml>")

                    'remove file if exists, once the new content is built
                    If File.Exists(.FileName) Then File.Delete(.FileName)

                    'save doc to the file
                    Dim sw As StreamWriter = New StreamWriter(.FileName, False)
                    ' The writer was opened with append set to False, so the file holds exactly
                    ' the built text.
                    sw.Write(doc.ToString)
                    sw.Flush()
                    sw.Dispose()

                    'get response to open / show file in Google Earth...
                    Dim response = MessageBox.Show("New Google Earth file (*.kml) was saved. Do you want to open it now in Google Earth?", "Export Finished", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If response = Windows.Forms.DialogResult.Yes Then
                        ' Process.Start on a file path opens it with the program the system
                        ' associates with .kml files.
                        System.Diagnostics.Process.Start(.FileName)
                    End If

                End If

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Placemark elements of the layer described by FeatureType, fs and the matching
    ''' layer field. On any error it shows the message and ends without a return value, so the
    ''' caller appends nothing for this layer.
    ''' </summary>
    Private Function ExportOneLayer() As String
        Try
            Dim doc As System.Text.StringBuilder = New System.Text.StringBuilder()

            Select Case FeatureType
                Case "Point"
                    'export layer data to doc
                    For i = 0 To fs.Features.Count - 1
                        ' Unregistered runs stop after index run.MaxDemoCount. With MaxDemoCount
                        ' 10, features 0 through 10 are written, eleven placemarks; the line and
                        ' polygon branches apply the same limit.
                        If Not run.isRegistered Then
                            If i > run.MaxDemoCount Then Exit For
                        End If
                        doc.Append("" & vbCrLf & "<Placemark>")
                        doc.Append("" & vbCrLf & " <Style>")
                        doc.Append("" & vbCrLf & "   <IconStyle>")
                        Dim nextColor As Color = lpoint.DrawnStates(i).Category.GetColor
                        ' DrawnStates(i) is read in step with fs.Features(i). The category color
                        ' is written in KML's aabbggrr order (alpha, blue, green, red), so opaque
                        ' red (A 255, R 255, G 0, B 0) becomes ff0000ff.
                        doc.Append("" & vbCrLf & "     <color>" + String.Format("{0:X2}{1:X2}{2:X2}{3:X2}", nextColor.A, nextColor.B, nextColor.G, nextColor.R).ToLower + "</color>")
                        doc.Append("" & vbCrLf & "   </IconStyle>")
                        doc.Append("" & vbCrLf & " </Style>")
                        ' With a label column chosen, its value becomes the placemark name,
                        ' escaped by XmlText and left empty for DBNull. Otherwise the feature
                        ' index is used, so the third feature is named 2.
                        If cb_Label.SelectedIndex <> -1 Then
                            If IsDBNull(fs.Features(i).DataRow.Item(cb_Label.SelectedItem.ToString)) Then
                                doc.Append("" & vbCrLf & "<name></name>")
                            Else
                                doc.Append("" & vbCrLf & "<name>" & XmlText(fs.Features(i).DataRow.Item(cb_Label.SelectedItem.ToString)) & "</name>")
                            End If

                        Else
                            doc.Append("" & vbCrLf & "<name>" & i & "</name>")
                        End If
                        ' When checked, every column of the table is written as a Data element
                        ' with an escaped name and value, followed by a fixed Created By entry.
                        ' DBNull values give an empty value element.
                        If chb_AtributeData.IsChecked Then
                            doc.Append("" & vbCrLf & "<ExtendedData>")
                            For iColumn = 0 To fs.DataTable.Columns.Count - 1
                                doc.Append("" & vbCrLf & "    <Data name=" & Chr(34) & XmlText(fs.DataTable.Columns(iColumn).ColumnName) & Chr(34) & ">")
                                If IsDBNull(fs.Features(i).DataRow.Item(iColumn)) Then
                                    doc.Append("" & vbCrLf & "       <value></value>")
                                Else
                                    doc.Append("" & vbCrLf & "       <value>" & XmlText(fs.Features(i).DataRow.Item(iColumn)) & "</value>")
                                End If
                                doc.Append("" & vbCrLf & "    </Data>")
                            Next
                            doc.Append("" & vbCrLf & "<Data name=" & Chr(34) & "Created By" & Chr(34) & ">")
                            doc.Append("" & vbCrLf & "<value>http://www.mapsoftware.example</value>")
                            doc.Append("" & vbCrLf & "</Data>")

                            doc.Append("" & vbCrLf & "</ExtendedData>")
                        End If
                        doc.Append("" & vbCrLf & "<Point>")
                        ' Only the first coordinate is written, with altitude 0. Replace turns a
                        ' comma decimal separator of the current culture into a point, so 12,5
                        ' becomes 12.5 and cannot be confused with the comma between longitude and
                        ' latitude.
                        doc.Append("" & vbCrLf & "<coordinates>" & fs.Features(i).BasicGeometry.Coordinates(0).X.ToString.Replace(",", ".") & "," & fs.Features(i).BasicGeometry.Coordinates(0).Y.ToString.Replace(",", ".") & "," & 0 & "</coordinates>")
                        doc.Append("" & vbCrLf & "</Point>")
                        doc.Append("" & vbCrLf & "</Placemark>")
                    Next


                Case "Line"
                    'export layer data to doc
                    For i = 0 To fs.Features.Count - 1
                        If Not run.isRegistered Then
                            If i > run.MaxDemoCount Then Exit For
                        End If
                        doc.Append("" & vbCrLf & "<Placemark>")
                        doc.Append("" & vbCrLf & " <Style>")
                        doc.Append("" & vbCrLf & "   <LineStyle>")

                        ' Line color uses the same aabbggrr conversion as points.
                        Dim nextColor As Color = lline.DrawnStates(i).Category.GetColor
                        doc.Append("" & vbCrLf & "     <color>" + String.Format("{0:X2}{1:X2}{2:X2}{3:X2}", nextColor.A, nextColor.B, nextColor.G, nextColor.R).ToLower + "</color>")
                        Dim sym As LineSymbolizer = lline.DrawnStates(i).Category.Symbolizer
                        Dim strk As IStroke = sym.Strokes(0)
                        ' Width defaults to 1 and is taken from the first stroke only when that
                        ' stroke is a SimpleStroke; other stroke styles keep 1.
                        Dim w As Double = 1
                        If strk.StrokeStyle = StrokeStyle.Simple Then
                            Dim strk1 As SimpleStroke = strk
                            w = strk1.Width
                        End If

                        doc.Append("" & vbCrLf & "     <width>" & w.ToString.Replace(",", ".") & "</width>")
                        doc.Append("" & vbCrLf & "   </LineStyle>")
                        doc.Append("" & vbCrLf & " </Style>")
                        If cb_Label.SelectedIndex <> -1 Then
                            If IsDBNull(fs.Features(i).DataRow.Item(cb_Label.SelectedItem.ToString)) Then
                                doc.Append("" & vbCrLf & "<name></name>")
                            Else
                                doc.Append("" & vbCrLf & "<name>" & XmlText(fs.Features(i).DataRow.Item(cb_Label.SelectedItem.ToString)) & "</name>")
                            End If
                        Else
                            doc.Append("" & vbCrLf & "<name>" & i & "</name>")
                        End If
                        If chb_AtributeData.IsChecked Then
                            doc.Append("" & vbCrLf & "<ExtendedData>")
                            For iColumn = 0 To fs.DataTable.Columns.Count - 1
                                doc.Append("" & vbCrLf & "    <Data name=" & Chr(34) & XmlText(fs.DataTable.Columns(iColumn).ColumnName) & Chr(34) & ">")
                                If IsDBNull(fs.Features(i).DataRow.Item(iColumn)) Then
                                    doc.Append("" & vbCrLf & "       <value></value>")
                                Else
                                    doc.Append("" & vbCrLf & "       <value>" & XmlText(fs.Features(i).DataRow.Item(iColumn)) & "</value>")
                                End If
                                doc.Append("" & vbCrLf & "    </Data>")
                            Next
                            doc.Append("" & vbCrLf & "<Data name=" & Chr(34) & "Created By" & Chr(34) & ">")
                            doc.Append("" & vbCrLf & "<value>http://www.mapsoftware.example</value>")
                            doc.Append("" & vbCrLf & "</Data>")

                            doc.Append("" & vbCrLf & "</ExtendedData>")
                        End If

                        ' The parts of a multi-part line are written as LineStrings of one
                        ' MultiGeometry.
                        If fs.Features(i).NumGeometries > 1 Then doc.Append("" & vbCrLf & "<MultiGeometry>")
                        ' Each part becomes one LineString. With exactly one part the LineString
                        ' stands alone under the Placemark, since both MultiGeometry lines test
                        ' NumGeometries > 1.
                        For iPart = 0 To fs.Features(i).NumGeometries - 1
                            Dim part As DotSpatial.Topology.IBasicGeometry = fs.Features(i).BasicGeometry.GetBasicGeometryN(iPart)
                            doc.Append("" & vbCrLf & "<LineString>")
                            doc.Append("" & vbCrLf & "<extrude>1</extrude>")
                            doc.Append("" & vbCrLf & "<altitudeMode>clampToGround</altitudeMode>")
                            doc.Append("" & vbCrLf & "<tessellate>1</tessellate>")
                            doc.Append("" & vbCrLf & "<coordinates>")

                            For iCord = 0 To part.Coordinates.Count - 1
                                ' Each vertex goes on its own line as longitude,latitude,0, with
                                ' the same decimal-separator replacement.
                                doc.Append("" & vbCrLf & part.Coordinates(iCord).X.ToString.Replace(",", ".") & "," & part.Coordinates(iCord).Y.ToString.Replace(",", ".") & "," & 0)
                            Next
                            doc.Append("" & vbCrLf & "</coordinates>")
                            doc.Append("" & vbCrLf & "</LineString>")
                        Next
                        If fs.Features(i).NumGeometries > 1 Then doc.Append("" & vbCrLf & "</MultiGeometry>")
                        doc.Append("" & vbCrLf & "</Placemark>")
                    Next



                Case "Polygon"
                    'export layer data to doc
                    For i = 0 To fs.Features.Count - 1
                        If Not run.isRegistered Then
                            If i > run.MaxDemoCount Then Exit For
                        End If
                        ' Polygon styling comes from the category symbolizer. The outline color
                        ' and width go into LineStyle and the fill color into PolyStyle, both
                        ' converted to aabbggrr.
                        Dim sym As PolygonSymbolizer = lpolygon.DrawnStates(i).Category.Symbolizer
                        Dim Outlinecol As System.Drawing.Color = sym.OutlineSymbolizer.GetFillColor
                        Dim Fillcol As System.Drawing.Color = sym.GetFillColor
                        Dim LineWidth As Double = sym.GetOutlineWidth

                        doc.Append("" & vbCrLf & "<Placemark>")
                        doc.Append("" & vbCrLf & " <Style>")
                        doc.Append("" & vbCrLf & "   <LineStyle>")
                        doc.Append("" & vbCrLf & "     <color>" + String.Format("{0:X2}{1:X2}{2:X2}{3:X2}", Outlinecol.A, Outlinecol.B, Outlinecol.G, Outlinecol.R).ToLower + "</color>")
                        doc.Append("" & vbCrLf & "     <width>" & LineWidth.ToString.Replace(",", ".") & "</width>")
                        doc.Append("" & vbCrLf & "   </LineStyle>")
                        doc.Append("" & vbCrLf & "   <PolyStyle>")
                        ' Fill and outline are both switched on, so whether each shows depends
                        ' only on the alpha digits of its color.
                        doc.Append("" & vbCrLf & "     <fill>1</fill>")
                        doc.Append("" & vbCrLf & "     <outline>1</outline>")
                        doc.Append("" & vbCrLf & "     <color>" + String.Format("{0:X2}{1:X2}{2:X2}{3:X2}", Fillcol.A, Fillcol.B, Fillcol.G, Fillcol.R).ToLower + "</color>")
                        doc.Append("" & vbCrLf & "   </PolyStyle>")
                        doc.Append("" & vbCrLf & " </Style>")

                        If cb_Label.SelectedIndex <> -1 Then
                            If IsDBNull(fs.Features(i).DataRow.Item(cb_Label.SelectedItem.ToString)) Then
                                doc.Append("" & vbCrLf & "<name></name>")
                            Else
                                doc.Append("" & vbCrLf & "<name>" & XmlText(fs.Features(i).DataRow.Item(cb_Label.SelectedItem.ToString)) & "</name>")
                            End If

                        Else
                            doc.Append("" & vbCrLf & "<name>" & i & "</name>")
                        End If

                        If chb_AtributeData.IsChecked Then
                            doc.Append("" & vbCrLf & "<ExtendedData>")
                            For iColumn = 0 To fs.DataTable.Columns.Count - 1
                                doc.Append("" & vbCrLf & "    <Data name=" & Chr(34) & XmlText(fs.DataTable.Columns(iColumn).ColumnName) & Chr(34) & ">")
                                If IsDBNull(fs.Features(i).DataRow.Item(iColumn)) Then
                                    doc.Append("" & vbCrLf & "       <value></value>")
                                Else
                                    doc.Append("" & vbCrLf & "       <value>" & XmlText(fs.Features(i).DataRow.Item(iColumn)) & "</value>")
                                End If
                                doc.Append("" & vbCrLf & "    </Data>")
                            Next
                            doc.Append("" & vbCrLf & "<Data name=" & Chr(34) & "Created By" & Chr(34) & ">")
                            doc.Append("" & vbCrLf & "<value>http://www.mapsoftware.example</value>")
                            doc.Append("" & vbCrLf & "</Data>")

                            doc.Append("" & vbCrLf & "</ExtendedData>")
                        End If

                        ' The parts of a multipolygon are written as Polygons of one MultiGeometry.
                        If fs.Features(i).NumGeometries > 1 Then doc.Append("" & vbCrLf & "<MultiGeometry>")
                        doc.Append("" & vbCrLf & "<Polygon>")
                        ' Any failure while reading this feature's rings ends this layer with its
                        ' message, and the layer is left out.
                        Try
                            ' The rings are read from the Shape's geometry, and each part is
                            ' assigned to a Polygon variable. A part that is not a Polygon
                            ' therefore raises an error, handled as the comment above says.
                            Dim shp As DotSpatial.Data.Shape = fs.Features(i).ToShape
                            For iPart = 0 To shp.ToGeometry.NumGeometries - 1
                                ' One Polygon element is opened before the loop, so from the
                                ' second part on the previous one is closed and a new one opened;
                                ' two parts give two Polygon elements inside the MultiGeometry.
                                If iPart > 0 Then doc.Append("" & vbCrLf & "</Polygon>" & vbCrLf & "<Polygon>")
                                Dim plg As DotSpatial.Topology.Polygon = shp.ToGeometry.GetBasicGeometryN(iPart)

                                'export outer ring
                                doc.Append("" & vbCrLf & "<outerBoundaryIs>")
                                doc.Append("" & vbCrLf & "<LinearRing>")
                                doc.Append("" & vbCrLf & "<coordinates>")
                                For iCord = 0 To plg.ExteriorRing.Coordinates.Count - 1
                                    ' Outer ring coordinates are written as longitude,latitude
                                    ' followed by a space, without altitude, one pair per line.
                                    doc.Append("" & vbCrLf & plg.ExteriorRing.Coordinates(iCord).X.ToString.Replace(",", ".") & "," & plg.ExteriorRing.Coordinates(iCord).Y.ToString.Replace(",", ".") & " ")
                                Next
                                doc.Append("" & vbCrLf & "</coordinates>")
                                doc.Append("" & vbCrLf & "</LinearRing>")
                                doc.Append("" & vbCrLf & "</outerBoundaryIs>")

                                'export all holes...
                                If plg.NumHoles > 0 Then
                                    Dim s As String = ""
                                    For iHole = 0 To plg.NumHoles - 1
                                        s = ""
                                        For iCord = 0 To plg.Holes(iHole).Coordinates.Count - 1
                                            ' Each hole is first built as a string of
                                            ' longitude,latitude pairs, each followed by a space
                                            ' and vbCrLf. A hole with no coordinates leaves s
                                            ' empty and is not written.
                                            s = s & plg.Holes(iHole).Coordinates(iCord).X.ToString.Replace(",", ".") & "," & plg.Holes(iHole).Coordinates(iCord).Y.ToString.Replace(",", ".") & " " & vbCrLf
                                        Next
                                        If s.Length > 0 Then
                                            ' Substring drops only the last character of s, the
                                            ' line feed of the final vbCrLf.
                                            s = s.Substring(0, s.Length - 1)
                                            doc.Append("" & vbCrLf & "<innerBoundaryIs>")
                                            doc.Append("" & vbCrLf & "<LinearRing>")
                                            doc.Append("" & vbCrLf & "<coordinates>")
                                            doc.Append(s)
                                            doc.Append("" & vbCrLf & "</coordinates>")
                                            doc.Append("" & vbCrLf & "</LinearRing>")
                                            doc.Append("" & vbCrLf & "</innerBoundaryIs>")
                                        End If

                                    Next
                                End If
                            Next
                        Catch
                            ' Rethrowing passes the error to the function's outer Catch, which
                            ' ends the whole layer, not just this feature.
                            Throw
                        End Try
                        ' Closes the last Polygon opened in the loop, or the one opened before it
                        ' when the shape has no parts.
                        doc.Append("" & vbCrLf & "</Polygon>")
                        If fs.Features(i).NumGeometries > 1 Then doc.Append("" & vbCrLf & "</MultiGeometry>")
                        doc.Append("" & vbCrLf & "</Placemark>")
                    Next
            End Select


            ' When FeatureType matches no case, the builder is still empty and an empty string is
            ' returned.
            Return doc.ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Turns a value into text with CStr and escapes the XML special characters, so A &amp; B is
    ''' written as A &amp;amp; B. Callers check for DBNull first, since CStr of DBNull raises an
    ''' error.
    ''' </summary>
    Private Shared Function XmlText(value As Object) As String
        Return System.Security.SecurityElement.Escape(CStr(value))
    End Function

    ''' <summary>
    ''' Index 0 enables the layer and label choices for single-layer export. Any other mode disables
    ''' them, since that mode looks up each layer itself and names placemarks by index.
    ''' </summary>
    Private Sub cb_ExportMode_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_ExportMode.SelectionChanged
        If firstLoad = False Then
            If cb_ExportMode.SelectedIndex = 0 Then
                cb_Layer.IsEnabled = True
                cb_Label.IsEnabled = True
            Else
                cb_Layer.IsEnabled = False
                cb_Label.IsEnabled = False
            End If
        End If
    End Sub
End Class
