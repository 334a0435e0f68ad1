' Wraps the ActiveX web browser control so callers get plain .NET events, with title changes
' arriving as a string. Navigation goes through Navigate or Navigate2, which turn the address into
' an absolute URI. On first use they also hook the browser object's BeforeNavigate, so from then
' on this class raises its own BeforeNavigate for each navigation.
Namespace GUIExtensions.Browser
    Partial Public Class HTMLControl
        Inherits AxSHDocVw.AxWebBrowser

        Private Sub HTMLControl_TitleChange(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_TitleChangeEvent) Handles MyBase.TitleChange
            RaiseEvent TitleChange(e.text)
        End Sub

        Public Event BeforeNavigate(ByVal url As String, ByVal flags As Integer, ByVal targetFrame As String, ByRef postData As Object, ByVal headers As String, ByRef Cancel As Boolean)
        Public Event TitleChange(ByVal NewTitleText As String)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Cancel passes ByRef through RaiseEvent, so a handler that sets it to True hands that
        ''' value back to this method's caller.
        ''' </summary>
        Public Sub OnBeforeNavigate(ByVal url As String, ByVal flags As Integer, ByVal targetFrame As String, ByRef postData As Object, ByVal headers As String, ByRef Cancel As Boolean)
            RaiseEvent BeforeNavigate(url, flags, targetFrame, postData, headers, Cancel)
        End Sub


        Public ReadOnly Property URL() As String
            Get
                Return Me.LocationURL
            End Get
        End Property

        Public Overrides Sub GoBack()
            MyBase.GoBack()
        End Sub
        Public Overrides Sub GoForward()

            MyBase.GoForward()
        End Sub

        Public Overrides Sub GoHome()
            MyBase.GoHome()
        End Sub

        Public Overrides Sub Navigate(ByVal uRL As String, Optional ByRef flags As Object = Nothing, Optional ByRef targetFrameName As Object = Nothing, Optional ByRef postData As Object = Nothing, Optional ByRef headers As Object = Nothing)
            LoadNavigateEvents()
            ' System.Uri needs an absolute address, so a relative or malformed string throws
            ' UriFormatException before any navigation. The True argument tells Uri not to escape
            ' the text.
            MyBase.Navigate(New System.Uri(uRL, True).AbsoluteUri, flags, targetFrameName, postData, headers)
        End Sub

        Public Sub Refresh2()
            Dim fl As Object = System.Reflection.Missing.Value
            ' Missing.Value leaves the optional refresh level out of the COM call.
            MyBase.Refresh2(fl)
        End Sub

        Public Overrides Sub Navigate2(ByRef uRL As Object, Optional ByRef flags As Object = Nothing, Optional ByRef targetFrameName As Object = Nothing, Optional ByRef postData As Object = Nothing, Optional ByRef headers As Object = Nothing)
            LoadNavigateEvents()
            ' Same normalising as Navigate, but from the object's ToString, so a Nothing address
            ' throws before navigation.
            MyBase.Navigate2(New System.Uri(uRL.ToString).AbsoluteUri, flags, targetFrameName, postData, headers)
        End Sub

        Private ie_events As SHDocVw.WebBrowserClass
        Private WereLoaded As Boolean

        ''' <summary>
        ''' Hooks the old-style BeforeNavigate of the browser object once, so that each navigation
        ''' raises BeforeNavigate here before the page loads.
        ''' </summary>
        Private Sub LoadNavigateEvents()
            If WereLoaded Then Return
            ie_events = CType(GetOcx(), SHDocVw.WebBrowserClass)
            AddHandler ie_events.BeforeNavigate, AddressOf OnBeforeNavigate
            WereLoaded = True
        End Sub
    End Class
End Namespace
