Imports System.Windows

Partial Public Class win_ColorPalette
    Inherits System.Windows.Controls.UserControl

    Private _contentLoaded As Boolean

    Private Sub TreeView_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        ' Late-bound: keeps the Tag of the selected tree node as the palette key. Paleta stays
        ' Nothing until a node is picked.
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
        AddHandler paletteTree.SelectedItemChanged, AddressOf TreeView_SelectedItemChanged
        layoutPanel.Children.Add(paletteTree)

        chb_reverse = New System.Windows.Controls.CheckBox()
        layoutPanel.Children.Add(chb_reverse)

        lbl_BorderColor = New System.Windows.Controls.Label()
        layoutPanel.Children.Add(lbl_BorderColor)

        cb_BorderColor = New System.Windows.Controls.ComboBox()
        layoutPanel.Children.Add(cb_BorderColor)

        Dim applyButton As New System.Windows.Controls.Button()
        applyButton.Content = "OK"
        AddHandler applyButton.Click, AddressOf Button_Click
        layoutPanel.Children.Add(applyButton)

        Me.Content = layoutPanel
    End Sub


End Class
