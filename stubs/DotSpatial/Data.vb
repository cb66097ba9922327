' Stand-in for the map library's data model (namespace DotSpatial.Data): feature sets with an
' attribute table of one row a feature, read from and saved to shapefiles through
' NetTopologySuite.IO.Esri.Shapefile, and rasters read from ESRI ASCII grids.
Imports DotSpatial.Topology
Imports NetTopologySuite.IO.Esri

Namespace DotSpatial.Data
    Public Interface IDataSet
        Property Name As String
        Property Filename As String
        Property Projection As DotSpatial.Projections.ProjectionInfo
    End Interface

    Public Class DataSet
        Implements IDataSet
        Public Property Name As String Implements IDataSet.Name
        Public Property Filename As String Implements IDataSet.Filename
        Public Property Projection As DotSpatial.Projections.ProjectionInfo Implements IDataSet.Projection
    End Class

    ''' <summary>The outline of a feature, as the library hands it to be turned back into a geometry.</summary>
    Public Class Shape
        Private ReadOnly Geometry As IGeometry
        Public Sub New(geometry As IGeometry)
            Me.Geometry = geometry
        End Sub
        Public Function ToGeometry() As IGeometry
            Return Geometry
        End Function
    End Class

    Public Interface IFeature
        ReadOnly Property BasicGeometry As IBasicGeometry
        ReadOnly Property DataRow As DataRow
        ReadOnly Property Coordinates As IList(Of Coordinate)
        ReadOnly Property GeometryType As String
        ReadOnly Property NumGeometries As Integer
        ReadOnly Property Centroid As IFeature
        Function ToShape() As Shape
        Function Intersects(other As IFeature) As Boolean
        Function Intersects(coordinate As Coordinate) As Boolean
        Function Intersection(other As IFeature) As IFeature
    End Interface

    ''' <summary>A geometry with its row in the feature set's attribute table.</summary>
    Public Class Feature
        Implements IFeature
        Private ReadOnly Geometry As Geometry
        Private ReadOnly Row As DataRow
        Public Sub New(geometry As IBasicGeometry)
            Me.New(geometry, Nothing)
        End Sub
        Friend Sub New(geometry As IBasicGeometry, row As DataRow)
            Me.Geometry = geometry
            Me.Row = row
        End Sub
        Public ReadOnly Property BasicGeometry As IBasicGeometry Implements IFeature.BasicGeometry
            Get
                Return Geometry
            End Get
        End Property
        Public ReadOnly Property DataRow As DataRow Implements IFeature.DataRow
            Get
                Return Row
            End Get
        End Property
        Public ReadOnly Property Coordinates As IList(Of Coordinate) Implements IFeature.Coordinates
            Get
                Return Geometry.Coordinates
            End Get
        End Property
        Public ReadOnly Property GeometryType As String Implements IFeature.GeometryType
            Get
                Return Geometry.GeometryType
            End Get
        End Property
        Public ReadOnly Property NumGeometries As Integer Implements IFeature.NumGeometries
            Get
                Return Geometry.NumGeometries
            End Get
        End Property
        Public ReadOnly Property Centroid As IFeature Implements IFeature.Centroid
            Get
                Return New Feature(Geometry.Centroid)
            End Get
        End Property
        Public Function ToShape() As Shape Implements IFeature.ToShape
            Return New Shape(Geometry)
        End Function
        Public Function Intersects(other As IFeature) As Boolean Implements IFeature.Intersects
            Return Geometry.Intersects(CType(other.BasicGeometry, Geometry))
        End Function
        Public Function Intersects(coordinate As Coordinate) As Boolean Implements IFeature.Intersects
            Return Geometry.Intersects(New Point(coordinate.X, coordinate.Y))
        End Function
        Public Function Intersection(other As IFeature) As IFeature Implements IFeature.Intersection
            Return New Feature(Geometry.Intersection(CType(other.BasicGeometry, Geometry)))
        End Function
    End Class

    Public Module FeatureExt
        ''' <summary>The polygon at the given distance around a feature.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function Buffer(feature As IFeature, distance As Double) As IFeature
            Return New Feature(CType(feature.BasicGeometry, Geometry).Buffer(distance))
        End Function
    End Module

    Public Interface IFeatureSet
        Inherits IDataSet
        ReadOnly Property FeatureType As FeatureType
        ReadOnly Property Features As IList(Of IFeature)
        ReadOnly Property DataTable As DataTable
        Function AddFeature(geometry As IBasicGeometry) As IFeature
        Function GetColumns() As DataColumn()
        Function NumRows() As Integer
        Sub SaveAs(fileName As String, overwrite As Boolean)
    End Interface

    Public Class FeatureSet
        Inherits DataSet
        Implements IFeatureSet

        Public Sub New(featureType As FeatureType)
            Me.FeatureType = featureType
        End Sub
        Public ReadOnly Property FeatureType As FeatureType Implements IFeatureSet.FeatureType
        Public ReadOnly Property Features As IList(Of IFeature) = New List(Of IFeature) Implements IFeatureSet.Features
        Public ReadOnly Property DataTable As New DataTable Implements IFeatureSet.DataTable

        ''' <summary>Adds a feature and its new, empty row of the attribute table.</summary>
        Public Function AddFeature(geometry As IBasicGeometry) As IFeature Implements IFeatureSet.AddFeature
            Dim row = DataTable.NewRow()
            DataTable.Rows.Add(row)
            Dim f As New Feature(geometry, row)
            Features.Add(f)
            Return f
        End Function

        Public Function GetColumns() As DataColumn() Implements IFeatureSet.GetColumns
            Return DataTable.Columns.Cast(Of DataColumn)().ToArray()
        End Function

        Public Function NumRows() As Integer Implements IFeatureSet.NumRows
            Return DataTable.Rows.Count
        End Function

        ''' <summary>Reads a shapefile (.shp with its .dbf) with its attributes.</summary>
        Public Shared Function Open(fileName As String) As IFeatureSet
            ' Only shapefiles are read here, and a .prj is kept as plain text. DotSpatial's
            ' FeatureSet.Open hands other vector formats to its data providers.
            Using reader = Shapefile.OpenRead(fileName)
                Dim type = reader.ShapeType
                Dim fs As New FeatureSet(If(type.IsPoint(), FeatureType.Point, If(type.IsMultiPoint(), FeatureType.MultiPoint, If(type.IsPolyLine(), FeatureType.Line, FeatureType.Polygon))))
                fs.Filename = fileName
                fs.Name = System.IO.Path.GetFileNameWithoutExtension(fileName)
                Dim prj = System.IO.Path.ChangeExtension(fileName, ".prj")
                If System.IO.File.Exists(prj) Then fs.Projection = New DotSpatial.Projections.ProjectionInfo(System.IO.File.ReadAllText(prj))
                For Each field In reader.Fields
                    fs.DataTable.Columns.Add(field.Name, ColumnType(field.FieldType))
                Next
                While reader.Read()
                    ' A shapefile keeps lines and polygons as multi-part shapes; one part is taken as it is.
                    Dim g = reader.Geometry
                    If TypeOf g Is NetTopologySuite.Geometries.GeometryCollection AndAlso g.NumGeometries = 1 Then g = g.GetGeometryN(0)
                    Dim f = fs.AddFeature(Geometry.FromNts(g))
                    For Each field In reader.Fields
                        f.DataRow(field.Name) = If(field.Value, DBNull.Value)
                    Next
                    f.DataRow.AcceptChanges()
                End While
                Return fs
            End Using
        End Function

        Private Shared Function ColumnType(type As Dbf.DbfType) As Type
            Select Case type
                Case Dbf.DbfType.Date : Return GetType(Date)
                Case Dbf.DbfType.Logical : Return GetType(Boolean)
                Case Dbf.DbfType.Numeric, Dbf.DbfType.Float : Return GetType(Double)
                Case Else : Return GetType(String)
            End Select
        End Function

        ''' <summary>Writes the features and their attributes as a shapefile (.shp, .shx, .dbf).</summary>
        Public Sub SaveAs(fileName As String, overwrite As Boolean) Implements IFeatureSet.SaveAs
            If Not overwrite AndAlso System.IO.File.Exists(fileName) Then Throw New System.IO.IOException("File exists: " & fileName)
            Dim columns = GetColumns()
            Dim fields = columns.Select(Function(c) Dbf.Fields.DbfField.Create(c.ColumnName, If(c.DataType Is GetType(Integer) OrElse c.DataType Is GetType(Single), GetType(Double), c.DataType))).ToArray()
            ' No .prj is written, so the Projection does not reach the saved files. DotSpatial's
            ' shapefile save writes it beside them.
            Using writer = Shapefile.OpenWrite(fileName, New Shapefiles.Writers.ShapefileWriterOptions(ShapeTypeOf(FeatureType), fields))
                For Each f In Features
                    writer.Geometry = CType(f.BasicGeometry, Geometry).ToNts()
                    For Each c In columns
                        writer.Fields(c.ColumnName).Value = If(IsDBNull(f.DataRow(c)), Nothing, f.DataRow(c))
                    Next
                    writer.Write()
                Next
            End Using
            Filename = fileName
        End Sub

        Private Shared Function ShapeTypeOf(type As FeatureType) As ShapeType
            Select Case type
                Case FeatureType.Point : Return ShapeType.Point
                Case FeatureType.MultiPoint : Return ShapeType.MultiPoint
                Case FeatureType.Line : Return ShapeType.PolyLine
                Case Else : Return ShapeType.Polygon
            End Select
        End Function
    End Class

    Public Class Extent
        Public Sub New(minX As Double, minY As Double, maxX As Double, maxY As Double)
            Me.MinX = minX
            Me.MinY = minY
            Me.MaxX = maxX
            Me.MaxY = maxY
        End Sub
        Public ReadOnly MinX, MinY, MaxX, MaxY As Double
        Public ReadOnly Property Center As Coordinate
            Get
                Return New Coordinate((MinX + MaxX) / 2, (MinY + MaxY) / 2)
            End Get
        End Property
    End Class

    ''' <summary>A row and column of a raster.</summary>
    Public Structure RcIndex
        Public Sub New(row As Integer, column As Integer)
            Me.Row = row
            Me.Column = column
        End Sub
        Public Row As Integer
        Public Column As Integer
    End Structure

    Public Interface IRaster
        Inherits IDataSet
        ReadOnly Property NumRows As Integer
        ReadOnly Property NumColumns As Integer
        ReadOnly Property NoDataValue As Double
        ReadOnly Property Value As Double(,)
        Function CellToProj(index As RcIndex) As Coordinate
    End Interface

    ''' <summary>A grid of values read from an ESRI ASCII grid (.asc); row 0 is the northernmost.</summary>
    Public Class Raster
        Inherits DataSet
        Implements IRaster
        Private XllCorner, YllCorner, CellSize As Double

        Public ReadOnly Property NumRows As Integer Implements IRaster.NumRows
        Public ReadOnly Property NumColumns As Integer Implements IRaster.NumColumns
        Public ReadOnly Property NoDataValue As Double = -9999 Implements IRaster.NoDataValue
        Public ReadOnly Property Value As Double(,) Implements IRaster.Value

        ''' <summary>Reads the header (ncols, nrows, xllcorner or xllcenter, yllcorner or yllcenter,
        ''' cellsize, optional NODATA_value), then the values row by row.</summary>
        Public Shared Function OpenAsc(fileName As String) As Raster
            Dim words = System.IO.File.ReadAllText(fileName).Split(New Char() {" "c, vbTab(0), vbCr(0), vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)
            Dim header As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
            Dim i = 0
            While Char.IsLetter(words(i)(0))
                header(words(i)) = Number(words(i + 1))
                i += 2
            End While
            Dim r As New Raster With {.Filename = fileName, .Name = System.IO.Path.GetFileNameWithoutExtension(fileName)}
            r._NumColumns = CInt(header("ncols"))
            r._NumRows = CInt(header("nrows"))
            r.CellSize = header("cellsize")
            r.XllCorner = If(header.ContainsKey("xllcorner"), header("xllcorner"), header("xllcenter") - r.CellSize / 2)
            r.YllCorner = If(header.ContainsKey("yllcorner"), header("yllcorner"), header("yllcenter") - r.CellSize / 2)
            If header.ContainsKey("NODATA_value") Then r._NoDataValue = header("NODATA_value")
            r._Value = New Double(r.NumRows - 1, r.NumColumns - 1) {}
            For row = 0 To r.NumRows - 1
                For col = 0 To r.NumColumns - 1
                    r._Value(row, col) = Number(words(i))
                    i += 1
                Next
            Next
            Return r
        End Function

        Private Shared Function Number(text As String) As Double
            Return Double.Parse(text, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The centre of a cell.</summary>
        Public Function CellToProj(index As RcIndex) As Coordinate Implements IRaster.CellToProj
            Return New Coordinate(XllCorner + (index.Column + 0.5) * CellSize, YllCorner + (NumRows - index.Row - 0.5) * CellSize)
        End Function
    End Class

End Namespace
