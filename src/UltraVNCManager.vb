' Manages the UltraVNC server: it finds winvnc.exe in a fixed list of Program Files folders, runs
' the bundled installer silently, registers and controls the uvnc_service Windows service, and
' sets the password with createpassword.exe from the install folder. FindServerExe is the one
' lookup that installing the service, finding the folder and setting the password all depend on,
' so Install must succeed before those work. StartService needs the service that InstallService
' registers. Operations that can fail clear the shared LastError on entry and set it on failure,
' returning False instead of throwing.
Imports System.Diagnostics
Imports System.IO
Imports System.ServiceProcess

Public Class UltraVNCManager

    ''' <summary>
    ''' Shared by every caller, so it holds only the message of the most recent operation that set
    ''' it. Read it right after a False result, before another call resets it.
    ''' </summary>
    Public Shared Property LastError As String = ""

    ' ------------------------------------------------------------
    ' Locates winvnc.exe in the expected UltraVNC installation
    ' folders.
    ' ------------------------------------------------------------
    Public Shared Function FindServerExe() As String

        Dim pf =
        Environment.GetFolderPath(
            Environment.SpecialFolder.ProgramFiles)

        Dim pf86 =
        Environment.GetFolderPath(
            Environment.SpecialFolder.ProgramFilesX86)

        ' The first existing path wins, so 64-bit Program Files locations are tried before x86
        ' ones. In a 32-bit process ProgramFiles already resolves to the x86 folder, so both
        ' halves name the same places.
        Dim possiblePaths =
        {
            Path.Combine(pf, "uvnc", "UltraVNC", "winvnc.exe"),
            Path.Combine(pf, "uvnc bvba", "UltraVNC", "winvnc.exe"),
            Path.Combine(pf, "UltraVNC", "winvnc.exe"),
            Path.Combine(pf86, "uvnc", "UltraVNC", "winvnc.exe"),
            Path.Combine(pf86, "uvnc bvba", "UltraVNC", "winvnc.exe"),
            Path.Combine(pf86, "UltraVNC", "winvnc.exe")
        }

        For Each candidatePath As String In possiblePaths
            If File.Exists(candidatePath) Then
                Return candidatePath
            End If
        Next

        ' Signals "not found" with Nothing rather than an empty string; callers test with IsNot
        ' Nothing or IsNullOrWhiteSpace.
        Return Nothing

    End Function

    ' ------------------------------------------------------------
    Public Shared Function IsInstalled() As Boolean
        Return FindServerExe() IsNot Nothing
    End Function

    ' ------------------------------------------------------------
    ' Registers UltraVNC as a Windows service.
    '
    ' The newer unified UltraVNC installer may not create
    ' uvnc_service automatically on every deployment. Therefore,
    ' the setup application attempts to register the service
    ' explicitly using:
    '
    '     winvnc.exe -install
    ' ------------------------------------------------------------
    Public Shared Function InstallService() As Boolean

        Try

            LastError = ""

            Dim exePath As String = FindServerExe()

            If String.IsNullOrWhiteSpace(exePath) Then
                LastError = "winvnc.exe could not be located."
                Return False
            End If

            Dim psi As New ProcessStartInfo()

            psi.FileName = exePath
            psi.Arguments = "-install"
            ' Shell execute lets Windows raise an elevation prompt if the executable demands one,
            ' which a non-shell start cannot do.
            psi.UseShellExecute = True
            psi.WorkingDirectory = Path.GetDirectoryName(exePath)

            Using childProcess As Process = Process.Start(psi)
                ' The exit code is not examined; success is judged only by whether the service
                ' exists afterwards.
                childProcess.WaitForExit()
            End Using

            ' A fixed one-second pause before the service list is queried.
            System.Threading.Thread.Sleep(1000)

            If IsServiceInstalled() Then
                SetupLogger.Write(
                    "UltraVNC service installed successfully.")

                Return True
            End If

            ' Reached when the command ran but no uvnc_service exists. Execution then falls out of
            ' the Try to the final Return False.
            LastError =
            "UltraVNC service installation command completed, but " &
            "the service was not detected."

        Catch ex As Exception

            LastError = ex.Message

            SetupLogger.Write(
                "UltraVNC service installation failed: " &
                ex.ToString())

        End Try

        Return False

    End Function

    ' ------------------------------------------------------------
    ' Returns the folder in which UltraVNC is installed.
    ' ------------------------------------------------------------
    Public Shared Function GetInstallFolder() As String

        Dim exePath As String = FindServerExe()

        If String.IsNullOrWhiteSpace(exePath) Then
            Return Nothing
        End If

        Return Path.GetDirectoryName(exePath)

    End Function

    ' ------------------------------------------------------------
    ' Checks whether the uvnc_service Windows service exists.
    ' ------------------------------------------------------------
    Public Shared Function IsServiceInstalled() As Boolean

        Try

            ' Enumerates every installed service. The name comparison ignores case, so a service
            ' registered as UVNC_Service also counts.
            Dim services =
                System.ServiceProcess.ServiceController.GetServices()

            For Each service In services

                If service.ServiceName.Equals(
                "uvnc_service",
                StringComparison.OrdinalIgnoreCase) Then

                    Return True

                End If

            Next

        Catch ex As Exception

            ' An enumeration failure is logged and treated as "not installed"; LastError is left
            ' alone.
            SetupLogger.Write(
            "UltraVNC service detection failed: " & ex.ToString())

        End Try

        Return False

    End Function

    ' ------------------------------------------------------------
    Public Shared Function IsServiceRunning() As Boolean

        Try

            ' Reading Status throws when no service of that name exists. The Catch turns that into
            ' False, so "not installed" and "not running" look alike to callers.
            Using svc As New ServiceController("uvnc_service")
                Return svc.Status = ServiceControllerStatus.Running
            End Using

        Catch
            Return False
        End Try

    End Function

    ' ------------------------------------------------------------
    ' Silently installs UltraVNC from the embedded installer.
    ' ------------------------------------------------------------
    Public Shared Function Install() As Boolean

        Try
            LastError = ""

            Dim installerPath As String =
                Path.Combine(
                    AppContext.BaseDirectory,
                    "Resources",
                    "ultravnc-installer.exe")

            If Not File.Exists(installerPath) Then
                Throw New FileNotFoundException(
                    "UltraVNC installer was not found.",
                    installerPath)
            End If

            Dim processInfo As New ProcessStartInfo With {
                .FileName = installerPath,
                .Arguments = "/VERYSILENT /NORESTART",
                .UseShellExecute = True
            }

            Using childProcess As Process =
                Process.Start(processInfo)

                ' Blocks until the installer process exits, with no timeout.
                childProcess.WaitForExit()

                ' A nonzero exit is thrown and caught below. For example, an exit code of 2 leaves
                ' LastError as "UltraVNC installer returned exit code 2".
                If childProcess.ExitCode <> 0 Then
                    Throw New Exception(
                        "UltraVNC installer returned exit code " &
                        childProcess.ExitCode.ToString())
                End If

            End Using

            ' A zero exit code is not enough on its own; winvnc.exe must also be found afterwards.
            Dim installedPath As String =
                FindServerExe()

            If installedPath IsNot Nothing Then
                SetupLogger.Write(
                    "UltraVNC detected at: " &
                    installedPath)

                Return True
            End If

            LastError =
                "UltraVNC installer completed, but winvnc.exe could not be located."

            SetupLogger.Write(LastError)

            Return False

        Catch ex As Exception
            LastError = ex.Message

            SetupLogger.Write(
                "UltraVNC installation failed: " & ex.ToString())

            Return False
        End Try

    End Function

    ' ------------------------------------------------------------
    ' Configures the VNC password using UltraVNC's hashing utility.
    ' ------------------------------------------------------------
    Public Shared Function SetPassword(
        ByVal password As String) As Boolean

        Try
            LastError = ""

            Dim installFolder As String =
                GetInstallFolder()

            ' GetInstallFolder returns Nothing when winvnc.exe cannot be found, which stops the
            ' method here.
            If String.IsNullOrWhiteSpace(
               installFolder) Then

                LastError =
                    "UltraVNC installation folder could not be located."

                Return False
            End If

            Dim createPasswordPath As String =
                Path.Combine(
                    installFolder,
                    "createpassword.exe")

            If Not File.Exists(createPasswordPath) Then

                LastError =
                    "createpassword.exe was not found at: " &
                    createPasswordPath

                Return False
            End If

            ' The password is sent as a single quoted argument built by QuoteArgument, so spaces
            ' and quotes in it reach the tool as one argument. A non-shell start is needed for the
            ' stream redirection.
            Dim processInfo As New ProcessStartInfo With {
                .FileName = createPasswordPath,
                .Arguments = QuoteArgument(password),
                .WorkingDirectory = installFolder,
                .UseShellExecute = False,
                .CreateNoWindow = True,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True
            }

            Using childProcess As Process =
                Process.Start(processInfo)

                childProcess.WaitForExit()

                ' A nonzero exit sets LastError and returns False without writing to the log.
                If childProcess.ExitCode <> 0 Then
                    LastError =
                        "createpassword.exe returned exit code " &
                        childProcess.ExitCode.ToString()

                    Return False
                End If

            End Using

            SetupLogger.Write(
                "UltraVNC password configured successfully.")

            Return True

        Catch ex As Exception
            LastError = ex.Message

            SetupLogger.Write(
                "UltraVNC password configuration failed: " &
                ex.ToString())

            Return False
        End Try

    End Function

    ' ------------------------------------------------------------
    Private Shared Function QuoteArgument(
    ByVal value As String) As String
        ' Wraps the value in quotes and escapes embedded quotes, doubling the backslashes that
        ' come before a quote or the closing quote. For example, ab"c becomes "ab\"c" and ab\
        ' becomes "ab\\".
        Dim escaped As String =
            Text.RegularExpressions.Regex.Replace(value, "(\\*)""", "$1$1\""")

        ' The backslashes before each quote are doubled and the quote is escaped. For example,
        ' a\"b becomes "a\\\"b". An empty password yields "", which passes an empty argument.
        Return """" &
               Text.RegularExpressions.Regex.Replace(escaped, "(\\+)$", "$1$1") &
               """"
    End Function

    ' ------------------------------------------------------------
    ' Starts the uvnc_service Windows service if it is installed.
    ' ------------------------------------------------------------
    Public Shared Function StartService() As Boolean

        Try

            LastError = ""

            Using service As New ServiceController(
                "uvnc_service")

                service.Refresh()

                ' A service that is already running returns True at once and leaves LastError
                ' empty.
                If service.Status =
                   ServiceControllerStatus.Running Then

                    Return True
                End If

                ' Start throws when the service does not exist; the Catch records that in
                ' LastError.
                service.Start()

                ' WaitForStatus throws a timeout exception after 10 seconds, so a slow start ends
                ' in the Catch rather than in the status comparison below.
                service.WaitForStatus(
                    ServiceControllerStatus.Running,
                    TimeSpan.FromSeconds(10))

                service.Refresh()

                Return service.Status =
                       ServiceControllerStatus.Running
            End Using

        Catch ex As Exception

            LastError = ex.Message

            SetupLogger.Write(
                "UltraVNC service start failed: " &
                ex.ToString())

            Return False
        End Try

    End Function

    ' ------------------------------------------------------------
    ' Stops the uvnc_service Windows service if it is installed.
    ' ------------------------------------------------------------
    Public Shared Function StopService() As Boolean

        Try

            LastError = ""

            Using service As New ServiceController(
                "uvnc_service")

                service.Refresh()

                ' A service that is already stopped counts as success without any call to Stop.
                If service.Status =
                   ServiceControllerStatus.Stopped Then

                    Return True
                End If

                service.Stop()

                ' As in StartService, a stop taking longer than 10 seconds throws and is reported
                ' through the Catch.
                service.WaitForStatus(
                    ServiceControllerStatus.Stopped,
                    TimeSpan.FromSeconds(10))

                service.Refresh()

                Return service.Status =
                       ServiceControllerStatus.Stopped
            End Using

        Catch ex As Exception

            LastError = ex.Message

            SetupLogger.Write(
                "UltraVNC service stop failed: " &
                ex.ToString())

            Return False
        End Try

    End Function

End Class
