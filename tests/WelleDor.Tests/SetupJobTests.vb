Imports System.IO
Imports System.IO.Compression

''' <summary>Run Diagnostic and Install / Repair, clicked on the form, on a fresh stand-in machine.</summary>
Public Class SetupJobTests

    <Fact>
    Public Sub DiagnosticOnFreshMachineReportsEverythingMissing()
        Using machine As New StandInMachine(), form As New frmMain()
            form.Show()
            form.txtLog.Clear()
            form.btnCheck.PerformClick()

            For Each label In {form.lblUltraVNC, form.lblNoVNC, form.lblWebsockify, form.lblGateway}
                Assert.Equal("Not Installed", label.Text)
                Assert.Equal(Color.Red, label.ForeColor)
            Next
            Assert.Equal("Not Configured", form.lblFirewall.Text)
            Assert.Equal(Color.Red, form.lblFirewall.ForeColor)
            StandInMachine.AssertInOrder(form.txtLog.Text, "Checking system...", "Python is not installed.",
                "websockify is not installed.", "noVNC is not installed.", "UltraVNC is not installed.",
                "Windows Firewall is not configured.", "SYTERIA noVNC Web Gateway startup task is not installed.")
        End Using
    End Sub

    <Fact>
    Public Sub InstallOnFreshMachineInstallsPythonWebsockifyNoVNCThenStopsAtUltraVNC()
        Using machine As New StandInMachine(), form As New frmMain()
            form.Show()
            form.btnInstall.PerformClick()

            StandInMachine.AssertInOrder(form.txtLog.Text, "Starting installation...", "Installing Python...",
                "Python installation completed.", "websockify", "Installing noVNC...", "noVNC installation completed.",
                "Installing UltraVNC...", "ERROR: UltraVNC installation failed: ")
            Assert.DoesNotContain("Firewall", form.txtLog.Text.Substring(form.txtLog.Text.IndexOf("Starting installation...")))
            Assert.True(File.Exists(Path.Combine(machine.WindowsFolder, "py")))
            Assert.True(File.Exists(Path.Combine(NoVNCManager.GetWebFolder(), "vnc.html")))
            Assert.True(form.btnInstall.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NoVNCInstallFlattensOneNestedFolder()
        Dim bundled = Path.Combine(AppContext.BaseDirectory, "Resources", "novnc.zip")
        Dim saved = bundled & ".saved"
        File.Move(bundled, saved)
        Try
            Using machine As New StandInMachine()
                Using archive = ZipFile.Open(bundled, ZipArchiveMode.Create)
                    archive.CreateEntry("noVNC-1.6.0/vnc.html")
                    archive.CreateEntry("noVNC-1.6.0/app/ui.js")
                End Using

                Assert.True(NoVNCManager.Install())
                Dim web = NoVNCManager.GetWebFolder()
                Assert.True(File.Exists(Path.Combine(web, "app", "ui.js")))
                Assert.False(Directory.Exists(Path.Combine(web, "noVNC-1.6.0")))
            End Using
        Finally
            File.Delete(bundled)
            File.Move(saved, bundled)
        End Try
    End Sub

End Class
