Imports PRIRIVAN

''' <summary>The ribbon's buttons that run here, clicked in the host as a user clicks them.</summary>
Public Class RibbonTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own host window. The
    ''' constructor shows it and Dispose disposes it.
    ''' </summary>
    Private ReadOnly Host As New Host.HostWindow
    ''' <summary>
    ''' Captured here so Dispose can put the thread culture back after the GPX test switches it to
    ''' de-DE.
    ''' </summary>
    Private ReadOnly Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    ''' <summary>One folder for the whole run: the file dialog hangs when the folder it last showed is deleted.</summary>
    Private Shared ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "gis-tests-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        Host.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms a test leaves open are closed before the host goes, such as the attribute table
        ' window or a dialog nobody answered. Otherwise they would linger in
        ' Application.OpenForms, where the next test's Modal.Run and its Single lookup would find
        ' them.
        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot Host).ToList()
            f.Close()
        Next
        Host.Dispose()
        Threading.Thread.CurrentThread.CurrentCulture = Culture
    End Sub

    ''' <summary>
    ''' Clicks the ribbon button with this label inside Modal.Run. The answers handle the dialogs in
    ''' the order they open, and any extra dialog is closed with OK. The returned list holds the
    ''' title and text of each dialog seen.
    ''' </summary>
    Private Function Click(label As String, ParamArray answers() As Action(Of Form)) As List(Of String)
        Return Modal.Run(Sub() Host.ClickButton(Host.FindButton(label)), answers)
    End Function

    ''' <summary>A point shapefile with a text and a number column, made as input.</summary>
    Private Function MakeShapefile(name As String) As String
        ' Two point features carry the attribute values that later tests read back. People values
        ' go into a Double column, so they come back as 475000.0.
        Dim fs As New DotSpatial.Data.FeatureSet(DotSpatial.Topology.FeatureType.Point)
        fs.DataTable.Columns.Add("city", GetType(String))
        fs.DataTable.Columns.Add("people", GetType(Double))
        Dim f = fs.AddFeature(New DotSpatial.Topology.Point(17.1, 48.15))
        f.DataRow("city") = "Bratislava"
        f.DataRow("people") = 475000
        f = fs.AddFeature(New DotSpatial.Topology.Point(21.26, 48.72))
        f.DataRow("city") = "Kosice"
        f.DataRow("people") = 229000
        Dim path = IO.Path.Combine(Folder, name & ".shp")
        ' The second argument allows overwriting, so saving under a name that already exists in
        ' the shared folder replaces the file.
        fs.SaveAs(path, True)
        Return path
    End Function

    Private Function AddLayer(path As String) As DotSpatial.Controls.IMapFeatureLayer
        Click("Add Layer", Modal.File(path))
        ' The new layer is taken as the last feature layer, which assumes Add Layer appends it to
        ' the end of the map's layers.
        Return run.xMap.GetFeatureLayers.Last
    End Function

    <Fact>
    Public Sub MapShowsTheMapPaneWithWgs84AndTheDemoNotice()
        Dim seen = Click("Map")
        Assert.True(run.axMap.Visible)
        Assert.True(Host.DockArea.Controls.Contains(run.conMap))
        Assert.Same(run.conMap.Map1, run.xMap)
        Assert.Same(run.xLeg, run.xMap.Legend)
        Assert.True(run.xMap.Projection.IsLatLon)
        Assert.Contains("WGS84", run.xMap.Projection.ToString)
        ' With no answers given, the only dialog expected is the demo notice, closed with OK.
        Assert.Equal({"Info: This add-in is licensed as demo version and has only limited functionality."}, seen)
    End Sub

    <Fact>
    Public Sub LegendShowsTheSamePairAndClickingAgainMakesNoSecond()
        Click("Map")
        Dim map = run.conMap
        Click("Legend")
        Click("Map")
        ' Map, Legend and Map again leave one map pane and one legend pane. The second Map click
        ' reuses the existing pane.
        Assert.Equal(2, Host.Panes.Count)
        Assert.Same(map, run.conMap)
        Assert.True(run.axLegend.Visible)
        Assert.True(Host.DockArea.Controls.Contains(run.conLegend))
    End Sub

    <Fact>
    Public Sub MapAndLegendOfAnEarlierWorkbookBecomeTheOnesTheButtonsUse()
        Click("Map")
        Dim first = run.conMap
        ' Renaming the active workbook makes the buttons treat it as a different workbook, so the
        ' next Map click builds a second pane.
        Host.Application.ActiveWorkbook.Name = "Book2"
        Click("Map")
        Dim second = run.conMap
        Host.Application.ActiveWorkbook.Name = "Book1"
        ' Going back to Book1 must rebind xMap and xLeg to that workbook's own map and legend. It
        ' must not keep the most recent ones.
        Click("Legend")
        Assert.Same(first.Map1, run.xMap)
        Assert.Same(run.xLeg, run.conLegend.Legend1)
        Assert.Same(run.xLeg, run.xMap.Legend)
        Host.Application.ActiveWorkbook.Name = "Book2"
        Click("Map")
        Assert.Same(second.Map1, run.xMap)
        Assert.Same(run.xLeg, run.conLegend.Legend1)
        Assert.Same(run.xLeg, run.xMap.Legend)
        ' Four panes means one map and one legend for each of the two workbooks. Switching back
        ' and forth adds no new panes.
        Assert.Equal(4, Host.Panes.Count)
    End Sub

    <Fact>
    Public Sub OlderVersionStartsWithThePairAndMapOnlyShowsIt()
        ' With the older version, both panes exist right after start-up. Map only makes them
        ' visible and adds none.
        Using old As New Host.HostWindow("14.0")
            Assert.False(run.IsNewExcelVersion)
            Assert.Equal(2, old.Panes.Count)
            Modal.Run(Sub() old.ClickButton(old.FindButton("Map")))
            Assert.True(run.axMap.Visible)
            Assert.Equal(2, old.Panes.Count)
            Assert.Same(run.conMap.Map1, run.xMap)
        End Using
    End Sub

    <Fact>
    Public Sub AddLayerOpensTheShapefileWithItsFeaturesAndAttributes()
        Dim path = MakeShapefile("cities")
        Click("Map")
        Dim layer = AddLayer(path)
        Assert.Equal("cities", layer.LegendText)
        Assert.True(run.xLeg.Items.Contains(layer))
        Assert.IsAssignableFrom(Of DotSpatial.Controls.IMapPointLayer)(layer)
        Assert.Equal(2, layer.DataSet.Features.Count)
        ' Features(1) is the second feature added by MakeShapefile. The X coordinate is compared
        ' to six decimal places.
        Assert.Equal("Kosice", layer.DataSet.Features(1).DataRow("city"))
        Assert.Equal(21.26, layer.DataSet.Features(1).Coordinates(0).X, 6)
    End Sub

    <Fact>
    Public Sub AttributeTableShowsTheRowsOfTheLayerSelectedInTheLegend()
        Click("Map")
        AddLayer(MakeShapefile("one"))
        AddLayer(MakeShapefile("two"))
        ' Index 1 is the second layer added, "two", as the window title below confirms. The legend
        ' keeps the order in which layers were added.
        run.xLeg.SelectedIndex = 1
        Click("Attribute Table")
        Dim table = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text.StartsWith("Attribute Table"))
        Assert.Equal("Attribute Table - two", table.Text)
        Dim grid = CType(table.Controls("Table"), DataGridView)
        Assert.Equal("Bratislava", grid.Rows(0).Cells("city").Value)
        ' The grid's trailing new row is excluded, so exactly the two features' rows must be
        ' present.
        Assert.Equal(2, grid.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
    End Sub

    <Fact>
    Public Sub SaveLayerWritesAShapefileThatAddLayerReadsBack()
        Click("Map")
        AddLayer(MakeShapefile("other"))
        AddLayer(MakeShapefile("source"))
        run.xLeg.SelectedIndex = 1
        Dim saved = IO.Path.Combine(Folder, "saved.shp")
        Dim seen = Click("Save Layer", Modal.File(saved))
        ' Only the file dialog appears, so the save shows no error or notice.
        Assert.Equal(1, seen.Count)
        For Each ext In {".shp", ".shx", ".dbf"}
            Assert.True(IO.File.Exists(IO.Path.ChangeExtension(saved, ext)), ext)
        Next
        Dim back = AddLayer(saved)
        Assert.Equal("saved", back.LegendText)
        Assert.Equal(2, back.DataSet.Features.Count)
        Assert.Equal("Bratislava", back.DataSet.Features(0).DataRow("city"))
        Assert.Equal(475000.0, back.DataSet.Features(0).DataRow("people"))
        Assert.Equal(48.15, back.DataSet.Features(0).Coordinates(0).Y, 6)
    End Sub

    ''' <summary>
    ''' The single {0} is filled with the GPX body by String.Format. The template contains no other
    ''' braces that Format could misread.
    ''' </summary>
    Private Const Gpx As String = "<?xml version=""1.0""?><gpx version=""1.1"" creator=""test"" xmlns=""http://www.topografix.com/GPX/1/1"">{0}</gpx>"

    Private Function WriteGpx(name As String, body As String) As String
        Dim path = IO.Path.Combine(Folder, name & ".gpx")
        IO.File.WriteAllText(path, String.Format(Gpx, body))
        Return path
    End Function

    <Fact>
    Public Sub ImportFromGpxMakesWaypointAndTrackpointLayersInAnyCulture()
        ' de-DE uses a comma as its decimal separator. The coordinates only come out as 17.3 and
        ' 48.4 if the import reads them independently of the thread culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Click("Map")
        Dim path = WriteGpx("hike",
            "<wpt lat=""48.1"" lon=""17.2""><ele>140</ele><name>Start</name><sym>Flag</sym></wpt>" &
            "<wpt lat=""48.2"" lon=""17.3""/>" &
            "<trk><name>Ridge</name><trkseg><trkpt lat=""48.3"" lon=""17.4""><ele>500</ele><time>2026-05-01T08:00:00Z</time></trkpt></trkseg>" &
            "<trkseg><trkpt lat=""48.4"" lon=""17.5""/></trkseg></trk><trk><trkseg><trkpt lat=""48.5"" lon=""17.6""/></trkseg></trk>")
        Click("Import from GPX", Modal.File(path))
        Dim layers = run.xMap.GetPointLayers
        ' Waypoints and track points become two separate point layers, named after the file, in
        ' this order.
        Assert.Equal({"hike_waypoints", "hike_trackpoints"}, layers.Select(Function(l) l.LegendText))
        Dim wpt = layers(0).DataSet
        Assert.Equal({"lat", "lon", "ele", "name", "cmt", "desc", "time", "sym"}, wpt.GetColumns.Select(Function(c) c.ColumnName))
        ' Attributes are kept as the text found in the file. Elements missing from the waypoint
        ' are DBNull, mapped to Nothing here.
        Assert.Equal({"48.1", "17.2", "140", "Start", Nothing, Nothing, Nothing, "Flag"}, wpt.DataTable.Rows(0).ItemArray.Select(Function(v) If(IsDBNull(v), Nothing, v)))
        Assert.Equal(17.3, wpt.Features(1).Coordinates(0).X, 6)
        Dim trk = layers(1).DataSet
        Assert.Equal({"lat", "lon", "ele", "name", "time"}, trk.GetColumns.Select(Function(c) c.ColumnName))
        ' Both points of the named track get "Ridge", even though they lie in separate segments.
        ' The point of the unnamed second track gets "1".
        Assert.Equal({"Ridge", "Ridge", "1"}, trk.DataTable.Rows.Cast(Of DataRow).Select(Function(r) r("name")))
        Assert.Equal("2026-05-01T08:00:00Z", trk.DataTable.Rows(0)("time"))
        ' Features(1) is the point from the second segment of the first track, with latitude 48.4.
        Assert.Equal(48.4, trk.Features(1).Coordinates(0).Y, 6)
    End Sub

    <Fact>
    Public Sub ImportFromGpxWithAWaypointWithoutLatShowsTheErrorAndAddsNoLayer()
        Click("Map")
        ' The second waypoint has no lat attribute while the first is complete.
        Dim path = WriteGpx("broken", "<wpt lat=""48.1"" lon=""17.2""/><wpt lon=""17.3""/>")
        Dim seen = Click("Import from GPX", Modal.File(path))
        ' The two dialogs are the file dialog and then the error box. No layer is added, not even
        ' for the valid first waypoint.
        Assert.Equal(2, seen.Count)
        Assert.StartsWith("Error: ", seen(1))
        Assert.Empty(run.xMap.Layers)
    End Sub
End Class
