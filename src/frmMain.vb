' Runs a Windows Forms setup screen for browser-based remote access. On load it builds the access
' URL from the first non-loopback IPv4 address, then runs a status check that sets one label per
' component to green or red text. The install button goes through the same components in a fixed
' order, skips any that are already present, stops at the first failure and re-runs the check only
' after full success. Every status and error line goes through Log, which writes to the on-screen
' text box and to SetupLogger. The manager classes do the actual work, and this form only orders
' their calls and reports their results and LastError text.
Option Strict On
Option Explicit On

Imports System.Net
Imports System.Net.Sockets

Public Class frmMain

    ''' <summary>
    ''' The on-screen line gets a 24-hour time prefix and two spaces, as in "14:05:09  noVNC
    ''' detected.", but SetupLogger receives the bare message, so the two records differ in format.
    ''' An empty message still appends a timestamped blank line, which the install routine uses as a
    ''' separator.
    ''' </summary>
    Private Sub Log(ByVal message As String)

        txtLog.AppendText(
            DateTime.Now.ToString("HH:mm:ss") &
            "  " &
            message &
            Environment.NewLine
        )

        SetupLogger.Write(message)

    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Log("SYTERIA Remote Setup started.")

        ' The URL is computed once, at load. A later change of network address shows only after
        ' the form is reopened, and OpenRemoteURL uses whatever the text box holds at click time.
        Me.txtURL.Text = GetRemoteURL()

        SystemCheck()

    End Sub

    ''' <summary>
    ''' Resolves this machine's own host name and keeps the first address in the order DNS lists
    ''' them, so on a machine with several adapters the choice depends on that order.
    ''' </summary>
    Private Function GetLocalIPAddress() As String

        Try

            Dim host = Dns.GetHostEntry(Dns.GetHostName())

            For Each ip In host.AddressList

                ' IPv6 and loopback addresses are skipped. If none qualifies, the loop ends and
                ' control falls through to the localhost fallback.
                If ip.AddressFamily = AddressFamily.InterNetwork AndAlso
                   Not IPAddress.IsLoopback(ip) Then

                    Return ip.ToString()

                End If

            Next

        Catch ex As Exception

            ' A resolution failure is logged, not rethrown, so loading continues with the
            ' localhost fallback, which yields a URL that only works on this machine.
            Log("Unable to determine IP address: " & ex.Message)

        End Try

        Return "localhost"

    End Function

    Private Function GetRemoteURL() As String

        Return "http://" &
               GetLocalIPAddress() &
               ":6080/vnc.html"

    End Function

    ''' <summary>
    ''' Only reads state and updates labels, so it can be repeated from the Check button and after
    ''' an install without side effects from this form. Python gets a log line but no label.
    ''' </summary>
    Public Sub SystemCheck()

        Log("Checking system...")

        If WebsockifyManager.IsPythonInstalled() Then
            Log("Python detected.")
        Else
            Log("Python is not installed.")
        End If

        If WebsockifyManager.IsWebsockifyInstalled() Then

            lblWebsockify.Text = "Installed"
            lblWebsockify.ForeColor = Color.Green

            Log("websockify detected.")

        Else

            lblWebsockify.Text = "Not Installed"
            lblWebsockify.ForeColor = Color.Red

            Log("websockify is not installed.")

        End If

        If NoVNCManager.IsInstalled() Then

            lblNoVNC.Text = "Installed"
            lblNoVNC.ForeColor = Color.Green

            Log("noVNC detected.")

        Else

            lblNoVNC.Text = "Not Installed"
            lblNoVNC.ForeColor = Color.Red

            Log("noVNC is not installed.")

        End If

        If UltraVNCManager.IsInstalled() Then

            ' The running state is queried only when the server is installed. Installed but
            ' stopped is shown in red, like a missing install, and is told apart only by the label
            ' text.
            If UltraVNCManager.IsServiceRunning() Then

                lblUltraVNC.Text = "Running"
                lblUltraVNC.ForeColor = Color.Green

                Log("UltraVNC detected and running.")

            Else

                lblUltraVNC.Text = "Installed, not running"
                lblUltraVNC.ForeColor = Color.Red

                Log("UltraVNC is installed but not running.")

            End If

        Else

            lblUltraVNC.Text = "Not Installed"
            lblUltraVNC.ForeColor = Color.Red

            Log("UltraVNC is not installed.")

        End If

        If FirewallManager.IsConfigured() Then

            lblFirewall.Text = "Configured"
            lblFirewall.ForeColor = Color.Green

            Log("Windows Firewall configured.")

        Else

            ' Unlike the other branches, this one sets the colour after logging; the order has no
            ' effect on the outcome.
            lblFirewall.Text = "Not Configured"
            Log("Windows Firewall is not configured.")

            lblFirewall.ForeColor = Color.Red

        End If

        If WebGatewayManager.IsStartupTaskInstalled() Then

            ' The startup task's presence gates the running check, so a gateway started by other
            ' means but lacking the task reports Not Installed.
            If WebGatewayManager.IsGatewayRunning() Then
                lblGateway.Text = "Running"
                Log("SYTERIA noVNC Web Gateway detected and running.")
                lblGateway.ForeColor = Color.Green
            Else
                lblGateway.Text = "Not Running"
                lblGateway.ForeColor = Color.Red
                Log("SYTERIA noVNC Web Gateway is installed but not running.")
            End If

        Else

            lblGateway.Text = "Not Installed"
            lblGateway.ForeColor = Color.Red
            Log("SYTERIA noVNC Web Gateway startup task is not installed.")

        End If

    End Sub

    Private Sub btnCheck_Click(sender As Object, e As EventArgs) Handles btnCheck.Click

        SystemCheck()

    End Sub

    ''' <summary>
    ''' Each step checks before installing, so clicking again after a partial failure resumes at the
    ''' failed step. Exit Sub inside the Try still runs the Finally block, so the button is
    ''' re-enabled on every path. On failure SystemCheck is not called, and the labels keep their
    ''' earlier state until Check is pressed.
    ''' </summary>
    Private Sub btnInstall_Click(sender As Object, e As EventArgs) Handles btnInstall.Click

        Try

            Me.btnInstall.Enabled = False
            Log("Starting installation...")

            If WebsockifyManager.IsPythonInstalled() Then
                Log("Python is already installed.")
            Else
                Log("Installing Python...")
                If WebsockifyManager.InstallPython() Then
                    Log("Python installation completed.")
                Else
                    Log("ERROR: Python installation failed.")
                    Exit Sub
                End If
            End If

            If WebsockifyManager.IsWebsockifyInstalled() Then
                Log("websockify is already installed.")
            Else
                Log("Installing websockify...")
                If WebsockifyManager.InstallWebsockify() Then
                    Log("websockify installation completed.")
                Else
                    Log("ERROR: websockify installation failed.")
                    Exit Sub
                End If
            End If

            If NoVNCManager.IsInstalled() Then
                Log("noVNC is already installed.")
            Else
                Log("Installing noVNC...")

                If NoVNCManager.Install() Then
                    Log("noVNC installation completed.")
                Else
                    Log("ERROR: noVNC installation failed.")
                    Exit Sub
                End If
            End If

            If UltraVNCManager.IsInstalled() Then
                Log("UltraVNC is already installed.")
            Else
                Log("Installing UltraVNC...")

                If UltraVNCManager.Install() Then
                    Log("UltraVNC installation completed.")
                Else
                    ' The VNC and firewall failures append their manager's LastError; the Python,
                    ' websockify and noVNC failures log no detail.
                    Log("ERROR: UltraVNC installation failed: " & UltraVNCManager.LastError)
                    Exit Sub
                End If
            End If

            If UltraVNCManager.IsServiceInstalled() Then
                Log("UltraVNC service is already installed.")
            Else
                Log("Installing UltraVNC service...")
                If UltraVNCManager.InstallService() Then
                    Log("UltraVNC service installed successfully.")
                Else
                    Log("ERROR installing UltraVNC service: " & UltraVNCManager.LastError)
                    Exit Sub
                End If
            End If

            If FirewallManager.IsConfigured() Then
                Log("Windows Firewall is already configured.")
            Else
                Log("Configuring Windows Firewall...")
                If FirewallManager.Configure() Then
                    Log("Windows Firewall configured.")
                Else
                    Log("ERROR configuring Windows Firewall: " & FirewallManager.LastError)
                    Exit Sub
                End If
            End If

            ' Unlike the earlier steps, installing the startup task and starting the gateway run
            ' on every click, without a prior installed or running check.
            Log("Installing SYTERIA noVNC Web Gateway...")
            If WebGatewayManager.InstallStartupTask() Then
                Log("Web Gateway startup configured.")
            Else
                Log("ERROR configuring Web Gateway: " & WebGatewayManager.LastError)
                Exit Sub
            End If

            Log("Starting SYTERIA noVNC Web Gateway...")
            If WebGatewayManager.StartGateway() Then
                Log("Web Gateway started.")
            Else
                Log("ERROR starting Web Gateway: " & WebGatewayManager.LastError)
                Exit Sub
            End If

            Log("Installation completed successfully.")
            Log("")
            SystemCheck()

        Catch ex As Exception

            ' Any exception from a manager call ends the sequence here. Later steps are left
            ' untouched and the status labels are not refreshed.
            Log("ERROR: " & ex.Message)

        Finally

            Me.btnInstall.Enabled = True

        End Try

    End Sub

    Private Sub btnResetPassword_Click(sender As Object, e As EventArgs) Handles btnResetPassword.Click

        ' The message box only informs: the service is stopped right after it, with no option to
        ' back out.
        If UltraVNCManager.IsServiceRunning() Then
            MessageBox.Show("The uVNC Service must first be stopped before the password can be set.")
            UltraVNCManager.StopService()
        End If

        Dim Password As String = InputBox("Enter the UltraVNC password:", "SYTERIA noVNC Setup")

        If String.IsNullOrWhiteSpace(Password) Then
            Log("Password change cancelled.")
            ' The service is started here even if it was not running when the button was clicked.
            UltraVNCManager.StartService()
            Exit Sub
        End If

        If UltraVNCManager.SetPassword(Password) Then
            Log("UltraVNC password configured.")
        Else
            Log("ERROR configuring UltraVNC password: " & UltraVNCManager.LastError)
        End If

        ' Starts the service whether SetPassword succeeded or failed, as long as it is not already
        ' running.
        If UltraVNCManager.IsServiceRunning = False Then
            UltraVNCManager.StartService()
        End If

    End Sub

    Private Sub btnOpenURL_Click(sender As Object, e As EventArgs) Handles btnOpenURL.Click

        OpenRemoteURL()

    End Sub

    Private Sub lnkWebsite_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkWebsite.LinkClicked

        OpenWebPage("https://northwindlabs.example")

    End Sub

    Private Sub lnkGitHub_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkGitHub.LinkClicked

        OpenWebPage("https://github.com/northwindlabs")

    End Sub

    Private Sub lnkAbout_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkAbout.LinkClicked

        MessageBox.Show("SYTERIA noVNC Setup" & Environment.NewLine &
            "Version 1.2.0" & Environment.NewLine & Environment.NewLine &
            "Freeware by Northwind Labs, LLC" & Environment.NewLine &
            "Browser-based access to legacy Windows applications." & Environment.NewLine & Environment.NewLine &
            "Uses third-party components including noVNC, UltraVNC, websockify, and Python. These components remain subject to their respective licenses.",
            "About SYTERIA noVNC Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' UseShellExecute set to True lets the shell pass the URL to the default browser. Failures
    ''' appear in a dialog and are not written through Log.
    ''' </summary>
    Private Sub OpenWebPage(url As String)

        Try
            Process.Start(New ProcessStartInfo() With {
            .FileName = url,
            .UseShellExecute = True})
        Catch ex As Exception
            MessageBox.Show("Unable to open the web page: " & ex.Message,
                "SYTERIA noVNC Setup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the text box contents as they stand, so an edited or empty URL goes straight to the
    ''' shell. Any resulting exception becomes an error dialog.
    ''' </summary>
    Private Sub OpenRemoteURL()

        Try
            Process.Start(New ProcessStartInfo() With {
            .FileName = txtURL.Text,
            .UseShellExecute = True})
        Catch ex As Exception
            MessageBox.Show("Unable to open the browser: " & ex.Message,
                "SYTERIA noVNC Setup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub

End Class
