Imports System.IO
Imports Xunit

Public Class ShellExecuterTests

    Private Shared Function Run(ByVal Arguments As String) As Integer
        Dim Exe As String = Path.Combine(Path.GetDirectoryName(GetType(ShellExecuterTests).Assembly.Location), "ShellExecuter.exe")
        Dim SI As New ProcessStartInfo("mono", """" & Exe & """ " & Arguments)
        SI.UseShellExecute = False
        Dim P As Process = Process.Start(SI)
        P.WaitForExit(30000)
        Return P.ExitCode
    End Function

    <Fact>
    Public Sub EmptyCommandLineGivesThree()
        Assert.Equal(3, Run(""))
    End Sub

    <Fact>
    Public Sub OpensWhatItIsGiven()
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "se" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        Dim Script As String = Path.Combine(Dir, "run.sh")
        Dim Marker As String = Path.Combine(Dir, "done")
        File.WriteAllText(Script, "#!/bin/sh" & vbLf & "touch '" & Marker & "'" & vbLf)
        Process.Start("chmod", "+x '" & Script & "'").WaitForExit()

        Assert.Equal(1, Run(Script))
        Dim Waited As Integer
        While Not File.Exists(Marker) AndAlso Waited < 100
            Threading.Thread.Sleep(100) : Waited += 1
        End While
        Assert.True(File.Exists(Marker))
    End Sub

    <Fact>
    Public Sub FailureGivesZero()
        Assert.Equal(0, Run(Path.Combine(Path.GetTempPath(), "missing" & Guid.NewGuid.ToString("N"))))
    End Sub

End Class
