' Edits a question held in a rich text box: the tool bar formats text, and answer fields are
' embedded as bracketed, "|"-separated markers that are found only by their exact colour and
' protected against typing. A field button inserts a default marker, selects it and loads it into
' a property panel in pnlProp. Later selection changes go through ShowQuest, which first writes
' the field being left back from its panel (lastSel, objStart, objLen), then, if the caret lies
' inside another marker, selects that marker and shows its panel. Writing back builds the text in
' FieldMarker and puts it in place with ReplaceField. Each programmatic selection is wrapped in
' IgnoreSelChange so the SelectionChanged handler does not start a nested save or show.
Option Explicit On

Imports System.Windows.Forms
Imports Crownwood.Magic.Common
Imports Crownwood.Magic.Docking
Imports Crownwood.Magic.Menus
Imports SolbeLio.CommTeaching.Docking

Namespace CommLearning.Editor.Elements.GUI

	Partial Friend Class Quest
		Inherits DockChild

#Region "RTB events"

		''' <summary>
		''' Formatting and field buttons are dispatched on their Tag string, and only while
		''' SelectedColor has a value. The template, cut, copy and paste buttons are matched by
		''' identity further down, so they work either way.
		''' </summary>
		Private Sub tlbFmt_ButtonClick( _
		 ByVal sender As Object, _
		 ByVal e As ToolBarButtonClickEventArgs _
		 ) Handles tlbFmt.ButtonClick

			' Mono's RichTextBox finds no paragraph for a caret in a wrapped line that was emptied; there no format or field is set.
			Select Case If(SelectedColor.HasValue, e.Button.Tag, Nothing)
				' Bold is flipped and italic, underline and strikeout carry over. A selection
				' spanning several fonts has no SelectionFont, so nothing changes.
				Case "B"
					If rtfB.SelectionFont IsNot Nothing Then
						If rtfB.SelectionFont.Bold Then
							rtfB.SelectionFont = SetFontStyle( _
							 False, _
							 rtfB.SelectionFont.Italic, _
							 rtfB.SelectionFont.Underline, _
							 rtfB.SelectionFont.Strikeout _
							)
						Else
							rtfB.SelectionFont = SetFontStyle( _
							 True, _
							 rtfB.SelectionFont.Italic, _
							 rtfB.SelectionFont.Underline, _
							 rtfB.SelectionFont.Strikeout _
							)
						End If
					End If

				' The same toggle for italic, keeping bold, underline and strikeout.
				Case "I"
					If rtfB.SelectionFont IsNot Nothing Then
						If rtfB.SelectionFont.Italic Then
							rtfB.SelectionFont = SetFontStyle( _
							 rtfB.SelectionFont.Bold, _
							 False, _
							 rtfB.SelectionFont.Underline, _
							 rtfB.SelectionFont.Strikeout _
							)
						Else
							rtfB.SelectionFont = SetFontStyle( _
							 rtfB.SelectionFont.Bold, _
							 True, _
							 rtfB.SelectionFont.Underline, _
							 rtfB.SelectionFont.Strikeout _
							)
						End If
					End If

				Case "U"
					If rtfB.SelectionFont IsNot Nothing Then
						If rtfB.SelectionFont.Underline Then
							rtfB.SelectionFont = SetFontStyle( _
							 rtfB.SelectionFont.Bold, _
							 rtfB.SelectionFont.Italic, _
							 False, _
							 rtfB.SelectionFont.Strikeout _
							)
						Else
							rtfB.SelectionFont = SetFontStyle( _
							 rtfB.SelectionFont.Bold, _
							 rtfB.SelectionFont.Italic, _
							 True, _
							 rtfB.SelectionFont.Strikeout _
							)
						End If
					End If

				' Exactly one of the three alignment buttons is left pushed, whichever alignment
				' is chosen.
				Case "AL"
					SetAlignment(HorizontalAlignment.Left)
					tlbFmt_btnAL.Pushed = True
					tlbFmt_btnAC.Pushed = False
					tlbFmt_btnAR.Pushed = False

				Case "AC"
					SetAlignment(HorizontalAlignment.Center)
					tlbFmt_btnAL.Pushed = False
					tlbFmt_btnAC.Pushed = True
					tlbFmt_btnAR.Pushed = False

				Case "AR"
					SetAlignment(HorizontalAlignment.Right)
					tlbFmt_btnAL.Pushed = False
					tlbFmt_btnAC.Pushed = False
					tlbFmt_btnAR.Pushed = True

				Case "C"
					' The dialog opens on the selection's current colour.
					ColorDialog1.Color = rtfB.SelectionColor
					ColorDialog1.AllowFullOpen = True
					If ColorDialog1.ShowDialog() = DialogResult.OK Then
						' Markers are recognised by exact colour equality, so a chosen colour
						' equal to a field colour has its red part raised by one. For example, if
						' c_Text had red 40, the text gets red 41 and is never read as a field.
						If _
						 ColorDialog1.Color.Equals(c_Check) OrElse _
						 ColorDialog1.Color.Equals(c_Radio) OrElse _
						 ColorDialog1.Color.Equals(c_Text) Then

							ColorDialog1.Color = Color.FromArgb( _
							 ColorDialog1.Color.A, _
							 ColorDialog1.Color.R + 1, _
							 ColorDialog1.Color.G, _
							 ColorDialog1.Color.B _
							)

						End If
						rtfB.SelectionColor = ColorDialog1.Color
					End If

				' Colour and effects are hidden, so the dialog changes only face, size and style.
				' With mixed fonts in the selection no dialog opens.
				Case "Fnt"
					If rtfB.SelectionFont IsNot Nothing Then
						FontDialog1.Font = rtfB.SelectionFont
						FontDialog1.ShowColor = False
						FontDialog1.ShowApply = False
						FontDialog1.ShowEffects = False

						If FontDialog1.ShowDialog() = DialogResult.OK Then
							rtfB.SelectionFont = FontDialog1.Font
						End If
					End If

				' A field is refused with a beep when the caret or selection already carries a
				' field colour, so no field lands inside another field.
				Case "Check"
					If _
					 (Not rtfB.SelectionColor.Equals(c_Check)) AndAlso _
					 (Not rtfB.SelectionColor.Equals(c_Radio)) AndAlso _
					 (Not rtfB.SelectionColor.Equals(c_Text)) Then

						oldCol = rtfB.SelectionColor
						rtfB.SelectionColor = c_Check

						' Set before the text and selection change, so the SelectionChanged events
						' they raise do not run ShowQuest and save a field whose panel is not yet
						' loaded.
						IgnoreSelChange = True
						Dim strt As Integer = rtfB.SelectionStart
						' Default marker: mix flag 1, then six empty answers each flagged 0. It is
						' 27 characters long, which is objLen, and its inner text splits into the
						' 14 parts that ShowCheck reads.
						rtfB.SelectedText = "[Check|1||0||0||0||0||0||0]"
						objStart = strt
						objLen = 27
						rtfB.Select(strt, 27)
						' Mono gives inserted text the colour of the text before it, so the marker is coloured once it stands.
						rtfB.SelectionColor = c_Check
						' Protected so the marker cannot be typed into; the Save methods unprotect
						' it before rewriting.
						rtfB.SelectionProtected = True
						' lastSel tells the next ShowQuest to write the panel back into this
						' marker.
						lastSel = SelObj.Check
						ShowCheck("[Check|1||0||0||0||0||0||0]")
						IgnoreSelChange = False
					Else
						Beep()
					End If

				Case "Radio"
					If _
					 (Not rtfB.SelectionColor.Equals(c_Check)) AndAlso _
					 (Not rtfB.SelectionColor.Equals(c_Radio)) AndAlso _
					 (Not rtfB.SelectionColor.Equals(c_Text)) Then

						IgnoreSelChange = True
						oldCol = rtfB.SelectionColor
						rtfB.SelectionColor = c_Radio
						Dim strt As Integer = rtfB.SelectionStart
						rtfB.SelectedText = "[Radio|1|0|0||||||]"
						objStart = strt
						objLen = 19
						rtfB.Select(strt, 19)
						rtfB.SelectionColor = c_Radio
						rtfB.SelectionProtected = True
						lastSel = SelObj.Radio
						ShowRadio("[Radio|1|0|0||||||]")
						IgnoreSelChange = False
					Else
						Beep()
					End If

				Case "Text"
					If _
					 (Not rtfB.SelectionColor.Equals(c_Check)) AndAlso _
					 (Not rtfB.SelectionColor.Equals(c_Radio)) AndAlso _
					 (Not rtfB.SelectionColor.Equals(c_Text)) Then

						IgnoreSelChange = True
						oldCol = rtfB.SelectionColor
						rtfB.SelectionColor = c_Text
						Dim strt As Integer = rtfB.SelectionStart
						' The case flag comes from CaseSens as 0 or 1, followed by an empty
						' answer. For example, case-sensitive gives "[Text|1|]", 9 characters; the
						' length is taken from the string itself.
						Dim txt As String = "[Text|" & CInt(CaseSens).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & "|]"
						rtfB.SelectedText = txt
						objStart = strt
						objLen = txt.Length
						rtfB.Select(strt, txt.Length)
						rtfB.SelectionColor = c_Text
						rtfB.SelectionProtected = True
						lastSel = SelObj.Text
						ShowText(txt)
						IgnoreSelChange = False
					Else
						Beep()
					End If

			End Select

			' The template menu is rebuilt on every click and opened 5 pixels right of and below
			' the tool bar's top-left corner, converted to screen coordinates.
			If e.Button Is tlbFmt_Templates Then
				contextMenu1 = New PopupMenu
				With contextMenu1.MenuCommands
					.AddRange( _
						New MenuCommand() { _
							mnH1, _
							mnH2, _
							mnH3, _
							MenuItem1, _
							mnText, _
							MenuItem3, _
							mnStrong, _
							mnCode, _
							mnQuote, _
							mnBullets _
						} _
					)
				End With
				contextMenu1.TrackPopup(tlbFmt.PointToScreen(New Point(5, 5)))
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
		''' The style starts at Regular (zero) and each true flag is ORed in. The new font keeps the
		''' family and size of the current selection font, so callers first check that SelectionFont
		''' is not Nothing.
		''' </summary>
		Private Function SetFontStyle(ByVal Bold As Boolean, ByVal Italic As Boolean, ByVal Underline As Boolean, ByVal Strikeout As Boolean) As Font
			Dim fs As New FontStyle

			If Bold Then
				fs = fs Or System.Drawing.FontStyle.Bold
			End If
			If Italic Then
				fs = fs Or System.Drawing.FontStyle.Italic
			End If
			If Underline Then
				fs = fs Or System.Drawing.FontStyle.Underline
			End If
			If Strikeout Then
				fs = fs Or System.Drawing.FontStyle.Strikeout
			End If

			Return (New Font(rtfB.SelectionFont, fs))
		End Function

		Private Sub rtfB_SelectionChanged( _
		 ByVal sender As System.Object, _
		 ByVal e As System.EventArgs _
		) Handles rtfB.SelectionChanged

			' Mono's RichTextBox finds no paragraph for some selections; the buttons then keep their state.
			Try
				ToggleButtons( _
				 rtfB.SelectionAlignment, _
				 rtfB.SelectionColor, _
				 rtfB.SelectionFont _
				)
			Catch ex As NullReferenceException
			End Try

			' No save or show runs for programmatic selections, nor while MouseIsDown is set.
			If (Not IgnoreSelChange) And (Not MouseIsDown) Then
				ShowQuest()
			End If

		End Sub

		''' <summary>The text as RTFEditor.GetRtf gives it; the paragraphs it reads show no field.</summary>
		Friend Function GetRtf() As String
			IgnoreSelChange = True
			GetRtf = GUIExtensions.RTFEditor.GetRtf(rtfB)
			IgnoreSelChange = False
		End Function

		''' <summary>RTFEditor.SetAlignment on the question; the selection it moves for a while shows no field.</summary>
		Private Sub SetAlignment(ByVal Align As HorizontalAlignment)
			IgnoreSelChange = True
			GUIExtensions.RTFEditor.SetAlignment(rtfB, Align)
			IgnoreSelChange = False
		End Sub

		''' <summary>
		''' Saves the field being edited, if any, then shows the panel of the marker under the
		''' caret, or the no-selection label.
		''' </summary>
		Sub ShowQuest()
			Select Case lastSel
				Case SelObj.Check
					' The field being left is written back first. DoCleanup is set so the label
					' replaces its panel unless a new field is found below.
					DoCleanup = True
					lastSel = SelObj.None
					SaveCheck()

				Case SelObj.Radio
					DoCleanup = True
					lastSel = SelObj.None
					SaveRadio()

				Case SelObj.Text
					DoCleanup = True
					lastSel = SelObj.None
					SaveText()
			End Select

			' An unset SelectedColor equals none of the field colours.
			If _
			 SelectedColor.Equals(c_Check) Or _
			 SelectedColor.Equals(c_Radio) Or _
			 SelectedColor.Equals(c_Text) Then

				' The marker start is the nearest "[" at or before the caret, and its end is just
				' past the next "]". For example, "[Radio|1|0|0||||||]" at 10 gives 10 and 29, and
				' a caret at 15 lies inside.
				Dim oldObjStart As Integer = _
				 rtfB.Text.LastIndexOf("[", rtfB.SelectionStart)
				If oldObjStart > -1 Then
					Dim oldObjEnd As Integer = _
					 rtfB.Text.IndexOf("]", oldObjStart) + 1
					' The selection must fit inside the marker. A caret right after "]" (29 in the
					' example) does not open the field, so text can be typed behind it.
					If _
					 oldObjEnd <> rtfB.SelectionStart And _
					 oldObjStart <= rtfB.SelectionStart And _
					 rtfB.SelectionStart + rtfB.SelectionLength <= oldObjEnd Then

						Try
							' Cleared so the label does not replace the panel shown below.
							DoCleanup = False
							IgnoreSelChange = True

							Try
								' The whole marker is selected under IgnoreSelChange, so this
								' selection does not recurse into ShowQuest.
								rtfB.Select(oldObjStart, oldObjEnd - oldObjStart)
							Catch
							End Try

							IgnoreSelChange = False
							objStart = oldObjStart
							objLen = oldObjEnd - oldObjStart

							' The panel is chosen by the selected marker's colour; any colour
							' other than check or radio goes to ShowText.
							If rtfB.SelectionColor.Equals(c_Check) Then
								ShowCheck( _
								 rtfB.Text.Substring( _
								  oldObjStart, _
								  oldObjEnd - oldObjStart _
								 ) _
								)
								lastSel = SelObj.Check
							ElseIf rtfB.SelectionColor.Equals(c_Radio) Then
								ShowRadio( _
								 rtfB.Text.Substring( _
								  oldObjStart, _
								  oldObjEnd - oldObjStart _
								 ) _
								)
								lastSel = SelObj.Radio
							Else
								ShowText( _
								 rtfB.Text.Substring( _
								  oldObjStart, _
								  oldObjEnd - oldObjStart _
								 ) _
								)
								lastSel = SelObj.Text
							End If
						Catch
							IgnoreSelChange = False
						End Try
					Else
						DoCleanup = True
					End If
				Else
					DoCleanup = True
				End If
			Else
				If lastSel <> SelObj.None Then
					DoCleanup = True
				End If
			End If

			' objStart of -1 and objLen of 0 mark that no field is being edited.
			If DoCleanup Then
				DoCleanup = False
				objStart = -1
				objLen = 0
				pnlProp.Controls.Clear()
				pnlProp.Controls.Add(lblNoSel)
				pnlProp.Controls(0).Dock = DockStyle.Fill
				lastSel = SelObj.None
			End If

		End Sub

		''' <summary>
		''' Loads a check marker into its panel. Any missing part or unparsable flag falls through
		''' to ShowErr.
		''' </summary>
		Public Sub ShowCheck(ByVal Text As String)
			Try
				' The first and last characters are dropped. "[Check|1||0||0||0||0||0||0]" becomes
				' "Check|1||0|…", where indices 2 to 13 pair each answer text with its 0/1 flag.
				Dim FormatText As String = Text.Substring(1, Text.Length - 2)
				Dim Props() As String = FormatText.Split(CChar("|"))
				If Props(0) <> "Check" Then
					ShowErr()
					Exit Sub
				End If
				cbChMix.Checked = (Int32.Parse(Props(1), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
				' In evaluation mode the answers go to their own text boxes and panel, while the
				' flags still set the shared check boxes.
				If TheTag.IsEval = True Then
					txtChAnsEvl1.Text = Props(2)
					cbAns1.Checked = (Int32.Parse(Props(3), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAnsEvl2.Text = Props(4)
					cbAns2.Checked = (Int32.Parse(Props(5), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAnsEvl3.Text = Props(6)
					cbAns3.Checked = (Int32.Parse(Props(7), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAnsEvl4.Text = Props(8)
					cbAns4.Checked = (Int32.Parse(Props(9), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAnsEvl5.Text = Props(10)
					cbAns5.Checked = (Int32.Parse(Props(11), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAnsEvl6.Text = Props(12)
					cbAns6.Checked = (Int32.Parse(Props(13), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
				Else
					txtChAns1.Text = Props(2)
					cbAns1.Checked = (Int32.Parse(Props(3), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAns2.Text = Props(4)
					cbAns2.Checked = (Int32.Parse(Props(5), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAns3.Text = Props(6)
					cbAns3.Checked = (Int32.Parse(Props(7), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAns4.Text = Props(8)
					cbAns4.Checked = (Int32.Parse(Props(9), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAns5.Text = Props(10)
					cbAns5.Checked = (Int32.Parse(Props(11), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtChAns6.Text = Props(12)
					cbAns6.Checked = (Int32.Parse(Props(13), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
				End If

				' Only one panel is kept in pnlProp and it fills the space.
				pnlProp.Controls.Clear()
				If TheTag.IsEval = True Then
					pnlProp.Controls.Add(pnlCheckEvl)
				Else
					pnlProp.Controls.Add(pnlCheck)
				End If
				pnlProp.Controls(0).Dock = DockStyle.Fill
			Catch
				ShowErr()
			End Try
		End Sub

		''' <summary>
		''' Writes Marker over the field at objStart, in FieldColor. Mono's RichTextBox can give the text after a rewritten
		''' field the field's font and colour (a field at a line's start, or in a line that wraps), so the rest of the
		''' paragraph gets its own back, run by run.
		''' </summary>
		Private Sub ReplaceField(ByVal Marker As String, ByVal FieldColor As Color)
			' Callers set IgnoreSelChange and unprotect the field first, since every Select here
			' raises SelectionChanged. Formatting is recorded only up to the next line feed after
			' the field, or up to the text's end.
			Dim RestEnd As Integer = rtfB.Text.IndexOf(vbLf, objStart + objLen)
			If RestEnd < 0 Then RestEnd = rtfB.TextLength
			' Each run is its length, font and colour; the runs follow each other from the field's end.
			Dim Runs As New List(Of Object())
			' Each character is selected in turn and joins the last run when font and colour
			' match. For example, bold "ab" then regular "c" give runs (2, bold) and (1, regular).
			For i As Integer = objStart + objLen To RestEnd - 1
				rtfB.Select(i, 1)
				If Runs.Count > 0 AndAlso Runs(Runs.Count - 1)(1).Equals(rtfB.SelectionFont) AndAlso Runs(Runs.Count - 1)(2).Equals(rtfB.SelectionColor) Then
					Runs(Runs.Count - 1)(0) += 1
				Else
					Runs.Add(New Object() {1, rtfB.SelectionFont, rtfB.SelectionColor})
				End If
			Next
			' After the marker is replaced the runs are laid back from its new end. If it grows
			' from 27 to 33, the first run moves from objStart+27 to objStart+33.
			rtfB.Select(objStart, objLen)
			rtfB.SelectedText = Marker
			rtfB.Select(objStart, Marker.Length)
			rtfB.SelectionColor = FieldColor
			Dim At As Integer = objStart + Marker.Length
			For Each Run As Object() In Runs
				rtfB.Select(At, Run(0))
				rtfB.SelectionFont = Run(1)
				rtfB.SelectionColor = Run(2)
				At += Run(0)
			Next
		End Sub

		''' <summary>
		''' The marker of a field from its parts. The answers lose "|", "[" and "]", which delimit the marker and its
		''' parts, so the marker reads back as it was saved.
		''' </summary>
		Private Shared Function FieldMarker(ByVal Props() As String) As String
			' Part 0 ("[Check" and similar) keeps its bracket, so cleaning starts at index 1. The
			' caller's array is changed in place. An answer "a|b]" becomes "ab", and
			' {"[Text","1","x"} joins to "[Text|1|x]".
			For i As Integer = 1 To Props.Length - 1
				Props(i) = Props(i).Replace("|", "").Replace("[", "").Replace("]", "")
			Next
			Return Join(Props, "|") & "]"
		End Function

		Public Sub SaveCheck()
			' The user's selection is kept so it can be restored after the rewrite.
			Dim oldPos As Integer = rtfB.SelectionStart
			Dim oldLen As Integer = rtfB.SelectionLength

			IgnoreSelChange = True
			rtfB.Select(objStart, objLen)
			' A protected range cannot be replaced, so protection is lifted while the marker is
			' rewritten.
			rtfB.SelectionProtected = False

			rtfB.SelectionColor = c_Check
			Dim qry As String
			Dim Props() As String
			' Parts follow ShowCheck's order: type, mix, then text and flag for each of six
			' answers. Evaluation mode writes 0 for the mix flag and for every answer flag.
			If TheTag.IsEval = False Then
				Props = New String() {"[Check", CInt(cbChMix.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), txtChAns1.Text, CInt(cbAns1.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), txtChAns2.Text, CInt(cbAns2.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), txtChAns3.Text, CInt(cbAns3.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), txtChAns4.Text, CInt(cbAns4.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), txtChAns5.Text, CInt(cbAns5.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), txtChAns6.Text, CInt(cbAns6.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo)}
			Else
				Props = New String() {"[Check", "0", txtChAnsEvl1.Text, "0", txtChAnsEvl2.Text, "0", txtChAnsEvl3.Text, "0", txtChAnsEvl4.Text, "0", txtChAnsEvl5.Text, "0", txtChAnsEvl6.Text, "0"}
			End If
			qry = FieldMarker(Props)

			ReplaceField(qry, c_Check)
			' Protection is laid over the new marker length, not the old objLen.
			rtfB.Select(objStart, qry.Length)
			rtfB.SelectionProtected = True
			IgnoreSelChange = False

			Try
				' A caret behind the field's start is shifted by the change in marker length. For
				' example, a marker growing from 27 to 33 characters moves a caret at 40 to 46. An
				' out-of-range selection is swallowed.
				rtfB.Select(oldPos + If(oldPos > objStart, qry.Length - objLen, 0), oldLen)
			Catch
			End Try
		End Sub

		Public Sub ShowText(ByVal Text As String)
			Try
				Dim FormatText As String = Text.Substring(1, Text.Length - 2)
				Dim Props() As String = FormatText.Split(CChar("|"))
				If Props(0) <> "Text" Then
					ShowErr()
					Exit Sub
				End If
				cbCase.Checked = (Int32.Parse(Props(1), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
				If TheTag.IsEval = False Then
					txtAns.Text = Props(2)
				End If

				pnlProp.Controls.Clear()
				If TheTag.IsEval = True Then
					pnlProp.Controls.Add(pnlTextEvl)
				Else
					pnlProp.Controls.Add(pnlText)
				End If
				pnlProp.Controls(0).Dock = DockStyle.Fill
			Catch
				ShowErr()
			End Try
		End Sub

		''' <summary>
		''' Same steps as SaveCheck. Evaluation mode writes case flag 0 and an empty answer.
		''' </summary>
		Public Sub SaveText()
			Dim oldPos As Integer = rtfB.SelectionStart
			Dim oldLen As Integer = rtfB.SelectionLength

			IgnoreSelChange = True
			rtfB.Select(objStart, objLen)
			rtfB.SelectionProtected = False

			rtfB.SelectionColor = c_Text
			Dim txt As String
			Dim Props() As String
			If TheTag.IsEval = False Then
				Props = New String() {"[Text", CInt(cbCase.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), txtAns.Text}
			Else
				Props = New String() {"[Text", "0", ""}
			End If
			txt = FieldMarker(Props)

			ReplaceField(txt, c_Text)
			rtfB.Select(objStart, txt.Length)
			rtfB.SelectionProtected = True
			IgnoreSelChange = False

			Try
				' A caret behind the field moves by the change in marker length, and an
				' out-of-range selection is swallowed.
				rtfB.Select(oldPos + If(oldPos > objStart, txt.Length - objLen, 0), oldLen)
			Catch
			End Try
		End Sub

		''' <summary>
		''' Reads a radio marker with at least 10 parts: type, mix, multi-line, correct choice and
		''' six choice texts. Parse errors or missing parts go to ShowErr.
		''' </summary>
		Public Sub ShowRadio(ByVal Text As String)
			Try
				Dim FormatText As String = Text.Substring(1, Text.Length - 2)
				Dim Props() As String = FormatText.Split(CChar("|"))
				If Props(0) <> "Radio" Then
					ShowErr()
					Exit Sub
				End If
				cbRbMix.Checked = (Int32.Parse(Props(1), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
				If TheTag.IsEval = False Then
					cbMultiLine.Checked = (Int32.Parse(Props(2), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					' A value from 1 to 6 checks only that button. Any other value, such as 0 in a
					' new marker, leaves the buttons untouched.
					Select Case Int32.Parse(Props(3))
						Case 1
							rbRdAns1.Checked = True
							rbRdAns2.Checked = False
							rbRdAns3.Checked = False
							rbRdAns4.Checked = False
							rbRdAns5.Checked = False
							rbRdAns6.Checked = False
						Case 2
							rbRdAns1.Checked = False
							rbRdAns2.Checked = True
							rbRdAns3.Checked = False
							rbRdAns4.Checked = False
							rbRdAns5.Checked = False
							rbRdAns6.Checked = False
						Case 3
							rbRdAns1.Checked = False
							rbRdAns2.Checked = False
							rbRdAns3.Checked = True
							rbRdAns4.Checked = False
							rbRdAns5.Checked = False
							rbRdAns6.Checked = False
						Case 4
							rbRdAns1.Checked = False
							rbRdAns2.Checked = False
							rbRdAns3.Checked = False
							rbRdAns4.Checked = True
							rbRdAns5.Checked = False
							rbRdAns6.Checked = False
						Case 5
							rbRdAns1.Checked = False
							rbRdAns2.Checked = False
							rbRdAns3.Checked = False
							rbRdAns4.Checked = False
							rbRdAns5.Checked = True
							rbRdAns6.Checked = False
						Case 6
							rbRdAns1.Checked = False
							rbRdAns2.Checked = False
							rbRdAns3.Checked = False
							rbRdAns4.Checked = False
							rbRdAns5.Checked = False
							rbRdAns6.Checked = True
					End Select
					txtRdCh1.Text = Props(4)
					txtRdCh2.Text = Props(5)
					txtRdCh3.Text = Props(6)
					txtRdCh4.Text = Props(7)
					txtRdCh5.Text = Props(8)
					txtRdCh6.Text = Props(9)
				Else
					' Evaluation mode loads the multi-line flag and choices into its own controls
					' and ignores the correct choice.
					cbMultiLineEvl.Checked = (Int32.Parse(Props(2), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
					txtRdChEvl1.Text = Props(4)
					txtRdChEvl2.Text = Props(5)
					txtRdChEvl3.Text = Props(6)
					txtRdChEvl4.Text = Props(7)
					txtRdChEvl5.Text = Props(8)
					txtRdChEvl6.Text = Props(9)
				End If

				pnlProp.Controls.Clear()
				If TheTag.IsEval = True Then
					pnlProp.Controls.Add(pnlRadioEvl)
				Else
					pnlProp.Controls.Add(pnlRadio)
				End If
				pnlProp.Controls(0).Dock = DockStyle.Fill
			Catch
				ShowErr()
			End Try
		End Sub

		''' <summary>
		''' Same steps as SaveCheck, for a radio marker.
		''' </summary>
		Public Sub SaveRadio()
			Dim oldPos As Integer = rtfB.SelectionStart
			Dim oldLen As Integer = rtfB.SelectionLength

			IgnoreSelChange = True
			rtfB.Select(objStart, objLen)
			rtfB.SelectionProtected = False

			rtfB.SelectionColor = c_Radio

			Dim txt As String
			Dim rdCh As Integer = 0
			Dim Props() As String
			If TheTag.IsEval = False Then
				' The first checked button wins, and with none checked the choice is 6.
				If rbRdAns1.Checked Then
					rdCh = 1
				ElseIf rbRdAns2.Checked Then
					rdCh = 2
				ElseIf rbRdAns3.Checked Then
					rdCh = 3
				ElseIf rbRdAns4.Checked Then
					rdCh = 4
				ElseIf rbRdAns5.Checked Then
					rdCh = 5
				Else
					rdCh = 6
				End If
				Props = New String() {"[Radio", CInt(cbRbMix.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), CInt(cbMultiLine.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), rdCh.ToString(), txtRdCh1.Text, txtRdCh2.Text, txtRdCh3.Text, txtRdCh4.Text, txtRdCh5.Text, txtRdCh6.Text}
			Else
				' In evaluation mode rdCh stays 0 and the mix flag is written as 0.
				Props = New String() {"[Radio", "0", CInt(cbMultiLineEvl.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), rdCh.ToString(), txtRdChEvl1.Text, txtRdChEvl2.Text, txtRdChEvl3.Text, txtRdChEvl4.Text, txtRdChEvl5.Text, txtRdChEvl6.Text}
			End If
			txt = FieldMarker(Props)

			ReplaceField(txt, c_Radio)
			rtfB.Select(objStart, txt.Length)
			rtfB.SelectionProtected = True
			IgnoreSelChange = False

			Try
				' A caret behind the field moves by the change in marker length.
				rtfB.Select(oldPos + If(oldPos > objStart, txt.Length - objLen, 0), oldLen)
			Catch
			End Try
		End Sub

		''' <summary>
		''' Shows the no-selection label and clears lastSel, leaving objStart and objLen as they
		''' are.
		''' </summary>
		Public Sub ShowErr()
			pnlProp.Controls.Clear()
			pnlProp.Controls.Add(lblNoSel)
			pnlProp.Controls(0).Dock = DockStyle.Fill
			lastSel = SelObj.None
		End Sub

#End Region

	End Class

End Namespace
