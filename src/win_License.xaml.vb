' A WPF window for registering or detaching a license through the run object. On load it asks
' run.CheckServer for the server status and shows the result. If the server is offline, it
' disables both action buttons. Each click handler strips spaces from the email and code, checks
' the required fields, and calls run. It then reads run.isRegistered to choose which button is
' visible and whether the email box can be edited. Exceptions are shown in message boxes and not
' rethrown.
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class win_License

    Private Sub win_License_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try

            Dim st As Boolean = run.CheckServer()
            If st Then
                lbl_SeverStatus.Content = "Online"
                lbl_SeverStatus.Foreground = New SolidColorBrush(Colors.Green)
            Else
                lbl_SeverStatus.Content = "Offline"
                lbl_SeverStatus.Foreground = New SolidColorBrush(Colors.Red)
                ' No handler in this window re-enables these buttons, so while it stays open
                ' neither action can run.
                btn_Detach.IsEnabled = False
                btn_Register.IsEnabled = False
            End If


        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try

    End Sub


    Private Sub btn_Register_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btn_Register.Click
        Try
            Me.Cursor = System.Windows.Input.Cursors.Wait


            Try
                ' The email is checked before the code, so when both are blank only the email
                ' message appears.
                If txt_Email.Text <> "" Then


                    If txt_RegistrationCode.Text <> "" Then

                        Call run.RegisterLicense(txt_Email.Text.Replace(" ", "").ToString, txt_RegistrationCode.Text.Replace(" ", "").ToString)

                    Else
                        System.Windows.MessageBox.Show("You must insert registration code.", "User Input Error", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
                    End If

                Else
                    System.Windows.MessageBox.Show("You must insert regitration email.", "User Input Error", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)

                End If


            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Internal Error", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Error)
            End Try

            ' This sits outside the inner Try, so the cursor is restored and the buttons refreshed
            ' even when the call threw and its error was already shown.
            Me.Cursor = System.Windows.Input.Cursors.Arrow
            ' The layout follows run.isRegistered, not the outcome of the call, so a failed
            ' attempt leaves the buttons matching the current state.
            If run.isRegistered = True Then
                btn_Register.Visibility = Windows.Visibility.Collapsed
                btn_Detach.Visibility = Windows.Visibility.Visible
                txt_Email.IsEnabled = False
            Else
                btn_Register.Visibility = Windows.Visibility.Visible
                btn_Detach.Visibility = Windows.Visibility.Collapsed
                txt_Email.IsEnabled = True
            End If

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btn_Detach_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btn_Detach.Click

        Try
            Me.Cursor = System.Windows.Input.Cursors.Wait

            Try



                ' Only the code is required here. The email is sent as it stands, and it cannot be
                ' edited while registered.
                If txt_RegistrationCode.Text <> "" Then

                    Call run.DetachLicense(txt_Email.Text.Replace(" ", "").ToString, txt_RegistrationCode.Text.Replace(" ", "").ToString)

                Else
                    System.Windows.MessageBox.Show("You must insert registration code.", "User Input Error", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
                End If


            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Internal Error", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Error)
            End Try

            Me.Cursor = System.Windows.Input.Cursors.Arrow

            ' This is the same toggle as after registering, so a successful detach shows Register
            ' again and unlocks the email box.
            If run.isRegistered = True Then
                btn_Register.Visibility = Windows.Visibility.Collapsed
                btn_Detach.Visibility = Windows.Visibility.Visible
                txt_Email.IsEnabled = False
            Else
                btn_Register.Visibility = Windows.Visibility.Visible
                btn_Detach.Visibility = Windows.Visibility.Collapsed
                txt_Email.IsEnabled = True
            End If

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try

    End Sub

End Class
