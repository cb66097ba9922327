''' <summary>
''' Answers the modal dialogs (message boxes, file dialogs) that an action opens, in turn, as a
''' user would, and notes the title and text of each.
''' </summary>
Public Class Modal
    Public Shared Function Run(action As Action, ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim queue As New Queue(Of Action(Of Form))(answers)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso Not handled.Contains(x)).ToList()
                        handled.Add(f)
                        Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        seen.Add(f.Text & If(text Is Nothing, "", ": " & text.GetValue(f)))
                        If queue.Count > 0 Then queue.Dequeue()(f) Else Ok(f)
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return seen
    End Function

    ''' <summary>Closes a message box with OK.</summary>
    Public Shared Sub Ok(f As Form)
        f.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Types a file name into a file dialog and confirms it.</summary>
    Public Shared Function File(path As String) As Action(Of Form)
        Return Sub(f)
                   Dim controls = f.Controls.Cast(Of Control)()
                   controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   controls.OfType(Of Button)().First(Function(b) b.Text = "Open" Or b.Text = "Save").PerformClick()
               End Sub
    End Function
End Class
