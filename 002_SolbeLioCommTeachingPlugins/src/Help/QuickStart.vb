' A docked help side panel searches the topics of the help plugin passed to its constructor, ranks
' matching topics by hit count and opens the chosen topic through that plugin. Both the search
' button and the Enter key in the search box run one search handler. That handler strips markup
' from each topic's first support file, scores the text with the word matcher and sorts the
' results with the nested comparer. Activating a result or double-clicking a contents node hands
' the HelpContent stored in that item's Tag back to the plugin.
Namespace Help
''' <summary>
''' Verwaltung von HelpViewer-Links und Suche
''' </summary>
Public Class QuickStart
    Inherits Docking.DockChild

    Public Event GoBack()
    Public Event ShowContent(ByVal URL As String)

    Private Connection As HelpPlugin

    ''' <summary>
    ''' Orders result rows by the hit count in their second column, highest first.
    ''' </summary>
    Private Class ListViewItemComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim FirstMatches, SecondMatches As Integer

            Try
                FirstMatches = 0 - Integer.Parse(CType(x, ListViewItem).SubItems(1).Text, Globalization.NumberFormatInfo.InvariantInfo)
                SecondMatches = Integer.Parse(CType(y, ListViewItem).SubItems(1).Text, Globalization.NumberFormatInfo.InvariantInfo)
            Catch
                Return 0
            End Try

            ' Equals y minus x, so a larger count sorts earlier: x=5 and y=2 give -3, placing x
            ' first. If either count fails to parse, the rows compare as equal.
            Compare = FirstMatches + SecondMatches
        End Function
    End Class

    Public Sub New(ByVal Connection As HelpPlugin)
        MyBase.New()


        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Deriving the panel colours from the system control colour keeps the panel in step with
        ' the current Windows colour scheme.
        Dim Color1 As Color = ControlPaint.LightLight(SystemColors.Control)
        Dim Color2 As Color = ControlPaint.Light(SystemColors.Control)

        'Hintegrundfarben der einzelnen Panels ändern
        Me.MainForm.BackColor = Color2
        Me.QuickHelpPanel.BackColor = Color1
        Me.SearchPanel.BackColor = Color1
        Me.IndexPanel.BackColor = Color1

        Me.Connection = Connection

    End Sub

    Public Overrides ReadOnly Property DockingInfo() As Docking.DockChild.DockInfo
        Get
            DockingInfo = MyBase.DockingInfo
            ' Changes the base docking info so the panel docks on the right.
            DockingInfo.Dockposition = DockStyle.Right
            Return DockingInfo
        End Get
    End Property

    ''' <summary>
    ''' Each non-empty word of the pattern must occur at least once, or the result is 0. Otherwise
    ''' it returns the total of all occurrences, ignoring case. For text "abab ab" and pattern "ab
    ''' b", "ab" is found at 0, 2 and 5 and "b" at 1, 3 and 6, giving 6.
    ''' </summary>
    Private Function FindMatches(ByVal Text As String, ByVal Pattern As String) As Integer
        Dim Matches As Integer

        Pattern = Pattern.Trim
        For Each Word As String In Split(Pattern, " ")
            If Word = "" Then
                Continue For
            End If

            Dim Position As Integer = -1
            Dim Found As Boolean = False

            Do
                ' Resuming one character after the last hit lets matches overlap, so "aa" counts
                ' twice in "aaa".
                Position = Text.IndexOf(Word, Position + 1, StringComparison.OrdinalIgnoreCase)
                If Position > -1 Then
                    Found = True
                    Matches = Matches + 1
                Else
                    Exit Do
                End If
            Loop
            If Found = False Then
                Return 0
            End If
        Next
        Return Matches
    End Function

    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSearch.Click
        lvResults.BeginUpdate()
        lvResults.Items.Clear()
        Cursor = Cursors.WaitCursor

        ' An empty query clears the list and collapses the panel. A query of only spaces passes
        ' this check but scores 0 for every topic and ends in the no-results message.
        If txtSearch.Text = "" Then
            lvResults.EndUpdate()
            SearchPanel.Height = 112
            Cursor = Cursors.Default
            Exit Sub
        End If

        For Each Content As HelpContent In Connection.Contents
            ' Topics without support files are skipped. Only the first file is read; it is decoded
            ' as UTF-8, tags are removed with a regular expression, and the title is prepended.
            If Content.SupportFiles.Count > 0 Then
                Dim Buffer As Byte() = CType(Content.SupportFiles(0), SupportFile).ReadFileToBuffer

                ' Remove HTML tags and convert to lowercase
                Dim SearchText As String = Content.Title & " " & System.Web.HttpUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(System.Text.Encoding.UTF8.GetString(Buffer), "(\<[\w]+[^\>]*\>)?(\<\/[\w]+\>)?", "")).ToLower

                Try
                    Dim Matches As Integer = FindMatches(SearchText, txtSearch.Text)

                    If Matches > 0 Then
                        ' The count is written with invariant formatting so the comparer can parse
                        ' it back.
                        Dim NewItem As New ListViewItem(New String() {Content.Title, Matches.ToString(Globalization.NumberFormatInfo.InvariantInfo)})
                        NewItem.Tag = Content
                        NewItem.ImageIndex = 2 'Bild "Hilfethema"
                        NewItem.StateImageIndex = 3
                        lvResults.Items.Add(NewItem)
                    End If
                Catch
                    Cursor = Cursors.Default
                    MsgBox("Fehlerhafte Suchanfrage. Bitte verwenden Sie keine Sonderzeichen in Ihrer Anfrage.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Fehlerhafte Suchanfrage")
                    Exit Sub
                End Try
            End If
        Next

        lvResults.Sorting = SortOrder.Descending
        lvResults.ListViewItemSorter = New ListViewItemComparer
        lvResults.Sort()

        lvResults.EndUpdate()
        Cursor = Cursors.Default

        ' A height of 112 shows the panel collapsed; 220 expands it to show the results.
        If lvResults.Items.Count = 0 Then
            MsgBox("Keine Hilfethemen für Ihre Suchanfrage gefunden.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Kein Hilfethema gefunden")
            SearchPanel.Height = 112
        Else
            SearchPanel.Height = 220
        End If
    End Sub

    Private Sub lvResults_ItemActivate(ByVal sender As Object, ByVal e As EventArgs) Handles lvResults.ItemActivate
        ' Only a single selected result opens a topic.
        If lvResults.SelectedItems.Count = 1 Then
            Connection.ShowContent(CType(lvResults.SelectedItems(0).Tag, HelpContent))
        End If
    End Sub

    Private Sub txtSearch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress
        ' Marking the key as handled stops the Enter character from reaching the text box before
        ' the search runs.
        If e.KeyChar = vbCr Then
            e.Handled = True
            cmdSearch_Click(cmdSearch, EventArgs.Empty)
        End If
    End Sub

    Private Sub lnkOnline_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOnline.LinkClicked
        Extensions.ProgramLauncher.ShowURL("http://www.vendor.example/" & CommBase.Localization.CurrentSoftwareName & "/Support")
    End Sub

    Private Sub lnkBack_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkBack.LinkClicked
        RaiseEvent GoBack()
    End Sub

    Private Sub tvContents_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles tvContents.DoubleClick
        If tvContents.SelectedNode IsNot Nothing Then
            ' Nodes without a Tag are ignored. Any other node must carry a HelpContent, or the
            ' cast throws.
            If tvContents.SelectedNode.Tag Is Nothing Then
                Exit Sub
            End If
            Dim Content As HelpContent = CType(tvContents.SelectedNode.Tag, HelpContent)


            Connection.ShowContent(Content)
        End If
    End Sub

End Class
End Namespace
