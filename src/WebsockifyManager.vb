' Detects and installs the Python runtime and the websockify package that the web gateway runs.
' Every check starts the Windows "py" launcher as a hidden child process, so detection depends on
' the launcher being found. If it cannot be started, Process.Start throws and the check reports
' False or an empty string. GetPythonPath resolves the concrete interpreter path that the gateway
' script calls directly. Results come back only as Booleans or strings with details in the log;
' nothing here sets a LastError.
Imports System.Diagnostics
Imports System.IO

Public Class WebsockifyManager

    ' ------------------------------------------------------------
    Public Shared Function IsPythonInstalled() As Boolean

        Try
            Using childProcess As Process =
                Process.Start(
                    New ProcessStartInfo With {
                        .FileName = "py",
                        .Arguments = "--version",
                        .UseShellExecute = False,
                        .CreateNoWindow = True,
                        .RedirectStandardOutput = True,
                        .RedirectStandardError = True
                    })

                ' Only the exit code is checked; the version text itself is ignored.
                childProcess.WaitForExit()

                Return childProcess.ExitCode = 0
            End Using
        Catch
            ' Reached when the launcher cannot be started, for example when it is not on the path.
            Return False
        End Try

    End Function

    ' ------------------------------------------------------------
    Public Shared Function GetPythonPath() As String

        Try

            Using childProcess As Process =
                Process.Start(
                    New ProcessStartInfo With {
                        .FileName = "py",
                        .Arguments = "-c ""import sys; print(sys.executable)""",
                        .UseShellExecute = False,
                        .CreateNoWindow = True,
                        .RedirectStandardOutput = True,
                        .RedirectStandardError = True
                    })

                ' Trim strips the newline that print appends; without it, File.Exists would not
                ' match the path.
                Dim output As String =
                childProcess.StandardOutput.ReadToEnd().Trim()

                childProcess.StandardError.ReadToEnd()

                childProcess.WaitForExit()

                ' Requires both a zero exit code and an existing file; anything else falls through
                ' to the empty-string result.
                If childProcess.ExitCode = 0 AndAlso
               File.Exists(output) Then

                    Return output

                End If

            End Using

        Catch ex As Exception

            SetupLogger.Write(
            "Unable to locate Python executable: " &
            ex.Message)

        End Try

        ' Failure is signalled by an empty string, not Nothing, and CreateStartupScript tests for
        ' both.
        Return ""

    End Function

    ' ------------------------------------------------------------
    Public Shared Function IsWebsockifyInstalled() As Boolean

        ' Stops early when the launcher is missing, so no import check is attempted.
        If Not IsPythonInstalled() Then
            Return False
        End If

        Try

            Using childProcess As Process =
            Process.Start(
                New ProcessStartInfo With {
                    .FileName = "py",
                    .Arguments = "-c ""import websockify; print('OK')""",
                    .UseShellExecute = False,
                    .CreateNoWindow = True,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = True
                })

                Dim output As String =
                    childProcess.StandardOutput.ReadToEnd()

                childProcess.StandardError.ReadToEnd()

                '
                ' Import detection should complete quickly.
                ' Never allow a misbehaving Python process
                ' to leave setup hanging indefinitely.
                '
                If Not childProcess.WaitForExit(5000) Then

                    Try
                        ' Kill can throw if the process exits in the meantime; that is ignored and
                        ' the check still reports False.
                        childProcess.Kill()
                    Catch
                    End Try

                    Return False
                End If

                ' Requires both a clean exit and the "OK" marker, so an import that fails on
                ' stderr with exit 0 still counts as missing.
                Return childProcess.ExitCode = 0 AndAlso
                       output.Contains("OK")

            End Using

        Catch ex As Exception

            SetupLogger.Write(
            "websockify detection failed: " & ex.Message)

            Return False

        End Try

    End Function

    ' ------------------------------------------------------------
    Public Shared Function InstallPython() As Boolean

        Try

            Dim installerPath As String =
                Path.Combine(
                AppContext.BaseDirectory,
                "Resources",
                "python-installer.exe")

            If Not File.Exists(installerPath) Then
                Throw New FileNotFoundException(
                "Python installer was not found.",
                installerPath)
            End If

            ' Include_pip=1 matters because InstallWebsockify installs the package through pip run
            ' by the launcher.
            Dim processInfo As New ProcessStartInfo With {
                .FileName = installerPath,
                .Arguments =
                    "/quiet " &
                    "InstallAllUsers=1 " &
                    "PrependPath=1 " &
                    "Include_pip=1 " &
                    "Include_test=0",
                .UseShellExecute = True
            }

            Using childProcess As Process =
                Process.Start(processInfo)

                childProcess.WaitForExit()

                ' A nonzero exit is thrown, caught below and logged with only its message; the
                ' caller sees False.
                If childProcess.ExitCode <> 0 Then
                    Throw New Exception(
                    "Python installer returned exit code " &
                    childProcess.ExitCode.ToString())
                End If

            End Using

            Return True

        Catch ex As Exception
            SetupLogger.Write(
            "Python installation failed: " &
            ex.Message)
            Return False
        End Try

    End Function

    ' ------------------------------------------------------------
    Public Shared Function InstallWebsockify() As Boolean

        Try

            ' Installs a pinned websockify release through the launcher's default interpreter.
            Using childProcess As Process =
                Process.Start(
                    New ProcessStartInfo With {
                        .FileName = "py",
                        .Arguments = "-m pip install websockify==0.13.0",
                        .UseShellExecute = False,
                        .CreateNoWindow = True,
                        .RedirectStandardOutput = True,
                        .RedirectStandardError = True
                    })

                ' Stderr is read alongside stdout, so neither pipe fills while the other is read.
                Dim stdErrorsRead = childProcess.StandardError.ReadToEndAsync()

                Dim stdOutput As String =
                    childProcess.StandardOutput.ReadToEnd()

                ' Result blocks until the child closes its stderr.
                Dim stdErrors As String =
                    stdErrorsRead.Result

                childProcess.WaitForExit()

                ' pip's full output is logged even when the install succeeds.
                SetupLogger.Write(stdOutput)

                If stdErrors <> "" Then
                    SetupLogger.Write(stdErrors)
                End If

                ' Success is judged only by pip's exit code.
                Return childProcess.ExitCode = 0

            End Using

        Catch ex As Exception

            SetupLogger.Write(
                "websockify installation failed: " &
                ex.Message)

            Return False

        End Try

    End Function

End Class
