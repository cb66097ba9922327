Imports DotSpatial.Symbology
Imports DotSpatial.Topology
Imports DotSpatial.Data
Imports DotSpatial.Controls
Imports System.Windows.Forms
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Windows.Controls
Imports System.Collections.Generic
Imports System.Web

''' <summary>
''' Window that exports the visible vector layers of run.xMap, with their symbology, to a standalone
''' HTML page that draws them with the Leaflet script library over chosen tile providers. The Loaded
''' handler fills the provider checklist once, and the size-mode handler turns the width and height
''' boxes on or off. On click, Button_Click writes the page head, then for each visible layer finds
''' its point, line or polygon layer and stores it in the shared fields fs, FeatureType and lpoint,
''' lline or lpolygon. It then calls ExportOneLayer once per feature, which reads those fields, and
''' finally writes the tile layers, map, controls and view bounds and saves the file.
''' </summary>
Public Class win_PublishMap
    ''' <summary>
    ''' Stays True until the first Loaded event has run. The checklist is filled only once even if
    ''' Loaded fires again, and size-mode changes are ignored until then, so the text boxes are not
    ''' touched while the window is still being built.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub win_PublishMap_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            ' Each name here must match, letter for letter, a Case label in all three Select Case
            ' blocks of Button_Click. A provider added only here would be listed but never written
            ' to the page.
            Dim lista As New List(Of String)
            lista.Add("No_Tyle")
            lista.Add("CartoDB_DarkMatter")
            lista.Add("CartoDB_Positron")
            lista.Add("Esri_NatGeoWorldMap")
            lista.Add("Esri_OceanBasemap")
            lista.Add("Esri_WorldImagery")
            lista.Add("Esri_WorldShadedRelief")
            lista.Add("Esri_WorldStreetMap")
            lista.Add("Esri_WorldTerrain")
            lista.Add("Esri_WorldTopoMap")
            lista.Add("HikeBike_HikeBike")
            lista.Add("HikeBike_HillShading")
            lista.Add("Hydda_Base")
            lista.Add("Hydda_Full")
            lista.Add("NASAGIBS_ViirsEarthAtNight2012")
            lista.Add("OpenMapSurfer_Grayscale")
            lista.Add("OpenMapSurfer_Roads")
            lista.Add("OpenStreetMap_BlackAndWhite")
            lista.Add("OpenStreetMap_HOT")
            lista.Add("OpenStreetMap_Mapnik")
            lista.Add("OpenTopoMap")
            lista.Add("Stamen_Terrain")
            lista.Add("Stamen_Toner")
            lista.Add("Stamen_TonerLite")

            ' The checked entries of this list later decide which tile layers are declared, which
            ' are added to the map and which appear in the base-layer switcher.
            chb_tiles.ItemsSource = lista

            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is the full-page mode, in which the map fills the browser window, so the pixel size
    ''' boxes are disabled. Any other index enables them, matching the test on
    ''' cb_SizeMode.SelectedIndex in Button_Click.
    ''' </summary>
    Private Sub cb_SizeMode_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_SizeMode.SelectionChanged
        If firstLoad = False Then
            If cb_SizeMode.SelectedIndex = 0 Then
                txt_height.IsEnabled = False
                txt_width.IsEnabled = False
            Else
                txt_height.IsEnabled = True
                txt_width.IsEnabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Feature set of the layer being exported. Button_Click sets it and ExportOneLayer reads it by
    ''' feature index, so it must be assigned before each batch of ExportOneLayer calls.
    ''' </summary>
    Dim fs As IFeatureSet

    ''' <summary>
    ''' Holds "Point", "Line" or "Polygon" for the current layer. ExportOneLayer switches on it to
    ''' decide which of the three layer fields below it reads.
    ''' </summary>
    Dim FeatureType As String
    ''' <summary>
    ''' Only the field that matches FeatureType is read for the current layer. The other two keep
    ''' whatever layer was found earlier and are ignored.
    ''' </summary>
    Dim lpoint As IMapPointLayer
    Dim lline As IMapLineLayer
    Dim lpolygon As IMapPolygonLayer

    ''' <summary>
    ''' Builds the whole HTML document in one StringBuilder, in the order the browser needs it: head
    ''' and scripts, then one layer group per exported layer, then tile layers, the map, switchers
    ''' and controls, and the final view bounds. Nothing is written to disk until every part has
    ''' been built. The Finally block restores the thread culture on every path, including cancel,
    ''' the early Exit Sub and any exception.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' The current culture is saved here so that it can be put back in Finally after being
        ' switched to the invariant culture below.
        Dim culture As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Dim ExportFilter = "HTML Document (*.HTML)|*.html"
            Dim sfd = New SaveFileDialog With {.Filter = ExportFilter, .SupportMultiDottedExtensions = True, .DefaultExt = "html"}
            With sfd
                .FilterIndex = 1
                .OverwritePrompt = True
                .Title = "Export Map"
                .FileName = "Map"
                ' Nothing is built or written if the dialog is cancelled.
                If .ShowDialog() = DialogResult.OK Then
                    ' Numbers in the script take a dot as the decimal separator, whatever the
                    ' culture.
                    Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

                    ' Every Double joined into the script below is turned to text under the
                    ' invariant culture. For example, a latitude of 12.5 becomes "12.5" rather
                    ' than "12,5", which inside an array such as [12,5,...] would split into two
                    ' numbers.
                    Dim sb As New StringBuilder
                    sb.AppendLine("<!DOCTYPE html>")
                    sb.AppendLine("<html>")
                    sb.AppendLine("<head>")
                    sb.AppendLine("<title>GIS.XL Export</title>")
                    sb.AppendLine("<meta charset=""utf-8"" />")
                    sb.AppendLine("<meta name=""viewport"" content=""width=device-width, initial-scale=1.0"">")
                    ' The Leaflet stylesheet and script come from a public CDN, so the saved page
                    ' needs network access to show anything.
                    sb.AppendLine("<link rel=""stylesheet"" href=""https://unpkg.com/leaflet@1.0.3/dist/leaflet.css""/>")
                    sb.AppendLine("<script src=""https://unpkg.com/leaflet@1.0.3/dist/leaflet.js""></script>")

                    ' The coordinate control is written inline only when the option is checked. It
                    ' must come after leaflet.js, because it extends the global L object.
                    If chb_CursorLocation.IsChecked Then
                        ' Defines L.Control.Coordinates, the L.control.coordinates factory and the
                        ' L.NumberFormatter helpers. The control shows the cursor's latitude and
                        ' longitude at the bottom right with 4 decimals. A click switches it to
                        ' two input boxes, and typing in them places a marker. Collapsing turns
                        ' that marker into one with a popup and a Remove link.
                        sb.AppendLine("<script>L.Control.Coordinates=L.Control.extend({options:{position:""bottomright"",decimals:4,decimalSeperator:""."",labelTemplateLat:""Lat: {y}"",labelTemplateLng:""Lng: {x}"",labelFormatterLat:void 0,labelFormatterLng:void 0,enableUserInput:!0,useDMS:!1,useLatLngOrder:!1},onAdd:function(a){this._map=a;var b=""leaflet-control-coordinates"",c=this._container=L.DomUtil.create(""div"",b),d=this.options;this._labelcontainer=L.DomUtil.create(""div"",""uiElement label"",c),this._label=L.DomUtil.create(""span"",""labelFirst"",this._labelcontainer),this._inputcontainer=L.DomUtil.create(""div"",""uiElement input uiHidden"",c);var e,f;return d.useLatLngOrder?(f=L.DomUtil.create(""span"","""",this._inputcontainer),this._inputY=this._createInput(""inputY"",this._inputcontainer),e=L.DomUtil.create(""span"","""",this._inputcontainer),this._inputX=this._createInput(""inputX"",this._inputcontainer)):(e=L.DomUtil.create(""span"","""",this._inputcontainer),this._inputX=this._createInput(""inputX"",this._inputcontainer),f=L.DomUtil.create(""span"","""",this._inputcontainer),this._inputY=this._createInput(""inputY"",this._inputcontainer)),e.innerHTML=d.labelTemplateLng.replace(""{x}"",""""),f.innerHTML=d.labelTemplateLat.replace(""{y}"",""""),L.DomEvent.on(this._inputX,""keyup"",this._handleKeypress,this),L.DomEvent.on(this._inputY,""keyup"",this._handleKeypress,this),a.on(""mousemove"",this._update,this),a.on(""dragstart"",this.collapse,this),a.whenReady(this._update,this),this._showsCoordinates=!0,d.enableUserInput&&L.DomEvent.addListener(this._container,""click"",this._switchUI,this),c},_createInput:function(a,b){var c=L.DomUtil.create(""input"",a,b);return c.type=""text"",L.DomEvent.disableClickPropagation(c),c},_clearMarker:function(){this._map.removeLayer(this._marker)},_handleKeypress:function(a){switch(a.keyCode){case 27:this.collapse();break;case 13:this._handleSubmit(),this.collapse();break;default:this._handleSubmit()}},_handleSubmit:function(){var a=L.NumberFormatter.createValidNumber(this._inputX.value,this.options.decimalSeperator),b=L.NumberFormatter.createValidNumber(this._inputY.value,this.options.decimalSeperator);if(void 0!==a&&void 0!==b){var c=this._marker;c||(c=this._marker=L.marker(),c.on(""click"",this._clearMarker,this)),c.setLatLng(new L.LatLng(b,a)),c.addTo(this._map)}},expand:function(){this._showsCoordinates=!1,this._map.off(""mousemove"",this._update,this),L.DomEvent.addListener(this._container,""mousemove"",L.DomEvent.stop),L.DomEvent.removeListener(this._container,""click"",this._switchUI,this),L.DomUtil.addClass(this._labelcontainer,""uiHidden""),L.DomUtil.removeClass(this._inputcontainer,""uiHidden"")},_createCoordinateLabel:function(a){var b,c,d=this.options;return b=d.labelFormatterLng?d.labelFormatterLng(a.lng):L.Util.template(d.labelTemplateLng,{x:this._getNumber(a.lng,d)}),c=d.labelFormatterLat?d.labelFormatterLat(a.lat):L.Util.template(d.labelTemplateLat,{y:this._getNumber(a.lat,d)}),d.useLatLngOrder?c+"" ""+b:b+"" ""+c},_getNumber:function(a,b){var c;return c=b.useDMS?L.NumberFormatter.toDMS(a):L.NumberFormatter.round(a,b.decimals,b.decimalSeperator)},collapse:function(){if(!this._showsCoordinates&&(this._map.on(""mousemove"",this._update,this),this._showsCoordinates=!0,this.options,L.DomEvent.addListener(this._container,""click"",this._switchUI,this),L.DomEvent.removeListener(this._container,""mousemove"",L.DomEvent.stop),L.DomUtil.addClass(this._inputcontainer,""uiHidden""),L.DomUtil.removeClass(this._labelcontainer,""uiHidden""),this._marker)){var a=L.marker(),b=this._marker.getLatLng();a.setLatLng(b);var c=L.DomUtil.create(""div"",""""),d=L.DomUtil.create(""div"","""",c);d.innerHTML=this._createCoordinateLabel(b);var e=L.DomUtil.create(""a"","""",c);e.innerHTML=""Remove"",e.href=""#"";var f=L.DomEvent.stopPropagation;L.DomEvent.on(e,""click"",f).on(e,""mousedown"",f).on(e,""dblclick"",f).on(e,""click"",L.DomEvent.preventDefault).on(e,""click"",function(){this._map.removeLayer(a)},this),a.bindPopup(c),a.addTo(this._map),this._map.removeLayer(this._marker),this._marker=null}},_switchUI:function(a){L.DomEvent.stop(a),L.DomEvent.stopPropagation(a),L.DomEvent.preventDefault(a),this._showsCoordinates?this.expand():this.collapse()},onRemove:function(a){a.off(""mousemove"",this._update,this)},_update:function(a){var b=a.latlng,c=this.options;b&&(b=b.wrap(),this._currentPos=b,this._inputY.value=L.NumberFormatter.round(b.lat,c.decimals,c.decimalSeperator),this._inputX.value=L.NumberFormatter.round(b.lng,c.decimals,c.decimalSeperator),this._label.innerHTML=this._createCoordinateLabel(b))}}),L.control.coordinates=function(a){return new L.Control.Coordinates(a)},L.Map.mergeOptions({coordinateControl:!1}),L.Map.addInitHook(function(){this.options.coordinateControl&&(this.coordinateControl=new L.Control.Coordinates,this.addControl(this.coordinateControl))}),L.NumberFormatter={round:function(a,b,c){var d=L.Util.formatNum(a,b)+"""",e=d.split(""."");if(e[1]){for(var f=b-e[1].length;f>0;f--)e[1]+=""0"";d=e.join(c||""."")}return d},toDMS:function(a){var b=Math.floor(a),c=60*(a-b),d=Math.floor(c),e=60*(c-d),f=Math.round(e);return 60==f&&(d++,f=""00""),60==d&&(b++,d=""00""),10>f&&(f=""0""+f),10>d&&(d=""0""+d),""""+b+""&deg; ""+d+""' ""+f+""''""},createValidNumber:function(a,b){if(a&&a.length>0){var c=a.split(b||""."");try{var d=Number(c.join("".""));return isNaN(d)?void 0:d}catch(e){return void 0}}return void 0}};</script>")
                        sb.AppendLine("<style>.leaflet-control-coordinates{background-color:#D8D8D8;background-color:rgba(255,255,255,.8);cursor:pointer}.leaflet-control-coordinates,.leaflet-control-coordinates .uiElement input{-webkit-border-radius:5px;-moz-border-radius:5px;border-radius:5px}.leaflet-control-coordinates .uiElement{margin:4px}.leaflet-control-coordinates .uiElement .labelFirst{margin-right:4px}.leaflet-control-coordinates .uiHidden{display:none}</style>")
                    End If

                    ' Index 0 sizes the map to the full window. Otherwise the width and height
                    ' text is written unchanged as pixel values, capped at 100% of the page.
                    If cb_SizeMode.SelectedIndex = 0 Then
                        sb.AppendLine("<style>body {padding: 0;margin: 0;} html, body, #map {height: 100%;width: 100%;border-width: 1px;border-style: solid;border-color:rgba(0,0,0,0.2);}}")
                    Else
                        sb.AppendLine("<style>#map {width: " & txt_width.Text & "px;height: " & txt_height.Text & "px;max-width:100%;max-height:100%;border-width: 1px;border-style: solid;border-color:rgba(0,0,0,0.2);}</style>")
                    End If

                    sb.AppendLine("</style>")
                    sb.AppendLine("</head>")
                    sb.AppendLine("<body>")
                    sb.AppendLine("<div id='map'></div>")
                    sb.AppendLine("<script>")

                    ' Collects the legend names of the layers actually written, in the order they
                    ' were exported. The layers list and the overlay switcher below are built from
                    ' it.
                    Dim WrittenLayers As New List(Of String)
                    ' Layers are walked from the last index to the first. Only visible layers are
                    ' considered.
                    For i As Integer = run.xMap.Layers.Count - 1 To 0 Step -1
                        If run.xMap.Layers(i).IsVisible = True Then
                            ' Reset for each layer, so a layer that matches no point, line or
                            ' polygon layer, such as a raster, is skipped rather than re-exporting
                            ' the previous layer's features.
                            fs = Nothing
                            ' Spaces become underscores. The same form is used to match the typed
                            ' layer lists below and, later, as the overlay label.
                            Dim LayerName As String = run.xMap.Layers(i).LegendText.Replace(" ", "_")
                            ' Layers are matched by legend text, not by reference. If a point, a
                            ' line and a polygon layer share one name, the later loops overwrite
                            ' the earlier match, so polygon wins over line and line over point.
                            Dim myPoint() As IMapPointLayer = run.xMap.GetPointLayers
                            For Each Point As IMapPointLayer In myPoint
                                If Point.LegendText.ToString.Replace(" ", "_") = LayerName Then
                                    FeatureType = "Point"
                                    fs = Point.DataSet
                                    lpoint = Point
                                    Exit For
                                End If
                            Next
                            Dim myLine() As IMapLineLayer = run.xMap.GetLineLayers
                            For Each Line As IMapLineLayer In myLine
                                If Line.LegendText.ToString.Replace(" ", "_") = LayerName Then
                                    FeatureType = "Line"
                                    fs = Line.DataSet
                                    lline = Line
                                    Exit For
                                End If
                            Next
                            Dim myPolygon() As IMapPolygonLayer = run.xMap.GetPolygonLayers
                            For Each Polygon As IMapPolygonLayer In myPolygon
                                If Polygon.LegendText.ToString.Replace(" ", "_") = LayerName Then
                                    FeatureType = "Polygon"
                                    fs = Polygon.DataSet
                                    lpolygon = Polygon
                                    Exit For
                                End If
                            Next
                            ' fs is still Nothing only when no vector layer carried this legend
                            ' name.
                            If IsNothing(fs) = False Then
                                WrittenLayers.Add(LayerName)
                                ' Each exported layer gets its own Leaflet layer group.
                                ' ExportOneLayer adds every feature to it by this same variable
                                ' name.
                                sb.AppendLine("var " & LayerVariable(LayerName) & " = L.layerGroup();")
                                For j As Integer = 0 To fs.Features.Count - 1
                                    ' Without registration the loop stops once j passes
                                    ' run.MaxDemoCount, so features 0 to MaxDemoCount are written.
                                    ' For example, a limit of 100 gives 101 features.
                                    If run.isRegistered = False Then
                                        If j > run.MaxDemoCount Then
                                            Exit For
                                        End If
                                    End If
                                    Dim tmp As String = ""
                                    tmp = ExportOneLayer(LayerVariable(LayerName), j)
                                    ' An empty result means the feature was skipped: it had no
                                    ' drawn category, its geometry could not be read, or an error
                                    ' occurred. Nothing is appended for it.
                                    If tmp <> "" Then
                                        sb.AppendLine(tmp)
                                    End If
                                Next
                            End If
                        End If

                    Next
                    ' The provider check runs only after every layer has been built. An empty
                    ' selection ends the export without writing a file, and Finally still restores
                    ' the culture.
                    If chb_tiles.CheckedItems.Count = 0 Then
                        MessageBox.Show("Select any map tiles provider.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    ' A single var statement declares every checked tile layer, each entry ending
                    ' in a comma and a line break.
                    sb.AppendLine("var")
                    Dim TileText As String = ""
                    ' The entries follow the order of CheckedItems. That same order is used for
                    ' the map's layers list and for the base-layer switcher below.
                    For Each item In chb_tiles.CheckedItems
                        Select Case item
                            Case "No_Tyle"
                                ' A tile layer with an empty URL loads no tiles, so choosing it
                                ' shows only the exported layers.
                                TileText &= "No_Tyle = L.tileLayer('')," & vbCrLf
                            Case "CartoDB_DarkMatter"
                                TileText &= "CartoDB_DarkMatter = L.tileLayer('http://{s}.basemaps.cartocdn.com/dark_all/{z}/{x}/{y}.png', {attribution: '&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a> &copy; <a href=""http://cartodb.com/attributions"">CartoDB</a>',subdomains: 'abcd',maxZoom: 19})," & vbCrLf
                            Case "CartoDB_Positron"
                                TileText &= "CartoDB_Positron = L.tileLayer('http://{s}.basemaps.cartocdn.com/light_all/{z}/{x}/{y}.png', {attribution: '&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a> &copy; <a href=""http://cartodb.com/attributions"">CartoDB</a>',subdomains: 'abcd',maxZoom: 19})," & vbCrLf
                            Case "Esri_NatGeoWorldMap"
                                TileText &= "Esri_NatGeoWorldMap = L.tileLayer('http://server.arcgisonline.com/ArcGIS/rest/services/NatGeo_World_Map/MapServer/tile/{z}/{y}/{x}', {attribution: 'Tiles &copy; Esri &mdash; National Geographic, Esri, DeLorme, NAVTEQ, UNEP-WCMC, USGS, NASA, ESA, METI, NRCAN, GEBCO, NOAA, iPC',maxZoom: 16})," & vbCrLf
                            Case "Esri_OceanBasemap"
                                TileText &= "Esri_OceanBasemap = L.tileLayer('http://server.arcgisonline.com/ArcGIS/rest/services/Ocean_Basemap/MapServer/tile/{z}/{y}/{x}', {attribution: 'Tiles &copy; Esri &mdash; Sources: GEBCO, NOAA, CHS, OSU, UNH, CSUMB, National Geographic, DeLorme, NAVTEQ, and Esri',maxZoom: 13})," & vbCrLf
                            Case "Esri_WorldImagery"
                                TileText &= "Esri_WorldImagery = L.tileLayer('http://server.arcgisonline.com/ArcGIS/rest/services/World_Imagery/MapServer/tile/{z}/{y}/{x}', {attribution: 'Tiles &copy; Esri &mdash; Source: Esri, i-cubed, USDA, USGS, AEX, GeoEye, Getmapping, Aerogrid, IGN, IGP, UPR-EGP, and the GIS User Community'})," & vbCrLf
                            Case "Esri_WorldShadedRelief"
                                TileText &= "Esri_WorldShadedRelief = L.tileLayer('http://server.arcgisonline.com/ArcGIS/rest/services/World_Shaded_Relief/MapServer/tile/{z}/{y}/{x}', {attribution: 'Tiles &copy; Esri &mdash; Source: Esri',maxZoom: 13})," & vbCrLf
                            Case "Esri_WorldStreetMap"
                                TileText &= "Esri_WorldStreetMap = L.tileLayer('http://server.arcgisonline.com/ArcGIS/rest/services/World_Street_Map/MapServer/tile/{z}/{y}/{x}', {attribution: 'Tiles &copy; Esri &mdash; Source: Esri, DeLorme, NAVTEQ, USGS, Intermap, iPC, NRCAN, Esri Japan, METI, Esri China (Hong Kong), Esri (Thailand), TomTom, 2012'})," & vbCrLf
                            Case "Esri_WorldTerrain"
                                TileText &= "Esri_WorldTerrain = L.tileLayer('http://server.arcgisonline.com/ArcGIS/rest/services/World_Terrain_Base/MapServer/tile/{z}/{y}/{x}', {attribution: 'Tiles &copy; Esri &mdash; Source: USGS, Esri, TANA, DeLorme, and NPS',maxZoom: 13})," & vbCrLf
                            Case "Esri_WorldTopoMap"
                                TileText &= "Esri_WorldTopoMap = L.tileLayer('http://server.arcgisonline.com/ArcGIS/rest/services/World_Topo_Map/MapServer/tile/{z}/{y}/{x}', {attribution: 'Tiles &copy; Esri &mdash; Esri, DeLorme, NAVTEQ, TomTom, Intermap, iPC, USGS, FAO, NPS, NRCAN, GeoBase, Kadaster NL, Ordnance Survey, Esri Japan, METI, Esri China (Hong Kong), and the GIS User Community'})," & vbCrLf
                            Case "HikeBike_HikeBike"
                                TileText &= "HikeBike_HikeBike = L.tileLayer('http://{s}.tiles.wmflabs.org/hikebike/{z}/{x}/{y}.png', {maxZoom: 19,attribution: '&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'})," & vbCrLf
                            Case "HikeBike_HillShading"
                                TileText &= "HikeBike_HillShading = L.tileLayer('http://{s}.tiles.wmflabs.org/hillshading/{z}/{x}/{y}.png', {maxZoom: 15,attribution: '&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'})," & vbCrLf
                            Case "Hydda_Base"
                                TileText &= "Hydda_Base = L.tileLayer('http://{s}.tile.openstreetmap.se/hydda/base/{z}/{x}/{y}.png', {maxZoom: 18,attribution: 'Tiles courtesy of <a href=""http://openstreetmap.se/"" target=""_blank"">OpenStreetMap Sweden</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'})," & vbCrLf
                            Case "Hydda_Full"
                                TileText &= "Hydda_Full = L.tileLayer('http://{s}.tile.openstreetmap.se/hydda/full/{z}/{x}/{y}.png', {maxZoom: 18,attribution: 'Tiles courtesy of <a href=""http://openstreetmap.se/"" target=""_blank"">OpenStreetMap Sweden</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'})," & vbCrLf
                            Case "NASAGIBS_ViirsEarthAtNight2012"
                                ' Leaflet fills the {time}, {tilematrixset}, {maxZoom} and
                                ' {format} placeholders in the URL from the options of the same
                                ' names given here.
                                TileText &= "NASAGIBS_ViirsEarthAtNight2012 = L.tileLayer('http://map1.vis.earthdata.nasa.gov/wmts-webmerc/VIIRS_CityLights_2012/default/{time}/{tilematrixset}{maxZoom}/{z}/{y}/{x}.{format}', {attribution: 'Imagery provided by services from the Global Imagery Browse Services (GIBS), operated by the NASA/GSFC/Earth Science Data and Information System (<a href=""https://earthdata.nasa.gov"">ESDIS</a>) with funding provided by NASA/HQ.',bounds: [[-85.0511287776, -179.999999975], [85.0511287776, 179.999999975]],minZoom: 1,maxZoom: 8,format: 'jpg',time: '',tilematrixset: 'GoogleMapsCompatible_Level'})," & vbCrLf
                            Case "OpenMapSurfer_Grayscale"
                                TileText &= "OpenMapSurfer_Grayscale = L.tileLayer('http://korona.geog.uni-heidelberg.de/tiles/roadsg/x={x}&y={y}&z={z}', {maxZoom: 19,attribution: 'Imagery from <a href=""http://giscience.uni-hd.de/"">GIScience Research Group @ University of Heidelberg</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'})," & vbCrLf
                            Case "OpenMapSurfer_Roads"
                                TileText &= "OpenMapSurfer_Roads = L.tileLayer('http://korona.geog.uni-heidelberg.de/tiles/roads/x={x}&y={y}&z={z}', {maxZoom: 20,attribution: 'Imagery from <a href=""http://giscience.uni-hd.de/"">GIScience Research Group @ University of Heidelberg</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'})," & vbCrLf
                            Case "OpenStreetMap_BlackAndWhite"
                                TileText &= "OpenStreetMap_BlackAndWhite = L.tileLayer('http://{s}.tiles.wmflabs.org/bw-mapnik/{z}/{x}/{y}.png', {maxZoom: 18,attribution: '&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'})," & vbCrLf
                            Case "OpenStreetMap_HOT"
                                TileText &= "OpenStreetMap_HOT = L.tileLayer('http://{s}.tile.openstreetmap.fr/hot/{z}/{x}/{y}.png', {maxZoom: 19,attribution: '&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>, Tiles courtesy of <a href=""http://hot.openstreetmap.org/"" target=""_blank"">Humanitarian OpenStreetMap Team</a>'})," & vbCrLf
                            Case "OpenStreetMap_Mapnik"
                                TileText &= "OpenStreetMap_Mapnik = L.tileLayer('http://{s}.tile.openstreetmap.org/{z}/{x}/{y}.png', {maxZoom: 19,attribution: '&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'})," & vbCrLf
                            Case "OpenTopoMap"
                                TileText &= "OpenTopoMap = L.tileLayer('http://{s}.tile.opentopomap.org/{z}/{x}/{y}.png', {maxZoom: 17,attribution: 'Map data: &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>, <a href=""http://viewfinderpanoramas.org"">SRTM</a> | Map style: &copy; <a href=""https://opentopomap.org"">OpenTopoMap</a> (<a href=""https://creativecommons.org/licenses/by-sa/3.0/"">CC-BY-SA</a>)'})," & vbCrLf
                            Case "Stamen_Terrain"
                                TileText &= "Stamen_Terrain = L.tileLayer('http://stamen-tiles-{s}.a.ssl.fastly.net/terrain/{z}/{x}/{y}.{ext}', {attribution: 'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>',subdomains: 'abcd',minZoom: 0," & vbTab & "maxZoom: 18," & vbTab & "ext: 'png'})," & vbCrLf
                            Case "Stamen_Toner"
                                TileText &= "Stamen_Toner = L.tileLayer('http://stamen-tiles-{s}.a.ssl.fastly.net/toner/{z}/{x}/{y}.{ext}', {attribution: 'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>',subdomains: 'abcd',minZoom: 0," & vbTab & "maxZoom: 18," & vbTab & "ext: 'png'})," & vbCrLf
                            Case "Stamen_TonerLite"
                                ' The last provider ends in ");" instead of "),". The trim below
                                ' gives the same result either way.
                                TileText &= "Stamen_TonerLite = L.tileLayer('http://stamen-tiles-{s}.a.ssl.fastly.net/toner-lite/{z}/{x}/{y}.{ext}', {attribution: 'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>',subdomains: 'abcd',minZoom: 0," & vbTab & "maxZoom: 18," & vbTab & "ext: 'png'});" & vbCrLf
                        End Select
                    Next
                    ' Removes the last three characters, which are the comma or semicolon and the
                    ' line break of the final entry, then closes the var statement with ";". This
                    ' is safe only because the check above guarantees at least one entry.
                    sb.AppendLine(TileText.Substring(0, TileText.Length - 3) & ";")
                    sb.AppendLine("var map = L.map('map', {")
                    ' Centre and zoom are placeholders for creating the map. The fitBounds call at
                    ' the end sets the view that is actually shown. Coordinates are written as
                    ' they stand, with no reprojection, so Leaflet reads Y as latitude and X as
                    ' longitude.
                    sb.AppendLine("center: [" & run.xMap.MapFrame.ViewExtents.Center.Y & "," & run.xMap.MapFrame.ViewExtents.Center.X & "],zoom: 5,")
                    sb.AppendLine("layers: [")
                    Dim MapLayers As String = ""
                    ' WrittenLayers is walked backwards, reversing the export order, so the layers
                    ' are added in run.xMap's index order. Each entry is followed by ", ", so the
                    ' tile names can follow directly.
                    For i As Integer = WrittenLayers.Count - 1 To 0 Step -1
                        MapLayers &= " " & LayerVariable(WrittenLayers(i)) & ", "
                    Next
                    sb.AppendLine(MapLayers)
                    TileText = ""
                    ' Every checked tile layer is also put in the initial layers list, so all of
                    ' them are on the map when the page opens.
                    For Each item In chb_tiles.CheckedItems
                        Select Case item
                            Case "No_Tyle"
                                TileText &= "No_Tyle, "
                            Case "CartoDB_DarkMatter"
                                TileText &= "CartoDB_DarkMatter, "
                            Case "CartoDB_Positron"
                                TileText &= "CartoDB_Positron, "
                            Case "Esri_NatGeoWorldMap"
                                TileText &= "Esri_NatGeoWorldMap, "
                            Case "Esri_OceanBasemap"
                                TileText &= "Esri_OceanBasemap, "
                            Case "Esri_WorldImagery"
                                TileText &= "Esri_WorldImagery, "
                            Case "Esri_WorldShadedRelief"
                                TileText &= "Esri_WorldShadedRelief, "
                            Case "Esri_WorldStreetMap"
                                TileText &= "Esri_WorldStreetMap, "
                            Case "Esri_WorldTerrain"
                                TileText &= "Esri_WorldTerrain, "
                            Case "Esri_WorldTopoMap"
                                TileText &= "Esri_WorldTopoMap, "
                            Case "HikeBike_HikeBike"
                                TileText &= "HikeBike_HikeBike, "
                            Case "HikeBike_HillShading"
                                TileText &= "HikeBike_HillShading, "
                            Case "Hydda_Base"
                                TileText &= "Hydda_Base, "
                            Case "Hydda_Full"
                                TileText &= "Hydda_Full, "
                            Case "NASAGIBS_ViirsEarthAtNight2012"
                                TileText &= "NASAGIBS_ViirsEarthAtNight2012, "
                            Case "OpenMapSurfer_Grayscale"
                                TileText &= "OpenMapSurfer_Grayscale, "
                            Case "OpenMapSurfer_Roads"
                                TileText &= "OpenMapSurfer_Roads, "
                            Case "OpenStreetMap_BlackAndWhite"
                                TileText &= "OpenStreetMap_BlackAndWhite, "
                            Case "OpenStreetMap_HOT"
                                TileText &= "OpenStreetMap_HOT, "
                            Case "OpenStreetMap_Mapnik"
                                TileText &= "OpenStreetMap_Mapnik, "
                            Case "OpenTopoMap"
                                TileText &= "OpenTopoMap, "
                            Case "Stamen_Terrain"
                                TileText &= "Stamen_Terrain, "
                            Case "Stamen_Toner"
                                TileText &= "Stamen_Toner, "
                            Case "Stamen_TonerLite"
                                TileText &= "Stamen_TonerLite, "
                        End Select
                    Next
                    ' Drops the trailing ", " after the last tile name. The list is never empty at
                    ' this point.
                    TileText = TileText.Substring(0, TileText.Length - 2)
                    sb.AppendLine(TileText)
                    sb.AppendLine("]});")
                    TileText = ""
                    sb.AppendLine("var baseLayers = {")
                    ' The quoted text is the label shown in the layer switcher. The name after the
                    ' colon must equal the variable declared above.
                    For Each item In chb_tiles.CheckedItems
                        Select Case item
                            Case "No_Tyle"
                                TileText &= """No Tyle (Empty)"":No_Tyle, "
                            Case "CartoDB_DarkMatter"
                                TileText &= """CartoDB.DarkMatter"":CartoDB_DarkMatter, "
                            Case "CartoDB_Positron"
                                TileText &= """CartoDB.Positron"":CartoDB_Positron, "
                            Case "Esri_NatGeoWorldMap"
                                TileText &= """Esri.NatGeoWorldMap"":Esri_NatGeoWorldMap, "
                            Case "Esri_OceanBasemap"
                                TileText &= """Esri.OceanBasemap"":Esri_OceanBasemap, "
                            Case "Esri_WorldImagery"
                                TileText &= """Esri.WorldImagery"":Esri_WorldImagery, "
                            Case "Esri_WorldShadedRelief"
                                TileText &= """Esri.WorldShadedRelief"":Esri_WorldShadedRelief, "
                            Case "Esri_WorldStreetMap"
                                TileText &= """Esri.WorldStreetMap"":Esri_WorldStreetMap, "
                            Case "Esri_WorldTerrain"
                                TileText &= """Esri.WorldTerrain"":Esri_WorldTerrain, "
                            Case "Esri_WorldTopoMap"
                                TileText &= """Esri.WorldTopoMap"":Esri_WorldTopoMap, "
                            Case "HikeBike_HikeBike"
                                TileText &= """HikeBike.HikeBike"":HikeBike_HikeBike, "
                            Case "HikeBike_HillShading"
                                TileText &= """HikeBike.HillShading"":HikeBike_HillShading, "
                            Case "Hydda_Base"
                                TileText &= """Hydda.Base"":Hydda_Base, "
                            Case "Hydda_Full"
                                TileText &= """Hydda.Full"":Hydda_Full, "
                            Case "NASAGIBS_ViirsEarthAtNight2012"
                                TileText &= """NASAGIBS.ViirsEarthAtNight2012"":NASAGIBS_ViirsEarthAtNight2012, "
                            Case "OpenMapSurfer_Grayscale"
                                TileText &= """OpenMapSurfer.Grayscale"":OpenMapSurfer_Grayscale, "
                            Case "OpenMapSurfer_Roads"
                                TileText &= """OpenMapSurfer.Roads"":OpenMapSurfer_Roads, "
                            Case "OpenStreetMap_BlackAndWhite"
                                TileText &= """OpenStreetMap.BlackAndWhite"":OpenStreetMap_BlackAndWhite, "
                            Case "OpenStreetMap_HOT"
                                TileText &= """OpenStreetMap.HOT"":OpenStreetMap_HOT, "
                            Case "OpenStreetMap_Mapnik"
                                TileText &= """OpenStreetMap.Mapnik"":OpenStreetMap_Mapnik, "
                            Case "OpenTopoMap"
                                TileText &= """OpenTopoMap"":OpenTopoMap, "
                            Case "Stamen_Terrain"
                                TileText &= """Stamen.Terrain"":Stamen_Terrain, "
                            Case "Stamen_Toner"
                                TileText &= """Stamen.Toner"":Stamen_Toner, "
                            Case "Stamen_TonerLite"
                                TileText &= """Stamen.TonerLite"":Stamen_TonerLite, "
                        End Select
                    Next
                    TileText = TileText.Substring(0, TileText.Length - 2)
                    sb.AppendLine(TileText)
                    sb.AppendLine("};")
                    TileText = ""
                    sb.AppendLine(" var overlays = {")
                    ' Overlay labels are the underscore forms of the legend names, listed in the
                    ' same reversed order as the layers list.
                    For i As Integer = WrittenLayers.Count - 1 To 0 Step -1
                        sb.AppendLine("""" & WrittenLayers(i) & """: " & LayerVariable(WrittenLayers(i)) & ", ")
                    Next
                    ' Removes the line break after the last overlay entry. Its trailing comma
                    ' stays, which a JavaScript object literal accepts. With no written layers, it
                    ' removes the line break after the opening brace instead.
                    sb.Remove(sb.Length - 2, 2)
                    sb.AppendLine("};")
                    ' Builds the switcher from the two objects above: tile layers as base choices
                    ' and the layer groups as overlays that can be toggled.
                    sb.AppendLine("L.control.layers(baseLayers, overlays).addTo(map);")

                    If chb_CursorLocation.IsChecked Then
                        sb.AppendLine("L.control.coordinates().addTo(map);")
                    End If

                    If chb_SizeScale.IsChecked Then
                        sb.AppendLine("L.control.scale({position:""topright""}).addTo(map);")
                    End If

                    ' Fits the browser view to run.xMap's current view extents, written as
                    ' south-west and north-east corners in [Y, X] order.
                    sb.AppendLine("map.fitBounds([[" & run.xMap.ViewExtents.MinY & "," & run.xMap.ViewExtents.MinX & "], [" & run.xMap.ViewExtents.MaxY & "," & run.xMap.ViewExtents.MaxX & "]]);")
                    sb.AppendLine("</script>")
                    sb.AppendLine("</body>")
                    sb.AppendLine("</html>")

                    ' Any existing file is removed before writing. The StreamWriter's default
                    ' UTF-8 encoding matches the charset declared in the page head.
                    If File.Exists(.FileName) Then
                        File.Delete(.FileName)
                    End If
                    Dim outfile As New System.IO.StreamWriter(.FileName, False)
                    outfile.Write(sb.ToString)
                    outfile.Flush()
                    outfile.Dispose()

                    Dim ret As DialogResult = MessageBox.Show("Your map was saved to HTML Document. Do you want to open it now in your web browser?", "Export Finished", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If ret = DialogResult.Yes Then
                        ' Opening the path itself hands the file to whatever program the system
                        ' has registered for HTML.
                        Process.Start(.FileName)
                    End If

                End If
            End With
        Catch ex As Exception
            ' Any failure during the export, including the file write, is shown here. The culture
            ' is still restored in Finally.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' The script variable of a layer: a variable can not start with a digit or hold a hyphen or
    ''' a dot, so the name takes a prefix and underscores.
    ''' </summary>
    Private Function LayerVariable(ByVal LayerName As String) As String
        Return "layer_" & RegularExpressions.Regex.Replace(LayerName, "\W", "_")
    End Function

    ''' <summary>
    ''' Returns the script line for feature i of the current layer, or "" when the feature is
    ''' skipped. LayerName is the script variable from LayerVariable, not the legend text. It reads
    ''' the shared fields fs, FeatureType and the matching layer field, so Button_Click must set
    ''' those first. After a caught error the function returns Nothing, which VB compares as equal
    ''' to "", so the caller skips it as well.
    ''' </summary>
    Private Function ExportOneLayer(ByVal LayerName As String, ByVal i As Integer) As String
        Try
            Dim FeatureScript As String = ""
            Select Case FeatureType
                Case "Point"
                    ' A feature without a drawn category is not exported. Category, symbolizer and
                    ' colour are all taken from this drawn state.
                    If IsNothing(lpoint.DrawnStates.Item(i).Category) = False Then
                        ' Only the first coordinate of the point is used, in [Y, X] order for
                        ' Leaflet.
                        Dim Coor As String = "[" & fs.Features.Item(i).Coordinates.Item(0).Y & "," & fs.Features.Item(i).Coordinates.Item(0).X & "]"
                        ' The legend symbol's width is used as the circle radius in pixels.
                        Dim pointsize As Double = lpoint.DrawnStates.Item(i).Category.Symbolizer.GetLegendSymbolSize.Width

                        Dim FillColor As Color = lpoint.DrawnStates.Item(i).Category.GetColor
                        ' Alpha is scaled to 0 to 1 and rounded to two places. For example, A =
                        ' 128 gives 0.50, written as 0.5.
                        Dim FillColorOpacity As Double = Math.Round(FillColor.A / 255, 2)

                        Dim CategorySymbolizer As PointSymbolizer = lpoint.DrawnStates.Item(i).Category.Symbolizer
                        ' A character or picture symbol has no simple outline, so a plain symbol's
                        ' outline stands in for it.
                        Dim ss As SimpleSymbol = If(TryCast(CategorySymbolizer.Symbols(0), SimpleSymbol), New SimpleSymbol)
                        ' Assigning the Boolean to an Integer gives -1 for True and 0 for False.
                        ' The script's stroke option treats any non-zero value as on.
                        Dim stk As Integer = ss.UseOutline
                        ' The outline width is converted to a whole number of pixels.
                        Dim ssw As Integer = ss.OutlineWidth
                        Dim OutlineColor As Color = ss.OutlineColor
                        Dim StrokeOpacity As Double = Math.Round(OutlineColor.A / 255, 2)

                        ' Colours are written as lowercase hex without alpha, since opacity is
                        ' carried separately. For example, R=255, G=128, B=0 gives "#ff8000".
                        FeatureScript = "L.circleMarker(" & Coor & ", {radius: " & pointsize & ", fill:1 , fillOpacity: " & FillColorOpacity & ", fillColor: """ & String.Format("#{0:X2}{1:X2}{2:X2}", FillColor.R, FillColor.G, FillColor.B).ToLower & """, stroke: " & stk & ", color: """ & String.Format("#{0:X2}{1:X2}{2:X2}", OutlineColor.R, OutlineColor.G, OutlineColor.B).ToLower & """, weight: " & ssw & ", opacity: " & StrokeOpacity & "})"
                        ' The first column whose name is "popup", in any letter case, supplies the
                        ' popup text. Without such a column no popup is bound.
                        For col As Integer = 0 To fs.DataTable.Columns.Count - 1
                            If fs.DataTable.Columns(col).ColumnName.ToLower = "popup" Then
                                ' The value is escaped for a JavaScript string, so quotes,
                                ' backslashes and line breaks in the data cannot end the literal
                                ' early.
                                FeatureScript &= ".bindPopup(""" & HttpUtility.JavaScriptStringEncode(fs.Features.Item(i).DataRow(col).ToString) & """)"
                                Exit For
                            End If
                        Next
                        ' The feature joins its layer group rather than the map, so the overlay
                        ' switcher shows and hides it together with the rest of its layer.
                        FeatureScript &= ".addTo(" & LayerName & ");"
                        Return FeatureScript
                    Else
                        Return ""
                    End If
                Case "Line"
                    If IsNothing(lline.DrawnStates.Item(i).Category) = False Then
                        Dim Coor As String = ""
                        Dim CoorTMP As String = ""
                        ' Each part of a multi-part line is written as its own array of points.
                        For p As Integer = 0 To fs.Features.Item(i).NumGeometries - 1
                            ' Each part's coordinates are written as [Y, X] pairs, each followed
                            ' by ", ".
                            Dim part As IBasicGeometry = fs.Features.Item(i).BasicGeometry.GetBasicGeometryN(p)
                            CoorTMP = ""
                            For k As Integer = 0 To part.Coordinates.Count - 1
                                CoorTMP &= "[" & part.Coordinates.Item(k).Y & "," & part.Coordinates.Item(k).X & "], "
                            Next
                            ' With several parts, each part is wrapped in its own brackets. Two
                            ' parts of two points give "[[1,2], [3,4]], [[5,6], [7,8]]", which
                            ' inside L.polyline([...]) becomes a multi-polyline. A single part is
                            ' appended without extra brackets, giving [[1,2], [3,4]].
                            Coor &= If(fs.Features.Item(i).NumGeometries > 1, "[" & CoorTMP.Substring(0, CoorTMP.Length - 2) & "], ", CoorTMP)
                        Next
                        ' Drops the final ", ". A feature with no coordinates leaves too short a
                        ' string, and the resulting error is shown by the Catch at the end of this
                        ' function.
                        Coor = Coor.Substring(0, Coor.Length - 2)

                        ' The category colour and its alpha set the line's colour and opacity.
                        Dim FillColor As Color = lline.DrawnStates.Item(i).Category.GetColor
                        Dim FillColorOpacity As Double = Math.Round(FillColor.A / 255, 2)

                        Dim LineDashStyle As String = ""
                        Dim CategorySymbolizer As LineSymbolizer = lline.DrawnStates.Item(i).Category.Symbolizer
                        ' Only the first stroke of the symbolizer is read, even when strokes are
                        ' stacked.
                        Dim ss As IStroke = CategorySymbolizer.Strokes(0)
                        ' A width of 1 and an empty dash pattern remain when the first stroke is
                        ' not a simple stroke.
                        Dim ssw As Double = 1
                        If ss.StrokeStyle = StrokeStyle.Simple Then
                            Dim sms As SimpleStroke = ss
                            ssw = sms.Width
                            ' The drawing dash style is mapped to a pattern string for Leaflet's
                            ' dashArray option. Styles not listed fall back to the same value as
                            ' Solid.
                            Select Case sms.DashStyle
                                Case DashStyle.Solid
                                    LineDashStyle = "1"
                                Case DashStyle.Dot
                                    LineDashStyle = "5, 1"
                                Case DashStyle.DashDotDot
                                    LineDashStyle = "5, 5, 1, 5, 1, 5"
                                Case DashStyle.DashDot
                                    LineDashStyle = "5, 5, 1, 5"
                                Case DashStyle.Dash
                                    LineDashStyle = "5, 5"
                                Case Else
                                    LineDashStyle = "1"
                            End Select
                        End If

                        ' fill:0 keeps Leaflet from filling the area enclosed by the line.
                        FeatureScript = "L.polyline([" & Coor & "], {fill:0 , opacity: " & FillColorOpacity & ", color: """ & String.Format("#{0:X2}{1:X2}{2:X2}", FillColor.R, FillColor.G, FillColor.B).ToLower & """, dashArray: """ & LineDashStyle & """, weight: " & ssw & "})"
                        For col As Integer = 0 To fs.DataTable.Columns.Count - 1
                            If fs.DataTable.Columns(col).ColumnName.ToLower = "popup" Then
                                FeatureScript &= ".bindPopup(""" & HttpUtility.JavaScriptStringEncode(fs.Features.Item(i).DataRow(col).ToString) & """)"
                                Exit For
                            End If
                        Next
                        FeatureScript &= ".addTo(" & LayerName & ");"
                        Return FeatureScript
                    Else
                        Return ""
                    End If
                Case "Polygon"
                    If IsNothing(lpolygon.DrawnStates.Item(i).Category) = False Then
                        Dim Coor As String = ""
                        ' Any error while reading the geometry skips just this feature with "",
                        ' without a message. For example, an empty ring makes Substring fail.
                        Try
                            Dim geoTmp As Shape = fs.Features.Item(i).ToShape
                            ' Each part of a multipolygon is written as its own array of rings.
                            Dim Parts As String = ""
                            For p As Integer = 0 To geoTmp.ToGeometry.NumGeometries - 1
                                ' Each part is cast to Polygon to reach its exterior ring and
                                ' holes.
                                Dim PolygonPart As Polygon = geoTmp.ToGeometry.GetBasicGeometryN(p)
                                Coor = ""

                                For k As Integer = 0 To PolygonPart.ExteriorRing.Coordinates.Count - 1
                                    Coor &= "[" & PolygonPart.ExteriorRing.Coordinates(k).Y & "," & PolygonPart.ExteriorRing.Coordinates(k).X & "], "
                                Next
                                ' The exterior ring becomes the first ring array of the part.
                                Coor = "[" & Coor.Substring(0, Coor.Length - 2) & "]"

                                Dim HolesCoor As String = ""
                                ' Each hole becomes another bracketed ring after the exterior.
                                ' Leaflet reads every ring after the first one in a polygon's
                                ' array as a hole.
                                For i1 As Integer = 0 To PolygonPart.NumHoles - 1
                                    HolesCoor &= "["
                                    For j As Integer = 0 To PolygonPart.Holes(i1).Coordinates.Count - 1
                                        HolesCoor &= "[" & PolygonPart.Holes(i1).Coordinates(j).Y & "," & PolygonPart.Holes(i1).Coordinates(j).X & "], "
                                    Next
                                    ' Drops the last ", " inside the hole before closing it with
                                    ' "], ".
                                    HolesCoor = HolesCoor.Substring(0, HolesCoor.Length - 2)
                                    HolesCoor &= "], "
                                Next
                                ' The hole list is appended only when holes exist, after trimming
                                ' its final ", ".
                                If HolesCoor.Length > 0 Then
                                    HolesCoor = HolesCoor.Substring(0, HolesCoor.Length - 2)
                                    Coor &= ", " & HolesCoor
                                End If
                                ' With several parts, each [exterior, holes] group is bracketed,
                                ' so L.polygon([...]) receives a multipolygon. A single part with
                                ' a three-point exterior and no holes ends up as
                                ' L.polygon([[[y1,x1], [y2,x2], [y3,x3]]]).
                                Parts &= If(geoTmp.ToGeometry.NumGeometries > 1, "[" & Coor & "], ", Coor & ", ")
                            Next
                            ' Drops the trailing ", " left after the last part.
                            Coor = Parts.Substring(0, Parts.Length - 2)
                        Catch ex As Exception
                            Return ""
                        End Try

                        ' The category colour and its alpha become the polygon's fill colour and
                        ' fill opacity.
                        Dim FillColor As Color = lpolygon.DrawnStates.Item(i).Category.GetColor
                        Dim FillColorOpacity As Double = Math.Round(FillColor.A / 255, 2)

                        Dim LineDashStyle As String = ""
                        Dim CategorySymbolizer As PolygonSymbolizer = lpolygon.DrawnStates.Item(i).Category.Symbolizer
                        ' The dash pattern comes from the first stroke of the outline symbolizer,
                        ' and the width from the symbolizer, converted to a whole number.
                        Dim ss As IStroke = CategorySymbolizer.OutlineSymbolizer.Strokes(0)
                        Dim ssw As Integer = CategorySymbolizer.GetOutlineWidth
                        If ss.StrokeStyle = StrokeStyle.Simple Then
                            Dim sms As SimpleStroke = ss
                            Select Case sms.DashStyle
                                Case DashStyle.Solid
                                    LineDashStyle = "1"
                                Case DashStyle.Dot
                                    LineDashStyle = "5, 1"
                                Case DashStyle.DashDotDot
                                    LineDashStyle = "5, 5, 1, 5, 1, 5"
                                Case DashStyle.DashDot
                                    LineDashStyle = "5, 5, 1, 5"
                                Case DashStyle.Dash
                                    LineDashStyle = "5, 5"
                                Case Else
                                    LineDashStyle = "1"
                            End Select
                        End If

                        ' The outline colour and its alpha become the stroke colour and stroke
                        ' opacity.
                        Dim OutlineColor As Color = CategorySymbolizer.OutlineSymbolizer.GetFillColor
                        Dim OutlineOpacity As Double = Math.Round(OutlineColor.A / 255, 2)
                        FeatureScript = "L.polygon([" & Coor & "], {stroke:1, opacity: " & OutlineOpacity & ", color: """ & String.Format("#{0:X2}{1:X2}{2:X2}", OutlineColor.R, OutlineColor.G, OutlineColor.B).ToLower & """, weight: " & ssw & ", fill:1, fillColor: """ & String.Format("#{0:X2}{1:X2}{2:X2}", FillColor.R, FillColor.G, FillColor.B).ToLower & """, fillOpacity: " & FillColorOpacity & "})"
                        For col As Integer = 0 To fs.DataTable.Columns.Count - 1
                            If fs.DataTable.Columns(col).ColumnName.ToLower = "popup" Then
                                FeatureScript &= ".bindPopup(""" & HttpUtility.JavaScriptStringEncode(fs.Features.Item(i).DataRow(col).ToString) & """)"
                                Exit For
                            End If
                        Next
                        FeatureScript &= ".addTo(" & LayerName & ");"
                        Return FeatureScript
                    Else
                        Return ""
                    End If
            End Select
        Catch ex As Exception
            ' The error is shown for each failing feature, so one bad layer can raise one message
            ' per feature.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
