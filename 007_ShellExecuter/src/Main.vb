' Hands the whole command line to the shell to open as a file or program, and returns 3 if it is
' empty, 0 if starting fails, and 1 otherwise.
Imports System.Diagnostics
Module Main

    <STAThread()> _
    Function Main() As Integer
        Dim CommandLine As String = Command()
        ' Only one leading space is removed, so any further spaces stay part of the file name.
        If CommandLine.StartsWith(" ") Then CommandLine = CommandLine.Substring(1)
        If CommandLine = "" Then Return 3

        Dim SI As New ProcessStartInfo
        SI.FileName = CommandLine
        SI.UseShellExecute = True
        Try
            Process.Start(SI)
        Catch ex As Exception
            Return 0
        End Try
        Return 1
    End Function

End Module
