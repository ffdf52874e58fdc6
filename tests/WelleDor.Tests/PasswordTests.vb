Imports System.IO

''' <summary>Reset uVNC Password, clicked on the form, and the UltraVNC error paths it rests on.</summary>
Public Class PasswordTests

    ''' <summary>
    ''' Answers each dialog that the click opens: a message box is closed, an input box gets the
    ''' password and OK. Returns "message box", or the input box's texts and whether the service was
    ''' running then, in the order they came.
    ''' </summary>
    Private Shared Function ClickAnsweringDialogs(form As frmMain, password As String) As List(Of String)
        ' Each dialog handled adds one entry here, in the order the timer met it.
        Dim seen As New List(Of String)
        ' Tick is raised on the UI thread, so it can fire while the modal dialogs opened inside
        ' PerformClick run their own message loops. The Using stops the timer once the click
        ' returns.
        Using timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick,
                Sub()
                    ' ToArray takes a snapshot of the open forms because Close changes
                    ' Application.OpenForms during the loop. Only forms other than the main form
                    ' are treated as dialogs.
                    For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(open) open IsNot form).ToArray()
                        Dim box = dialog.Controls.OfType(Of TextBox)().FirstOrDefault()
                        ' Any dialog without a TextBox counts as a message box and is just closed.
                        If box Is Nothing Then
                            seen.Add("message box")
                            dialog.Close()
                        Else
                            ' Joining every control's text captures the prompt. The service state
                            ' is read at the moment the input box is showing, which lets the test
                            ' check that the service was stopped before the password was asked
                            ' for.
                            seen.Add(String.Join(" ", dialog.Controls.Cast(Of Control)().Select(Function(control) control.Text)) &
                                " | service running: " & UltraVNCManager.IsServiceRunning().ToString())
                            ' An empty password is how the second click in the reset test answers,
                            ' and it expects the change to be cancelled.
                            box.Text = password
                            CType(dialog.AcceptButton, Button).PerformClick()
                        End If
                    Next
                End Sub
            ' The timer must start before the click, because PerformClick returns only after every
            ' dialog it opened has closed.
            timer.Start()
            form.btnResetPassword.PerformClick()
        End Using
        Return seen
    End Function

    <Fact>
    Public Sub ResetStopsServiceSetsHashedPasswordAndStartsItAgain()
        Using machine As New StandInMachine()
            Assert.True(UltraVNCManager.Install())
            Assert.True(UltraVNCManager.InstallService())
            Using form As New frmMain()
                form.Show()
                Dim dialogs = ClickAnsweringDialogs(form, "s3cret")

                ' A message box comes first, then the password input box; no other dialog may
                ' appear.
                Assert.Equal(2, dialogs.Count)
                Assert.Equal("message box", dialogs(0))
                Assert.Contains("Enter the UltraVNC password:", dialogs(1))
                Assert.EndsWith("service running: False", dialogs(1))
                Assert.Contains("UltraVNC password configured.", form.txtLog.Text)
                Dim ini = File.ReadAllText(Path.Combine(UltraVNCManager.GetInstallFolder(), "ultravnc.ini"))
                Assert.Contains("passwd=", ini)
                ' The password is stored in ultravnc.ini only in derived form, so the plain text
                ' must not appear there.
                Assert.DoesNotContain("s3cret", ini)
                Assert.True(UltraVNCManager.IsServiceRunning())

                ' An empty answer must leave the password alone and the restarted service running.
                ClickAnsweringDialogs(form, "")
                Assert.Contains("Password change cancelled.", form.txtLog.Text)
                Assert.True(UltraVNCManager.IsServiceRunning())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SetPasswordAndStartServiceFailWithoutTheirParts()
        Using machine As New StandInMachine()
            ' Nothing is installed yet, so no install folder can be found.
            Assert.False(UltraVNCManager.SetPassword("s3cret"))
            Assert.Equal("UltraVNC installation folder could not be located.", UltraVNCManager.LastError)

            ' No service is registered, so starting it fails; only a non-empty error is required.
            Assert.False(UltraVNCManager.StartService())
            Assert.NotEqual("", UltraVNCManager.LastError)

            Assert.True(UltraVNCManager.Install())
            ' Removing only createpassword.exe after a real install isolates the missing-tool
            ' error from the missing-folder one.
            File.Delete(Path.Combine(UltraVNCManager.GetInstallFolder(), "createpassword.exe"))
            Assert.False(UltraVNCManager.SetPassword("s3cret"))
            Assert.StartsWith("createpassword.exe was not found at: ", UltraVNCManager.LastError)
        End Using
    End Sub

End Class
