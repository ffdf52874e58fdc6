' Stand-in for the Windows service manager, with only the members that UltraVNCManager calls. A
' service is registered by the file $WINDIR/Services/NAME.service holding its command line;
' NAME.pid holds the id of its process, which is also its process group.
Imports System.IO

Namespace System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        Running = 4
    End Enum

    Public Class ServiceController
        Implements IDisposable

        Public ReadOnly Property ServiceName As String

        Public Sub New(name As String)
            ServiceName = name
        End Sub

        Private Shared ReadOnly Property ServicesFolder As String
            Get
                Return Path.Combine(Environment.GetEnvironmentVariable("WINDIR"), "Services")
            End Get
        End Property

        Private ReadOnly Property PidFile As String
            Get
                Return Path.Combine(ServicesFolder, ServiceName & ".pid")
            End Get
        End Property

        Public Shared Function GetServices() As ServiceController()
            If Not Directory.Exists(ServicesFolder) Then Return New ServiceController() {}
            Return Directory.GetFiles(ServicesFolder, "*.service").
                Select(Function(file) New ServiceController(Path.GetFileNameWithoutExtension(file))).ToArray()
        End Function

        ''' <summary>The registered command line; throws as Windows does for an unknown name.</summary>
        Private Function CommandLine() As String
            Dim commandFile = Path.Combine(ServicesFolder, ServiceName & ".service")
            If Not File.Exists(commandFile) Then
                Throw New InvalidOperationException("Cannot open " & ServiceName & " service on computer '.'.")
            End If
            Return File.ReadAllText(commandFile).Trim()
        End Function

        ''' <summary>Running while the recorded process lives (a zombie has an empty command line).</summary>
        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                CommandLine()
                If File.Exists(PidFile) Then
                    Dim processCommand = "/proc/" & File.ReadAllText(PidFile).Trim() & "/cmdline"
                    If File.Exists(processCommand) AndAlso File.ReadAllText(processCommand) <> "" Then
                        Return ServiceControllerStatus.Running
                    End If
                End If
                Return ServiceControllerStatus.Stopped
            End Get
        End Property

        ''' <summary>Status is read afresh each time, so there is nothing to refresh.</summary>
        Public Sub Refresh()
        End Sub

        ''' <summary>Launches the command in a session of its own, detached from the caller's output.</summary>
        Public Sub Start()
            Using service = Process.Start(New ProcessStartInfo("/bin/sh",
                    "-c 'exec setsid " & CommandLine() & " < /dev/null > /dev/null 2>&1'") With {.UseShellExecute = False})
                File.WriteAllText(PidFile, service.Id.ToString())
            End Using
        End Sub

        Public Sub [Stop]()
            Using proc = Process.Start("/bin/sh", "-c 'kill -TERM -" & File.ReadAllText(PidFile).Trim() & "'")
                proc.WaitForExit()
            End Using
        End Sub

        Public Sub WaitForStatus(desiredStatus As ServiceControllerStatus, timeout As TimeSpan)
            Dim deadline = DateTime.UtcNow + timeout
            Do Until Status = desiredStatus
                If DateTime.UtcNow > deadline Then
                    Throw New TimeoutException("Time out has expired and the operation has not been completed.")
                End If
                Threading.Thread.Sleep(100)
            Loop
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
