' Stand-in for the map library's geometry (namespace DotSpatial.Topology). Each geometry is kept
' as a NetTopologySuite geometry, which does the measuring, testing and overlaying.
Namespace DotSpatial.Topology
    Public Enum FeatureType
        Unspecified = 0
        Point = 1
        Line = 2
        Polygon = 3
        MultiPoint = 4
    End Enum

    Public Class Coordinate
        Public Sub New()
        End Sub
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double = Double.NaN
        Friend Function ToNts() As NetTopologySuite.Geometries.Coordinate
            Return New NetTopologySuite.Geometries.Coordinate(X, Y)
        End Function
    End Class

    Public Interface IBasicGeometry
        ReadOnly Property Coordinates As IList(Of Coordinate)
        ReadOnly Property NumGeometries As Integer
        ReadOnly Property GeometryType As String
        Function GetBasicGeometryN(index As Integer) As IBasicGeometry
    End Interface

    Public Interface IGeometry
        Inherits IBasicGeometry
        ReadOnly Property Length As Double
        ReadOnly Property Area As Double
        Function Buffer(distance As Double) As IGeometry
    End Interface

    ''' <summary>A geometry held as a NetTopologySuite geometry.</summary>
    Public Class Geometry
        Implements IGeometry
        Protected Friend Sub New()
        End Sub
        Friend Sub New(nts As NetTopologySuite.Geometries.Geometry)
            _nts = nts
        End Sub
        Private _nts As NetTopologySuite.Geometries.Geometry
        Friend Shared ReadOnly Factory As New NetTopologySuite.Geometries.GeometryFactory()

        Friend Overridable Function ToNts() As NetTopologySuite.Geometries.Geometry
            Return _nts
        End Function

        ''' <summary>The geometry class that fits a NetTopologySuite geometry.</summary>
        Friend Shared Function FromNts(g As NetTopologySuite.Geometries.Geometry) As Geometry
            If TypeOf g Is NetTopologySuite.Geometries.Point Then Return New Point(g.Coordinate.X, g.Coordinate.Y)
            If TypeOf g Is NetTopologySuite.Geometries.LinearRing Then Return New LinearRing(ToCoordinates(g.Coordinates))
            If TypeOf g Is NetTopologySuite.Geometries.LineString Then Return New LineString(ToCoordinates(g.Coordinates))
            If TypeOf g Is NetTopologySuite.Geometries.Polygon Then Return New Polygon(CType(g, NetTopologySuite.Geometries.Polygon))
            ' Every other geometry comes back as a plain Geometry here, including multi-part
            ' results such as a MultiPolygon from Intersection. DotSpatial has its own multi-part
            ' classes, such as MultiPolygon and MultiLineString.
            Return New Geometry(g)
        End Function

        Friend Shared Function ToCoordinates(cs As IEnumerable(Of NetTopologySuite.Geometries.Coordinate)) As List(Of Coordinate)
            Return cs.Select(Function(c) New Coordinate(c.X, c.Y)).ToList()
        End Function
        Friend Shared Function ToNtsCoordinates(cs As IEnumerable(Of Coordinate)) As NetTopologySuite.Geometries.Coordinate()
            Return cs.Select(Function(c) c.ToNts()).ToArray()
        End Function

        Public Overridable ReadOnly Property Coordinates As IList(Of Coordinate) Implements IBasicGeometry.Coordinates
            Get
                Return ToCoordinates(ToNts().Coordinates)
            End Get
        End Property
        Public ReadOnly Property NumGeometries As Integer Implements IBasicGeometry.NumGeometries
            Get
                Return ToNts().NumGeometries
            End Get
        End Property
        Public ReadOnly Property GeometryType As String Implements IBasicGeometry.GeometryType
            Get
                Return ToNts().GeometryType
            End Get
        End Property
        ''' <summary>Part n of a multi-part geometry; a single geometry is its own part 0.</summary>
        Public Function GetBasicGeometryN(index As Integer) As IBasicGeometry Implements IBasicGeometry.GetBasicGeometryN
            Return FromNts(ToNts().GetGeometryN(index))
        End Function
        Public ReadOnly Property Length As Double Implements IGeometry.Length
            Get
                Return ToNts().Length
            End Get
        End Property
        Public ReadOnly Property Area As Double Implements IGeometry.Area
            Get
                Return ToNts().Area
            End Get
        End Property
        Public Function Buffer(distance As Double) As IGeometry Implements IGeometry.Buffer
            Return FromNts(ToNts().Buffer(distance))
        End Function
        ''' <summary>The geometry as well-known text.</summary>
        Public Overrides Function ToString() As String
            Return ToNts().AsText()
        End Function
        Public Function Intersects(other As Geometry) As Boolean
            Return ToNts().Intersects(other.ToNts())
        End Function
        Public Function Intersection(other As Geometry) As Geometry
            Return FromNts(ToNts().Intersection(other.ToNts()))
        End Function
        Public ReadOnly Property Centroid As Point
            Get
                Dim c = ToNts().Centroid
                Return New Point(c.X, c.Y)
            End Get
        End Property
    End Class

    Public Class Point
        Inherits Geometry
        Public Sub New()
        End Sub
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
        Public Property X As Double
        Public Property Y As Double
        Friend Overrides Function ToNts() As NetTopologySuite.Geometries.Geometry
            Return Factory.CreatePoint(New NetTopologySuite.Geometries.Coordinate(X, Y))
        End Function
    End Class

    Public Class LineString
        Inherits Geometry
        Public Sub New(coordinates As IEnumerable(Of Coordinate))
            MyBase.New(Factory.CreateLineString(ToNtsCoordinates(coordinates)))
        End Sub
        Protected Sub New(nts As NetTopologySuite.Geometries.Geometry)
            MyBase.New(nts)
        End Sub
    End Class

    Public Interface ILinearRing
        Inherits IGeometry
    End Interface

    Public Class LinearRing
        Inherits LineString
        Implements ILinearRing
        ''' <summary>A closed ring: the first coordinate is repeated at the end when it is not there.</summary>
        Public Sub New(coordinates As IEnumerable(Of Coordinate))
            MyBase.New(Factory.CreateLinearRing(Closed(ToNtsCoordinates(coordinates))))
        End Sub
        Friend Shared Function Closed(cs As NetTopologySuite.Geometries.Coordinate()) As NetTopologySuite.Geometries.Coordinate()
            If cs.Length > 0 AndAlso Not cs(0).Equals2D(cs(cs.Length - 1)) Then Return cs.Concat({cs(0).Copy()}).ToArray()
            Return cs
        End Function
        Friend ReadOnly Property Ring As NetTopologySuite.Geometries.LinearRing
            Get
                Return ToNts()
            End Get
        End Property
    End Class

    Public Class Polygon
        Inherits Geometry
        Public Sub New(shell As ILinearRing, holes As ILinearRing())
            ' The shell and each hole must be this stub's LinearRing, because any other
            ' ILinearRing fails the cast with an InvalidCastException. DotSpatial's constructor
            ' takes any ILinearRing.
            MyBase.New(Factory.CreatePolygon(CType(shell, LinearRing).Ring, holes.Select(Function(h) CType(h, LinearRing).Ring).ToArray()))
        End Sub
        Public Sub New(shell As IEnumerable(Of Coordinate))
            Me.New(New LinearRing(shell), New ILinearRing() {})
        End Sub
        Friend Sub New(nts As NetTopologySuite.Geometries.Polygon)
            MyBase.New(nts)
        End Sub
        Private ReadOnly Property Nts As NetTopologySuite.Geometries.Polygon
            Get
                Return ToNts()
            End Get
        End Property
        Public ReadOnly Property ExteriorRing As ILinearRing
            Get
                Return New LinearRing(ToCoordinates(Nts.Shell.Coordinates))
            End Get
        End Property
        Public ReadOnly Property NumHoles As Integer
            Get
                Return Nts.NumInteriorRings
            End Get
        End Property
        Public ReadOnly Property Holes As ILinearRing()
            Get
                Return Nts.Holes.Select(Function(h) CType(New LinearRing(ToCoordinates(h.Coordinates)), ILinearRing)).ToArray()
            End Get
        End Property
    End Class
End Namespace
