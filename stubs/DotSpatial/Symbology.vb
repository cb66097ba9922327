' Stand-in for the map library's symbology (namespace DotSpatial.Symbology): legend items, feature
' layers with their categories and drawn states, and symbolizers, symbols and strokes kept as
' plain values (nothing is drawn).
Imports System.Drawing

Namespace DotSpatial.Symbology
    Public Interface ILegendItem
        Property LegendText As String
        Property IsSelected As Boolean
        Property IsVisible As Boolean
    End Interface

    Public Class LegendItem
        Implements ILegendItem
        Private _legendText As String
        ''' <summary>Told when the text changes, so that a legend shows it.</summary>
        Friend Changed As Action
        Public Property LegendText As String Implements ILegendItem.LegendText
            Get
                Return _legendText
            End Get
            Set(value As String)
                _legendText = value
                If Changed IsNot Nothing Then Changed()
            End Set
        End Property
        Public Property IsSelected As Boolean Implements ILegendItem.IsSelected
        Public Property IsVisible As Boolean = True Implements ILegendItem.IsVisible
        Public Overrides Function ToString() As String
            Return LegendText
        End Function
    End Class

    Public Interface ILayer
        Inherits ILegendItem
        ReadOnly Property DataSet As DotSpatial.Data.IDataSet
    End Interface

    Public Enum StrokeStyle
        Simple
        Catographic
        Marker
        Custom
    End Enum

    Public Interface IStroke
        ReadOnly Property StrokeStyle As StrokeStyle
        Function GetColor() As Color
        Sub SetColor(color As Color)
    End Interface

    Public Class SimpleStroke
        Implements IStroke
        Public Property Color As Color = Color.Black
        Public Property Width As Double = 1
        Public Property DashStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        Public ReadOnly Property StrokeStyle As StrokeStyle Implements IStroke.StrokeStyle
            Get
                Return StrokeStyle.Simple
            End Get
        End Property
        Public Function GetColor() As Color Implements IStroke.GetColor
            Return Color
        End Function
        Public Sub SetColor(color As Color) Implements IStroke.SetColor
            Me.Color = color
        End Sub
    End Class

    Public Class Size2D
        Public Sub New(width As Double, height As Double)
            Me.Width = width
            Me.Height = height
        End Sub
        Public Property Width As Double
        Public Property Height As Double
    End Class

    Public Interface ISymbol
        Function GetColor() As Color
        Sub SetColor(color As Color)
    End Interface

    Public Class SimpleSymbol
        Implements ISymbol
        Public Property Color As Color = Color.Blue
        Public Property OutlineColor As Color = Color.Black
        Public Property OutlineWidth As Double = 1
        Public Property UseOutline As Boolean = True
        Public Property Size As New Size2D(4, 4)
        Public Function GetColor() As Color Implements ISymbol.GetColor
            Return Color
        End Function
        Public Sub SetColor(color As Color) Implements ISymbol.SetColor
            Me.Color = color
        End Sub
    End Class

    ''' <summary>How the features of a category look: a fill colour and an outline.</summary>
    Public MustInherit Class FeatureSymbolizer
        Public MustOverride Function GetFillColor() As Color
        Public MustOverride Sub SetFillColor(color As Color)
        Public MustOverride Function GetOutlineWidth() As Double
        Public MustOverride Sub SetOutline(color As Color, width As Double)
        Public Overridable Function GetLegendSymbolSize() As Size2D
            Return New Size2D(16, 16)
        End Function
    End Class

    Public Class PointSymbolizer
        Inherits FeatureSymbolizer
        Public ReadOnly Property Symbols As New List(Of ISymbol) From {New SimpleSymbol}
        Private ReadOnly Property Symbol As SimpleSymbol
            Get
                Return Symbols(0)
            End Get
        End Property
        Public Overrides Function GetFillColor() As Color
            Return Symbol.Color
        End Function
        Public Overrides Sub SetFillColor(color As Color)
            Symbol.Color = color
        End Sub
        Public Overrides Function GetOutlineWidth() As Double
            Return Symbol.OutlineWidth
        End Function
        Public Overrides Sub SetOutline(color As Color, width As Double)
            Symbol.OutlineColor = color
            Symbol.OutlineWidth = width
            Symbol.UseOutline = True
        End Sub
        Public Overrides Function GetLegendSymbolSize() As Size2D
            Return Symbol.Size
        End Function
    End Class

    Public Class LineSymbolizer
        Inherits FeatureSymbolizer
        Public ReadOnly Property Strokes As New List(Of IStroke) From {New SimpleStroke}
        Public Overrides Function GetFillColor() As Color
            Return Strokes(0).GetColor()
        End Function
        Public Overrides Sub SetFillColor(color As Color)
            Strokes(0).SetColor(color)
        End Sub
        Public Overrides Function GetOutlineWidth() As Double
            Return CType(Strokes(0), SimpleStroke).Width
        End Function
        Public Sub SetWidth(width As Double)
            CType(Strokes(0), SimpleStroke).Width = width
        End Sub
        Public Overrides Sub SetOutline(color As Color, width As Double)
            SetFillColor(color)
            SetWidth(width)
        End Sub
    End Class

    Public Class PolygonSymbolizer
        Inherits FeatureSymbolizer
        Private Fill As Color = Color.LightGreen
        Public ReadOnly Property OutlineSymbolizer As New LineSymbolizer
        Public Overrides Function GetFillColor() As Color
            Return Fill
        End Function
        Public Overrides Sub SetFillColor(color As Color)
            Fill = color
        End Sub
        Public Overrides Function GetOutlineWidth() As Double
            Return OutlineSymbolizer.GetOutlineWidth()
        End Function
        Public Overrides Sub SetOutline(color As Color, width As Double)
            OutlineSymbolizer.SetOutline(color, width)
        End Sub
    End Class

    ''' <summary>A group of a layer's features that share one symbolizer.</summary>
    Public Class FeatureCategory
        Public Sub New(symbolizer As FeatureSymbolizer)
            Me.Symbolizer = symbolizer
        End Sub
        Public ReadOnly Property Symbolizer As FeatureSymbolizer
        Public Function GetColor() As Color
            Return Symbolizer.GetFillColor()
        End Function
        Public Sub SetColor(color As Color)
            Symbolizer.SetFillColor(color)
        End Sub
    End Class

    Public Class FeatureScheme
        Public ReadOnly Property Categories As New List(Of FeatureCategory)
    End Class

    ''' <summary>How one feature is drawn: its category.</summary>
    Public Class FastDrawnState
        Public Property Category As FeatureCategory
    End Class

    Public Interface IFeatureLayer
        Inherits ILayer
        Shadows ReadOnly Property DataSet As DotSpatial.Data.IFeatureSet
        ReadOnly Property Symbology As FeatureScheme
        ReadOnly Property DrawnStates As List(Of FastDrawnState)
    End Interface

    ''' <summary>A layer of features; a new one has one default category.</summary>
    Public Class FeatureLayer
        Inherits LegendItem
        Implements IFeatureLayer
        Public Sub New(dataSet As DotSpatial.Data.IFeatureSet, symbolizer As FeatureSymbolizer)
            Me.DataSet = dataSet
            Symbology.Categories.Add(New FeatureCategory(symbolizer))
            SymbolizerKind = symbolizer.GetType()
            LegendText = dataSet.Name
        End Sub
        Public ReadOnly Property DataSet As DotSpatial.Data.IFeatureSet Implements IFeatureLayer.DataSet
        Private ReadOnly Property LayerDataSet As DotSpatial.Data.IDataSet Implements ILayer.DataSet
            Get
                Return DataSet
            End Get
        End Property
        Public ReadOnly Property Symbology As New FeatureScheme Implements IFeatureLayer.Symbology
        Private ReadOnly SymbolizerKind As Type
        Private States As List(Of FastDrawnState)
        ''' <summary>Each feature's state: the category of its value, or the first category.</summary>
        Public ReadOnly Property DrawnStates As List(Of FastDrawnState) Implements IFeatureLayer.DrawnStates
            Get
                If States Is Nothing Then
                    Dim first = Symbology.Categories.FirstOrDefault()
                    States = DataSet.Features.Select(Function(f) New FastDrawnState With {.Category = first}).ToList()
                End If
                Return States
            End Get
        End Property

        ''' <summary>Gives the layer one category, with a new symbolizer of its kind, for each
        ''' distinct value of a column, and each feature the category of its value.</summary>
        Friend Sub CategorizeBy(column As String)
            ' Each new category gets a fresh symbolizer with that kind's default colours, so all
            ' categories look the same until recoloured; DotSpatial's unique-value scheme gives
            ' them distinct colours. Values are compared as text, so DBNull shares a category with
            ' an empty string. For values "A", "B", "A" the layer gets two categories, and the
            ' states point to the first, second and first.
            Dim byValue As New Dictionary(Of String, FeatureCategory)
            Symbology.Categories.Clear()
            States = New List(Of FastDrawnState)
            For Each f In DataSet.Features
                Dim value = f.DataRow(column).ToString()
                If Not byValue.ContainsKey(value) Then
                    byValue(value) = New FeatureCategory(CType(Activator.CreateInstance(SymbolizerKind), FeatureSymbolizer))
                    Symbology.Categories.Add(byValue(value))
                End If
                States.Add(New FastDrawnState With {.Category = byValue(value)})
            Next
        End Sub
    End Class
End Namespace
