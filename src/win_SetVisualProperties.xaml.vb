' Provides a WPF dialog that restyles one vector layer of the shared map in run.xMap. On load it
' fills cb_Layer with the legend texts of the map's point, line and polygon layers. Picking an
' item finds the layer with that text, records its kind in FeatureType, keeps the layer and its
' dataset in fields, and shows only the option checkboxes that apply to that kind; each checkbox's
' Checked/Unchecked pair then shows or hides its input control. btn_Apply_Click reads the checked
' inputs, writes them into the layer's DotSpatial categories and symbolizers, and refreshes
' run.xMap and run.xLeg. The firstLoad flag keeps any selection from being handled before the list
' is built.
Imports System.Windows
Imports System.Windows.Controls
Imports DotSpatial.Controls
Imports DotSpatial.Data
Imports DotSpatial.Symbology
Imports System.Drawing
Public Class win_SetVisualProperties
    ''' <summary>
    ''' True until the first Loaded pass finishes. cb_Layer_SelectionChanged ignores selection
    ''' events while it is True, so events raised while ItemsSource and SelectedIndex are being set
    ''' during loading do nothing, and a later Loaded event does not rebuild the list.
    ''' </summary>
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' Holds "Point", "Line" or "Polygon" for the layer last matched in cb_Layer_SelectionChanged;
    ''' btn_Apply_Click compares against these exact strings to pick its branch.
    ''' </summary>
    Private FeatureType As String
    ''' <summary>
    ''' Dataset of the matched layer, reset to Nothing on every selection change; btn_Apply_Click
    ''' does nothing while it is Nothing, so it serves as the sign that a layer was found.
    ''' </summary>
    Private fs As IFeatureSet
    ''' <summary>
    ''' Last point, line and polygon layers matched. They are not cleared on reselection, and
    ''' btn_Apply_Click reads only the one whose kind equals FeatureType.
    ''' </summary>
    Private lpoint As IMapPointLayer
    Private lline As IMapLineLayer
    Private lpolygon As IMapPolygonLayer

    ''' <summary>
    ''' Builds the layer list once; the firstLoad guard keeps a repeated Loaded event from resetting
    ''' the list and the current selection.
    ''' </summary>
    Private Sub win_SetVisualProperties_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            If firstLoad Then
                Dim layers As New List(Of String)

                'Add names of all layers in map into combo box
                For Each pt_layer In run.xMap.GetPointLayers
                    ' LegendText is the key used throughout: the selection handler finds the layer
                    ' again by comparing against this same text, so two layers with equal legend
                    ' text cannot be told apart.
                    layers.Add(pt_layer.LegendText.ToString)
                Next

                For Each ln_layer In run.xMap.GetLineLayers
                    layers.Add(ln_layer.LegendText.ToString)
                Next

                For Each poly_layer In run.xMap.GetPolygonLayers
                    layers.Add(poly_layer.LegendText.ToString)
                Next


                ' With no vector layers the window is disabled after the error, so nothing can be
                ' selected or applied.
                If layers.Count > 0 Then
                    ' Sorting is harmless because items are matched back to layers by text, not by
                    ' position.
                    layers.Sort()
                    cb_Layer.ItemsSource = layers
                    ' Starts with no selection, so no layer fields are set until the user picks a
                    ' layer; firstLoad is still True here, so any SelectionChanged raised by these
                    ' two assignments is ignored.
                    cb_Layer.SelectedIndex = -1
                Else
                    System.Windows.Forms.MessageBox.Show("No vector layer is available in map.", "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    Me.IsEnabled = False
                End If

                ' Set only after the list is in place, which is what lets
                ' cb_Layer_SelectionChanged start reacting.
                firstLoad = False
            End If
        Catch ex As Exception
            ' A failure while reading layers is reported and the handler returns before firstLoad
            ' is cleared, so the next Loaded event tries again.
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each Checked/Unchecked pair shows or hides the input that belongs to one option. Hidden,
    ''' unlike Collapsed, keeps the control's layout space, so the other rows do not move.
    ''' </summary>
    Private Sub ch_stroke_color_Checked(sender As Object, e As RoutedEventArgs)
        cp_stroke_color.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub ch_stroke_color_Unchecked(sender As Object, e As RoutedEventArgs)
        cp_stroke_color.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub ch_stroke_thickness_Checked(sender As Object, e As RoutedEventArgs)
        up_stroke_thickness.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub ch_stroke_thickness_Unchecked(sender As Object, e As RoutedEventArgs)
        up_stroke_thickness.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Stroke alpha has both a slider and its label, so both toggle together; fill alpha below
    ''' works the same way.
    ''' </summary>
    Private Sub ch_stroke_alpha_Checked(sender As Object, e As RoutedEventArgs)
        sl_stroke_alpha.Visibility = Windows.Visibility.Visible
        lbl_stroke_alpha.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub ch_stroke_alpha_Unchecked(sender As Object, e As RoutedEventArgs)
        sl_stroke_alpha.Visibility = Windows.Visibility.Hidden
        lbl_stroke_alpha.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub ch_stroke_type_Checked(sender As Object, e As RoutedEventArgs)
        cb_Stroke_type.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub ch_stroke_type_Unchecked(sender As Object, e As RoutedEventArgs)
        cb_Stroke_type.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub ch_fill_color_Checked(sender As Object, e As RoutedEventArgs)
        cb_Fill_Color.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub ch_fill_color_Unchecked(sender As Object, e As RoutedEventArgs)
        cb_Fill_Color.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub ch_fill_Alpha_Checked(sender As Object, e As RoutedEventArgs)
        sl_fill_Alpha.Visibility = Windows.Visibility.Visible
        lbl_fill_alpha.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub ch_fill_Alpha_Unchecked(sender As Object, e As RoutedEventArgs)
        sl_fill_Alpha.Visibility = Windows.Visibility.Hidden
        lbl_fill_alpha.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Finds the layer whose legend text equals the chosen item and adapts the dialog to its kind.
    ''' For each option the checkbox is first shown or hidden by kind, then its input is shown only
    ''' if the box is both checked and visible, so an option hidden for this kind never leaves its
    ''' input on screen even if it was ticked for an earlier layer.
    ''' </summary>
    Private Sub cb_Layer_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_Layer.SelectionChanged
        Try
            ' Ignores selection events raised while the list is first being built.
            If firstLoad = False Then

                'clear buffer
                fs = Nothing

                ' Point layers show every option except stroke type, including point size.
                For Each pt_layer In run.xMap.GetPointLayers
                    If pt_layer.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        ch_stroke_color.Visibility = Windows.Visibility.Visible
                        If ch_stroke_color.IsChecked And ch_stroke_color.Visibility = Windows.Visibility.Visible Then
                            cp_stroke_color.Visibility = Windows.Visibility.Visible
                        Else
                            cp_stroke_color.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_stroke_alpha.Visibility = Windows.Visibility.Visible
                        If ch_stroke_alpha.IsChecked And ch_stroke_alpha.Visibility = Windows.Visibility.Visible Then
                            sl_stroke_alpha.Visibility = Windows.Visibility.Visible
                            lbl_stroke_alpha.Visibility = Windows.Visibility.Visible
                        Else
                            sl_stroke_alpha.Visibility = Windows.Visibility.Hidden
                            lbl_stroke_alpha.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_stroke_thickness.Visibility = Windows.Visibility.Visible
                        If ch_stroke_thickness.IsChecked And ch_stroke_thickness.Visibility = Windows.Visibility.Visible Then
                            up_stroke_thickness.Visibility = Windows.Visibility.Visible
                        Else
                            up_stroke_thickness.Visibility = Windows.Visibility.Hidden
                        End If

                        ' Point symbols are not given a dash style here, so the stroke type
                        ' checkbox is hidden; the test below then fails because the box was just
                        ' hidden, and the combo box is hidden too.
                        ch_stroke_type.Visibility = Windows.Visibility.Hidden
                        If ch_stroke_type.IsChecked And ch_stroke_type.Visibility = Windows.Visibility.Visible Then
                            cb_Stroke_type.Visibility = Windows.Visibility.Visible
                        Else
                            cb_Stroke_type.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_fill_color.Visibility = Windows.Visibility.Visible
                        If ch_fill_color.IsChecked And ch_fill_color.Visibility = Windows.Visibility.Visible Then
                            cb_Fill_Color.Visibility = Windows.Visibility.Visible
                        Else
                            cb_Fill_Color.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_fill_Alpha.Visibility = Windows.Visibility.Visible
                        If ch_fill_Alpha.IsChecked And ch_fill_Alpha.Visibility = Windows.Visibility.Visible Then
                            sl_fill_Alpha.Visibility = Windows.Visibility.Visible
                            lbl_fill_alpha.Visibility = Windows.Visibility.Visible
                        Else
                            sl_fill_Alpha.Visibility = Windows.Visibility.Hidden
                            lbl_fill_alpha.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_point_size.Visibility = Windows.Visibility.Visible
                        If ch_point_size.IsChecked And ch_point_size.Visibility = Windows.Visibility.Visible Then
                            up_point_size.Visibility = Windows.Visibility.Visible
                        Else
                            up_point_size.Visibility = Windows.Visibility.Hidden
                        End If

                        ' FeatureType, fs and lpoint are what btn_Apply_Click reads; Exit For
                        ' stops at the first point layer with this text.
                        FeatureType = "Point"
                        fs = pt_layer.DataSet
                        lpoint = pt_layer
                        Exit For
                    End If
                Next

                ' Line layers show the four stroke options and hide fill color, fill alpha and
                ' point size. This loop runs even when a point layer already matched, so a line
                ' layer with the same legend text would replace FeatureType and fs; the polygon
                ' loop behaves the same way.
                For Each ln_layer In run.xMap.GetLineLayers
                    If ln_layer.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        ch_stroke_color.Visibility = Windows.Visibility.Visible
                        If ch_stroke_color.IsChecked And ch_stroke_color.Visibility = Windows.Visibility.Visible Then
                            cp_stroke_color.Visibility = Windows.Visibility.Visible
                        Else
                            cp_stroke_color.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_stroke_alpha.Visibility = Windows.Visibility.Visible
                        If ch_stroke_alpha.IsChecked And ch_stroke_alpha.Visibility = Windows.Visibility.Visible Then
                            sl_stroke_alpha.Visibility = Windows.Visibility.Visible
                            lbl_stroke_alpha.Visibility = Windows.Visibility.Visible
                        Else
                            sl_stroke_alpha.Visibility = Windows.Visibility.Hidden
                            lbl_stroke_alpha.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_stroke_thickness.Visibility = Windows.Visibility.Visible
                        If ch_stroke_thickness.IsChecked And ch_stroke_thickness.Visibility = Windows.Visibility.Visible Then
                            up_stroke_thickness.Visibility = Windows.Visibility.Visible
                        Else
                            up_stroke_thickness.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_stroke_type.Visibility = Windows.Visibility.Visible
                        If ch_stroke_type.IsChecked And ch_stroke_type.Visibility = Windows.Visibility.Visible Then
                            cb_Stroke_type.Visibility = Windows.Visibility.Visible
                        Else
                            cb_Stroke_type.Visibility = Windows.Visibility.Hidden
                        End If

                        ' Lines have no fill, so both fill options and their inputs are hidden.
                        ch_fill_color.Visibility = Windows.Visibility.Hidden
                        If ch_fill_color.IsChecked And ch_fill_color.Visibility = Windows.Visibility.Visible Then
                            cb_Fill_Color.Visibility = Windows.Visibility.Visible
                        Else
                            cb_Fill_Color.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_fill_Alpha.Visibility = Windows.Visibility.Hidden
                        If ch_fill_Alpha.IsChecked And ch_fill_Alpha.Visibility = Windows.Visibility.Visible Then
                            sl_fill_Alpha.Visibility = Windows.Visibility.Visible
                            lbl_fill_alpha.Visibility = Windows.Visibility.Visible
                        Else
                            sl_fill_Alpha.Visibility = Windows.Visibility.Hidden
                            lbl_fill_alpha.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_point_size.Visibility = Windows.Visibility.Hidden
                        If ch_point_size.IsChecked And ch_point_size.Visibility = Windows.Visibility.Visible Then
                            up_point_size.Visibility = Windows.Visibility.Visible
                        Else
                            up_point_size.Visibility = Windows.Visibility.Hidden
                        End If

                        FeatureType = "Line"
                        fs = ln_layer.DataSet
                        lline = ln_layer
                        Exit For
                    End If
                Next

                ' Polygon layers show stroke color, alpha and thickness plus both fill options,
                ' and hide stroke type and point size.
                For Each poly_layer In run.xMap.GetPolygonLayers
                    If poly_layer.LegendText.ToString = cb_Layer.SelectedItem.ToString Then
                        ch_stroke_color.Visibility = Windows.Visibility.Visible
                        If ch_stroke_color.IsChecked And ch_stroke_color.Visibility = Windows.Visibility.Visible Then
                            cp_stroke_color.Visibility = Windows.Visibility.Visible
                        Else
                            cp_stroke_color.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_stroke_alpha.Visibility = Windows.Visibility.Visible
                        If ch_stroke_alpha.IsChecked And ch_stroke_alpha.Visibility = Windows.Visibility.Visible Then
                            sl_stroke_alpha.Visibility = Windows.Visibility.Visible
                            lbl_stroke_alpha.Visibility = Windows.Visibility.Visible
                        Else
                            sl_stroke_alpha.Visibility = Windows.Visibility.Hidden
                            lbl_stroke_alpha.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_stroke_thickness.Visibility = Windows.Visibility.Visible
                        If ch_stroke_thickness.IsChecked And ch_stroke_thickness.Visibility = Windows.Visibility.Visible Then
                            up_stroke_thickness.Visibility = Windows.Visibility.Visible
                        Else
                            up_stroke_thickness.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_stroke_type.Visibility = Windows.Visibility.Hidden
                        If ch_stroke_type.IsChecked And ch_stroke_type.Visibility = Windows.Visibility.Visible Then
                            cb_Stroke_type.Visibility = Windows.Visibility.Visible
                        Else
                            cb_Stroke_type.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_fill_color.Visibility = Windows.Visibility.Visible
                        If ch_fill_color.IsChecked And ch_fill_color.Visibility = Windows.Visibility.Visible Then
                            cb_Fill_Color.Visibility = Windows.Visibility.Visible
                        Else
                            cb_Fill_Color.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_fill_Alpha.Visibility = Windows.Visibility.Visible
                        If ch_fill_Alpha.IsChecked And ch_fill_Alpha.Visibility = Windows.Visibility.Visible Then
                            sl_fill_Alpha.Visibility = Windows.Visibility.Visible
                            lbl_fill_alpha.Visibility = Windows.Visibility.Visible
                        Else
                            sl_fill_Alpha.Visibility = Windows.Visibility.Hidden
                            lbl_fill_alpha.Visibility = Windows.Visibility.Hidden
                        End If

                        ch_point_size.Visibility = Windows.Visibility.Hidden
                        If ch_point_size.IsChecked And ch_point_size.Visibility = Windows.Visibility.Visible Then
                            up_point_size.Visibility = Windows.Visibility.Visible
                        Else
                            up_point_size.Visibility = Windows.Visibility.Hidden
                        End If

                        FeatureType = "Polygon"
                        fs = poly_layer.DataSet
                        lpolygon = poly_layer
                        Exit For
                    End If
                Next

                ' Enabled after any handled selection, even if no layer matched; in that case fs
                ' is still Nothing and Apply does nothing.
                btn_Apply.IsEnabled = True

            End If

        Catch ex As Exception
            ' Errors are shown in a message box; the fields keep whatever values were assigned
            ' before the failure.
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the checked options into the selected layer's symbology and redraws. Each branch
    ''' reads only the options that were visible for its kind, so a box ticked for an earlier layer
    ''' of another kind and now hidden is not read. Picker colors are copied channel by channel into
    ''' System.Drawing.Color because the DotSpatial symbology calls take that type.
    ''' </summary>
    Private Sub btn_Apply_Click(sender As Object, e As RoutedEventArgs)
        Try
            If Not IsNothing(fs) Then
                If FeatureType = "Point" Then
                    ' Sets every category of the layer to the picked color, alpha included; a
                    ' layer with several categories ends up with one fill color for all of them.
                    If ch_fill_color.IsChecked Then
                        Dim c As Color
                        c = System.Drawing.Color.FromArgb(cb_Fill_Color.SelectedColor.A, cb_Fill_Color.SelectedColor.R, cb_Fill_Color.SelectedColor.G, cb_Fill_Color.SelectedColor.B)
                        For cnt As Integer = 0 To lpoint.Symbology.Categories.Count - 1
                            lpoint.Symbology.Categories(cnt).SetColor(c)
                        Next
                    End If

                    ' Runs after the fill color step, so its alpha replaces the picker's alpha
                    ' while keeping the new RGB. The slider value is scaled from percent to 0 to
                    ' 255: 50 gives 127.5, which VB rounds to the even 128, and 100 gives 255; a
                    ' value above 100 makes FromArgb throw, which the Catch reports.
                    If ch_fill_Alpha.IsChecked Then
                        Dim prev_c As Color
                        Dim c_alp As Integer = sl_fill_Alpha.Value / 100 * 255
                        For cnt As Integer = 0 To lpoint.Symbology.Categories.Count - 1
                            prev_c = lpoint.Symbology.Categories(cnt).GetColor
                            lpoint.Symbology.Categories(cnt).SetColor(Color.FromArgb(c_alp, prev_c.R, prev_c.G, prev_c.B))
                        Next
                    End If

                    ' Outline and size live on the symbolizer of each drawn state rather than on
                    ' the category color, so this block loops over DrawnStates.
                    If ch_stroke_thickness.IsChecked Or ch_stroke_color.IsChecked Or ch_stroke_alpha.IsChecked Or ch_point_size.IsChecked Then
                        Dim stroke_thickness As Integer
                        Dim stroke_alpha As Integer
                        Dim stroke_color As Color
                        Dim point_size As Integer

                        ' All inputs are read once before the loop, including those whose boxes
                        ' are unchecked; only the checked ones are written below.
                        stroke_thickness = up_stroke_thickness.Value
                        stroke_alpha = sl_stroke_alpha.Value / 100 * 255
                        stroke_color = System.Drawing.Color.FromArgb(cp_stroke_color.SelectedColor.A, cp_stroke_color.SelectedColor.R, cp_stroke_color.SelectedColor.G, cp_stroke_color.SelectedColor.B)
                        point_size = up_point_size.Value

                        For cnt = 0 To lpoint.DrawnStates.Count - 1
                            Dim ps As PointSymbolizer
                            Dim ss As SimpleSymbol
                            Dim sc As System.Drawing.Color

                            'get existing point symbol settings
                            ps = lpoint.DrawnStates(cnt).Category.Symbolizer 'get pointsymbolizer of the current symbol
                            ' The category's symbolizer must be a PointSymbolizer whose first
                            ' symbol is a SimpleSymbol, otherwise the implicit conversion throws
                            ' InvalidCastException and the Catch reports it. Only the first symbol
                            ' of each state is changed.
                            ss = ps.Symbols(0) 'get the symbol
                            sc = ss.OutlineColor
                            ' Outlines are switched on whenever this block runs, even if only
                            ' point size is checked, so the existing outline width and color
                            ' become visible.
                            ss.UseOutline = True

                            'get input by user
                            If ch_stroke_thickness.IsChecked Then
                                ss.OutlineWidth = stroke_thickness
                            End If

                            If ch_stroke_color.IsChecked Then
                                ss.OutlineColor = stroke_color
                            End If

                            ' Runs after the color step, so it reads the new color when one was
                            ' set: picking red with the slider at 40 gives red with alpha 102.
                            ' With only alpha checked the old outline RGB is kept.
                            If ch_stroke_alpha.IsChecked Then
                                Dim c As System.Drawing.Color
                                c = ss.OutlineColor
                                ss.OutlineColor = System.Drawing.Color.FromArgb(stroke_alpha, c.R, c.G, c.B)
                            End If

                            If ch_point_size.IsChecked Then
                                ' Width and height get the same value, so the symbol's previous
                                ' aspect ratio is not kept.
                                ss.Size.Width = point_size
                                ss.Size.Height = point_size
                            End If

                        Next
                    End If

                    ' Redraws map and legend so the new symbols appear in both.
                    run.xMap.Refresh()
                    run.xLeg.Refresh()

                ElseIf FeatureType = "Line" Then
                    ' Line layers have no fill or point size, so only the stroke options are read.
                    If ch_stroke_alpha.IsChecked Or ch_stroke_color.IsChecked Or ch_stroke_thickness.IsChecked Or ch_stroke_type.IsChecked Then
                        Dim stroke_thickness As Integer
                        Dim stroke_alpha As Integer
                        Dim stroke_color As Color

                        stroke_thickness = up_stroke_thickness.Value
                        stroke_alpha = sl_stroke_alpha.Value / 100 * 255
                        stroke_color = System.Drawing.Color.FromArgb(cp_stroke_color.SelectedColor.A, cp_stroke_color.SelectedColor.R, cp_stroke_color.SelectedColor.G, cp_stroke_color.SelectedColor.B)

                        For cnt = 0 To lline.DrawnStates.Count - 1 'Loop thru each state
                            Dim ls As LineSymbolizer
                            Dim ss As SimpleStroke
                            Dim sc As System.Drawing.Color

                            'get existing symbol settings
                            ls = lline.DrawnStates(cnt).Category.Symbolizer 'get linesymbolizer of the current symbol
                            ' Only the first stroke of each state's LineSymbolizer is changed, and
                            ' it must be a SimpleStroke or the conversion throws.
                            ss = ls.Strokes(0) 'get the stroke
                            sc = ss.GetColor

                            'get input by user
                            If ch_stroke_thickness.IsChecked Then
                                ss.Width = stroke_thickness
                            End If

                            If ch_stroke_color.IsChecked Then
                                ss.SetColor(stroke_color)
                            End If

                            ' Applied after the color step so it keeps the freshly set RGB and
                            ' replaces only the alpha channel.
                            If ch_stroke_alpha.IsChecked Then
                                Dim c As Color
                                c = ss.GetColor
                                ss.SetColor(Color.FromArgb(stroke_alpha, c.R, c.G, c.B))
                            End If

                            If ch_stroke_type.IsChecked Then
                                ' Maps the combo box position to a GDI+ dash style; an index not
                                ' listed here leaves DashStyle as it was.
                                Select Case cb_Stroke_type.SelectedIndex
                                    Case 0
                                        ss.DashStyle = Drawing2D.DashStyle.Solid
                                    Case 1
                                        ss.DashStyle = Drawing2D.DashStyle.Dot
                                    Case 2
                                        ss.DashStyle = Drawing2D.DashStyle.DashDotDot
                                    Case 4
                                        ss.DashStyle = Drawing2D.DashStyle.DashDot
                                    Case 5
                                        ss.DashStyle = Drawing2D.DashStyle.Dash
                                End Select

                            End If
                        Next
                    End If
                    run.xMap.Refresh()
                    run.xLeg.Refresh()

                ElseIf FeatureType = "Polygon" Then
                    ' Polygon fill is handled like point fill: the color goes to each category
                    ' first, then the alpha is laid over it.
                    If ch_fill_color.IsChecked Then
                        Dim c As Color
                        c = System.Drawing.Color.FromArgb(cb_Fill_Color.SelectedColor.A, cb_Fill_Color.SelectedColor.R, cb_Fill_Color.SelectedColor.G, cb_Fill_Color.SelectedColor.B)
                        For cnt As Integer = 0 To lpolygon.Symbology.Categories.Count - 1
                            lpolygon.Symbology.Categories(cnt).SetColor(c)
                        Next
                    End If

                    If ch_fill_Alpha.IsChecked Then
                        Dim prev_c As Color
                        Dim c_alp As Integer = sl_fill_Alpha.Value / 100 * 255
                        For cnt As Integer = 0 To lpolygon.Symbology.Categories.Count - 1
                            prev_c = lpolygon.Symbology.Categories(cnt).GetColor
                            lpolygon.Symbology.Categories(cnt).SetColor(Color.FromArgb(c_alp, prev_c.R, prev_c.G, prev_c.B))
                        Next
                    End If

                    ' Stroke type and point size are not offered for polygons, so only outline
                    ' color, alpha and width are applied.
                    If ch_stroke_alpha.IsChecked Or ch_stroke_color.IsChecked Or ch_stroke_thickness.IsChecked Then
                        Dim stroke_thickness As Integer
                        Dim stroke_alpha As Integer
                        Dim stroke_color As Color

                        stroke_thickness = up_stroke_thickness.Value
                        stroke_alpha = sl_stroke_alpha.Value / 100 * 255
                        stroke_color = System.Drawing.Color.FromArgb(cp_stroke_color.SelectedColor.A, cp_stroke_color.SelectedColor.R, cp_stroke_color.SelectedColor.G, cp_stroke_color.SelectedColor.B)

                        For cnt = 0 To lpolygon.DrawnStates.Count - 1
                            Dim ps As PolygonSymbolizer

                            'get existing symbol settings
                            ps = lpolygon.DrawnStates(cnt).Category.Symbolizer 'get polygonsymbolizer of the current symbol

                            'get input by user
                            If ch_stroke_thickness.IsChecked Then
                                ' Width is set through the outline symbolizer as a whole, while
                                ' color and alpha below change only its first stroke.
                                ps.OutlineSymbolizer.SetWidth(stroke_thickness)
                            End If

                            If ch_stroke_color.IsChecked Then
                                ps.OutlineSymbolizer.Strokes(0).SetColor(stroke_color)
                            End If

                            ' Reads the first stroke's color after any color change above, so the
                            ' new alpha is combined with the newest RGB.
                            If ch_stroke_alpha.IsChecked Then
                                Dim c As System.Drawing.Color
                                c = ps.OutlineSymbolizer.Strokes(0).GetColor
                                ps.OutlineSymbolizer.Strokes(0).SetColor(System.Drawing.Color.FromArgb(stroke_alpha, c.R, c.G, c.B))
                            End If

                        Next
                    End If

                    ' Refresh also runs when no option was checked; it then just redraws the
                    ' unchanged layer.
                    run.xMap.Refresh()
                    run.xLeg.Refresh()
                End If


            End If
        Catch ex As Exception
            ' An exception stops the remaining steps of the branch; changes already written to
            ' categories or symbols stay in place, but the map and legend refresh is skipped.
            System.Windows.MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Point size input follows the same show and hide pattern; the selection handler hides this
    ''' checkbox for line and polygon layers.
    ''' </summary>
    Private Sub ch_point_size_Checked(sender As Object, e As RoutedEventArgs)
        up_point_size.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub ch_point_size_Unchecked(sender As Object, e As RoutedEventArgs)
        up_point_size.Visibility = Windows.Visibility.Hidden
    End Sub

End Class
