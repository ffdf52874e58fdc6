Public Class CommandRunner
    ''' <summary>
    ''' Starts the program hidden and waits for it to exit, returning only its exit code; the
    ''' redirected output is drained and discarded, so a full pipe cannot stall the program.
    ''' </summary>
    Public Shared Function Run(fileName As String, arguments As String) As Integer
        Using proc As Process = Process.Start(
            New ProcessStartInfo With {
                .FileName = fileName,
                .Arguments = arguments,
                .UseShellExecute = False,
                .CreateNoWindow = True,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True
            }
        )
            proc.BeginOutputReadLine()
            proc.BeginErrorReadLine()
            proc.WaitForExit()
            Return proc.ExitCode
        End Using
    End Function
End Class
