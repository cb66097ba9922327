' Stand-in for the map library's projections (namespace DotSpatial.Projections): a projection is
' kept as its text, and only the geographic WGS 1984 system is known by name.
Namespace DotSpatial.Projections
    Public Class ProjectionInfo
        Private ReadOnly Text As String
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        ''' <summary>Whether coordinates are longitude and latitude.</summary>
        Public ReadOnly Property IsLatLon As Boolean
            Get
                Return Text.StartsWith("+proj=longlat") OrElse Text.StartsWith("GEOGCS")
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class KnownCoordinateSystems
        Public Class Geographic
            Public Class World
                Public Shared ReadOnly Property WGS1984 As New ProjectionInfo("+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs")
            End Class
        End Class
    End Class
End Namespace
