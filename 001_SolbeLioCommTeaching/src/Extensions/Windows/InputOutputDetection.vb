Imports System.Runtime.InteropServices

Namespace Extensions.Windows
    ''' <summary>
    ''' Low-level keyboard and mouse hooks for the whole session. Created with PassInput False (as the
    ''' lock screen does) the hooks swallow every key and mouse action while they are installed;
    ''' with True the input only passes through them.
    ''' </summary>
    Public Class InputOutputDetection
        Private Delegate Function HookProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        Private Declare Unicode Function SetWindowsHookEx Lib "user32.dll" Alias "SetWindowsHookExW" (ByVal idHook As Integer, ByVal lpfn As HookProc, ByVal hMod As IntPtr, ByVal dwThreadId As Integer) As IntPtr
        Private Declare Function UnhookWindowsHookEx Lib "user32.dll" (ByVal hhk As IntPtr) As Boolean
        Private Declare Function CallNextHookEx Lib "user32.dll" (ByVal hhk As IntPtr, ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        Private Declare Unicode Function GetModuleHandle Lib "kernel32.dll" Alias "GetModuleHandleW" (ByVal lpModuleName As String) As IntPtr
        Private Const WH_KEYBOARD_LL As Integer = 13
        Private Const WH_MOUSE_LL As Integer = 14

        Private ReadOnly PassInput As Boolean
        ' The delegates are kept in fields so that the collector does not free them while hooked.
        Private ReadOnly KeyboardProc, MouseProc As HookProc
        Private KeyboardHook, MouseHook As IntPtr

        Public Sub New(ByVal PassInput As Boolean)
            Me.PassInput = PassInput
            KeyboardProc = AddressOf KeyboardCallback
            MouseProc = AddressOf MouseCallback
        End Sub

        Public Sub InstallKeyboardHook()
            If KeyboardHook = IntPtr.Zero Then KeyboardHook = Install(WH_KEYBOARD_LL, KeyboardProc)
        End Sub

        Public Sub InstallMouseHook()
            If MouseHook = IntPtr.Zero Then MouseHook = Install(WH_MOUSE_LL, MouseProc)
        End Sub

        Public Sub UnInstallKeyboardHook()
            If KeyboardHook <> IntPtr.Zero Then UnhookWindowsHookEx(KeyboardHook)
            KeyboardHook = IntPtr.Zero
        End Sub

        Public Sub UnInstallMouseHook()
            If MouseHook <> IntPtr.Zero Then UnhookWindowsHookEx(MouseHook)
            MouseHook = IntPtr.Zero
        End Sub

        Private Shared Function Install(ByVal Kind As Integer, ByVal Proc As HookProc) As IntPtr
            Try
                Return SetWindowsHookEx(Kind, Proc, GetModuleHandle(Nothing), 0)
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
                ' No Win32 hooks on this system: input cannot be intercepted.
                Return IntPtr.Zero
            End Try
        End Function

        Private Function KeyboardCallback(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            If nCode >= 0 AndAlso Not PassInput Then Return New IntPtr(1)
            Return CallNextHookEx(KeyboardHook, nCode, wParam, lParam)
        End Function

        Private Function MouseCallback(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            If nCode >= 0 AndAlso Not PassInput Then Return New IntPtr(1)
            Return CallNextHookEx(MouseHook, nCode, wParam, lParam)
        End Function
    End Class
End Namespace
