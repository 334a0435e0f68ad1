' Stand-in for SHDocVw.WebBrowserClass, the COM object behind the Internet Explorer control
' (AxSHDocVw.AxWebBrowser.GetOcx). It only carries the old-style BeforeNavigate event, which the
' stand-in control raises before each navigation.
Namespace SHDocVw

    Public Class WebBrowserClass

        Public Event BeforeNavigate(ByVal URL As String, ByVal Flags As Integer, ByVal TargetFrameName As String, ByRef PostData As Object, ByVal Headers As String, ByRef Cancel As Boolean)

        Friend Sub OnBeforeNavigate(ByVal url As String, ByRef cancel As Boolean)
            RaiseEvent BeforeNavigate(url, 0, "", Nothing, "", cancel)
        End Sub

    End Class

End Namespace
