' Builds the palette chooser's controls in code and stores the chosen tree item's Tag in Paleta.
Imports System.Windows

Partial Public Class win_ColorPalette
    Inherits System.Windows.Controls.UserControl

    Private _contentLoaded As Boolean

    Private Sub TreeView_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        Paleta = sender.selectedItem.tag

    End Sub

    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True

        Dim layoutPanel As New System.Windows.Controls.StackPanel()

        cb_Layer = New System.Windows.Controls.ComboBox()
        layoutPanel.Children.Add(cb_Layer)

        Dim paletteTree As New System.Windows.Controls.TreeView()
        ' A fixed height makes the tree scroll, so that the boxes below it and OK stay in the window.
        paletteTree.Height = 250
        ' One item for each palette that GetColors knows; its Tag is the palette's name.
        For Each paletteName In {"seqYlGn", "seqYlGnBu", "seqGnBu", "seqBuGn", "seqPuBuGn", "seqPuBu", "seqBuPu", "seqRdPu", "seqPuRd", "seqOrRd", "seqYlOrRd", "seqYlOrBr", "seqPurples", "seqBlues", "seqGreens", "seqOranges", "seqReds", "seqGreys", "divPuOr", "divBrBG", "divPRGn", "divPiYG", "divRdBu", "divRdGy", "divRdYlBu", "divSpectral", "divRdYlGn", "qualAccent", "qualDark2", "qualPaired", "qualPastel1", "qualPastel2", "qualSet1", "qualSet2", "qualSet3", "cool", "copper", "gebco", "globe", "gray", "haxby", "hot", "jet", "no_green", "ocean", "polar", "rainbow", "red2green", "relief", "sealand", "seis", "split", "topo", "wysiwyg"}
            paletteTree.Items.Add(New System.Windows.Controls.TreeViewItem With {.Header = paletteName, .Tag = paletteName})
        Next
        AddHandler paletteTree.SelectedItemChanged, AddressOf TreeView_SelectedItemChanged
        layoutPanel.Children.Add(paletteTree)

        chb_reverse = New System.Windows.Controls.CheckBox()
        chb_reverse.Content = "Reverse palette"
        layoutPanel.Children.Add(chb_reverse)

        lbl_BorderColor = New System.Windows.Controls.Label()
        lbl_BorderColor.Content = "Border color:"
        layoutPanel.Children.Add(lbl_BorderColor)

        cb_BorderColor = New System.Windows.Controls.ComboBox()
        ' In the order that Button_Click reads: transparent, white, gray, black, lighter, darker.
        For Each border In {"Transparent", "White", "Gray", "Black", "Lighter", "Darker"}
            cb_BorderColor.Items.Add(border)
        Next
        layoutPanel.Children.Add(cb_BorderColor)

        Dim applyButton As New System.Windows.Controls.Button()
        applyButton.Content = "OK"
        AddHandler applyButton.Click, AddressOf Button_Click
        layoutPanel.Children.Add(applyButton)

        Me.Content = layoutPanel
    End Sub


End Class
