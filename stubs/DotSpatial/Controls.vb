' Stand-in for the map library's controls (namespace DotSpatial.Controls): the map, which keeps its
' layers and projection but draws nothing, the legend, which lists the layers, selects one and makes
' a feature layer's categories from a column (context menu "Categories"), the map layers (feature
' and raster), and the tool strip with the functions "Add Data" and "Attribute Table".
Imports DotSpatial.Data
Imports DotSpatial.Symbology

Namespace DotSpatial.Controls
    ''' <summary>
    ''' Only two modes exist here, and setting the map's FunctionMode has no effect. DotSpatial's
    ''' enum has more modes, such as Select and ZoomIn, and its map acts on them.
    ''' </summary>
    Public Enum FunctionMode
        None
        Pan
    End Enum

    Public Interface IMapLayer
        Inherits ILayer
    End Interface

    Public Interface IMapFeatureLayer
        Inherits IMapLayer, IFeatureLayer
    End Interface

    Public Interface IMapPointLayer
        Inherits IMapFeatureLayer
    End Interface

    Public Interface IMapLineLayer
        Inherits IMapFeatureLayer
    End Interface

    Public Interface IMapPolygonLayer
        Inherits IMapFeatureLayer
    End Interface

    Public Interface IMapRasterLayer
        Inherits IMapLayer
        Shadows ReadOnly Property DataSet As IRaster
        ReadOnly Property NumRows As Integer
        ReadOnly Property NumColumns As Integer
        ReadOnly Property NoDataValue As Double
    End Interface

    Public Class MapPointLayer
        Inherits FeatureLayer
        Implements IMapPointLayer
        Public Sub New(fs As IFeatureSet)
            MyBase.New(fs, New PointSymbolizer)
        End Sub
    End Class

    Public Class MapLineLayer
        Inherits FeatureLayer
        Implements IMapLineLayer
        Public Sub New(fs As IFeatureSet)
            MyBase.New(fs, New LineSymbolizer)
        End Sub
    End Class

    Public Class MapPolygonLayer
        Inherits FeatureLayer
        Implements IMapPolygonLayer
        Public Sub New(fs As IFeatureSet)
            MyBase.New(fs, New PolygonSymbolizer)
        End Sub
    End Class

    ''' <summary>A layer that shows a raster.</summary>
    Public Class MapRasterLayer
        Inherits LegendItem
        Implements IMapRasterLayer
        Public Sub New(raster As IRaster)
            DataSet = raster
            LegendText = raster.Name
        End Sub
        Public ReadOnly Property DataSet As IRaster Implements IMapRasterLayer.DataSet
        Private ReadOnly Property LayerDataSet As IDataSet Implements ILayer.DataSet
            Get
                Return DataSet
            End Get
        End Property
        Public ReadOnly Property NumRows As Integer Implements IMapRasterLayer.NumRows
            Get
                Return DataSet.NumRows
            End Get
        End Property
        Public ReadOnly Property NumColumns As Integer Implements IMapRasterLayer.NumColumns
            Get
                Return DataSet.NumColumns
            End Get
        End Property
        Public ReadOnly Property NoDataValue As Double Implements IMapRasterLayer.NoDataValue
            Get
                Return DataSet.NoDataValue
            End Get
        End Property
    End Class

    ''' <summary>The map's layers, in drawing order.</summary>
    Public Class MapLayerCollection
        Inherits System.Collections.ObjectModel.Collection(Of IMapLayer)
        Friend Changed As Action

        ''' <summary>Adds a feature set as a point, line or polygon layer, by its feature type.</summary>
        Public Overloads Function Add(fs As IFeatureSet) As IMapFeatureLayer
            Dim layer As IMapFeatureLayer
            Select Case fs.FeatureType
                Case DotSpatial.Topology.FeatureType.Point, DotSpatial.Topology.FeatureType.MultiPoint
                    layer = New MapPointLayer(fs)
                Case DotSpatial.Topology.FeatureType.Line
                    layer = New MapLineLayer(fs)
                Case Else
                    layer = New MapPolygonLayer(fs)
            End Select
            Add(layer)
            Return layer
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As IMapLayer)
            MyBase.InsertItem(index, item)
            CType(item, LegendItem).Changed = Changed
            If Changed IsNot Nothing Then Changed()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            If Changed IsNot Nothing Then Changed()
        End Sub
    End Class

    ''' <summary>The map. It keeps its layers and projection; it draws nothing.</summary>
    Public Class Map
        Inherits System.Windows.Forms.UserControl
        Private _legend As Legend

        Public Sub New()
            Layers.Changed = Sub() If _legend IsNot Nothing Then _legend.ShowLayers(Layers)
        End Sub
        Public ReadOnly Property Layers As New MapLayerCollection
        Public Property Projection As DotSpatial.Projections.ProjectionInfo
        Public Property FunctionMode As FunctionMode
        ''' <summary>The legend that lists this map's layers.</summary>
        Public Property Legend As Legend
            Get
                Return _legend
            End Get
            Set(value As Legend)
                _legend = value
                If value IsNot Nothing Then value.ShowLayers(Layers)
            End Set
        End Property

        Public Function GetAllLayers() As List(Of ILayer)
            Return Layers.Cast(Of ILayer)().ToList()
        End Function
        ''' <summary>
        ''' This stub has no group layers, so this and GetAllLayers give the same list.
        ''' </summary>
        Public Function GetLayers() As List(Of ILayer)
            Return GetAllLayers()
        End Function
        ''' <summary>What the map shows: the extent of all its features.</summary>
        Public ReadOnly Property ViewExtents As Extent
            Get
                ' This is read-only here and built from feature envelopes alone, so raster layers
                ' add nothing. With no features, the null envelope yields an extent of 0, 0, -1,
                ' -1. DotSpatial's ViewExtents is the settable area in view.
                Dim e As New NetTopologySuite.Geometries.Envelope()
                For Each layer In GetFeatureLayers()
                    For Each f In layer.DataSet.Features
                        e.ExpandToInclude(CType(f.BasicGeometry, DotSpatial.Topology.Geometry).ToNts().EnvelopeInternal)
                    Next
                Next
                Return New Extent(e.MinX, e.MinY, e.MaxX, e.MaxY)
            End Get
        End Property
        Public ReadOnly Property MapFrame As Map
            Get
                ' Returns the map itself, whereas DotSpatial gives a separate map frame object.
                Return Me
            End Get
        End Property
        Public Function GetFeatureLayers() As IMapFeatureLayer()
            Return Layers.OfType(Of IMapFeatureLayer)().ToArray()
        End Function
        Public Function GetPointLayers() As IMapPointLayer()
            Return Layers.OfType(Of IMapPointLayer)().ToArray()
        End Function
        Public Function GetLineLayers() As IMapLineLayer()
            Return Layers.OfType(Of IMapLineLayer)().ToArray()
        End Function
        Public Function GetPolygonLayers() As IMapPolygonLayer()
            Return Layers.OfType(Of IMapPolygonLayer)().ToArray()
        End Function
        Public Function GetRasterLayers() As IMapRasterLayer()
            Return Layers.OfType(Of IMapRasterLayer)().ToArray()
        End Function
    End Class

    ''' <summary>Lists the map's layers by legend text; choosing one selects that layer alone.</summary>
    Public Class Legend
        Inherits System.Windows.Forms.ListBox

        Public Sub New()
            ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip
            AddHandler ContextMenuStrip.Opening, AddressOf MenuOpening
        End Sub

        ''' <summary>A right click selects the layer under the mouse, as a left click does.</summary>
        Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
            If e.Button = System.Windows.Forms.MouseButtons.Right Then SelectedIndex = IndexFromPoint(e.Location)
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>On a feature layer, offers "Categories" with the layer's columns; choosing one
        ''' gives the layer a category for each value of that column.</summary>
        Private Sub MenuOpening(sender As Object, e As System.ComponentModel.CancelEventArgs)
            ' Only feature layers get a menu, and it holds only Categories. DotSpatial's legend
            ' menu also offers items such as removing a layer.
            Dim layer = TryCast(SelectedItem, FeatureLayer)
            e.Cancel = layer Is Nothing
            If e.Cancel Then Return
            Dim categories As New System.Windows.Forms.ToolStripMenuItem("Categories")
            For Each column In layer.DataSet.GetColumns()
                Dim name = column.ColumnName
                categories.DropDownItems.Add(name, Nothing, Sub() layer.CategorizeBy(name))
            Next
            ContextMenuStrip.Items.Clear()
            ContextMenuStrip.Items.Add(categories)
        End Sub

        Friend Sub ShowLayers(layers As IEnumerable(Of IMapLayer))
            Dim chosen = SelectedItem
            Items.Clear()
            For Each layer In layers
                Items.Add(layer)
            Next
            If chosen IsNot Nothing AndAlso Items.Contains(chosen) Then SelectedItem = chosen
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            For Each layer As ILegendItem In Items
                layer.IsSelected = layer Is SelectedItem
            Next
        End Sub
    End Class

    ''' <summary>Ties a map to its legend and progress display.</summary>
    Public Class AppManager
        Inherits System.ComponentModel.Component
        ''' <summary>
        ''' These three references are all it holds; unlike DotSpatial's AppManager, it loads no
        ''' extensions.
        ''' </summary>
        Public Property Map As Map
        Public Property Legend As Legend
        Public Property ProgressHandler As SpatialStatusStrip
    End Class

    ''' <summary>
    ''' Empty body: no progress is reported, unlike DotSpatial's strip, which shows progress
    ''' messages.
    ''' </summary>
    Public Class SpatialStatusStrip
        Inherits System.Windows.Forms.StatusStrip
    End Class

    ''' <summary>The map's tool strip, with the functions "Add Data" and "Attribute Table".</summary>
    Public Class SpatialToolStrip
        Inherits System.Windows.Forms.ToolStrip

        Public Property Map As Map
        Public Property ApplicationManager As AppManager

        Public Sub New()
            MyBase.New(New System.Windows.Forms.ToolStripItem() {})
            Items.Add(New System.Windows.Forms.ToolStripButton("Add Data", Nothing, AddressOf AddData, "Add Data"))
            Items.Add(New System.Windows.Forms.ToolStripButton("Attribute Table", Nothing, AddressOf AttributeTable, "Attribute Table"))
        End Sub

        ''' <summary>Opens the shapefile or ESRI ASCII grid chosen in a file dialog as a new layer.</summary>
        Private Sub AddData(sender As Object, e As EventArgs)
            Using dialog As New System.Windows.Forms.OpenFileDialog
                dialog.Filter = "Shapefiles and ASCII grids (*.shp, *.asc)|*.shp;*.asc|All files (*.*)|*.*"
                dialog.CheckFileExists = True
                If dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return
                Try
                    Dim layer As IMapLayer
                    ' Every extension but .asc goes to the shapefile reader, and only one file is
                    ' opened at a time. The reader's error for any other format is shown in the
                    ' message box. DotSpatial's Add Data opens any format its data providers know.
                    If System.IO.Path.GetExtension(dialog.FileName).ToLower() = ".asc" Then
                        layer = New MapRasterLayer(Raster.OpenAsc(dialog.FileName))
                        Map.Layers.Add(layer)
                    Else
                        layer = Map.Layers.Add(FeatureSet.Open(dialog.FileName))
                    End If
                    layer.LegendText = System.IO.Path.GetFileNameWithoutExtension(dialog.FileName)
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show(ex.Message, "Add Data", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                End Try
            End Using
        End Sub

        ''' <summary>Shows the attribute table of each layer selected in the legend.</summary>
        Private Sub AttributeTable(sender As Object, e As EventArgs)
            For Each layer In Map.GetFeatureLayers().Where(Function(l) l.IsSelected)
                Dim window As New System.Windows.Forms.Form With {.Text = "Attribute Table - " & layer.LegendText, .Width = 600, .Height = 400}
                Dim grid As New System.Windows.Forms.DataGridView With {.Dock = System.Windows.Forms.DockStyle.Fill, .DataSource = layer.DataSet.DataTable, .Name = "Table"}
                window.Controls.Add(grid)
                window.Show()
            Next
        End Sub
    End Class
End Namespace
