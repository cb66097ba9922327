Public Class StartTests
    <Fact>
    Public Sub HostStartsTheAddInAndTheLicenceStaysRefused()
        Using host As New Host.HostWindow
            Assert.Same(host.AddIn, PRIRIVAN.run.thA)
            Assert.True(PRIRIVAN.run.IsNewExcelVersion)
            Assert.False(PRIRIVAN.run.isRegistered)
        End Using
    End Sub
End Class
