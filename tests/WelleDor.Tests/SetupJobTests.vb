Imports System.IO
Imports System.IO.Compression

''' <summary>Run Diagnostic and Install / Repair, clicked on the form, on a fresh stand-in machine.</summary>
Public Class SetupJobTests

    <Fact>
    Public Sub DiagnosticOnFreshMachineReportsEverythingMissing()
        ' Using disposes in reverse order, so the form closes before the machine restores the
        ' environment.
        Using machine As New StandInMachine(), form As New frmMain()
            form.Show()
            ' Clearing drops the lines written while loading, so only the diagnostic's own output
            ' is checked.
            form.txtLog.Clear()
            form.btnCheck.PerformClick()

            For Each label In {form.lblUltraVNC, form.lblNoVNC, form.lblWebsockify, form.lblGateway}
                Assert.Equal("Not Installed", label.Text)
                Assert.Equal(Color.Red, label.ForeColor)
            Next
            Assert.Equal("Not Configured", form.lblFirewall.Text)
            Assert.Equal(Color.Red, form.lblFirewall.ForeColor)
            ' The lines must appear in this order, though other text may lie between them.
            StandInMachine.AssertInOrder(form.txtLog.Text, "Checking system...", "Python is not installed.",
                "websockify is not installed.", "noVNC is not installed.", "UltraVNC is not installed.",
                "Windows Firewall is not configured.", "SYTERIA noVNC Web Gateway startup task is not installed.")
        End Using
    End Sub

    <Fact>
    Public Sub InstallOnFreshMachineRunsEveryStepThenRepairFindsThemInstalled()
        Using machine As New StandInMachine(), form As New frmMain()
            form.Show()
            form.btnInstall.PerformClick()

            ' The bare word websockify accepts whichever websockify line the install step writes.
            StandInMachine.AssertInOrder(form.txtLog.Text, "Starting installation...", "Python installation completed.",
                "websockify", "noVNC installation completed.", "UltraVNC installation completed.",
                "UltraVNC service installed successfully.", "Windows Firewall configured.", "Web Gateway startup configured.",
                "Web Gateway started.", "Installation completed successfully.")
            ' Python is installed as a py file in WINDIR, which is first on PATH.
            Assert.True(File.Exists(Path.Combine(machine.WindowsFolder, "py")))
            For Each row In {form.lblUltraVNC, form.lblNoVNC, form.lblWebsockify, form.lblFirewall, form.lblGateway}
                Assert.Equal(Color.Green, row.ForeColor)
            Next
            Assert.Equal("Running", form.lblUltraVNC.Text)
            Assert.Equal("Installed", form.lblNoVNC.Text)
            Assert.Equal("Installed", form.lblWebsockify.Text)
            Assert.Equal("Configured", form.lblFirewall.Text)
            Assert.Equal("Running", form.lblGateway.Text)
            ' A real HTTP fetch shows the gateway is serving noVNC on port 6080.
            Using web As New Net.WebClient()
                Assert.Contains("<title>noVNC</title>", web.DownloadString("http://127.0.0.1:6080/vnc.html"))
            End Using
            ' The install also goes to setup.log, checked only from the point where this machine
            ' was made.
            Assert.Contains("Installation completed successfully.", machine.NewLogText())

            form.txtLog.Clear()
            ' A second run over the installed machine must find each step already done. The
            ' gateway is still started again.
            form.btnInstall.PerformClick()

            StandInMachine.AssertInOrder(form.txtLog.Text, "Python is already installed.", "websockify is already installed.",
                "noVNC is already installed.", "UltraVNC is already installed.", "UltraVNC service is already installed.",
                "Windows Firewall is already configured.", "Web Gateway started.", "Installation completed successfully.")
        End Using
    End Sub

    <Fact>
    Public Sub ChildWritingMoreThanAPipeBufferDoesNotHang()
        Using machine As New StandInMachine()
            Dim py = Path.Combine(machine.WindowsFolder, "py")
            ' The fake py writes 200000 bytes to stderr before its stdout line. That is well above
            ' the usual 64 KiB pipe capacity, so a parent that drains only one stream leaves the
            ' child blocked on the other.
            File.WriteAllText(py, "#!/bin/sh" & vbLf & "head -c 200000 /dev/zero | tr '\0' w >&2" & vbLf & "echo Successfully installed websockify" & vbLf)
            Process.Start("chmod", "+x """ & py & """").WaitForExit()

            ' Task.Run plus a 30-second Wait turns a hang into a failed assertion instead of a
            ' stuck test run.
            Dim install = Threading.Tasks.Task.Run(Function() WebsockifyManager.InstallWebsockify())
            Assert.True(install.Wait(30000), "InstallWebsockify hangs")
            Assert.True(install.Result)
            Assert.Contains("Successfully installed websockify", machine.NewLogText())
            Dim run = Threading.Tasks.Task.Run(Function() CommandRunner.Run("py", ""))
            Assert.True(run.Wait(30000), "CommandRunner.Run hangs")
            Assert.Equal(0, run.Result)
        End Using
    End Sub

    <Fact>
    Public Sub NoVNCInstallFlattensOneNestedFolder()
        Dim bundled = Path.Combine(AppContext.BaseDirectory, "Resources", "novnc.zip")
        Dim saved = bundled & ".saved"
        ' The bundled archive is moved aside and the Finally puts it back, even if an assertion
        ' fails.
        File.Move(bundled, saved)
        Try
            Using machine As New StandInMachine()
                Using archive = ZipFile.Open(bundled, ZipArchiveMode.Create)
                    ' Both entries sit under one top folder, as an extracted release archive
                    ' would.
                    archive.CreateEntry("noVNC-1.6.0/vnc.html")
                    archive.CreateEntry("noVNC-1.6.0/app/ui.js")
                End Using

                Assert.True(NoVNCManager.Install())
                Dim web = NoVNCManager.GetWebFolder()
                Assert.True(File.Exists(Path.Combine(web, "app", "ui.js")))
                ' The contents must move up one level, with no nested folder left behind.
                Assert.False(Directory.Exists(Path.Combine(web, "noVNC-1.6.0")))
            End Using
        Finally
            File.Delete(bundled)
            File.Move(saved, bundled)
        End Try
    End Sub

End Class
