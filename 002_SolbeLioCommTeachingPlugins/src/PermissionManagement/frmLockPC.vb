' Locks the local computer and stops its input. Start can hide the taskbar and the mouse cursor,
' and it always installs keyboard and mouse hooks through the input detection object. Closing is
' never cancelled. When Windows asks to end the session, the form disposes itself and answers yes.
Namespace PermissionManagement
Partial Friend NotInheritable Class frmLockPC

    Private MyInputOutputd As New Extensions.Windows.InputOutputDetection(False)
    Private EnableClose As Boolean
    Private Sub frmLockPC_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = False
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        ' A nonzero result tells Windows the session may end.
        If m.Msg = 17 Then ' WM_QUERYENDSESSION 
            Dispose()
            m.Result = New IntPtr(1) ' oKay 
        End If
    End Sub
    Public Sub Start(ByVal ShowForm As Boolean)
        ' When ShowForm is False, only the hooks are installed and the taskbar and cursor stay
        ' visible.
        If ShowForm Then
            HideTaskbar()
            System.Windows.Forms.Cursor.Hide()
        End If
        MyInputOutputd.InstallKeyboardHook()
        MyInputOutputd.InstallMouseHook()
    End Sub
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Private Const SW_HIDE As Integer = 0
    Private Const SW_SHOW As Integer = 5

    Public Sub HideTaskbar()
        Dim TrayWnd As Integer
        Try
            ' The taskbar is found by its window class. A zero handle leaves it unchanged, and any
            ' exception is silently ignored.
            TrayWnd = FindWindow("Shell_TrayWnd", "")
            If TrayWnd <> 0 Then
                ShowWindow(TrayWnd, SW_HIDE)
            End If
        Catch
        End Try
    End Sub
    Public Sub ShowTaskbar()
        Dim TrayWnd As Integer
        Try
            TrayWnd = FindWindow("Shell_TrayWnd", "")
            If TrayWnd <> 0 Then
                ShowWindow(TrayWnd, SW_SHOW)
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace
