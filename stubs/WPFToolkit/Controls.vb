' Stand-in for the WPF toolkit (assembly WPFToolkit.Extended, namespace Microsoft.Windows.Controls):
' plain WPF controls with the members that the add-in's dialogs use.
Namespace Microsoft.Windows.Controls
    ''' <summary>Picks a colour; here a combo box of the named colours.</summary>
    Public Class ColorPicker
        Inherits System.Windows.Controls.ComboBox
        Public Sub New()
            For Each p In GetType(System.Windows.Media.Colors).GetProperties()
                Items.Add(p.Name)
            Next
        End Sub
        Public Property SelectedColor As System.Windows.Media.Color
            Get
                If SelectedItem Is Nothing Then Return System.Windows.Media.Colors.Black
                Return System.Windows.Media.ColorConverter.ConvertFromString(SelectedItem.ToString())
            End Get
            Set(value As System.Windows.Media.Color)
                SelectedItem = Nothing
            End Set
        End Property
    End Class

    ''' <summary>A whole number typed in a text box, not below Minimum.</summary>
    Public Class IntegerUpDown
        Inherits System.Windows.Controls.TextBox
        Public Property Minimum As Integer = Integer.MinValue
        Public Property Value As Integer?
            Get
                Dim n As Integer
                If Integer.TryParse(Text, n) Then Return Math.Max(n, Minimum)
                Return Nothing
            End Get
            Set(v As Integer?)
                Text = If(v.HasValue, v.Value.ToString(), "")
            End Set
        End Property
    End Class

    ''' <summary>A list of check boxes, one for each item.</summary>
    Public Class CheckListBox
        Inherits System.Windows.Controls.ListBox
        Public Sub New()
            SelectionMode = System.Windows.Controls.SelectionMode.Multiple
        End Sub
        ''' <summary>The items that are ticked.</summary>
        Public ReadOnly Property CheckedItems As System.Collections.IList
            Get
                Return SelectedItems
            End Get
        End Property
    End Class
End Namespace
