''' <summary>
''' Starts the add-in in a host window and checks its licence state: the host's add-in is the one
''' run holds, the version counts as new, and the licence stays unregistered. Register and detach
''' each open one dialog, the first reporting a refusal, while CheckServer answers True.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub HostStartsTheAddInAndTheLicenceStaysRefused()
        Using host As New Host.HostWindow
            Assert.Same(host.AddIn, PRIRIVAN.run.thA)
            Assert.True(PRIRIVAN.run.IsNewExcelVersion)
            Assert.False(PRIRIVAN.run.isRegistered)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceServerRefusesRegisterAndDetach()
        Using host As New Host.HostWindow
            Dim seen = Modal.Run(Sub()
                                     PRIRIVAN.run.RegisterLicense("user@example.org", "ABCD-1234")
                                     PRIRIVAN.run.DetachLicense("user@example.org", "ABCD-1234")
                                 End Sub)
            Assert.True(PRIRIVAN.run.CheckServer())
            Assert.False(PRIRIVAN.run.isRegistered)
            Assert.Equal(2, seen.Count)
            Assert.Contains("refused", seen(0))
        End Using
    End Sub
End Class
