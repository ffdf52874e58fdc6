Imports System.Diagnostics
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading

Public Class WebGatewayManager

    ''' <summary>
    ''' The scheduled task that runs the gateway script. Every schtasks call here names it.
    ''' </summary>
    Private Const TaskName As String =
    "SYTERIA noVNC Web Gateway"

    ''' <summary>
    ''' The same folder as NoVNCManager's install root, computed separately here, so the two must
    ''' stay in step.
    ''' </summary>
    Private Shared ReadOnly SYTERIAFolder As String =
    Path.Combine(
        Environment.GetFolderPath(
            Environment.SpecialFolder.CommonApplicationData),
        "SYTERIA noVNC")

    ''' <summary>
    ''' The script's path contains a space, which is why the task command below wraps it in escaped
    ''' quotes.
    ''' </summary>
    Private Shared ReadOnly ScriptPath As String =
    Path.Combine(
        SYTERIAFolder,
        "StartGateway.cmd")

    Public Shared Property LastError As String = ""

    ' ------------------------------------------------------------
    Public Shared Function CreateStartupScript() As Boolean

        Try

            LastError = ""

            Directory.CreateDirectory(SYTERIAFolder)

            ' Rebuilt here instead of calling NoVNCManager.GetWebFolder; it resolves to the same
            ' folder only while both path definitions match.
            Dim noVncRoot As String =
            Path.Combine(SYTERIAFolder, "noVNC")

            Dim pythonPath As String =
            WebsockifyManager.GetPythonPath()

            ' GetPythonPath returns an empty string on failure, so this single test catches that
            ' as well as a path that has since vanished.
            If String.IsNullOrWhiteSpace(pythonPath) OrElse
           Not File.Exists(pythonPath) Then

                Throw New Exception(
                "Unable to locate the Python executable.")

            End If

            Dim script As String =
            "@echo off" &
            Environment.NewLine &
            """" & pythonPath & """" &
            " -m websockify --web """ &
            noVncRoot &
            """ 6080 127.0.0.1:5900" &
            Environment.NewLine

            ' Overwrites any earlier script, so a new Python location is picked up each time the
            ' task is installed.
            File.WriteAllText(
            ScriptPath,
            script)

            SetupLogger.Write(
            "Web gateway startup script created using Python: " &
            pythonPath)

            Return True

        Catch ex As Exception

            LastError = ex.Message

            SetupLogger.Write(
            "Unable to create web gateway startup script: " &
            ex.ToString())

            Return False

        End Try

    End Function

    ' ------------------------------------------------------------
    Public Shared Function InstallStartupTask() As Boolean

        Try

            LastError = ""

            ' CreateStartupScript has already set LastError and logged the cause.
            If Not CreateStartupScript() Then
                Return False
            End If

            ' /F replaces an existing task of the same name. ONSTART with SYSTEM runs the task at
            ' boot without a signed-in user. The escaped inner quotes keep the script path, which
            ' contains a space, together as one /TR value. For example: /TR
            ' "\"C:\ProgramData\SYTERIA noVNC\StartGateway.cmd\"".
            Dim arguments As String =
            "/Create /F /TN """ & TaskName & """ " &
            "/SC ONSTART " &
            "/RU SYSTEM " &
            "/RL HIGHEST " &
            "/TR ""\""" & ScriptPath & "\"""""

            Using childProcess As Process =
            Process.Start(
                New ProcessStartInfo With {
                    .FileName = "schtasks.exe",
                    .Arguments = arguments,
                    .UseShellExecute = False,
                    .CreateNoWindow = True,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = True
                })

                Dim output As String =
                childProcess.StandardOutput.ReadToEnd()

                Dim errors As String =
                childProcess.StandardError.ReadToEnd()

                childProcess.WaitForExit()

                If childProcess.ExitCode <> 0 Then

                    ' Prefers the text schtasks wrote to stderr and falls back to stdout when
                    ' stderr is blank.
                    LastError =
                    If(String.IsNullOrWhiteSpace(errors),
                       output,
                       errors)

                    SetupLogger.Write(
                    "Scheduled task creation failed: " &
                    LastError)

                    Return False

                End If

            End Using

            SetupLogger.Write(
            "SYTERIA noVNC startup task installed.")

            Return True

        Catch ex As Exception

            LastError = ex.Message

            SetupLogger.Write(
            "Startup task installation failed: " &
            ex.ToString())

            Return False

        End Try

    End Function

    ' ------------------------------------------------------------
    Public Shared Function StartGateway() As Boolean

        Try

            LastError = ""

            ' /Run only asks Task Scheduler to start the task and returns. A zero exit code does
            ' not mean the gateway is listening, which is why the port is polled afterwards.
            Using childProcess As Process =
            Process.Start(
                New ProcessStartInfo With {
                    .FileName = "schtasks.exe",
                    .Arguments =
                        "/Run " &
                        "/TN """ & TaskName & """",
                    .UseShellExecute = False,
                    .CreateNoWindow = True,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = True
                })

                Dim output As String =
                childProcess.StandardOutput.ReadToEnd()

                Dim errors As String =
                childProcess.StandardError.ReadToEnd()

                childProcess.WaitForExit()

                If childProcess.ExitCode <> 0 Then

                    LastError =
                    If(String.IsNullOrWhiteSpace(errors),
                       output,
                       errors)

                    SetupLogger.Write(
                    "Unable to launch Web Gateway task: " &
                    LastError)

                    Return False

                End If

            End Using

            ' Makes up to 10 probes 500 ms apart. Each probe may wait up to 2 seconds for a
            ' connection, so the worst case is about 10 × 2.5 = 25 seconds; a refused connection
            ' returns much faster.
            For attempt = 1 To 10

                System.Threading.Thread.Sleep(500)

                If IsGatewayRunning() Then

                    SetupLogger.Write(
                    "SYTERIA noVNC Web Gateway started successfully.")

                    Return True

                End If

            Next

            LastError =
            "The startup task was launched, but the Web Gateway " &
            "did not begin listening on port 6080."

            SetupLogger.Write(LastError)

            Return False

        Catch ex As Exception

            LastError = ex.Message

            SetupLogger.Write(
            "Web Gateway startup failed: " &
            ex.ToString())

            Return False

        End Try

    End Function

    ' ------------------------------------------------------------

    Public Shared Function IsStartupTaskInstalled() As Boolean

        Try

            ' The task name contains spaces, so it is quoted as in the other schtasks calls.
            Dim processInfo As New ProcessStartInfo With {
                .FileName = "schtasks.exe",
                .Arguments = "/Query /TN """ & TaskName & """",
                .UseShellExecute = False,
                .CreateNoWindow = True,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True
            }

            Using childProcess As Process =
                Process.Start(processInfo)

                ' Both streams are drained even though their text is unused; only the exit code
                ' matters, and 0 means the task exists.
                childProcess.StandardOutput.ReadToEnd()
                childProcess.StandardError.ReadToEnd()

                childProcess.WaitForExit()

                Return childProcess.ExitCode = 0

            End Using

        Catch

            Return False

        End Try

    End Function

    ' ------------------------------------------------------------

    Public Shared Function IsGatewayRunning() As Boolean

        Try

            Using client As New TcpClient

                ' BeginConnect with a timed wait limits the probe to 2 seconds, since
                ' TcpClient.Connect takes no timeout.
                Dim result As IAsyncResult =
                    client.BeginConnect(
                        "127.0.0.1",
                        6080,
                        Nothing,
                        Nothing)

                Dim completed As Boolean =
                    result.AsyncWaitHandle.WaitOne(
                        TimeSpan.FromSeconds(2))

                ' On timeout the pending attempt is abandoned when the Using block disposes the
                ' client.
                If Not completed Then
                    Return False
                End If

                ' EndConnect throws when the connection was refused; the Catch turns that into
                ' False.
                client.EndConnect(result)

                Return client.Connected

            End Using

        Catch

            Return False

        End Try

    End Function

End Class
