Imports System.Reflection
Imports System.Windows.Forms

''' <summary>Keys as the keyboard gives them: through the message queue to the window that holds the focus.</summary>
Friend Module Keyboard

    ''' <summary>
    ''' Posts Key's WM_KEYDOWN and WM_KEYUP to the focused window and lets the loop take them, so the key runs
    ''' the whole way a typed one does (KeyDown, the WM_CHAR that Mono's TranslateMessage makes, KeyPress and
    ''' the control's own editing).
    ''' </summary>
    Friend Sub Press(ByVal Key As Keys)
        Dim XplatUI As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI"), Msg As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.Msg")
        Dim Flags As BindingFlags = BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim Focus As Object = XplatUI.GetMethod("GetFocus", Flags).Invoke(Nothing, Nothing)
        For Each Message As Integer In {&H100, &H101}
            XplatUI.GetMethod("PostMessage", Flags, Nothing, {GetType(IntPtr), Msg, GetType(IntPtr), GetType(IntPtr)}, Nothing).Invoke(Nothing, {Focus, [Enum].ToObject(Msg, Message), New IntPtr(Key), IntPtr.Zero})
        Next
        Application.DoEvents()
    End Sub

End Module
