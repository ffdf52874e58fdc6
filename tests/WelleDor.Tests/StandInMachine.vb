Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh stand-in machine for one test: its own WINDIR, first on PATH with stubs/bin after it,
''' a working folder that plays Program Files, and no noVNC folder under ProgramData. Disposing
''' it ends the process groups whose ids the stand-ins kept under WINDIR.
''' </summary>
Public NotInheritable Class StandInMachine
    Implements IDisposable

    Public ReadOnly WindowsFolder As String
    ''' <summary>
    ''' A unique temp root per machine keeps tests from sharing files.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "welledor-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' PATH and the working folder are captured at construction so that Dispose can restore them.
    ''' </summary>
    Private ReadOnly OldPath As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly OldDirectory As String = Environment.CurrentDirectory
    Private ReadOnly LogFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PribeRio", "setup.log")
    ''' <summary>
    ''' Recording the log's length at creation lets NewLogText skip older entries. For a 1200-byte
    ''' log, reading starts at byte 1200; with no log, it starts at 0.
    ''' </summary>
    Private ReadOnly LogStart As Long = If(File.Exists(LogFile), New FileInfo(LogFile).Length, 0)

    Public Sub New()
        WindowsFolder = Directory.CreateDirectory(Path.Combine(Root, "Windows")).FullName
        Dim programFiles = Directory.CreateDirectory(Path.Combine(Root, "Program Files")).FullName
        Dim repository As String = AppContext.BaseDirectory
        ' Walks up from the test output folder until a folder containing stubs/bin is found.
        Do Until Directory.Exists(Path.Combine(repository, "stubs", "bin"))
            repository = Path.GetDirectoryName(repository)
        Loop
        Environment.SetEnvironmentVariable("WINDIR", WindowsFolder)
        ' WINDIR comes before stubs/bin, so files placed there, such as py, take precedence. The
        ' ':' separator is the Unix one.
        Environment.SetEnvironmentVariable("PATH", WindowsFolder & ":" & Path.Combine(repository, "stubs", "bin") & ":" & OldPath)
        Environment.CurrentDirectory = programFiles
        ' Deleting the parent of the web folder makes every test begin with noVNC absent.
        Dim noVncRoot = Path.GetDirectoryName(NoVNCManager.GetWebFolder())
        If Directory.Exists(noVncRoot) Then Directory.Delete(noVncRoot, True)
    End Sub

    ''' <summary>The lines that setup.log gained since this machine was made.</summary>
    Public Function NewLogText() As String
        ' FileShare.ReadWrite lets the open succeed while another handle still has the log open
        ' for writing.
        Using stream As New FileStream(LogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), reader As New StreamReader(stream)
            stream.Seek(LogStart, SeekOrigin.Begin)
            Return reader.ReadToEnd()
        End Using
    End Function

    Public Shared Sub AssertInOrder(text As String, ParamArray parts As String())
        Dim position = 0
        For Each part In parts
            ' Each search starts after the previous match. For "a b a" with parts "b" and "a", b
            ' is found at 2, position becomes 3, and a is found at 4.
            Dim found = text.IndexOf(part, position, StringComparison.Ordinal)
            Assert.True(found >= 0, "Missing after position " & position & ": " & part & Environment.NewLine & text)
            position = found + part.Length
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each pidFile In Directory.GetFiles(WindowsFolder, "*.pid", SearchOption.AllDirectories)
            ' A negative id makes kill signal the whole process group, which the stub's setsid
            ' made equal to the recorded pid.
            Using kill = Process.Start("/bin/sh", "-c 'kill -KILL -" & File.ReadAllText(pidFile).Trim() & "'")
                kill.WaitForExit()
            End Using
        Next
        Environment.CurrentDirectory = OldDirectory
        Environment.SetEnvironmentVariable("PATH", OldPath)
        Environment.SetEnvironmentVariable("WINDIR", Nothing)
        ' The root goes last, after the working folder has moved out of it.
        Directory.Delete(Root, True)
    End Sub

End Class
