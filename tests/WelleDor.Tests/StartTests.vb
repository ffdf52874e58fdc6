''' <summary>
''' Shows the main form on the real environment and pumps messages once, then checks the startup log
''' line, a port-6080 vnc.html URL and that every status row was checked.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub LoadLogsStartShowsUrlAndChecksEveryRow()
        Using form As New frmMain()
            form.Show()
            Application.DoEvents()

            Assert.Contains("SYTERIA Remote Setup started.", form.txtLog.Text)
            Assert.Matches("^http://[^/:]+:6080/vnc\.html$", form.txtURL.Text)
            For Each label In {form.lblUltraVNC, form.lblNoVNC, form.lblWebsockify, form.lblFirewall, form.lblGateway}
                Assert.NotEqual("Checking...", label.Text)
            Next
        End Using
    End Sub

End Class
