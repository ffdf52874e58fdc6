' Appends timestamped lines to a setup log file in a machine-wide folder under common application
' data; the other managers call Write to record progress and failures.
Imports System.IO

Public Class SetupLogger

    Private Shared ReadOnly LogFolder As String =
        Path.Combine(
            Environment.GetFolderPath(
                Environment.SpecialFolder.CommonApplicationData),
            "PribeRio")

    Private Shared ReadOnly LogFile As String =
        Path.Combine(
            LogFolder,
            "setup.log")

    ' ------------------------------------------------------------
    Public Shared Sub Write(ByVal message As String)

        Try

            ' Checked on every call, so logging still works if the folder is removed between
            ' writes.
            If Not Directory.Exists(LogFolder) Then
                Directory.CreateDirectory(LogFolder)
            End If

            ' Uses local time with 24-hour clock and second precision, followed by " - " and the
            ' message.
            Dim line As String =
                DateTime.Now.ToString(
                    "yyyy-MM-dd HH:mm:ss") &
                " - " &
                message

            ' Opens, appends and closes the file on each call, creating it if it does not exist.
            File.AppendAllText(
                LogFile,
                line & Environment.NewLine)

        Catch

            ' Logging must never interrupt setup.

        End Try

    End Sub

End Class
