' Builds map layers from rows the user has selected in the host application, where one column
' holds WKT geometry text. The window's Loaded handler runs NacitajDefinicieStlpcov once: it
' copies the selection through the clipboard, splits it into rows and cells, and fills
' SelectionColumn with one definition per header cell and an inferred format. Exportuj later reads
' the same row array a and SelectionColumn again to build a typed DataTable. It then parses each
' row's WKT and adds up to three DotSpatial layers (point, line, polygon) to run.xMap. Exportuj
' depends on the load step having filled a and SelectionColumn first.
Imports System.Windows.Threading

Public Class win_FromWKT
    ''' <summary>
    ''' One definition per header cell, in header order; index i here matches cell i in every row of
    ''' a and column i of the DataTable built in Exportuj.
    ''' </summary>
    Dim SelectionColumn As New List(Of DataClass.DataColumnDefinition)

    ''' <summary>
    ''' Raw selection rows: element 0 is the header, the last element is the trailing piece after
    ''' the final row end, and the data rows lie in between.
    ''' </summary>
    Dim a() As String
    ''' <summary>
    ''' Guards the Loaded handler so the selection is read only the first time the window loads.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub NacitajDefinicieStlpcov()

        Call SelectionColumn.Clear()
        ' The selection reaches this code only as clipboard text, tab-separated by cell, so the
        ' clipboard is overwritten here.
        Call Globals.ThisAddIn.Application.Selection.copy
        Dim SelectionText = System.Windows.Clipboard.GetText
        ' Rows are split on CR LF line ends. The last piece is what follows the final row end.
        ' That last piece is why the loops stop at Count - 2.
        a = SelectionText.Split(New String() {vbCrLf}, StringSplitOptions.None)
        ' For an unregistered run the array is cut to MaxDemoCount entries, which counts the
        ' header and the trailing piece too; with MaxDemoCount = 5 that leaves the header plus
        ' three data rows.
        If run.isRegistered = False And a.Length > run.MaxDemoCount Then ReDim Preserve a(run.MaxDemoCount - 1)

        ' More than two pieces means a header, at least one data row and the trailing piece.
        If a.Length > 2 Then
            Dim b() As String = a(0).Split(vbTab)
            If b.Count < 1 Then
                MessageBox.Show("In selection you must have minimaly one columns for WKT Geometry.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.IsEnabled = False
            Else
                Dim NewDef As DataClass.DataColumnDefinition
                For i = 0 To b.Count - 1
                    ' Each column starts as used and with an empty format; the type pass below may
                    ' fill the format in.
                    NewDef = New DataClass.DataColumnDefinition(b(i), True, "")
                    SelectionColumn.Add(NewDef)
                Next
                'Pomenovanie prazdnych poloziek
                For i = 0 To SelectionColumn.Count - 1
                    ' Blank headers get 1-based placeholder names, so an empty third header cell
                    ' becomes "Column 3"; these names become DataTable column names later.
                    If SelectionColumn(i).Name = "" Then SelectionColumn(i).Name = "Column " & (i + 1)
                Next

                'Ziskanie typov
                For i = 1 To a.Count - 2
                    b = a(i).Split(vbTab)
                    ' Rows whose cell count differs from the header are left out of type
                    ' inference.
                    If b.Count = SelectionColumn.Count Then
                        For j = 0 To SelectionColumn.Count - 1
                            If b(j) <> "" Then
                                ' String is final. Otherwise the last non-empty cell decides, so
                                ' cells "3" then "x" give String, while "x" then "3" stays String.
                                ' A column whose cells are all empty keeps an empty format.
                                If SelectionColumn(j).Format <> "String" Then
                                    If IsNumeric(b(j)) Then
                                        SelectionColumn(j).Format = "Numeric"
                                    ElseIf IsDate(b(j)) Then
                                        SelectionColumn(j).Format = "Date"
                                    Else
                                        SelectionColumn(j).Format = "String"
                                    End If
                                End If
                            End If
                        Next
                    End If

                Next

                ' The grid is bound to the same list, so edits to IsUsed in the grid are what
                ' Exportuj later reads.
                grd_ColumnDefinition.ItemsSource = SelectionColumn

                'Naplnenie ComboBoxu
                Dim sl As New List(Of String)
                For i = 0 To SelectionColumn.Count - 1
                    sl.Add(SelectionColumn(i).Name)
                Next
                ' The combo box lists the column names; its selected name picks the WKT column in
                ' Exportuj.
                Me.cb_WKT.ItemsSource = sl
            End If
        Else
            MessageBox.Show("In selection you must have minimaly one row with header and one row with data", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.IsEnabled = False
        End If

    End Sub

    Private Sub win_FromWKT_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            Call NacitajDefinicieStlpcov()
            ' Shows the projection the new layers will be given.
            lbl_Proj.Text = run.xMap.Projection.ToString
        End If
        firstLoad = False
    End Sub

    Sub Exportuj()
        Try

            'kontrola txtLayerName
            If txt_LayerName.Text = "" Then
                MessageBox.Show("Layer name can not be empty.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txt_LayerName.Focus()
                Exit Sub
            Else
                For Each L In run.xMap.GetAllLayers
                    ' The new layers are named with their geometry type's suffix.
                    If {txt_LayerName.Text & "_point", txt_LayerName.Text & "_line", txt_LayerName.Text & "_polygon"}.Contains(L.LegendText) Then
                        MessageBox.Show("The layer name must be unique", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        txt_LayerName.Focus()
                        txt_LayerName.SelectAll()
                        Exit Sub
                    End If
                Next
            End If

            'Definovanie DT
            Dim DT As New DataTable
            For i = 0 To SelectionColumn.Count - 1
                Dim Col As New DataColumn(SelectionColumn(i).Name)
                ' A column whose format stayed empty matches no branch and keeps DataColumn's
                ' default String type.
                If SelectionColumn(i).Format = "String" Then
                    Col.DataType = GetType(String)
                ElseIf SelectionColumn(i).Format = "Date" Then
                    Col.DataType = GetType(Date)
                ElseIf SelectionColumn(i).Format = "Numeric" Then
                    Col.DataType = GetType(Double)
                End If
                DT.Columns.Add(Col)
            Next

            'Naplnenie DT
            For i = 1 To a.Count - 2
                Dim b() As String = a(i).Split(vbTab)
                If b.Count > 0 Then
                    Dim dtRow As DataRow = DT.NewRow
                    For j = 0 To SelectionColumn.Count - 1
                        ' Empty cells and cells that fail to parse for a Date or Numeric column
                        ' are left unset, so the row holds DBNull there.
                        If b(j) <> "" Then
                            If SelectionColumn(j).Format = "String" Then
                                dtRow(SelectionColumn(j).Name) = b(j).ToString
                            ElseIf SelectionColumn(j).Format = "Date" Then
                                Dim d As DateTime
                                If Date.TryParse(b(j), d) Then
                                    Date.TryParse(b(j), d)
                                    dtRow(SelectionColumn(j).Name) = d
                                End If
                            ElseIf SelectionColumn(j).Format = "Numeric" Then
                                Dim n As Double
                                If Double.TryParse(b(j), n) Then
                                    Double.TryParse(b(j), n)
                                    dtRow(SelectionColumn(j).Name) = n
                                End If
                            End If
                        End If
                    Next
                    DT.Rows.Add(dtRow)
                End If
            Next

            'Kontrola typov geometrie
            Dim hasPoint As Boolean = False
            Dim hasPolygon As Boolean = False
            Dim hasLine As Boolean = False
            ' First pass only checks every row before anything is built, stopping at the first row
            ' whose WKT fails to parse or is not a point, linestring or polygon; the message shows
            ' the 1-based data row.
            For i = 0 To DT.Rows.Count - 1
                Dim wr As New NetTopologySuite.IO.WKTReader
                Dim geom As Object
                Try
                    geom = wr.Read(DT.Rows(i)(cb_WKT.SelectedItem.ToString))
                Catch ex As Exception
                    System.Windows.MessageBox.Show("Wrong value in WKT Geometry column. (row: " & i + 1 & ")", "WKT Reader", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
                    Exit Sub
                End Try
                ' The type name is lower-cased here, so the check does not depend on its letter
                ' case; multi-part and collection types reach Case Else.
                Select Case geom.GeometryType.ToString.ToLower
                    Case "point"
                        hasPoint = True
                    Case "linestring"
                        hasLine = True
                    Case "polygon"
                        hasPolygon = True
                    Case Else
                        System.Windows.MessageBox.Show("Unsupported type in WKT column. (row: " & i + 1 & ")", "WKT Reader", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
                        Exit Sub
                End Select
            Next

            'Vytvorenie Feature setov
            Dim FSp As New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Point)
            Dim FSl As New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Line)
            Dim FSa As New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Polygon)

            'Naplnanie DT setov
            If hasPoint = True Then
                ' Each set is recreated only for types that occur, gets the map's projection, and
                ' receives only the columns marked as used, with the DataTable's name and type.
                FSp = New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Point)
                FSp.Projection = run.xMap.Projection
                For i = 0 To SelectionColumn.Count - 1
                    If SelectionColumn(i).IsUsed Then FSp.DataTable.Columns.Add(New DataColumn(DT.Columns(i).ColumnName, DT.Columns(i).DataType))
                Next
            End If
            If hasLine = True Then
                FSl = New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Line)
                FSl.Projection = run.xMap.Projection
                For i = 0 To SelectionColumn.Count - 1
                    If SelectionColumn(i).IsUsed Then FSl.DataTable.Columns.Add(New DataColumn(DT.Columns(i).ColumnName, DT.Columns(i).DataType))
                Next
            End If
            If hasPolygon = True Then
                FSa = New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Polygon)
                FSa.Projection = run.xMap.Projection
                For i = 0 To SelectionColumn.Count - 1
                    If SelectionColumn(i).IsUsed Then FSa.DataTable.Columns.Add(New DataColumn(DT.Columns(i).ColumnName, DT.Columns(i).DataType))
                Next
            End If

            'Naplnanie FS
            For i = 0 To DT.Rows.Count - 1
                Dim wr As New NetTopologySuite.IO.WKTReader
                Dim geom As NetTopologySuite.Geometries.Geometry = wr.Read(DT.Rows(i)(cb_WKT.SelectedItem.ToString))
                Dim gtype = geom.GeometryType.ToString
                ' Unlike the first pass this match is case-sensitive, using the type names
                ' NetTopologySuite returns.
                Select Case gtype
                    Case "Point"
                        Dim pnt As New DotSpatial.Topology.Point
                        ' Only X and Y are copied, so any Z value in the WKT is dropped; the same
                        ' holds for lines and polygons.
                        pnt.X = geom.Coordinate.X
                        pnt.Y = geom.Coordinate.Y
                        Dim feat = FSp.AddFeature(pnt)
                        feat.DataRow.BeginEdit()
                        For c = 0 To SelectionColumn.Count - 1
                            ' Attributes are copied by column name, and only for columns marked as
                            ' used, which are the only ones the set's table has.
                            If SelectionColumn(c).IsUsed Then feat.DataRow.Item(SelectionColumn(c).Name) = DT.Rows(i)(SelectionColumn(c).Name)
                        Next
                        ' Committing the edited row marks the attribute values as its current,
                        ' unchanged state.
                        feat.DataRow.AcceptChanges()

                    Case "LineString"
                        Dim li As New List(Of DotSpatial.Topology.Coordinate)
                        For c = 0 To geom.Coordinates.Count - 1
                            li.Add(New DotSpatial.Topology.Coordinate(geom.Coordinates(c).X, geom.Coordinates(c).Y))
                        Next
                        Dim gL As New DotSpatial.Topology.LineString(li)
                        Dim feat = FSl.AddFeature(gL)
                        feat.DataRow.BeginEdit()
                        For c = 0 To SelectionColumn.Count - 1
                            If SelectionColumn(c).IsUsed Then feat.DataRow.Item(SelectionColumn(c).Name) = DT.Rows(i)(SelectionColumn(c).Name)
                        Next
                        feat.DataRow.AcceptChanges()

                    Case "Polygon"
                        ' The WKT is parsed a third time, typed as a Polygon so its exterior ring
                        ' and holes can be read.
                        Dim Polygon As NetTopologySuite.Geometries.Polygon = wr.Read(DT.Rows(i)(cb_WKT.SelectedItem.ToString))
                        'Polygon
                        Dim coors As New List(Of DotSpatial.Topology.Coordinate)
                        For j = 0 To Polygon.ExteriorRing.Coordinates.Count - 1
                            coors.Add(New DotSpatial.Topology.Coordinate(Polygon.ExteriorRing.Coordinates(j).X, Polygon.ExteriorRing.Coordinates(j).Y))
                        Next
                        Dim lring As New DotSpatial.Topology.LinearRing(coors)

                        'Holes
                        Dim ll(Polygon.Holes.Count - 1) As DotSpatial.Topology.ILinearRing
                        For k = 0 To Polygon.Holes.Count - 1
                            Dim hcoors As New List(Of DotSpatial.Topology.Coordinate)
                            For l2 = 0 To Polygon.Holes(k).Coordinates.Count - 1
                                hcoors.Add(New DotSpatial.Topology.Coordinate(Polygon.Holes(k).Coordinates(l2).X, Polygon.Holes(k).Coordinates(l2).Y))
                            Next
                            Dim hring As New DotSpatial.Topology.LinearRing(hcoors)
                            ll(k) = hring
                        Next

                        Dim pol As New DotSpatial.Topology.Polygon(lring, ll)
                        Dim feat = FSa.AddFeature(pol)
                        feat.DataRow.BeginEdit()
                        For c = 0 To SelectionColumn.Count - 1
                            If SelectionColumn(c).IsUsed Then feat.DataRow.Item(SelectionColumn(c).Name) = DT.Rows(i)(SelectionColumn(c).Name)
                        Next
                        feat.DataRow.AcceptChanges()
                End Select
            Next

            'Pridavanie vrstiev
            If hasPoint = True Then
                Dim mpl As DotSpatial.Controls.MapPointLayer
                ' Adding a point set yields a point layer; the line and polygon branches below
                ' rely on the same pairing.
                mpl = run.xMap.Layers.Add(FSp)
                ' The suffix matches the one the uniqueness check looks for.
                mpl.LegendText = txt_LayerName.Text & "_point"
                run.xMap.Refresh()
            End If
            If hasLine = True Then
                Dim mll As DotSpatial.Controls.MapLineLayer
                mll = run.xMap.Layers.Add(FSl)
                mll.LegendText = txt_LayerName.Text & "_line"
                run.xMap.Refresh()
            End If
            If hasPolygon = True Then
                Dim mal As DotSpatial.Controls.MapPolygonLayer
                mal = run.xMap.Layers.Add(FSa)
                mal.LegendText = txt_LayerName.Text & "_polygon"
                run.xMap.Refresh()
            End If

            System.Windows.MessageBox.Show("Data export was successful.", "Process Completed", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)

        Catch ex As Exception
            ' Any error not handled above, such as a failing conversion or attribute copy, ends
            ' the export with its message; layers already added stay on the map.
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

End Class
