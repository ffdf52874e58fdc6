' Installs the bundled noVNC web client by extracting a zip from the application's Resources
' folder into a fixed machine-wide folder under common application data, and reports whether it is
' present. Presence is judged only by vnc.html sitting directly in that folder. Install ends by
' calling IsInstalled, so the layout fix-up after extraction decides whether it succeeds.
' GetWebFolder gives out the same folder for the gateway to serve. Failures are logged through
' SetupLogger and returned as False rather than thrown.
Imports System.IO
Imports System.IO.Compression

Public Class NoVNCManager

    ''' <summary>
    ''' Lives under CommonApplicationData, so it is shared by all users. WebGatewayManager builds
    ''' the same folder path on its own, so a change here must be matched there.
    ''' </summary>
    Private Shared ReadOnly InstallRoot As String =
        Path.Combine(
            Environment.GetFolderPath(
                Environment.SpecialFolder.CommonApplicationData),
            "SYTERIA noVNC")

    Private Shared ReadOnly NoVNCFolder As String =
        Path.Combine(InstallRoot, "noVNC")

    ' ------------------------------------------------------------
    Public Shared Function IsInstalled() As Boolean

        ' Any exception from the check is logged and reported as not installed, so callers only
        ' ever see a Boolean.
        Try
            Return File.Exists(
                Path.Combine(NoVNCFolder, "vnc.html"))
        Catch ex As Exception
            SetupLogger.Write(
                "noVNC detection failed: " & ex.Message)
            Return False
        End Try

    End Function

    ' ------------------------------------------------------------
    Public Shared Function Install() As Boolean

        Try
            Dim zipPath As String =
                Path.Combine(
                    AppContext.BaseDirectory,
                    "Resources",
                    "novnc.zip")

            ' Checked before anything is deleted, so a missing package leaves an existing
            ' installation untouched.
            If Not File.Exists(zipPath) Then
                Throw New FileNotFoundException(
                    "noVNC package was not found.",
                    zipPath)
            End If

            '
            ' Remove any existing installation.
            '
            If Directory.Exists(NoVNCFolder) Then
                ' The recursive delete clears stale files. ExtractToDirectory throws if a target
                ' file already exists, so without this step a reinstall over old files would fail.
                Directory.Delete(NoVNCFolder, True)
            End If

            Directory.CreateDirectory(NoVNCFolder)

            ZipFile.ExtractToDirectory(
                zipPath,
                NoVNCFolder)

            '
            ' Release archives often contain a nested folder
            ' such as noVNC-1.6.0. Normalize the layout so that
            ' vnc.html resides directly under NoVNCFolder.
            '
            If Not File.Exists(
                Path.Combine(NoVNCFolder, "vnc.html")) Then

                ' With exactly one child folder, its contents are lifted up one level. For
                ' example, an archive holding X/vnc.html leaves one child, X, whose files and
                ' folders move into NoVNCFolder. With zero or several children nothing moves, and
                ' the final IsInstalled check reports failure.
                Dim childDirectories As String() =
                    Directory.GetDirectories(NoVNCFolder)

                If childDirectories.Length = 1 Then

                    Dim nestedFolder As String =
                        childDirectories(0)

                    '
                    ' Move files from the nested folder.
                    '
                    For Each filePath As String In Directory.GetFiles(nestedFolder)

                        Dim destinationFile As String =
                            Path.Combine(
                                NoVNCFolder,
                                Path.GetFileName(filePath))

                        ' File.Move throws if the destination already exists. That exception lands
                        ' in the Catch below, and Install returns False with a partly moved
                        ' layout.
                        File.Move(filePath, destinationFile)
                    Next

                    '
                    ' Move subdirectories from the nested folder.
                    '
                    For Each directoryPath As String In Directory.GetDirectories(nestedFolder)

                        Dim destinationDirectory As String =
                            Path.Combine(
                                NoVNCFolder,
                                Path.GetFileName(directoryPath))

                        Directory.Move(directoryPath, destinationDirectory)
                    Next

                    '
                    ' Remove the now empty nested folder.
                    '
                    Directory.Delete(nestedFolder)

                End If

            End If

            ' Re-checks rather than returning True, so an archive without vnc.html at either level
            ' is reported as a failed install.
            Return IsInstalled()

        Catch ex As Exception

            ' Logs the full exception text, including the stack trace, rather than only the
            ' message.
            SetupLogger.Write(
                "noVNC installation failed: " &
                ex.ToString())

            Return False

        End Try

    End Function

    ' ------------------------------------------------------------
    ' Supplies the web root folder that websockify should serve.
    ' ------------------------------------------------------------
    Public Shared Function GetWebFolder() As String
        ' Returns the path whether or not Install has run; callers must check IsInstalled
        ' themselves.
        Return NoVNCFolder
    End Function

End Class
