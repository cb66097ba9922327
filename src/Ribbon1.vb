' Handles the clicks on an Excel ribbon that drives a map built on DotSpatial. The map and legend
' buttons create or show a pair of task panes, a cMap and a cLegend. They then point the shared
' fields of run (axMap, axLegend, conMap, conLegend, xMap, xLeg) at that pair. The data, save and
' GPX buttons read those fields, so a map pane has to be opened before they do anything useful.
' Most other buttons host one WPF control in a modal win form, and several of them show a demo
' notice first when run.isRegistered is false.
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
''' <summary>
''' Holds the ribbon handlers plus two small record classes that carry GPX text values before they
''' are turned into map features.
''' </summary>
Public Class Ribbon1

    ''' <summary>
    ''' Shows the map pane. It creates the map and legend panes for the active workbook when none
    ''' exist yet, then shows the demo notice if the add-in is unregistered.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button1.Click

        ' When run.IsNewExcelVersion is false, one pane pair held in run.axMap is reused for
        ' everything and only made visible. Otherwise panes are kept per workbook and found by the
        ' workbook name stored in each pane control's Tag.
        If Not run.IsNewExcelVersion Then
            run.axMap.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
            run.axMap.Visible = True
        Else

            Dim tempFound As Boolean = False
            Try
                ' An empty pane collection skips the search, so tempFound stays False and a new
                ' pair is created below.
                If IsNothing(run.thA.CustomTaskPanes) Then
                Else
                    For Each ctp As Microsoft.Office.Tools.CustomTaskPane In run.thA.CustomTaskPanes
                        ' A pane matches only if its Tag equals the active workbook's name and its
                        ' control is a cMap, so the legend pane with the same Tag is passed over
                        ' here.
                        If ctp.Control.Tag = Globals.ThisAddIn.Application.ActiveWorkbook.Name And TypeOf ctp.Control Is cMap Then
                            tempFound = True
                            ctp.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight
                            ctp.Visible = True
                            ' The buttons act on the map and legend of the workbook shown last.
                            run.conMap = ctp.Control
                            run.xMap = run.conMap.Map1
                            run.xLeg = run.xMap.Legend
                            run.conLegend = run.xLeg.Parent
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

            If tempFound = False Then
                Try
                    ' The legend is added before the map, and the lines that read the controls
                    ' back by position depend on that order.
                    run.axLegend = run.thA.CustomTaskPanes.Add(New cLegend, "Legend")
                    run.axMap = run.thA.CustomTaskPanes.Add(New cMap, "Map")
                    ' These Tags are the key the search loops above match on. Without them a
                    ' reopened workbook would never find its panes and would get a new pair on
                    ' each click.
                    run.axLegend.Control.Tag = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    run.axMap.Control.Tag = Globals.ThisAddIn.Application.ActiveWorkbook.Name


                    ' The two panes just added are read back by position: the legend at Count - 2
                    ' and the map at Count - 1. For example, if the collection held 2 panes before
                    ' this click, it now holds 4, and indices 2 and 3 are used.
                    Dim templeg As cLegend = run.thA.CustomTaskPanes(run.thA.CustomTaskPanes.Count - 2).Control
                    Dim tempmap As cMap = run.thA.CustomTaskPanes(run.thA.CustomTaskPanes.Count - 1).Control

                    run.xMap = tempmap.Map1
                    run.xLeg = templeg.Legend1
                    ' Linking the map to the legend control makes layers added to this map appear
                    ' in this pane's legend.
                    run.xMap.Legend = run.xLeg
                    ' New maps start in pan mode, so a mouse drag moves the view.
                    run.xMap.FunctionMode = DotSpatial.Controls.FunctionMode.Pan
                    ' WGS 1984 geographic coordinates are longitude and latitude in degrees. The
                    ' GPX import copies this map projection onto the feature sets it builds, which
                    ' is why it stores longitude as X and latitude as Y.
                    run.xMap.Projection = DotSpatial.Projections.KnownCoordinateSystems.Geographic.World.WGS1984

                    ' Showing an existing pane points run.xMap, run.xLeg, run.conMap and
                    ' run.conLegend at its workbook's pair again.
                    run.conMap = tempmap
                    run.conLegend = templeg

                    ' Wires the pane's application manager and tool strip to this map and legend,
                    ' so tool strip commands and progress messages act on this pane's map rather
                    ' than another workbook's.
                    tempmap.AppManager1.Map = tempmap.Map1
                    tempmap.AppManager1.Legend = templeg.Legend1
                    tempmap.AppManager1.ProgressHandler = tempmap.SpatialStatusStrip1
                    tempmap.SpatialToolStrip1.Map = tempmap.Map1
                    tempmap.SpatialToolStrip1.ApplicationManager = tempmap.AppManager1
                    run.axMap.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
                    run.axMap.Visible = True
                Catch ex As Exception
                    ' Creation errors are reported to the user, unlike errors in the search loop
                    ' above.
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If

        ' Runs after both version paths, so an unregistered add-in shows this notice on every
        ' click of the map button.
        If run.isRegistered = False Then
            System.Windows.Forms.MessageBox.Show("This add-in is licensed as demo version and has only limited functionality.", "Info", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Shows the legend pane. It mirrors the map button but searches for the cLegend pane, and it
    ''' creates a new pair the same way when none is found.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button2.Click

        If Not run.IsNewExcelVersion Then
            run.axLegend.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
            run.axLegend.Visible = True
        Else
            Dim tempFound As Boolean = False
            Try
                If IsNothing(run.thA.CustomTaskPanes) Then
                Else
                    For Each ctp As Microsoft.Office.Tools.CustomTaskPane In run.thA.CustomTaskPanes
                        If ctp.Control.Tag = Globals.ThisAddIn.Application.ActiveWorkbook.Name And TypeOf ctp.Control Is cLegend Then
                            tempFound = True
                            ctp.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight
                            ctp.Visible = True
                            run.conLegend = ctp.Control
                            run.xLeg = run.conLegend.Legend1
                            ' First picks the map pane whose Tag equals this legend's Tag, so the
                            ' map and legend fields stay a matched pair. If no such map exists,
                            ' First throws. tempFound is already True at that point, so no new
                            ' pair is created and run.conMap and run.xMap keep their earlier
                            ' values.
                            run.conMap = run.thA.CustomTaskPanes.Cast(Of Microsoft.Office.Tools.CustomTaskPane).First(Function(p) p.Control.Tag = ctp.Control.Tag And TypeOf p.Control Is cMap).Control
                            run.xMap = run.conMap.Map1
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

            If tempFound = False Then
                Try
                    ' Creates and wires the pair exactly as the map button does, but makes the
                    ' legend pane visible instead of the map.
                    run.axLegend = run.thA.CustomTaskPanes.Add(New cLegend, "Legend")
                    run.axMap = run.thA.CustomTaskPanes.Add(New cMap, "Map")
                    run.axLegend.Control.Tag = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    run.axMap.Control.Tag = Globals.ThisAddIn.Application.ActiveWorkbook.Name


                    Dim templeg As cLegend = run.thA.CustomTaskPanes(run.thA.CustomTaskPanes.Count - 2).Control
                    Dim tempmap As cMap = run.thA.CustomTaskPanes(run.thA.CustomTaskPanes.Count - 1).Control

                    run.xMap = tempmap.Map1
                    run.xLeg = templeg.Legend1
                    run.xMap.Legend = run.xLeg
                    run.xMap.FunctionMode = DotSpatial.Controls.FunctionMode.Pan
                    run.xMap.Projection = DotSpatial.Projections.KnownCoordinateSystems.Geographic.World.WGS1984

                    run.conMap = tempmap
                    run.conLegend = templeg

                    tempmap.AppManager1.Map = tempmap.Map1
                    tempmap.AppManager1.Legend = templeg.Legend1
                    tempmap.AppManager1.ProgressHandler = tempmap.SpatialStatusStrip1
                    tempmap.SpatialToolStrip1.Map = tempmap.Map1
                    tempmap.SpatialToolStrip1.ApplicationManager = tempmap.AppManager1
                    run.axLegend.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight
                    run.axLegend.Visible = True
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button3.Click
        ' Requires run.conMap to be set. In the newer-version path that happens when a pane is
        ' first created or shown again.
        run.conMap.ZavolajFunkciu("Add Data")


    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button4.Click
        ' Sends "Attribute Table" to the current map control, with the same need for run.conMap as
        ' the data button above.
        run.conMap.ZavolajFunkciu("Attribute Table")


    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)


    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button12.Click

        ' The dialog buttons below share this pattern: a win form hosts one WPF control through
        ' ElementHost1, gets a fixed size with minimize and maximize hidden, and is shown modally.
        ' Code after ShowDialog runs only once the dialog has closed.
        Dim x As New win
        Dim y As New win_ExcelToGis
        x.ElementHost1.Child = y
        x.Text = "Excel To GIS - Create Layer"
        x.Width = 400
        x.Height = 400
        x.MinimizeBox = False
        x.MaximizeBox = False
        ' The demo notice appears before the dialog opens, so the user sees it first.
        If run.isRegistered = False Then
            System.Windows.MessageBox.Show("This feature has limited functionality in demo version.", "Info", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
        End If
        x.ShowDialog()
        ' The form is stored in run.xwin only after the dialog has closed.
        run.xwin = x


    End Sub


    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button13.Click
        Dim x As New win
        Dim y As New win_UpdateAtributeTable
        x.ElementHost1.Child = y
        x.Text = "Excel To GIS - Update Atribute Table"
        x.Width = 400
        x.Height = 300
        x.MinimizeBox = False
        x.MaximizeBox = False
        ' Same notice-then-modal order as the create-layer dialog, with a shorter form.
        If run.isRegistered = False Then
            System.Windows.MessageBox.Show("This feature has limited functionality in demo version.", "Info", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
        End If
        x.ShowDialog()
    End Sub


    Private Sub Button11_Click_1(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button11.Click

        Dim x As New win
        Dim y As New win_ExportGISData
        x.ElementHost1.Child = y
        x.Text = "GIS To Excel - Export Map Data"
        x.Width = 400
        x.Height = 450
        x.MinimizeBox = False
        x.MaximizeBox = False
        If run.isRegistered = False Then
            System.Windows.MessageBox.Show("This feature has limited functionality in demo version.", "Info", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
        End If
        x.ShowDialog()
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button15.Click
        Dim x As New win
        Dim y As New win_UpdateExcelTable
        x.ElementHost1.Child = y
        x.Text = "GIS To Excel - Update Table"
        x.Width = 400
        x.Height = 300
        x.MinimizeBox = False
        x.MaximizeBox = False
        ' Focus is requested on the hosted control before the form is shown.
        y.Focus()
        If run.isRegistered = False Then
            System.Windows.MessageBox.Show("This feature has limited functionality in demo version.", "Info", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
        End If
        x.ShowDialog()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button10.Click
        Dim x As New win
        Dim y As New win_ExportToKML
        x.ElementHost1.Child = y
        x.Text = "Export To KML"
        x.Width = 400
        x.Height = 200
        x.MinimizeBox = False
        x.MaximizeBox = False
        y.Focus()
        If run.isRegistered = False Then
            System.Windows.MessageBox.Show("This feature has limited functionality in demo version.", "Info", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
        End If
        x.ShowDialog()
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button16.Click
        Dim x As New win
        Dim y As New win_ClipLayer
        x.ElementHost1.Child = y
        ' The intersect and buffer dialogs show no demo notice, whatever the registration state.
        x.Text = "Intersect Map Layer"
        x.Width = 400
        x.Height = 200
        x.MinimizeBox = False
        x.MaximizeBox = False
        y.Focus()
        x.ShowDialog()
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button17.Click
        Dim x As New win
        Dim y As New win_CreateBuffer
        x.ElementHost1.Child = y
        x.Text = "Create Buffer"
        x.Width = 400
        x.Height = 200
        x.MinimizeBox = False
        x.MaximizeBox = False
        y.Focus()
        x.ShowDialog()
    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button18.Click
        Dim x As New win
        Dim y As New win_PolygonStat
        x.ElementHost1.Child = y
        x.Text = "Polygon Statistics"
        x.Width = 500
        x.Height = 300
        x.MinimizeBox = False
        x.MaximizeBox = False
        y.Focus()
        If run.isRegistered = False Then
            System.Windows.MessageBox.Show("This feature has limited functionality in demo version.", "Info", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
        End If
        x.ShowDialog()
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button7.Click
        Dim x As New win
        Dim y As New win_License
        x.ElementHost1.Child = y
        ' The license dialog has no demo notice. Instead it changes its controls to match
        ' run.isRegistered.
        x.Text = "GIS.XL License"
        x.Width = 400
        x.Height = 150
        x.MinimizeBox = False
        x.MaximizeBox = False
        ' A registered copy offers only Detach and locks the email box. An unregistered one offers
        ' only Register with the email box editable.
        If run.isRegistered = True Then
            y.btn_Register.Visibility = System.Windows.Visibility.Collapsed
            y.btn_Detach.Visibility = System.Windows.Visibility.Visible
            y.txt_Email.IsEnabled = False
        Else
            y.btn_Register.Visibility = System.Windows.Visibility.Visible
            y.btn_Detach.Visibility = System.Windows.Visibility.Collapsed
            y.txt_Email.IsEnabled = True
        End If
        y.Focus()
        x.ShowDialog()
    End Sub

    ''' <summary>
    ''' Keeps a reference to the ribbon tab in run.xTab when the ribbon loads, so code outside the
    ''' ribbon can reach it.
    ''' </summary>
    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
        run.xTab = Tab2
    End Sub

    ''' <summary>
    ''' Saves each selected feature layer of run.xMap to a file that the user picks. If run.xMap is
    ''' not set yet, the call on the next lines throws and the outer handler reports it.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button8.Click
        Try
            Dim tempLayer() As DotSpatial.Controls.IMapFeatureLayer = run.xMap.GetFeatureLayers
            For x = 0 To tempLayer.Count - 1
                ' Only layers marked selected are saved. Each one gets its own save dialog, in
                ' layer order.
                If tempLayer(x).IsSelected = True Then
                    ' The inner Try lets one failing layer report its error and the loop carry on
                    ' with the next layer.
                    Try
                        Dim tempFS As DotSpatial.Data.IFeatureSet = tempLayer(x).DataSet
                        Dim sDialog As New SaveFileDialog
                        ' VB string equality treats Nothing and "" alike, so a set without a file
                        ' name skips the preset and the dialog opens at its defaults. Otherwise
                        ' the dialog starts in the file's folder with its base name, for example
                        ' C:\data and roads for C:\data\roads.shp.
                        If Not tempFS.Filename = "" Then
                            sDialog.InitialDirectory = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(tempFS.Filename))
                            sDialog.FileName = System.IO.Path.GetFileNameWithoutExtension(tempFS.Filename)
                        End If
                        sDialog.Filter = "Shape files (*.shp)|*.shp|All files (*.*)|*.*"
                        sDialog.CheckPathExists = True
                        ' The user confirms an overwrite in the dialog, and the True passed to
                        ' SaveAs then allows the existing file to be replaced.
                        sDialog.OverwritePrompt = True
                        If sDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            tempFS.SaveAs(sDialog.FileName, True)
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' This window is shown directly rather than hosted in a win form.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button5.Click
        Dim x As New win_Window
        x.ShowDialog()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button6.Click
        Dim x As New win
        Dim y As New win_FromWKT
        x.ElementHost1.Child = y
        x.Text = "Excel To GIS - Create Layer (WKT)"
        x.Width = 400
        x.Height = 300
        x.MinimizeBox = False
        x.MaximizeBox = False
        y.Focus()
        x.ShowDialog()
    End Sub


    ''' <summary>
    ''' Imports a GPX file as up to two point layers on run.xMap, one for waypoints and one for
    ''' track points. A layer is added only when the file holds at least one point of that kind.
    ''' </summary>
    Private Sub Button14_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button14.Click
        Try
            Dim x As New OpenFileDialog
            x.Filter = "GPX Files (*.gpx)|*.gpx|All files (*.*)|*.*"
            x.CheckFileExists = True
            x.Multiselect = False
            If x.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim readerSettings As New System.Xml.XmlReaderSettings
                ' DTDs are ignored and no resolver is set, so reading the file never loads
                ' external entities or DTD files.
                readerSettings.DtdProcessing = System.Xml.DtdProcessing.Ignore
                readerSettings.XmlResolver = Nothing
                Dim xdoc As XDocument
                Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(x.FileName, readerSettings)
                    xdoc = XDocument.Load(reader)
                End Using
                ' Elements are matched only in the GPX 1.1 namespace. A file whose elements use
                ' another namespace finds no wpt or trk elements and adds no layers.
                Dim gpxNameSpace As XNamespace = XNamespace.Get("http://www.topografix.com/GPX/1/1")

                Dim waipoints As New List(Of waipoints)
                Dim t1 = xdoc.Descendants(gpxNameSpace + "wpt")
                For i = 0 To t1.Count - 1
                    Dim tempWP As New waipoints
                    ' The lat and lon attributes are required. If one is missing, Value is read
                    ' from Nothing and throws, and the outer handler shows the error before any
                    ' waypoint layer is added.
                    tempWP.lat = t1(i).Attribute("lat").Value
                    tempWP.lon = t1(i).Attribute("lon").Value
                    ' Optional child elements are copied only when present. Otherwise the matching
                    ' property keeps its default of Nothing.
                    If Not IsNothing(t1(i).Element(gpxNameSpace + "ele")) Then
                        tempWP.ele = t1(i).Element(gpxNameSpace + "ele").Value
                    End If
                    If Not IsNothing(t1(i).Element(gpxNameSpace + "name")) Then
                        tempWP.name = t1(i).Element(gpxNameSpace + "name").Value
                    End If
                    If Not IsNothing(t1(i).Element(gpxNameSpace + "cmt")) Then
                        tempWP.cmt = t1(i).Element(gpxNameSpace + "cmt").Value
                    End If
                    If Not IsNothing(t1(i).Element(gpxNameSpace + "desc")) Then
                        tempWP.desc = t1(i).Element(gpxNameSpace + "desc").Value
                    End If
                    If Not IsNothing(t1(i).Element(gpxNameSpace + "time")) Then
                        tempWP.time = t1(i).Element(gpxNameSpace + "time").Value
                    End If
                    If Not IsNothing(t1(i).Element(gpxNameSpace + "sym")) Then
                        tempWP.sym = t1(i).Element(gpxNameSpace + "sym").Value
                    End If
                    waipoints.Add(tempWP)
                Next
                If waipoints.Count > 0 Then
                    ' The waypoint set's columns are all strings, holding the GPX text unchanged.
                    ' Only the point geometry is parsed to numbers.
                    Dim tempFS As New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Point)
                    tempFS.Projection = run.xMap.Projection
                    tempFS.DataTable.Columns.Add(New DataColumn("lat", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("lon", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("ele", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("name", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("cmt", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("desc", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("time", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("sym", GetType(String)))
                    For i = 0 To waipoints.Count - 1
                        Dim p As New DotSpatial.Topology.Point
                        ' X is longitude and Y latitude. The strings are read as numbers with a
                        ' dot as the decimal separator, whatever the culture.
                        p.X = Double.Parse(waipoints(i).lon, Globalization.CultureInfo.InvariantCulture)
                        p.Y = Double.Parse(waipoints(i).lat, Globalization.CultureInfo.InvariantCulture)
                        ' AddFeature creates the feature's data row with the columns above, so
                        ' indices 0 to 7 follow their order from lat to sym.
                        Dim f = tempFS.AddFeature(p)
                        f.DataRow(0) = waipoints(i).lat
                        f.DataRow(1) = waipoints(i).lon
                        f.DataRow(2) = waipoints(i).ele
                        f.DataRow(3) = waipoints(i).name
                        f.DataRow(4) = waipoints(i).cmt
                        f.DataRow(5) = waipoints(i).desc
                        f.DataRow(6) = waipoints(i).time
                        f.DataRow(7) = waipoints(i).sym
                        ' Accepting changes marks each filled row as unchanged in the DataTable.
                        f.DataRow.acceptchanges()
                    Next
                    ' The layer name comes from the file name. For example, hike.gpx gives
                    ' hike_waypoints, and the same text is used as the legend label.
                    tempFS.Name = System.IO.Path.GetFileNameWithoutExtension(x.FileName) & "_waypoints"
                    ' Adding a point feature set to the map layers returns a point layer, which
                    ' this cast relies on.
                    Dim tempLayer As DotSpatial.Controls.MapPointLayer = run.xMap.Layers.Add(tempFS)
                    tempLayer.LegendText = tempFS.Name
                End If

                ' The waypoint layer is already on the map at this point. If a track point then
                ' fails to parse, the error is shown but the waypoint layer stays.
                Dim trackpoints As New List(Of trackpoint)
                Dim t2 = xdoc.Descendants(gpxNameSpace + "trk")
                For i = 0 To t2.Count - 1
                    ' An unnamed track is labelled with its zero-based index converted to text, so
                    ' the first unnamed track becomes "0".
                    Dim tempname As String = i
                    If Not IsNothing(t2(i).Element(gpxNameSpace + "name")) Then
                        tempname = t2(i).Element(gpxNameSpace + "name").Value
                    End If
                    ' Descendants collects every trkpt under the track, across all of its
                    ' segments, into one flat list. Each point carries its track's name.
                    Dim t21 = t2(i).Descendants(gpxNameSpace + "trkpt")
                    For ii = 0 To t21.Count - 1
                        Dim tempP As New trackpoint
                        tempP.name = tempname
                        tempP.lat = t21(ii).Attribute("lat").Value
                        tempP.lon = t21(ii).Attribute("lon").Value
                        If Not IsNothing(t21(ii).Element(gpxNameSpace + "ele")) Then
                            tempP.ele = t21(ii).Element(gpxNameSpace + "ele").Value
                        End If
                        If Not IsNothing(t21(ii).Element(gpxNameSpace + "time")) Then
                            tempP.time = t21(ii).Element(gpxNameSpace + "time").Value
                        End If
                        trackpoints.Add(tempP)
                    Next
                Next
                If trackpoints.Count > 0 Then
                    ' Track points also become single points, not lines, so tracks can only be
                    ' told apart by the name column. For example, an unnamed track with 3 points
                    ' and a track named Morning with 2 give 5 rows: "0" three times and "Morning"
                    ' twice.
                    Dim tempFS As New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Point)
                    tempFS.Projection = run.xMap.Projection
                    tempFS.DataTable.Columns.Add(New DataColumn("lat", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("lon", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("ele", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("name", GetType(String)))
                    tempFS.DataTable.Columns.Add(New DataColumn("time", GetType(String)))
                    For i = 0 To trackpoints.Count - 1
                        Dim p As New DotSpatial.Topology.Point
                        p.X = Double.Parse(trackpoints(i).lon, Globalization.CultureInfo.InvariantCulture)
                        p.Y = Double.Parse(trackpoints(i).lat, Globalization.CultureInfo.InvariantCulture)
                        Dim f = tempFS.AddFeature(p)
                        f.DataRow(0) = trackpoints(i).lat
                        f.DataRow(1) = trackpoints(i).lon
                        f.DataRow(2) = trackpoints(i).ele
                        f.DataRow(3) = trackpoints(i).name
                        f.DataRow(4) = trackpoints(i).time
                        f.DataRow.acceptchanges()
                    Next
                    ' The layer name works as for waypoints, for example hike_trackpoints.
                    tempFS.Name = System.IO.Path.GetFileNameWithoutExtension(x.FileName) & "_trackpoints"
                    Dim tempLayer As DotSpatial.Controls.MapPointLayer = run.xMap.Layers.Add(tempFS)
                    tempLayer.LegendText = tempFS.Name
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same hosted-dialog pattern with the demo notice, for the GeoJSON export.
    ''' </summary>
    Private Sub Button20_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button20.Click
        Dim x As New win
        Dim y As New win_Export_GeoJSON
        x.ElementHost1.Child = y
        x.Text = "Export To GeoJSON File"
        x.Width = 400
        x.Height = 200
        x.MinimizeBox = False
        x.MaximizeBox = False
        y.Focus()
        If run.isRegistered = False Then
            System.Windows.MessageBox.Show("This feature has limited functionality in demo version.", "Info", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
        End If
        x.ShowDialog()
    End Sub

    Private Sub Button21_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button21.Click
        Dim x As New win
        Dim y As New win_ColorPalette
        x.ElementHost1.Child = y
        x.Text = "Change Color Palette"
        x.Width = 300
        x.Height = 450
        x.MinimizeBox = False
        x.MaximizeBox = False
        y.Focus()
        x.ShowDialog()
    End Sub

    ''' <summary>
    ''' The publish dialog is taller and narrower than most others and shows no demo notice.
    ''' </summary>
    Private Sub Button9_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button9.Click
        Dim x As New win
        Dim y As New win_PublishMap
        x.ElementHost1.Child = y
        x.Text = "Export / Publish Map"
        x.Width = 300
        x.Height = 500
        x.MinimizeBox = False
        x.MaximizeBox = False
        y.Focus()
        x.ShowDialog()
    End Sub

    Private Sub Button19_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button19.Click
        Dim x As New win
        Dim y As New win_SetVisualProperties
        x.ElementHost1.Child = y
        x.Text = "Set Visual Properties"
        x.Width = 300
        x.Height = 300
        x.MinimizeBox = False
        x.MaximizeBox = False
        y.Focus()
        x.ShowDialog()
    End Sub


    ''' <summary>
    ''' Holds one waypoint's values as the raw text read from the GPX file. Coordinates are parsed
    ''' only when the point geometry is built.
    ''' </summary>
    Public Class waipoints
        Property lat As String
        Property lon As String
        Property ele As String
        Property name As String
        Property cmt As String
        Property desc As String
        Property time As String
        Property sym As String
    End Class
    ''' <summary>
    ''' Holds one track point's text values, with name set to the label of the track it came from.
    ''' </summary>
    Public Class trackpoint
        Property lat As String
        Property lon As String
        Property ele As String
        Property name As String
        Property time As String
    End Class

End Class
