Imports SolbeLio.CommTeaching.Docking

Namespace CommLearning.Editor.Elements.GUI

    Partial Friend Class Quest
        Inherits DockChild
        'Frame für die Editierung von Frage-Objekten die erweiterte Einstellungen notwendig machen
        'Bietet Hauptteil-Text Editierung sowie das Anbringen von Antwort-Optionen an.
        Private Enum SelObj
            None
            Check
            Radio
            Text
        End Enum
        ''' <summary>
        ''' This keeps the toolbar in step with the selection. Exactly one alignment button is
        ''' pushed, and Bold, Italic and Underline mirror Fnt.
        ''' </summary>
        Public Sub ToggleButtons(ByVal Align As System.Windows.Forms.HorizontalAlignment, ByVal Col As System.Drawing.Color, ByVal Fnt As System.Drawing.Font)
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

            ' A Nothing font, which is what a selection spanning several fonts reports, leaves the
            ' bold, italic and underline buttons as they were.
            If Fnt Is Nothing Then
            Else
                tlbFmt_btnB.Pushed = Fnt.Bold
                tlbFmt_btnI.Pushed = Fnt.Italic
                tlbFmt_btnU.Pushed = Fnt.Underline
            End If
        End Sub

#Region "Formatierung und Toolleiste"

        Private Sub mnH1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnH1.Click
            rtfB.SelectionFont = New System.Drawing.Font(Me.Font.FontFamily, 13, FontStyle.Bold, GraphicsUnit.Point)
            SetAlignment(HorizontalAlignment.Left)
            rtfB.SelectionColor = Color.DarkBlue
            rtfB.SelectionBullet = False
            If GUIExtensions.RTFEditor.NothingSelected(rtfB) Then Exit Sub
            ' Font, alignment, colour and bullet are set through the control first, so the
            ' SelectedRtf read here already carries them. Both spacings go in with one write, as a
            ' write leaves nothing selected. 12 points are written as \sa120.
            rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 12), 8)
        End Sub

        Private Sub mnH2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnH2.Click
            rtfB.SelectionFont = New System.Drawing.Font(Me.Font.FontFamily, 12, FontStyle.Regular, GraphicsUnit.Point)
            SetAlignment(HorizontalAlignment.Left)
            rtfB.SelectionColor = Color.Black
            rtfB.SelectionBullet = False
            If GUIExtensions.RTFEditor.NothingSelected(rtfB) Then Exit Sub
            rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 6), 8)
        End Sub

        Private Sub mnH3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnH3.Click
            rtfB.SelectionFont = New System.Drawing.Font(Me.Font.FontFamily, 11, FontStyle.Italic, GraphicsUnit.Point)
            SetAlignment(HorizontalAlignment.Left)
            rtfB.SelectionColor = Color.DarkSlateBlue
            rtfB.SelectionBullet = False
            If GUIExtensions.RTFEditor.NothingSelected(rtfB) Then Exit Sub
            rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 6), 6)
        End Sub

        Private Sub mnText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnText.Click
            rtfB.SelectionFont = New System.Drawing.Font(FontFamily.GenericSerif, 12, FontStyle.Regular, GraphicsUnit.Point)
            SetAlignment(HorizontalAlignment.Left)
            rtfB.SelectionColor = Color.Black
            rtfB.SelectionBullet = False
            If GUIExtensions.RTFEditor.NothingSelected(rtfB) Then Exit Sub
            rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 6), 6)
        End Sub

        ''' <summary>
        ''' Strong, Code and Quote are character presets. They set font and colour and clear
        ''' bullets, but leave alignment and paragraph spacing untouched.
        ''' </summary>
        Private Sub mnStrong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnStrong.Click
            rtfB.SelectionFont = New System.Drawing.Font(FontFamily.GenericSerif, 10, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point)
            rtfB.SelectionColor = Color.Red
            rtfB.SelectionBullet = False
        End Sub

        Private Sub mnCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnCode.Click
            rtfB.SelectionFont = New System.Drawing.Font(FontFamily.GenericMonospace, 10, FontStyle.Regular, GraphicsUnit.Point)
            rtfB.SelectionColor = Color.Black
            rtfB.SelectionBullet = False
        End Sub

        Private Sub mnQuote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnQuote.Click
            rtfB.SelectionFont = New System.Drawing.Font(FontFamily.GenericSerif, 10, FontStyle.Italic, GraphicsUnit.Point)
            rtfB.SelectionColor = Color.DarkBlue
            rtfB.SelectionBullet = False
        End Sub

        ''' <summary>
        ''' Bullets keep the current font and colour and only add 3-point spacing, written as \sa30
        ''' and \sb30.
        ''' </summary>
        Private Sub mnBullets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnBullets.Click
            rtfB.SelectionBullet = True
            If GUIExtensions.RTFEditor.NothingSelected(rtfB) Then Exit Sub

            rtfB.SelectedRtf = SetSpaceBeforeParagraph(SetSpaceAfterParagraph(rtfB.SelectedRtf, 3), 3)
        End Sub

        ''' <summary>
        ''' Only the last \sa in the selection is replaced, so earlier paragraphs keep theirs, and a
        ''' match at index 0 does not count as found. The old value is cut up to the next backslash
        ''' or closing brace, whichever comes first. With 6 points, "\sa120\par}" becomes
        ''' "\sa60\par}", because the backslash of \par comes before the brace.
        ''' </summary>
        Private Function SetSpaceAfterParagraph(ByVal OriginalRTFText As String, ByVal AmountInPoints As Integer) As String
            'At the end of a paragraph "\par" a \sa# parameter states how much space should be
            'put afterwards
            'Passes OriginalRTFText through a filter that looks for the last \sa# parameter, removes it
            'up to the next "\" or "}" (these control sequences terminate \sa#)
            'and inserts a new \sa# in its place
            Dim strNewText As String = OriginalRTFText
            Dim posSA As Integer = strNewText.LastIndexOf("\sa")
            Dim posControl As Integer
            Dim posEnd As Integer
            If posSA > 0 Then
                posControl = strNewText.IndexOf("\", posSA + 1)
                posEnd = strNewText.IndexOf("}", posSA + 1)
                If posControl > -1 Then
                    If posControl < posEnd Then
                        strNewText = strNewText.Remove(posSA, posControl - posSA)
                    End If
                End If
                If posEnd > -1 Then
                    If posEnd < posControl Then
                        strNewText = strNewText.Remove(posSA, posEnd - posSA)
                    End If
                End If
                strNewText = strNewText.Insert(posSA, "\sa" & (AmountInPoints * 10))

            Else
                ' With no \sa present, the value goes after the first \par and before the next
                ' control word or brace, so "\par\pard" becomes "\par\sa60\pard". With neither \sa
                ' nor \par, the RTF comes back unchanged.
                posSA = strNewText.IndexOf("\par")
                If posSA > -1 Then
                    posControl = strNewText.IndexOf("\", posSA + 1)
                    posEnd = strNewText.IndexOf("}", posSA + 1)
                    If posControl > -1 Then
                        If posControl < posEnd Then
                            strNewText = strNewText.Insert(posControl, "\sa" & (AmountInPoints * 10))
                        End If
                    End If
                    If posEnd > -1 Then
                        If posEnd < posControl Then
                            strNewText = strNewText.Insert(posEnd, "\sa" & (AmountInPoints * 10))
                        End If
                    End If

                End If
            End If
            Return strNewText
        End Function

        ''' <summary>
        ''' These are the same steps as SetSpaceAfterParagraph, applied to \sb, and again only the
        ''' last occurrence is replaced. For example, 8 points are written as \sb80.
        ''' </summary>
        Private Function SetSpaceBeforeParagraph(ByVal OriginalRTFText As String, ByVal AmountInPoints As Integer) As String
            'At the end of a paragraph "\par" a \sb# parameter states how much space should be
            'put before that line
            'Passes OriginalRTFText through a filter that looks for the last \sb# parameter, removes it
            'up to the next "\" or "}" (these control sequences terminate \sb#)
            'and inserts a new \sb# in its place
            Dim strNewText As String = OriginalRTFText
            Dim posSB As Integer = strNewText.LastIndexOf("\sb")
            Dim posControl As Integer
            Dim posEnd As Integer
            If posSB > 0 Then
                posControl = strNewText.IndexOf("\", posSB + 1)
                posEnd = strNewText.IndexOf("}", posSB + 1)
                If posControl > -1 Then
                    If posControl < posEnd Then
                        strNewText = strNewText.Remove(posSB, posControl - posSB)
                    End If
                End If
                If posEnd > -1 Then
                    If posEnd < posControl Then
                        strNewText = strNewText.Remove(posSB, posEnd - posSB)
                    End If
                End If
                strNewText = strNewText.Insert(posSB, "\sb" & (AmountInPoints * 10))

            Else
                posSB = strNewText.IndexOf("\par")
                If posSB > -1 Then
                    posControl = strNewText.IndexOf("\", posSB + 1)
                    posEnd = strNewText.IndexOf("}", posSB + 1)
                    If posControl > -1 Then
                        If posControl < posEnd Then
                            strNewText = strNewText.Insert(posControl, "\sb" & (AmountInPoints * 10))
                        End If
                    End If
                    If posEnd > -1 Then
                        If posEnd < posControl Then
                            strNewText = strNewText.Insert(posEnd, "\sb" & (AmountInPoints * 10))
                        End If
                    End If

                End If
            End If
            Return strNewText
        End Function

#End Region

#Region "Item Select/Deselect/Save/Changes"
        Private Sub rtfB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtfB.KeyDown
            ' And binds tighter than Or here, so the caret-at-last-character test applies only to
            ' the c_Text colour. The check and radio colours match at any caret position.
            If SelectedColor.Equals(c_Check) Or SelectedColor.Equals(c_Radio) Or _
               SelectedColor.Equals(c_Text) And rtfB.SelectionStart = rtfB.TextLength - 1 Then
                ' Resetting to oldCol keeps newly typed characters from taking on an item's marker
                ' colour.
                ' Mono's RichTextBox protects no text, and Windows refuses this colour for a selected field, which is protected.
                If rtfB.SelectionLength = 0 Then
                    ' Mono's RichTextBox gives this colour to the run after the one it holds its caret in, which after a click or a field put in can be another one or the line's last (a NullReferenceException), so a Select first puts the caret into the run of the character before it.
                    Me.IgnoreSelChange = True
                    rtfB.Select(rtfB.SelectionStart, 0)
                    Me.IgnoreSelChange = False
                    rtfB.SelectionColor = oldCol
                End If
                ' Left at the item's start and Right at its end keep the item tracked. Any other
                ' key with the caret inside the span drops it.
                If rtfB.SelectionStart >= Me.ObjStart And rtfB.SelectionStart <= Me.ObjStart + Me.ObjLen Then
                    If Not (rtfB.SelectionStart = Me.ObjStart And e.KeyCode = Keys.Left) And _
                       Not (rtfB.SelectionStart + rtfB.SelectionLength = Me.ObjStart + Me.ObjLen And e.KeyCode = Keys.Right) Then
                        Me.LastSel = SelObj.None
                        Me.ObjStart = -1
                        Me.ObjLen = 0
                    End If
                End If
            End If
            ' Mono's RichTextBox, on BackSpace at a last character alone in its run, leaves that run reaching past the text (painting throws) unless the empty run it keeps behind, as after a field at the text's end, has the same format; colouring the selected character first puts one of its own format there.
            If e.KeyCode = Keys.Back AndAlso rtfB.SelectionLength = 0 AndAlso rtfB.SelectionStart = rtfB.TextLength AndAlso SelectedColor.Equals(Color.Empty) AndAlso (rtfB.SelectionColor.Equals(c_Check) Or rtfB.SelectionColor.Equals(c_Radio)) Then rtfB.Select(rtfB.TextLength - 1, 1) : rtfB.SelectionColor = oldCol
            'If Backspace or Delete is pressed while an item is selected, remove the item
            If (e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back) And _
                (SelectedColor.Equals(c_Check) Or SelectedColor.Equals(c_Radio) Or SelectedColor.Equals(c_Text)) Then
                ' IgnoreSelChange stays True for the whole removal and is cleared only after the
                ' panel and the tracking fields are reset.
                Me.IgnoreSelChange = True
                ' A protected selection cannot be replaced, so protection is lifted before the
                ' empty assignment removes the item text.
                rtfB.SelectionProtected = False
                rtfB.SelectedText = ""
                Me.DoCleanup = False
                Me.ObjStart = -1
                Me.ObjLen = 0
                ' The property panel falls back to the lblNoSel placeholder, docked to fill it.
                pnlProp.Controls.Clear()
                pnlProp.Controls.Add(Me.lblNoSel)
                pnlProp.Controls(0).Dock = DockStyle.Fill
                Me.LastSel = SelObj.None
                Me.IgnoreSelChange = False

                ' Marking the key as handled stops the control from also applying its own Delete
                ' or Backspace to the text.
                e.Handled = True
                ' Mono's RichTextBox applies BackSpace at its character, which only SuppressKeyPress keeps from it.
                e.SuppressKeyPress = True

            End If
            ' Mono's RichTextBox protects no text, so Delete or BackSpace that would take part of a field is refused here, as Windows refuses it.
            Dim First As Integer = rtfB.SelectionStart + If(e.KeyCode = Keys.Back And rtfB.SelectionLength = 0, -1, 0)
            If (e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back) AndAlso (IsField(First) OrElse IsField(First + Math.Max(rtfB.SelectionLength, 1) - 1)) Then e.SuppressKeyPress = True
        End Sub

        Private Sub rtfB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtfB.KeyPress
            ' Mono's RichTextBox protects no text, so a character typed over part of a field is refused here, as Windows refuses it.
            If rtfB.SelectionLength > 0 AndAlso (IsField(rtfB.SelectionStart) OrElse IsField(rtfB.SelectionStart + rtfB.SelectionLength - 1)) Then e.Handled = True
        End Sub

        ''' <summary>
        ''' Whether the character at Index, a line break aside, is part of a field, which its colour tells. The
        ''' selection is put back as it was.
        ''' </summary>
        Private Function IsField(ByVal Index As Integer) As Boolean
            If Index < 0 OrElse Index >= rtfB.TextLength OrElse rtfB.Text.Chars(Index) = ControlChars.Lf Then Return False
            Dim Start As Integer = rtfB.SelectionStart, Length As Integer = rtfB.SelectionLength
            Me.IgnoreSelChange = True
            rtfB.Select(Index, 1)
            IsField = SelectedColor.Equals(c_Check) Or SelectedColor.Equals(c_Radio) Or SelectedColor.Equals(c_Text)
            rtfB.Select(Start, Length)
            Me.IgnoreSelChange = False
        End Function

        ''' <summary>
        ''' The selection's colour, or Nothing, which equals no field's colour, where Mono's RichTextBox finds no paragraph for
        ''' the selection (a caret in a wrapped line that was emptied) and its SelectionColor throws.
        ''' </summary>
        Private Function SelectedColor() As Color?
            Try
                SelectedColor = rtfB.SelectionColor
            Catch ex As NullReferenceException
                Return Nothing
            End Try
            ' Mono's RichTextBox reads the text's last character in the colour of the one before it; a field ends in "]", and only a Text field's colour goes on to what is typed after it at the end.
            If rtfB.SelectionStart + rtfB.SelectionLength = rtfB.TextLength AndAlso Not rtfB.Text.EndsWith("]") AndAlso Not SelectedColor.Equals(c_Text) Then SelectedColor = Color.Empty
        End Function

        ''' <summary>
        ''' This saves whichever item is tracked and sets DoCleanup, and LastSel is cleared before
        ''' the save call runs. With nothing tracked, no save happens.
        ''' </summary>
        Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
            Dim MyCurs As Integer = rtfB.SelectionStart
            Select Case Me.LastSel
                Case SelObj.Check
                    Me.DoCleanup = True
                    Me.LastSel = SelObj.None
                    Me.SaveCheck()
                Case SelObj.Radio
                    Me.DoCleanup = True
                    Me.LastSel = SelObj.None
                    Me.SaveRadio()
                Case SelObj.Text
                    Me.DoCleanup = True
                    Me.LastSel = SelObj.None
                    Me.SaveText()
            End Select
            ' If saving moved the selection start before the remembered caret, the start goes back
            ' to the caret and the length shrinks by the same distance. For example, start 15 with
            ' length 8 and caret 20 becomes start 20 with length 3.
            If rtfB.SelectionStart < MyCurs Then
                rtfB.Select(MyCurs, rtfB.SelectionLength - (MyCurs - rtfB.SelectionStart))
            End If
            ' Calling Select without arguments returns keyboard focus to the editor after the
            ' button click.
            rtfB.Select()
        End Sub

        Private Sub cbCase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCase.CheckedChanged
            Me.CaseSens = cbCase.Checked
        End Sub

        ''' <summary>
        ''' MouseIsDown stays set only when the press may start a text selection. It is cleared when
        ''' the click lands inside an already selected bracketed item, or when no "[" precedes the
        ''' caret.
        ''' </summary>
        Private Sub rtfB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtfB.MouseDown
            ' Mono moves the keyboard to a clicked control only while its form holds the focus,
            ' which a closed menu or message box can leave nowhere.
            rtfB.Focus()
            ' Mono's RichTextBox puts a click right of a line that ends in an empty run behind its line break, at the next line's start.
            If rtfB.SelectionLength = 0 AndAlso rtfB.SelectionStart > 0 AndAlso rtfB.Text.Chars(rtfB.SelectionStart - 1) = ControlChars.Lf AndAlso e.Y < rtfB.GetPositionFromCharIndex(rtfB.SelectionStart).Y Then rtfB.Select(rtfB.SelectionStart - 1, 0)
            Me.MouseIsDown = True
            If SelectedColor.Equals(c_Check) Or SelectedColor.Equals(c_Radio) Or _
               SelectedColor.Equals(c_Text) Then
                Dim EndBracket As Integer
                ' LastIndexOf searches backwards from the caret. In "ab [x] c" with the caret at
                ' 4, StartBracket is 3 and EndBracket is 6, one past "]".
                Dim StartBracket As Integer = rtfB.Text.LastIndexOf("[", rtfB.SelectionStart)
                If StartBracket > -1 Then
                    EndBracket = rtfB.Text.IndexOf("]", StartBracket) + 1
                    ' A caret directly after "]" counts as outside the item.
                    If EndBracket <> rtfB.SelectionStart Then
                        If StartBracket <= rtfB.SelectionStart And (rtfB.SelectionStart + rtfB.SelectionLength) <= EndBracket Then
                            'Already selected
                            'Dont change over into text-selection
                            Me.MouseIsDown = False
                        End If
                    End If
                Else
                    Me.MouseIsDown = False
                End If

            End If
        End Sub

        ''' <summary>
        ''' MouseUp and Click both clear the flag, so it never outlives a press.
        ''' </summary>
        Private Sub rtfB_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtfB.MouseUp
            Me.MouseIsDown = False
        End Sub

        Private Sub rtfB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfB.Click
            Me.MouseIsDown = False
        End Sub

#End Region

    End Class
End Namespace
