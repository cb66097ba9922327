''' <summary>
''' The About window: the add-in's title and version, read from its assembly.
''' </summary>
Public Class win_Window
    Private Sub win_Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim asm = System.Reflection.Assembly.GetExecutingAssembly
        lbl_Title.Text = CType(Attribute.GetCustomAttribute(asm, GetType(System.Reflection.AssemblyTitleAttribute)), System.Reflection.AssemblyTitleAttribute).Title
        lbl_Version.Text = "Version " & asm.GetName.Version.ToString
    End Sub
End Class
