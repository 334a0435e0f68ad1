Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The window of a test's message loop, on a thread of its own, as the programs run their plugins on
''' one loop. Start and Invoke wait at most Limit and then throw what they waited for, so a loop that
''' failed or hangs fails its test instead of stopping the whole run.
''' </summary>
Public NotInheritable Class LoopWindow
    Inherits Form

    Public Const Limit As Integer = 60000
    Private Context As New ApplicationContext
    Private Looping As Thread

    ''' <summary>Starts the thread with its loop; throws the thread's error if it made no window.</summary>
    Public Shared Function Start() As LoopWindow
        Dim Made As LoopWindow = Nothing, Failure As Exception = Nothing, Ready As New ManualResetEvent(False)
        Dim T As New Thread(Sub()
                                Try
                                    Made = New LoopWindow
                                    Made.Handle.ToInt64()
                                Catch ex As Exception
                                    Failure = ex
                                Finally
                                    Ready.Set()
                                End Try
                                If Failure Is Nothing Then Application.Run(Made.Context)
                            End Sub)
        T.SetApartmentState(ApartmentState.STA)
        T.IsBackground = True
        T.Start()
        If Not Ready.WaitOne(Limit) Then Throw New TimeoutException("The message loop's thread made no window.")
        If Failure IsNot Nothing Then Throw New InvalidOperationException("The message loop's thread failed.", Failure)
        Made.Looping = T
        Return Made
    End Function

    Public Shadows Function Invoke(ByVal Method As [Delegate], ByVal ParamArray Args As Object()) As Object
        Return InvokeOn(Me, Method, Args)
    End Function

    ''' <summary>Control.Invoke on a window of any loop, waiting at most Limit.</summary>
    Public Shared Function InvokeOn(ByVal Window As Control, ByVal Method As [Delegate], ByVal ParamArray Args As Object()) As Object
        If Not Window.InvokeRequired Then Return Method.DynamicInvoke(Args)
        Dim Running As IAsyncResult = Window.BeginInvoke(Method, Args)
        If Not Running.AsyncWaitHandle.WaitOne(Limit) Then Throw New TimeoutException("The loop of " & Window.Text & " did not run " & Method.Method.Name & " within " & Limit \ 1000 & " s.")
        Return Window.EndInvoke(Running)
    End Function

    ''' <summary>
    ''' Ends the loop and waits until its thread has ended, so that it takes no X events from the next
    ''' test's loop; through its own main form, as under Mono ExitThread alone may end another thread's loop.
    ''' Asked again each second: under Mono ExitThread ends nothing while a closed dialog's loop is still
    ''' the thread's current one (it ends at its next message).
    ''' </summary>
    Public Sub Quit()
        For Tries As Integer = 1 To Limit \ 1000
            Try
                BeginInvoke(New MethodInvoker(Sub()
                                                   Context.MainForm = Me
                                                   Context.ExitThread()
                                               End Sub))
            Catch ex As InvalidOperationException
                ' The loop has ended and its window with it.
            End Try
            If Looping.Join(1000) Then Return
        Next
        Throw New TimeoutException("The message loop did not end within " & Limit \ 1000 & " s.")
    End Sub
End Class
