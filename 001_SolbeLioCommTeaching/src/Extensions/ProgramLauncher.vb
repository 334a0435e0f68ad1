Imports System.Runtime.InteropServices

Namespace Extensions
    ''' <summary>
    ''' Starts programs and documents. Documents and addresses are handed to ShellExecuter.exe (beside
    ''' this assembly), which opens them with the shell, so that a service can open them in the
    ''' session and with the file associations of a logged-on user. LaunchAndControl starts a program
    ''' and watches it: it is restarted when asked, otherwise the caller is told when it exits.
    ''' </summary>
    Public Class ProgramLauncher
        Public Delegate Sub ProgramExitedDelegate()

        Private Controlled As Process
        Private ControlRestart As Boolean
        Private ControlCallback As ProgramExitedDelegate
        Private ControlStart As ProcessStartInfo
        Private ControlToken As IntPtr

        ''' <summary>
        ''' Opens an address in the default browser.
        ''' </summary>
        Public Shared Sub ShowURL(ByVal Url As String)
            ShellExecute(Nothing, Url, "", "", False)
        End Sub

        ''' <summary>
        ''' Opens File (with Params, in Dir) through ShellExecuter.exe, as the user of UserToken
        ''' (an IntPtr) or, when it is Nothing, as the current user. With Wait the call returns whether
        ''' the shell could open it (ShellExecuter exits with 1); otherwise it returns True at once.
        ''' </summary>
        Public Shared Function ShellExecute(ByVal UserToken As Object, ByVal File As String, ByVal Params As String, ByVal Dir As String, ByVal Wait As Boolean) As Boolean
            Dim Executer As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ProgramLauncher).Assembly.Location), "ShellExecuter.exe")
            Dim Line As String = File
            If Params <> "" Then Line &= " " & Params
            Dim Info As New ProcessStartInfo(Executer, Line) With {.UseShellExecute = False}
            If Dir <> "" Then Info.WorkingDirectory = Dir
            Dim Started As Process = Start(Info, If(UserToken Is Nothing, IntPtr.Zero, CType(UserToken, IntPtr)))
            If Not Wait Then Return True
            Started.WaitForExit()
            Return Started.ExitCode = 1
        End Function

        ''' <summary>
        ''' Starts Path with Args in WorkDir as the user of UserToken (IntPtr.Zero: the current user)
        ''' and keeps control of it until StopControl: when it exits it is started again if Restart,
        ''' else OnExit is called.
        ''' </summary>
        Public Sub LaunchAndControl(ByVal UserToken As IntPtr, ByVal Path As String, ByVal WorkDir As String, ByVal Args As String, ByVal Restart As Boolean, ByVal OnExit As ProgramExitedDelegate)
            StopControl()
            ControlStart = New ProcessStartInfo(Path, Args) With {.UseShellExecute = False}
            If WorkDir <> "" Then ControlStart.WorkingDirectory = WorkDir
            ControlToken = UserToken
            ControlRestart = Restart
            ControlCallback = OnExit
            Watch()
        End Sub

        ''' <summary>
        ''' Releases the controlled program: it keeps running, but is no longer restarted or reported.
        ''' </summary>
        Public Sub StopControl()
            Dim Old As Process = Controlled
            Controlled = Nothing
            If Old IsNot Nothing Then RemoveHandler Old.Exited, AddressOf ControlledExited
        End Sub

        Private Sub Watch()
            Controlled = Start(ControlStart, ControlToken)
            Controlled.EnableRaisingEvents = True
            AddHandler Controlled.Exited, AddressOf ControlledExited
            If Controlled.HasExited Then ControlledExited(Controlled, EventArgs.Empty)
        End Sub

        Private Sub ControlledExited(ByVal sender As Object, ByVal e As EventArgs)
            If sender IsNot Controlled Then Exit Sub
            RemoveHandler Controlled.Exited, AddressOf ControlledExited
            If ControlRestart Then
                Watch()
            Else
                Controlled = Nothing
                If ControlCallback IsNot Nothing Then ControlCallback.Invoke()
            End If
        End Sub

#Region " Start as another user "
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
        Private Structure STARTUPINFO
            Public cb As Integer
            Public lpReserved, lpDesktop, lpTitle As String
            Public dwX, dwY, dwXSize, dwYSize, dwXCountChars, dwYCountChars, dwFillAttribute, dwFlags As Integer
            Public wShowWindow, cbReserved2 As Short
            Public lpReserved2, hStdInput, hStdOutput, hStdError As IntPtr
        End Structure

        <StructLayout(LayoutKind.Sequential)> _
        Private Structure PROCESS_INFORMATION
            Public hProcess, hThread As IntPtr
            Public dwProcessId, dwThreadId As Integer
        End Structure

        Private Declare Unicode Function CreateProcessAsUser Lib "advapi32.dll" Alias "CreateProcessAsUserW" (ByVal hToken As IntPtr, ByVal lpApplicationName As String, ByVal lpCommandLine As System.Text.StringBuilder, ByVal lpProcessAttributes As IntPtr, ByVal lpThreadAttributes As IntPtr, ByVal bInheritHandles As Boolean, ByVal dwCreationFlags As Integer, ByVal lpEnvironment As IntPtr, ByVal lpCurrentDirectory As String, ByRef lpStartupInfo As STARTUPINFO, ByRef lpProcessInformation As PROCESS_INFORMATION) As Boolean
        Private Declare Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Boolean

        ''' <summary>
        ''' Starts Info as the current user, or with a token in that user's interactive desktop.
        ''' </summary>
        Private Shared Function Start(ByVal Info As ProcessStartInfo, ByVal UserToken As IntPtr) As Process
            If UserToken = IntPtr.Zero Then Return Process.Start(Info)
            Dim SI As New STARTUPINFO With {.lpDesktop = "winsta0\default"}
            SI.cb = Marshal.SizeOf(SI)
            Dim PI As PROCESS_INFORMATION
            Dim CommandLine As New System.Text.StringBuilder("""" & Info.FileName & """ " & Info.Arguments)
            Dim Dir As String = If(Info.WorkingDirectory = "", Nothing, Info.WorkingDirectory)
            If Not CreateProcessAsUser(UserToken, Nothing, CommandLine, IntPtr.Zero, IntPtr.Zero, False, 0, IntPtr.Zero, Dir, SI, PI) Then
                Throw New System.ComponentModel.Win32Exception()
            End If
            CloseHandle(PI.hThread)
            CloseHandle(PI.hProcess)
            Return Process.GetProcessById(PI.dwProcessId)
        End Function
#End Region
    End Class
End Namespace
