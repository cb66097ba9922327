' Lets the user recolour the categories of one vector layer on the shared map from a chosen
' palette. On first load the control lists the legend names of all point, line and polygon layers
' in run.xMap; picking a name stores that layer, its feature set and its geometry kind in fields.
' The button handler then asks GetColors for one colour per category, can reverse that list, and
' applies it in category order, setting polygon outlines too, before refreshing the map and
' legend. It needs a palette name in Paleta and a layer chosen first.
Imports System.Windows
Imports System.Windows.Controls

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class win_ColorPalette
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so the layer list is built once and selection
    ''' changes raised while filling the combo box are ignored.
    ''' </summary>
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' Holds "Point", "Line" or "Polygon" and picks which layer field Button_Click uses; only the
    ''' field for that kind is read.
    ''' </summary>
    Private FeatureType As String
    ''' <summary>
    ''' Nothing until a layer is picked, so Button_Click uses it as the sign that a selection
    ''' exists.
    ''' </summary>
    Private fs As DotSpatial.Data.IFeatureSet
    Private lpoint As DotSpatial.Controls.IMapPointLayer
    Private lline As DotSpatial.Controls.IMapLineLayer
    Private lpolygon As DotSpatial.Controls.IMapPolygonLayer
    ''' <summary>
    ''' An empty string means no palette has been chosen, and Button_Click stops on it.
    ''' </summary>
    Private Paleta As String = ""

    Friend WithEvents cb_Layer As System.Windows.Controls.ComboBox
    Friend WithEvents chb_reverse As System.Windows.Controls.CheckBox
    Friend WithEvents lbl_BorderColor As System.Windows.Controls.Label
    Friend WithEvents cb_BorderColor As System.Windows.Controls.ComboBox

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub win_ColorPalette_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        Try
            If (firstLoad) Then
                Dim allLayers As New List(Of String)

                For Each lpoint As DotSpatial.Controls.IMapPointLayer In run.xMap.GetPointLayers
                    allLayers.Add(lpoint.LegendText.ToString)
                Next

                For Each lline As DotSpatial.Controls.IMapLineLayer In run.xMap.GetLineLayers
                    allLayers.Add(lline.LegendText.ToString)
                Next

                For Each lpolygon As DotSpatial.Controls.IMapPolygonLayer In run.xMap.GetPolygonLayers
                    allLayers.Add(lpolygon.LegendText.ToString)
                Next

                ' With no vector layers the control is disabled, so nothing below can run without
                ' a layer list.
                If allLayers.Count > 0 Then
                    allLayers.Sort()
                    cb_Layer.ItemsSource = allLayers
                    ' Index -1 leaves nothing selected, so the user must pick a layer before fs is
                    ' set.
                    cb_Layer.SelectedIndex = -1
                Else
                    System.Windows.Forms.MessageBox.Show("No vector layer is available in map.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                    Me.IsEnabled = False
                End If
                firstLoad = False
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cb_Layer_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged
        Try
            ' Events raised while Loaded fills the list come before firstLoad is cleared, so they
            ' skip this lookup.
            If firstLoad = False Then
                ' Cleared first so that a name with no matching layer leaves fs Nothing and
                ' Button_Click refuses to run.
                fs = Nothing

                ' The border colour choice applies only to polygons, so it is hidden here and
                ' shown again only when a polygon layer matches.
                lbl_BorderColor.Visibility = Windows.Visibility.Collapsed
                cb_BorderColor.Visibility = Windows.Visibility.Collapsed

                ' All three loops run, so if a point, line and polygon layer share a legend name
                ' the last match wins: polygon over line over point.
                For Each lpoint As DotSpatial.Controls.IMapPointLayer In run.xMap.GetPointLayers
                    If lpoint.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        FeatureType = "Point"
                        fs = lpoint.DataSet
                        Me.lpoint = lpoint
                        Exit For
                    End If
                Next

                For Each lline As DotSpatial.Controls.IMapLineLayer In run.xMap.GetLineLayers
                    If lline.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        FeatureType = "Line"
                        fs = lline.DataSet
                        Me.lline = lline
                        Exit For
                    End If
                Next

                For Each lpolygon As DotSpatial.Controls.IMapPolygonLayer In run.xMap.GetPolygonLayers
                    If lpolygon.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        lbl_BorderColor.Visibility = Windows.Visibility.Visible
                        cb_BorderColor.Visibility = Windows.Visibility.Visible
                        FeatureType = "Polygon"
                        fs = lpolygon.DataSet
                        Me.lpolygon = lpolygon
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The checks run in order, palette first and then layer, so the user sees one message
            ' at a time.
            If Paleta = "" Then
                System.Windows.MessageBox.Show("Select required palette.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                Exit Sub
            End If

            If IsNothing(fs) Then
                System.Windows.MessageBox.Show("Select map layer that you want use for palette update", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                Exit Sub
            End If

            If Not IsNothing(fs) And Paleta <> "" Then
                If FeatureType = "Point" Then
                    ' Layers with fewer than three categories are refused before any colour is
                    ' fetched.
                    If lpoint.Symbology.Categories.Count < 3 Then
                        System.Windows.MessageBox.Show("Select map layer must have 3 or more defined categories.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                    Dim colors As New List(Of System.Drawing.Color)
                    ' One colour is asked for per category, and category i gets colors(i) below.
                    colors = GetColors(Paleta, lpoint.Symbology.Categories.Count)

                    ' Reversing flips the mapping, so with five categories the first gets the last
                    ' palette colour and the fifth gets the first.
                    If chb_reverse.IsChecked = True Then
                        colors.Reverse()
                    End If

                    For i = 0 To lpoint.Symbology.Categories.Count - 1
                        lpoint.Symbology.Categories(i).SetColor(colors.Item(i))
                    Next

                    ' Symbology changes are redrawn only after every category has its colour, and
                    ' the legend is refreshed too so its swatches match.
                    run.xMap.Refresh()
                    run.xLeg.Refresh()
                ElseIf FeatureType = "Line" Then
                    ' Same steps as the point branch, applied to the line layer's categories.
                    If lline.Symbology.Categories.Count < 3 Then
                        System.Windows.MessageBox.Show("Select map layer must have 3 or more defined categories.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                    Dim colors As New List(Of System.Drawing.Color)
                    colors = GetColors(Paleta, lline.Symbology.Categories.Count)

                    If chb_reverse.IsChecked = True Then
                        colors.Reverse()
                    End If

                    For i = 0 To lline.Symbology.Categories.Count - 1
                        lline.Symbology.Categories(i).SetColor(colors.Item(i))
                    Next

                    run.xMap.Refresh()
                    run.xLeg.Refresh()
                ElseIf FeatureType = "Polygon" Then
                    ' Same steps as the point branch, plus an outline colour for each category.
                    If lpolygon.Symbology.Categories.Count < 3 Then
                        System.Windows.MessageBox.Show("Select map layer must have 3 or more defined categories.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                    Dim colors As New List(Of System.Drawing.Color)
                    colors = GetColors(Paleta, lpolygon.Symbology.Categories.Count)

                    If chb_reverse.IsChecked = True Then
                        colors.Reverse()
                    End If

                    For i = 0 To lpolygon.Symbology.Categories.Count - 1
                        lpolygon.Symbology.Categories(i).SetColor(colors.Item(i))
                        ' The current outline width is read first and passed back, so only the
                        ' outline colour changes.
                        Dim HaloSize As Double = lpolygon.Symbology.Categories(i).Symbolizer.GetOutlineWidth
                        ' Indexes 0 to 5 select transparent, white, gray, black, lighter or
                        ' darker; any other index, such as -1 with nothing picked, leaves the
                        ' outline as it was.
                        If cb_BorderColor.SelectedIndex = 0 Then
                            lpolygon.Symbology.Categories(i).Symbolizer.SetOutline(Drawing.Color.Transparent, HaloSize)
                        ElseIf cb_BorderColor.SelectedIndex = 1 Then
                            lpolygon.Symbology.Categories(i).Symbolizer.SetOutline(Drawing.Color.White, HaloSize)
                        ElseIf cb_BorderColor.SelectedIndex = 2 Then
                            lpolygon.Symbology.Categories(i).Symbolizer.SetOutline(Drawing.Color.Gray, HaloSize)
                        ElseIf cb_BorderColor.SelectedIndex = 3 Then
                            lpolygon.Symbology.Categories(i).Symbolizer.SetOutline(Drawing.Color.Black, HaloSize)
                        ElseIf cb_BorderColor.SelectedIndex = 4 Then
                            Dim HaloColor As Drawing.Color
                            Dim percentage As Double = 0.5 '50% lighter
                            ' Each channel moves halfway toward 255; for R = 100 that gives 100 +
                            ' 155 × 0.5 = 177.5, which CInt rounds to 178.
                            HaloColor = Drawing.Color.FromArgb(
                                CInt(colors(i).R + ((255.0F - colors(i).R) * percentage)),
                                CInt(colors(i).G + ((255.0F - colors(i).G) * percentage)),
                                CInt(colors(i).B + ((255.0F - colors(i).B) * percentage)))
                            lpolygon.Symbology.Categories(i).Symbolizer.SetOutline(HaloColor, HaloSize)
                        ElseIf cb_BorderColor.SelectedIndex = 5 Then
                            ' Each channel is halved, so R = 200 becomes 200 / 100 × 50 = 100,
                            ' keeping the fill's hue but with a darker border.
                            Dim HaloColor As Drawing.Color
                            '50% darker
                            HaloColor = Drawing.Color.FromArgb(colors(i).R / 100F * 50, colors(i).G / 100F * 50, colors(i).B / 100F * 50)
                            lpolygon.Symbology.Categories(i).Symbolizer.SetOutline(HaloColor, HaloSize)
                        End If
                    Next

                    run.xMap.Refresh()
                    run.xLeg.Refresh()
                End If
            End If
        Catch ex As Exception
            ' Any failure while colouring, such as an index past the end of the colour list, is
            ' shown in a message box and the rest of the loop is skipped.
            System.Windows.MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
End Class
