''' <summary>
''' Checks for and creates an inbound Windows Firewall rule by running netsh hidden, then reading
''' its exit code and output. IsConfigured reports the rule as present only when netsh exits with 0
''' and its output contains the rule name, and any exception counts as absent. Configure adds a rule
''' allowing TCP 6080 on the private profile and leaves failure text in the shared LastError, which
''' it clears at the start of each call.
''' </summary>
Public Class FirewallManager
    ''' <summary>
    ''' This name is both the rule's identity in netsh and the text IsConfigured searches for, so
    ''' changing it leaves rules created under the old name undetected.
    ''' </summary>
    Private Const RuleName As String = "SYTERIA noVNC Web Gateway"

    Public Shared Property LastError As String = ""

    Public Shared Function IsConfigured() As Boolean
        Try
            Using proc As Process = Process.Start(
                New ProcessStartInfo With {
                    .FileName = "netsh",
                    .Arguments = "advfirewall firewall show rule name=""" & RuleName & """",
                    .UseShellExecute = False,
                    .CreateNoWindow = True,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = True
                }
            )
                Dim output As String = proc.StandardOutput.ReadToEnd()
                proc.WaitForExit()
                Return proc.ExitCode = 0 AndAlso output.Contains(RuleName)
            End Using
        Catch
            Return False
        End Try
    End Function

    Public Shared Function Configure() As Boolean
        Try
            LastError = ""
            Dim args As String = "advfirewall firewall add rule name=""" & RuleName & """ dir=in action=allow protocol=TCP localport=6080 profile=private"
            Using proc As Process = Process.Start(
                New ProcessStartInfo With {
                    .FileName = "netsh",
                    .Arguments = args,
                    .UseShellExecute = False,
                    .CreateNoWindow = True,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = True
                }
            )
                Dim output As String = proc.StandardOutput.ReadToEnd()
                Dim errOut As String = proc.StandardError.ReadToEnd()
                proc.WaitForExit()
                If proc.ExitCode <> 0 Then
                    ' Stderr text is preferred, and when it is blank, stdout is used instead, so
                    ' LastError holds whatever netsh printed.
                    LastError = If(String.IsNullOrWhiteSpace(errOut), output, errOut)
                    Return False
                End If
            End Using
            SetupLogger.Write("Windows Firewall rule created for TCP 6080.")
            Return True
        Catch ex As Exception
            ' Exceptions, such as netsh failing to start, land here. The short message goes to
            ' LastError and the full details go to the log.
            LastError = ex.Message
            SetupLogger.Write("Firewall configuration failed: " & ex.ToString())
            Return False
        End Try
    End Function
End Class
