''' <summary>
''' Adds a new column to the attribute table of the layer chosen in the Update Layer dialog.
''' </summary>
Public Class win_AddAtributeTableColumn
    ''' <summary>The Update Layer dialog that opened this one.</summary>
    Friend prntC As win_UpdateAtributeTable

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Try
            If prntC.cb_Layer.SelectedIndex = -1 Then
                MessageBox.Show("Select GIS layer for update.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If txt_Name.Text = "" Then
                MessageBox.Show("Column name can not be empty.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            For Each l In run.xMap.GetFeatureLayers
                If l.LegendText = prntC.cb_Layer.SelectedItem.ToString Then
                    If l.DataSet.DataTable.Columns.Contains(txt_Name.Text) Then
                        MessageBox.Show("The column name must be unique.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    l.DataSet.DataTable.Columns.Add(txt_Name.Text, {GetType(String), GetType(Double), GetType(Date)}(cb_Type.SelectedIndex))
                    Exit For
                End If
            Next
            ' Closes the win that hosts this dialog.
            For Each host In System.Windows.Forms.Application.OpenForms.OfType(Of win).ToList
                If host.ElementHost1.Child Is Me Then host.Close()
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
