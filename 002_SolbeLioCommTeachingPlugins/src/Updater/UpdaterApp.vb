Imports System.Threading

Namespace Updater
    ''' <summary>
    ''' Installs a Windows Installer patch (.msp) of this product in the background.
    ''' </summary>
    Public NotInheritable Class UpdaterApp

        ''' <summary>
        ''' Called when the installation has ended, on the thread that started it when that thread runs a
        ''' message loop.
        ''' </summary>
        Public Delegate Sub Ready()

        Public Shared Sub InstallUpdate(ByVal PatchFile As String, ByVal Silent As Boolean, ByVal Done As Ready)
            Dim Caller As SynchronizationContext = SynchronizationContext.Current
            Dim Worker As New Thread(Sub()
                                         Try
                                             If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                                                 Process.Start("msiexec", "/p """ & PatchFile & """" & If(Silent, " /qn", "")).WaitForExit()
                                             Else
                                                 WindowsInstaller.Installer.ApplyPatch(PatchFile, CommBase.Localization.GetMsiProductCode, Silent)
                                             End If
                                         Catch ex As Exception
                                             ' A patch that cannot be installed leaves the version as it was.
                                         End Try
                                         If Done Is Nothing Then Return
                                         If Caller Is Nothing Then Done() Else Caller.Post(Sub(State) Done(), Nothing)
                                     End Sub)
            Worker.IsBackground = True
            Worker.Start()
        End Sub
    End Class
End Namespace
