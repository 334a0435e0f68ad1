' Stand-in for the Internet Explorer ActiveX control (AxSHDocVw.AxWebBrowser). There is no COM and no
' browser engine here: this is a plain renderer. Navigate raises BeforeNavigate2 (and the old-style
' BeforeNavigate of GetOcx); unless cancelled it loads the page (a local file, or an http address via
' WebClient), shows its text without markup with its links clickable (a click navigates the same way),
' takes the title from <title> and raises NavigateComplete2, DocumentComplete and TitleChange.
Imports System.Text.RegularExpressions

Namespace AxSHDocVw

    Public Class AxWebBrowser
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event BeforeNavigate2 As DWebBrowserEvents2_BeforeNavigate2EventHandler
        Public Event NavigateComplete2 As DWebBrowserEvents2_NavigateComplete2EventHandler
        Public Event DocumentComplete As DWebBrowserEvents2_DocumentCompleteEventHandler
        Public Event TitleChange As DWebBrowserEvents2_TitleChangeEventHandler

        Private ReadOnly ocx As New SHDocVw.WebBrowserClass
        Private WithEvents view As New Panel
        Private ReadOnly linkFont As Font
        ' The shown page: its words (a leading space marks a space before; Break is a line break), the
        ' link each word belongs to (-1 for none), each word's place and the links' addresses.
        Private Const Break As String = ChrW(&HE000)
        Private ReadOnly words As New List(Of String), wordLinks As New List(Of Integer), boxes As New List(Of Rectangle)
        Private targets As New List(Of String)
        Private ReadOnly history As New List(Of String)
        Private current As Integer = -1
        Private _LocationURL As String = ""

        Public Sub New()
            view.Dock = DockStyle.Fill
            view.AutoScroll = True
            view.BackColor = SystemColors.Window
            Controls.Add(view)
            linkFont = New Font(Font, FontStyle.Underline)
        End Sub

        Public Property ContainingControl As ContainerControl
        Public Property OcxState As AxHost.State

        Public ReadOnly Property LocationURL As String
            Get
                Return _LocationURL
            End Get
        End Property

        Public Function GetOcx() As Object
            Return ocx
        End Function

        Public Overridable Sub Navigate(ByVal uRL As String, Optional ByRef flags As Object = Nothing, Optional ByRef targetFrameName As Object = Nothing, Optional ByRef postData As Object = Nothing, Optional ByRef headers As Object = Nothing)
            NavigateTo(uRL)
        End Sub

        Public Overridable Sub Navigate2(ByRef uRL As Object, Optional ByRef flags As Object = Nothing, Optional ByRef targetFrameName As Object = Nothing, Optional ByRef postData As Object = Nothing, Optional ByRef headers As Object = Nothing)
            NavigateTo(CStr(uRL))
        End Sub

        Public Overridable Sub GoBack()
            If current < 1 Then Throw New InvalidOperationException("No page to go back to.")
            If Go(history(current - 1)) Then current -= 1
        End Sub

        Public Overridable Sub GoForward()
            If current >= history.Count - 1 Then Throw New InvalidOperationException("No page to go forward to.")
            If Go(history(current + 1)) Then current += 1
        End Sub

        Public Overridable Sub GoHome()
            Navigate("about:blank")
        End Sub

        ''' <summary>Loads the current page again, without BeforeNavigate2 and without a history entry.</summary>
        Public Overridable Sub Refresh2(ByRef level As Object)
            If current >= 0 Then Load(history(current))
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Private Sub NavigateTo(ByVal url As String)
            If Not Go(url) Then Return
            history.RemoveRange(current + 1, history.Count - current - 1)
            history.Add(url)
            current = history.Count - 1
        End Sub

        Private Function Go(ByVal url As String) As Boolean
            Dim e As New DWebBrowserEvents2_BeforeNavigate2Event(url)
            RaiseEvent BeforeNavigate2(Me, e)
            If Not e.cancel Then ocx.OnBeforeNavigate(url, e.cancel)
            If e.cancel Then Return False
            Load(url)
            Return True
        End Function

        Private Sub Load(ByVal url As String)
            _LocationURL = url
            Dim html As String = ""
            Try
                If Not url.StartsWith("about:", StringComparison.OrdinalIgnoreCase) Then
                    Using client As New System.Net.WebClient
                        client.Encoding = System.Text.Encoding.UTF8
                        html = client.DownloadString(New Uri(url))
                    End Using
                End If
            Catch ex As Exception
                html = "<title>" & url & "</title>" & System.Net.WebUtility.HtmlEncode(ex.Message)
            End Try
            Dim title As Match = Regex.Match(html, "<title[^>]*>(.*?)</title", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ShowText(html)
            RaiseEvent NavigateComplete2(Me, New DWebBrowserEvents2_NavigateComplete2Event(url))
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(url))
            RaiseEvent TitleChange(Me, New DWebBrowserEvents2_TitleChangeEvent(If(title.Success, System.Net.WebUtility.HtmlDecode(title.Groups(1).Value).Trim, url)))
        End Sub

        ' The page's text without markup: block tags become line breaks, each link keeps its text (an
        ' image link shows its alt text or its address) and its words become clickable.
        Private Sub ShowText(ByVal html As String)
            Const LinkStart As Char = ChrW(&HE001), LinkEnd As Char = ChrW(&HE002)
            Dim found As New List(Of String)
            Dim ci As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
            html = Regex.Replace(html, "<(head|title|script|style)\b.*?</\1\s*>|<!--.*?-->", "", ci)
            html = Regex.Replace(html, "<(br|/?p|/?div|/?tr|/?h\d|li|/?ul|/?ol|/?table|hr)\b[^>]*>", Break, ci)
            html = Regex.Replace(html, "<a\s[^>]*?href\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]*))[^>]*>(.*?)</a\s*>",
                Function(a As Match)
                    Dim href As String = System.Net.WebUtility.HtmlDecode(a.Groups(1).Value & a.Groups(2).Value & a.Groups(3).Value)
                    found.Add(Resolve(href))
                    Dim label As String = a.Groups(4).Value
                    If Regex.Replace(label, "<[^>]*>|" & Break, "").Trim = "" Then
                        Dim alt As Match = Regex.Match(label, "alt\s*=\s*[""']([^""']+)", ci)
                        label = "[" & If(alt.Success, alt.Groups(1).Value, href) & "]"
                    End If
                    Return LinkStart & label & LinkEnd
                End Function, ci)
            html = Regex.Replace(html, "<[^>]*>", "")
            html = Regex.Replace(html, "\s+", " ")
            html = Regex.Replace(html, "( ?" & Break & " ?){3,}", Break & Break)
            html = System.Net.WebUtility.HtmlDecode(html).Trim(" "c, Break(0))

            words.Clear()
            wordLinks.Clear()
            targets = found
            Dim link As Integer = -1, links As Integer = 0, spaced As Boolean, word As New System.Text.StringBuilder
            For Each c As Char In html & " "
                If c = " "c OrElse c = Break(0) OrElse c = LinkStart OrElse c = LinkEnd Then
                    If word.Length > 0 Then
                        words.Add(If(spaced, " ", "") & word.ToString)
                        wordLinks.Add(link)
                        word.Clear()
                        spaced = False
                    End If
                    If c = " "c Then spaced = True
                    If c = Break(0) Then
                        words.Add(Break)
                        wordLinks.Add(-1)
                        spaced = False
                    End If
                    If c = LinkStart Then link = links : links += 1
                    If c = LinkEnd Then link = -1
                Else
                    word.Append(c)
                End If
            Next
            view.AutoScrollPosition = Point.Empty
            view_Resize(Nothing, Nothing)
        End Sub

        Private Function Resolve(ByVal href As String) As String
            Try
                Return New Uri(New Uri(_LocationURL), href).AbsoluteUri
            Catch
                Return href
            End Try
        End Function

        ' Places the words in lines as wide as the view.
        Private Sub view_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles view.Resize
            Dim width As Integer = view.ClientSize.Width - SystemInformation.VerticalScrollBarWidth
            Dim space As Integer = TextRenderer.MeasureText("a a", Font, Size.Empty, TextFormatFlags.NoPadding).Width - TextRenderer.MeasureText("aa", Font, Size.Empty, TextFormatFlags.NoPadding).Width
            Dim x As Integer = 4, y As Integer = 4
            boxes.Clear()
            For Each w As String In words
                If w = Break Then
                    x = 4
                    y += Font.Height
                    boxes.Add(Rectangle.Empty)
                    Continue For
                End If
                If w.StartsWith(" ") AndAlso x > 4 Then x += space
                Dim size As Size = TextRenderer.MeasureText(w.Trim, Font, Size.Empty, TextFormatFlags.NoPadding Or TextFormatFlags.NoPrefix)
                If x > 4 AndAlso x + size.Width > width Then
                    x = 4
                    y += Font.Height
                End If
                boxes.Add(New Rectangle(x, y, size.Width, Font.Height))
                x += size.Width
            Next
            view.AutoScrollMinSize = New Size(0, y + Font.Height + 4)
            view.VerticalScroll.SmallChange = Font.Height
            view.Invalidate()
        End Sub

        Private Sub view_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles view.Paint
            For i As Integer = 0 To boxes.Count - 1
                Dim box As Rectangle = boxes(i)
                box.Offset(0, view.AutoScrollPosition.Y)
                If box.Width > 0 AndAlso box.IntersectsWith(e.ClipRectangle) Then
                    ' The rectangle is larger than the word so that no underscore or descender is cut off.
                    TextRenderer.DrawText(e.Graphics, words(i).Trim, If(wordLinks(i) < 0, Font, linkFont), New Rectangle(box.X, box.Y, box.Width + 8, box.Height * 2),
                                          If(wordLinks(i) < 0, ForeColor, Color.Blue), TextFormatFlags.NoPadding Or TextFormatFlags.NoPrefix)
                End If
            Next
        End Sub

        Private Sub view_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles view.Scroll
            view.Invalidate()
        End Sub

        Private Sub view_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles view.MouseClick
            For i As Integer = 0 To boxes.Count - 1
                If wordLinks(i) >= 0 AndAlso boxes(i).Contains(e.X, e.Y - view.AutoScrollPosition.Y) Then
                    Navigate(targets(wordLinks(i)))
                    Return
                End If
            Next
        End Sub

    End Class

    Public Delegate Sub DWebBrowserEvents2_BeforeNavigate2EventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_BeforeNavigate2Event)
    Public Delegate Sub DWebBrowserEvents2_NavigateComplete2EventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NavigateComplete2Event)
    Public Delegate Sub DWebBrowserEvents2_DocumentCompleteEventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)
    Public Delegate Sub DWebBrowserEvents2_TitleChangeEventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_TitleChangeEvent)

    Public Class DWebBrowserEvents2_BeforeNavigate2Event
        Public uRL As Object
        Public cancel As Boolean
        Public Sub New(ByVal uRL As Object)
            Me.uRL = uRL
        End Sub
    End Class

    Public Class DWebBrowserEvents2_NavigateComplete2Event
        Public uRL As Object
        Public Sub New(ByVal uRL As Object)
            Me.uRL = uRL
        End Sub
    End Class

    Public Class DWebBrowserEvents2_DocumentCompleteEvent
        Public uRL As Object
        Public Sub New(ByVal uRL As Object)
            Me.uRL = uRL
        End Sub
    End Class

    Public Class DWebBrowserEvents2_TitleChangeEvent
        Public text As String
        Public Sub New(ByVal text As String)
            Me.text = text
        End Sub
    End Class

End Namespace
