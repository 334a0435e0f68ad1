' Edits the fraction-task settings of a lesson: SetValues copies a LessonInfo into a tree of
' task-type checkboxes, a difficulty track bar, four fraction text boxes and two option
' checkboxes, and GetValues builds a new LessonInfo from those controls. Both rely on the same
' tree layout: three top-level nodes with four, four and two leaf nodes, each leaf tied to one
' flag. The test button opens a modal dialog hosting a FracTask and stores a GetValues snapshot in
' Sets. DoNext then draws task types from that snapshot, and the answer handlers keep starting new
' tasks until the dialog closes.
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.LearningItems.Tasks

Namespace CommLearning.Editor.Elements.GUI
	Public Class FracTaskEditor
		''' <summary>
		''' FracTask shown in the test dialog; it is created anew on each test run and its answer
		''' events drive AnsweredC and AnsweredInC.
		''' </summary>
		Private FTc As FracTask
		''' <summary>
		''' Settings snapshot for the current test run; DoNext and AnsweredInC read it instead of
		''' the controls.
		''' </summary>
		Private Sets As LessonInfo

		Public Sub New()

			' This call is required by the Windows Form Designer.
			InitializeComponent()

			' Add any initialization after the InitializeComponent() call.
			' Alle Knoten öffnen und setzen
			Dim Node As TreeNode
			' Setting a top-level node's Checked raises AfterCheck, and that handler copies the
			' state to its child nodes, so every leaf task type ends up enabled.
			For Each Node In Me.TreeView1.Nodes
				Node.Checked = True
				Node.Expand()
			Next
		End Sub

		Public Sub SetValues(ByVal L As LessonInfo)
			If L Is Nothing Then
				Exit Sub
			End If

			' The AND keeps only this flag, and a nonzero result converts to True. Only leaf nodes
			' are set here, so the three top-level nodes keep their earlier check state.
			Me.TreeView1.Nodes(0).Nodes(0).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.Add))
			Me.TreeView1.Nodes(0).Nodes(1).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.Subtract))
			Me.TreeView1.Nodes(0).Nodes(2).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.Divide))
			Me.TreeView1.Nodes(0).Nodes(3).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.Multiply))
			Me.TreeView1.Nodes(1).Nodes(0).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.Expand))
			Me.TreeView1.Nodes(1).Nodes(1).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.Shorten))
			Me.TreeView1.Nodes(1).Nodes(2).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.FractionToDecimal))
			Me.TreeView1.Nodes(1).Nodes(3).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.DecimalToFraction))
			Me.TreeView1.Nodes(2).Nodes(0).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.Guess))
			Me.TreeView1.Nodes(2).Nodes(1).Checked = ((L.PossibleLessonTypes And FracTask.FracTaskConstants.Compare))

			Me.TrackBar1.Value = L.Difficulty
			Me.chkFracTwoRand.Checked = L.RandomizeFractions
			If Not L.RandomizeFractions Then
				' Any exception while copying the fixed fractions marks the caller's LessonInfo as
				' randomized.
				Try
					Me.nominator1.Text = L.FirstFractionNumerator.ToString
					Me.denominator1.Text = L.FirstFractionDenominator.ToString
					Me.nominator2.Text = L.SecondFractionNumerator.ToString
					Me.denominator2.Text = L.SecondFractionDenominator.ToString
				Catch
					L.RandomizeFractions = True
				End Try
			End If
			Me.CheckBox1.Checked = L.IncludeInToStats
			Me.chkNextLektionAfterFirstExam.Checked = L.JumpToNextLessonAfterFirstTask
		End Sub

		Public Function GetValues() As LessonInfo

			' Shadows the enum's type name; it starts at the enum's zero value, and each checked
			' leaf ORs in its flag.
			Dim FracTaskConstants As FracTask.FracTaskConstants

			If Me.TreeView1.Nodes(0).Nodes(0).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.Add
			End If
			If Me.TreeView1.Nodes(0).Nodes(1).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.Subtract
			End If
			If Me.TreeView1.Nodes(0).Nodes(2).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.Divide
			End If
			If Me.TreeView1.Nodes(0).Nodes(3).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.Multiply
			End If
			If Me.TreeView1.Nodes(1).Nodes(0).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.Expand
			End If
			If Me.TreeView1.Nodes(1).Nodes(1).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.Shorten
			End If
			If Me.TreeView1.Nodes(1).Nodes(2).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.FractionToDecimal
			End If
			If Me.TreeView1.Nodes(1).Nodes(3).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.DecimalToFraction
			End If
			If Me.TreeView1.Nodes(2).Nodes(0).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.Guess
			End If
			If Me.TreeView1.Nodes(2).Nodes(1).Checked Then
				FracTaskConstants = FracTaskConstants Or FracTask.FracTaskConstants.Compare
			End If

			If FracTaskConstants = FracTask.FracTaskConstants.None Then
				MsgBox("Sie haben keine möglichen Aufgabentypen ausgewählt. Deshalb werden alle Aufgabentypen aktiviert.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Kein Aufgabentyp gewählt.")
				' 1023 has the low ten bits set (1 through 512), which is the same range DoNext
				' draws from.
				FracTaskConstants = CType(1023, FracTask.FracTaskConstants)
			End If
			Dim FractaskEd As LessonInfo = New LessonInfo()
			FractaskEd.PossibleLessonTypes = FracTaskConstants

			FractaskEd.Difficulty = Me.TrackBar1.Value

			FractaskEd.RandomizeFractions = Me.chkFracTwoRand.Checked
			If Not FractaskEd.RandomizeFractions Then
				' Int32.Parse throws on empty, non-numeric or out-of-range text, and the catch
				' falls back to random fractions. Fields parsed before the failure keep their
				' values; for example, "3", "4", "x" sets the first fraction and then switches to
				' randomization.
				Try
					FractaskEd.FirstFractionNumerator = System.Int32.Parse(Me.nominator1.Text)
					FractaskEd.FirstFractionDenominator = System.Int32.Parse(Me.denominator1.Text)
					FractaskEd.SecondFractionNumerator = System.Int32.Parse(Me.nominator2.Text)
					FractaskEd.SecondFractionDenominator = System.Int32.Parse(Me.denominator2.Text)
				Catch
					FractaskEd.RandomizeFractions = True
				End Try
			End If
			FractaskEd.IncludeInToStats = Me.CheckBox1.Checked
			FractaskEd.JumpToNextLessonAfterFirstTask = Me.chkNextLektionAfterFirstExam.Checked
			Return FractaskEd
		End Function

		Private Sub chkFracTwoRand_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFracTwoRand.CheckedChanged
			' Fixed fractions are only editable while randomization is off.
			Me.nominator1.Enabled = Not Me.chkFracTwoRand.Checked
			Me.denominator1.Enabled = Not Me.chkFracTwoRand.Checked
			Me.nominator2.Enabled = Not Me.chkFracTwoRand.Checked
			Me.denominator2.Enabled = Not Me.chkFracTwoRand.Checked
		End Sub

		Private Sub TrackBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
			Me.lblLevel.Text = Me.TrackBar1.Value.ToString
		End Sub

		Private Sub TreeView1_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
			Dim n As TreeNode
			' Setting a child's Checked raises AfterCheck again, so a check cascades down through
			' every level below the clicked node.
			For Each n In e.Node.Nodes
				n.Checked = e.Node.Checked
			Next
		End Sub

		Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
			Dim n As Docking.DockChild = New Docking.DockChild
			FTc = New FracTask
			FTc.Dock = DockStyle.Fill
			FTc.Test = True
			AddHandler FTc.AnsweredCorrect, AddressOf AnsweredC
			AddHandler FTc.AnsweredInCorrect, AddressOf AnsweredInC
			n.MainForm.Dock = DockStyle.Fill
			n.MainForm.Controls.Add(FTc)
			n.StartPosition = FormStartPosition.CenterScreen
			n.Text = "Test der Bruchrechenaufgabe"
			n.BackColor = Color.White
			n.MaximizeBox = True
			n.MinimizeBox = False

			n.FormBorderStyle = FormBorderStyle.Sizable

			n.ClientSize = New Size(500, 300)

			' The snapshot must be taken before DoNext, which reads Sets.
			Sets = GetValues()

			DoNext()
			' ShowDialog blocks until the dialog closes, and only then are the handlers detached
			' and the dialog disposed.
			n.ShowDialog()
			RemoveHandler FTc.AnsweredCorrect, AddressOf AnsweredC
			RemoveHandler FTc.AnsweredInCorrect, AddressOf AnsweredInC
			n.Dispose()
		End Sub

		Private Sub DoNext()
			Dim ra As New Random
			Dim AT As Integer
			' Power of two from exponent 0..9, e.g. 3 gives 8. Every draw, including the first,
			' can yield 1.
			AT = 2 ^ ra.Next(0, 10)
			' Rejection sampling: with a mask of 2 Or 8, a draw of 1 gives 1 And 10 = 0 and is
			' redrawn, while a draw of 8 is kept. The loop ends only when the mask shares a bit
			' with 1 through 512.
			While ((AT And Sets.PossibleLessonTypes) = 0)
				AT = 2 ^ ra.Next(0, 10)
			End While
			If Sets.RandomizeFractions Then
				' With randomization on, Nothing is passed for both fractions.
				FTc.BeginTask(AT, Nothing, Nothing, Sets.Difficulty)
			Else
				FTc.BeginTask(AT, New Fraction(Sets.FirstFractionNumerator, Sets.FirstFractionDenominator), New Fraction(Sets.SecondFractionNumerator, Sets.SecondFractionDenominator), Sets.Difficulty)
			End If
		End Sub

		Private Sub AnsweredInC()
			' Uses the snapshot, whereas AnsweredC reads the checkbox directly.
			If Sets.JumpToNextLessonAfterFirstTask Then
				MsgBox("Nun käme die nächste Lektion", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Nächste Lektion")
			Else
				DoNext()
			End If
		End Sub

		Private Sub AnsweredC()
			Dim Random As New Random
			' The upper bound is exclusive, so Next returns 1 to 5 and every case can occur.
			Select Case Random.Next(1, 6)
				Case 1
					MsgBox("Herzlichen Glückwunsch! Ihre Antwort ist richtig", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Richtige Antwort")
				Case 2
					MsgBox("Ihre Antwort ist richtig! Gut gemacht", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Richtige Antwort")
				Case 3
					MsgBox("Exakt!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Richtige Antwort")
				Case 4
					MsgBox("Genau, das ist richtig!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Richtige Antwort")
				Case 5
					MsgBox("Ihre Antwort war richtig! Herzlichen Glückwunsch", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Richtige Antwort")
			End Select

			If Me.chkNextLektionAfterFirstExam.Checked Then
				MsgBox("Nun käme die nächste Lektion", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Nächste Lektion")
			Else
				DoNext()
			End If
		End Sub

		Private Sub FracTaskEditor_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus
			' Despite its name, this handler runs on GotFocus and passes focus forward to the next
			' control. Its arguments are: forward, not tab stops only, nested controls included,
			' and no wrap-around.
			Me.FindForm.SelectNextControl(Me, True, False, True, False)
		End Sub

	End Class

End Namespace
