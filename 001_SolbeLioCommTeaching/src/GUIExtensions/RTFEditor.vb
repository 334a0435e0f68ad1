' Hosts a RichTextBox with a formatting tool bar, color and font dialogs, and a popup menu of
' paragraph and character templates. Tool bar clicks change the selection's font style, alignment,
' color or font, or open the template menu or cut, copy and paste, and then give the keyboard back
' to the text. Selection changes feed the current alignment and font style back into the tool bar
' buttons. Each template sets a fixed font, color and bullet state. Most templates also rewrite
' the SelectedRtf through the two spacing helpers to add \sa and \sb control words. The shared
' GetRtf, SetAlignment and NothingSelected work around gaps in Mono's RichTextBox.
Imports Crownwood.Magic.Menus

Namespace GUIExtensions

Public Class RTFEditor
    Inherits System.Windows.Forms.ScrollableControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Gives callers the inner editing box itself, so they can load or read its text and pass it to
    ''' the shared helpers below.
    ''' </summary>
    Public ReadOnly Property RTFControl() As RichTextBox
        Get
            Return rtfB
        End Get
    End Property

    ''' <summary>
    ''' Box's Rtf with each paragraph's alignment after the "\pard" or "\par" before it. Mono's RichTextBox
    ''' writes no \ql, \qc or \qr into Rtf or SaveFile, though it reads them. The selection is put back.
    ''' </summary>
    Public Shared Function GetRtf(ByVal Box As RichTextBox) As String
        Dim Rtf As String = Box.Rtf
        ' Offsets just past each paragraph-opening control word; they are paired by position with
        ' Aligns, so the i-th start gets the alignment of the i-th line.
        Dim Starts As New List(Of Integer)
        ' Matches "\par" or "\pard" only where no lowercase letter follows, so longer control
        ' words starting with those letters are not counted.
        For Each Mark As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Rtf, "\\pard?(?![a-z])")
            ' the first paragraph starts after the first \pard, each other one after a \par
            If (Starts.Count = 0) = (Mark.Length = 5) Then Starts.Add(Mark.Index + Mark.Length)
        Next
        ' The loop below moves the caret line by line, so the user's selection is saved here and
        ' restored after it.
        Dim SelStart As Integer = Box.SelectionStart, SelLength As Integer = Box.SelectionLength
        Dim Aligns As New List(Of String), Start As Integer = 0
        For Each Paragraph As String In Box.Lines
            Box.Select(Start, 0)
            ' SelectionAlignment is Left=0, Right=1 or Center=2, and Choose is 1-based, so adding
            ' 1 picks the word; Center gives Choose(3, ...) = "\qc".
            Aligns.Add(Choose(Box.SelectionAlignment + 1, "\ql", "\qr", "\qc"))
            ' Adds one character for the line break between lines; the next line's first character
            ' sits at this offset.
            Start += Paragraph.Length + 1
        Next
        Box.Select(SelStart, SelLength)
        ' Inserts from the last start back to the first, so each insert leaves the earlier offsets
        ' valid; with starts 105 and 124, inserting at 124 first keeps 105 correct. Any extra
        ' starts or lines without a partner are skipped.
        For i As Integer = Math.Min(Starts.Count, Aligns.Count) - 1 To 0 Step -1
            Rtf = Rtf.Insert(Starts(i), Aligns(i))
        Next
        Return Rtf
    End Function

    Private Sub tlbFmt_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbFmt.ButtonClick
        ' Tag is compared as a string. Buttons whose tag matches no case are handled by the
        ' reference checks further down.
        Select Case e.Button.Tag
            Case "B"
                ' SelectionFont is Nothing when the selection mixes fonts; the style toggles then
                ' do nothing.
                If Not rtfB.SelectionFont Is Nothing Then
                    If rtfB.SelectionFont.Bold() Then
                        ' Only the bold flag flips, and the other three styles are carried over; a
                        ' bold-italic selection becomes italic only.
                        rtfB.SelectionFont = SetFontStyle(False, rtfB.SelectionFont.Italic(), rtfB.SelectionFont.Underline(), rtfB.SelectionFont.Strikeout())
                    Else
                        rtfB.SelectionFont = SetFontStyle(True, rtfB.SelectionFont.Italic(), rtfB.SelectionFont.Underline(), rtfB.SelectionFont.Strikeout())
                    End If
                End If
            Case "I"
                If Not rtfB.SelectionFont Is Nothing Then
                    If rtfB.SelectionFont.Italic() Then
                        rtfB.SelectionFont = SetFontStyle(rtfB.SelectionFont.Bold(), False, rtfB.SelectionFont.Underline(), rtfB.SelectionFont.Strikeout())
                    Else
                        rtfB.SelectionFont = SetFontStyle(rtfB.SelectionFont.Bold(), True, rtfB.SelectionFont.Underline(), rtfB.SelectionFont.Strikeout())
                    End If
                End If
            Case "U"
                If Not rtfB.SelectionFont Is Nothing Then
                    If rtfB.SelectionFont.Underline() Then
                        rtfB.SelectionFont = SetFontStyle(rtfB.SelectionFont.Bold(), rtfB.SelectionFont.Italic(), False, rtfB.SelectionFont.Strikeout())
                    Else
                        rtfB.SelectionFont = SetFontStyle(rtfB.SelectionFont.Bold(), rtfB.SelectionFont.Italic(), True, rtfB.SelectionFont.Strikeout())
                    End If
                End If
            Case "AL"
                SetAlignment(rtfB, HorizontalAlignment.Left)
                ' The three alignment buttons are set together so that exactly one shows as
                ' pushed, whatever the click itself toggled.
                tlbFmt_btnAL.Pushed = True
                tlbFmt_btnAC.Pushed = False
                tlbFmt_btnAR.Pushed = False
            Case "AC"
                SetAlignment(rtfB, HorizontalAlignment.Center)
                tlbFmt_btnAL.Pushed = False
                tlbFmt_btnAC.Pushed = True
                tlbFmt_btnAR.Pushed = False
            Case "AR"
                SetAlignment(rtfB, HorizontalAlignment.Right)
                tlbFmt_btnAL.Pushed = False
                tlbFmt_btnAC.Pushed = False
                tlbFmt_btnAR.Pushed = True
            Case "C"
                ' The dialog opens on the selection's current color; a cancel leaves the text
                ' unchanged.
                ColorDialog1.Color = rtfB.SelectionColor
                ColorDialog1.AllowFullOpen = True
                If ColorDialog1.ShowDialog = DialogResult.OK Then
                    rtfB.SelectionColor = ColorDialog1.Color
                End If
            Case "Fnt"
                If Not (rtfB.SelectionFont Is Nothing) Then
                    FontDialog1.Font = rtfB.SelectionFont
                    ' With color and effects hidden, the dialog offers only face, size and style.
                    ' The chosen font replaces the whole selection font.
                    FontDialog1.ShowColor = False
                    FontDialog1.ShowApply = False
                    FontDialog1.ShowEffects = False
                    If FontDialog1.ShowDialog = DialogResult.OK Then
                        rtfB.SelectionFont = FontDialog1.Font
                    End If
                End If
        End Select

        If e.Button Is tlbFmt_Templates Then
            ' A new menu is built on each click from the same menu command objects, so their Click
            ' handlers below stay attached.
            ContextMenu1 = New PopupMenu
            ContextMenu1.MenuCommands.AddRange(New MenuCommand() {mnH1, mnH2, mnH3, MenuItem1, mnText, MenuItem3, mnStrong, mnCode, mnQuote, mnBullets})
            ' The popup opens 5 pixels into the tool bar, converted to screen coordinates.
            ContextMenu1.TrackPopup(tlbFmt.PointToScreen(New Point(5, 5)))
        ElseIf e.Button Is tlbFmt_cut Then
            rtfB.Cut()
        ElseIf e.Button Is tlbFmt_copy Then
            rtfB.Copy()
        ElseIf e.Button Is tlbFmt_paste Then
            rtfB.Paste()
        End If
        ' Mono's tool bar takes the keyboard with the click, which a Windows one never does; the text gets it back.
        rtfB.Focus()
    End Sub

    ''' <summary>
    ''' Builds the style flags onto Regular and keeps the selection's family and size. The caller
    ''' must have checked that rtfB.SelectionFont is not Nothing. For example, Bold and Underline
    ''' give FontStyle.Bold Or FontStyle.Underline.
    ''' </summary>
    Private Function SetFontStyle(ByVal Bold As Boolean, ByVal Italic As Boolean, ByVal Underline As Boolean, ByVal Strikeout As Boolean) As Drawing.Font
        Dim NewStyle As FontStyle = FontStyle.Regular
        If Bold Then NewStyle = NewStyle Or FontStyle.Bold
        If Italic Then NewStyle = NewStyle Or FontStyle.Italic
        If Underline Then NewStyle = NewStyle Or FontStyle.Underline
        If Strikeout Then NewStyle = NewStyle Or FontStyle.Strikeout
        Return New Font(rtfB.SelectionFont, NewStyle)
    End Function

    Private Sub rtfB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtfB.MouseDown
        ' Mono moves the keyboard to a clicked control only while its form holds the focus, which a
        ' closed message box can leave nowhere; a click into the text takes the keyboard itself.
        rtfB.Focus()
    End Sub

    Public Shared Sub SetAlignment(ByVal Box As RichTextBox, ByVal Align As HorizontalAlignment)
        ' Mono's SelectionAlignment throws in a wrapped line of the first paragraph (it seeks a line
        ' before the first); there the paragraph is aligned from the text's start.
        Try
            Box.SelectionAlignment = Align
        Catch ex As NullReferenceException
            ' The fallback selects from the text's start through the end of the old selection, so
            ' every paragraph up to the selection's end takes the alignment. The old selection is
            ' then restored.
            Dim Start As Integer = Box.SelectionStart, Length As Integer = Box.SelectionLength
            Box.Select(0, Start + Length)
            Box.SelectionAlignment = Align
            Box.Select(Start, Length)
        End Try
    End Sub

    ''' <summary>Whether nothing is selected in Box. Mono's SelectedRtf round trip at a caret drops the format set there, moves the caret or throws.</summary>
    Public Shared Function NothingSelected(ByVal Box As RichTextBox) As Boolean
        Return Box.SelectionLength = 0
    End Function

    Private Sub rtfB_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfB.SelectionChanged
        ' Mono's SelectionAlignment throws in a wrapped line of the first paragraph (it seeks a line
        ' before the first); the buttons then keep their state.
        Try
            ToggleButtons(rtfB.SelectionAlignment, rtfB.SelectionColor, rtfB.SelectionFont)
        Catch ex As NullReferenceException
        End Try
    End Sub
    Private Sub ToggleButtons(ByVal Align As System.Windows.Forms.HorizontalAlignment, ByVal Col As Color, ByVal Fnt As Drawing.Font)
        Select Case Align
            Case HorizontalAlignment.Left
                tlbFmt_btnAL.Pushed = True
                tlbFmt_btnAC.Pushed = False
                tlbFmt_btnAR.Pushed = False
            Case HorizontalAlignment.Center
                tlbFmt_btnAL.Pushed = False
                tlbFmt_btnAC.Pushed = True
                tlbFmt_btnAR.Pushed = False
            Case HorizontalAlignment.Right
                tlbFmt_btnAL.Pushed = False
                tlbFmt_btnAC.Pushed = False
                tlbFmt_btnAR.Pushed = True
        End Select
        If Fnt Is Nothing Then Exit Sub
        tlbFmt_btnB.Pushed = Fnt.Bold()
        tlbFmt_btnI.Pushed = Fnt.Italic()
        tlbFmt_btnU.Pushed = Fnt.Underline()
    End Sub

    Private Sub mnH1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnH1.Click
        ' The font family comes from the control's own font, so headings follow the host's font.
        ' Font, alignment, color and bullet are set before SelectedRtf is read, so the rewrite
        ' carries them.
        rtfB.SelectionFont = New Font(Me.Font.FontFamily, 13, FontStyle.Bold, GraphicsUnit.Point)
        SetAlignment(rtfB, HorizontalAlignment.Left)
        rtfB.SelectionColor = Color.DarkBlue
        rtfB.SelectionBullet = False
        ' With only a caret there is no SelectedRtf to rewrite, so the template's spacing is
        ' skipped.
        If NothingSelected(rtfB) Then Exit Sub
        ' Both spacings go in with one write, as a write leaves nothing selected.
        rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 12), 8)
    End Sub

    Private Sub mnH2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnH2.Click
        rtfB.SelectionFont = New Font(Me.Font.FontFamily, 12, FontStyle.Regular, GraphicsUnit.Point)
        SetAlignment(rtfB, HorizontalAlignment.Left)
        rtfB.SelectionColor = Color.Black
        rtfB.SelectionBullet = False
        If NothingSelected(rtfB) Then Exit Sub
        rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 6), 8)
    End Sub

    Private Sub mnH3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnH3.Click
        rtfB.SelectionFont = New Font(Me.Font.FontFamily, 11, FontStyle.Italic, GraphicsUnit.Point)
        SetAlignment(rtfB, HorizontalAlignment.Left)
        rtfB.SelectionColor = Color.DarkSlateBlue
        rtfB.SelectionBullet = False
        If NothingSelected(rtfB) Then Exit Sub
        rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 6), 6)
    End Sub

    Private Sub mnText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnText.Click
        rtfB.SelectionFont = New Font(FontFamily.GenericSerif, 12, FontStyle.Regular, GraphicsUnit.Point)
        SetAlignment(rtfB, HorizontalAlignment.Left)
        rtfB.SelectionColor = Color.Black
        rtfB.SelectionBullet = False
        If NothingSelected(rtfB) Then Exit Sub
        rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 6), 6)
    End Sub

    Private Sub mnStrong_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnStrong.Click
        ' These character templates change only font, color and bullet; they set no alignment or
        ' spacing.
        rtfB.SelectionFont = New Font(FontFamily.GenericSerif, 10, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point)
        rtfB.SelectionColor = Color.Red
        rtfB.SelectionBullet = False
    End Sub

    Private Sub mnCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnCode.Click
        rtfB.SelectionFont = New Font(FontFamily.GenericMonospace, 10, FontStyle.Regular, GraphicsUnit.Point)
        rtfB.SelectionColor = Color.Black
        rtfB.SelectionBullet = False
    End Sub

    Private Sub mnQuote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnQuote.Click
        rtfB.SelectionFont = New Font(FontFamily.GenericSerif, 10, FontStyle.Italic, GraphicsUnit.Point)
        rtfB.SelectionColor = Color.DarkBlue
        rtfB.SelectionBullet = False
    End Sub

    Private Sub mnBullets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnBullets.Click
        rtfB.SelectionBullet = True
        If NothingSelected(rtfB) Then Exit Sub
        ' Puts \sa30 and \sb30 into the selected RTF.
        rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 3), 3)
    End Sub

    ''' <summary>
    ''' Writes "\sa" followed by AmountInPoints times 10 into an RTF fragment. The last existing \sa
    ''' word is replaced in place; otherwise one is added after the first \par. If neither is found,
    ''' the text comes back unchanged.
    ''' </summary>
    Private Function SetSpaceAfterParagraph(ByVal OriginalRTFText As String, ByVal AmountInPoints As Integer) As String
        Dim NewRTFText As String = OriginalRTFText
        ' sa = space after; units are in twips (20 per point); hence 10 multiplier for twips per half-point
        Dim SpacePos As Integer = NewRTFText.LastIndexOf("\sa")

        ' A match at offset 0 is treated as no match.
        If SpacePos > 0 Then
            ' "After" handled
            Dim BackslashPos As Integer = NewRTFText.IndexOf("\", SpacePos + 1)
            Dim BracketPos As Integer = NewRTFText.IndexOf("}", SpacePos + 1)
            ' Removes the old word up to the next control word or closing brace, whichever comes
            ' first. For example, "\sa100\sb50" with amount 12 becomes "\sa120\sb50".
            If BackslashPos > -1 AndAlso BackslashPos < BracketPos Then NewRTFText = NewRTFText.Remove(SpacePos, BackslashPos - SpacePos)
            If BracketPos > -1 AndAlso BracketPos < BackslashPos Then NewRTFText = NewRTFText.Remove(SpacePos, BracketPos - SpacePos)
            NewRTFText = NewRTFText.Insert(SpacePos, "\sa" & AmountInPoints * 10)
        Else
            ' IndexOf("\par") also finds "\pard", so the new word usually lands in the first
            ' paragraph's own settings, before the next backslash or brace. Only that one
            ' paragraph gets it.
            SpacePos = NewRTFText.IndexOf("\par")
            If SpacePos > -1 Then
                Dim BackslashPos As Integer = NewRTFText.IndexOf("\", SpacePos + 1)
                Dim BracketPos As Integer = NewRTFText.IndexOf("}", SpacePos + 1)
                If BackslashPos > -1 AndAlso BackslashPos < BracketPos Then NewRTFText = NewRTFText.Insert(BackslashPos, "\sa" & AmountInPoints * 10)
                If BracketPos > -1 AndAlso BracketPos < BackslashPos Then NewRTFText = NewRTFText.Insert(BracketPos, "\sa" & AmountInPoints * 10)
            End If
        End If
        Return NewRTFText
    End Function


    ''' <summary>
    ''' Works like SetSpaceAfterParagraph but for "\sb". When it runs second, the "\sa" just added
    ''' is the next backslash after "\pard", so "\sb" is put in front of it.
    ''' </summary>
    Private Function SetSpaceBeforeParagraph(ByVal OriginalRTFText As String, ByVal AmountInPoints As Integer) As String
        Dim NewRTFText As String = OriginalRTFText
        ' sb = space before; units are in twips (20 per point); hence 10 multiplier for twips per half-point
        Dim SpacePos As Integer = NewRTFText.LastIndexOf("\sb")
        If SpacePos > 0 Then
            Dim BackslashPos As Integer = NewRTFText.IndexOf("\", SpacePos + 1)
            Dim BracketPos As Integer = NewRTFText.IndexOf("}", SpacePos + 1)
            If BackslashPos > -1 AndAlso BackslashPos < BracketPos Then NewRTFText = NewRTFText.Remove(SpacePos, BackslashPos - SpacePos)
            If BracketPos > -1 AndAlso BracketPos < BackslashPos Then NewRTFText = NewRTFText.Remove(SpacePos, BracketPos - SpacePos)
            NewRTFText = NewRTFText.Insert(SpacePos, "\sb" & AmountInPoints * 10)
        Else
            SpacePos = NewRTFText.IndexOf("\par")
            If SpacePos > -1 Then
                Dim BackslashPos As Integer = NewRTFText.IndexOf("\", SpacePos + 1)
                Dim BracketPos As Integer = NewRTFText.IndexOf("}", SpacePos + 1)
                If BackslashPos > -1 AndAlso BackslashPos < BracketPos Then NewRTFText = NewRTFText.Insert(BackslashPos, "\sb" & AmountInPoints * 10)
                If BracketPos > -1 AndAlso BracketPos < BackslashPos Then NewRTFText = NewRTFText.Insert(BracketPos, "\sb" & AmountInPoints * 10)
            End If
        End If
        Return NewRTFText
    End Function


End Class
End Namespace
