' Hosts one fraction exercise at a time. BeginTask picks or draws the fractions, builds the child
' controls for the chosen task type and resets the attempt counter. CheckButton_Clicked then
' grades each submission. The two halves share state through _TaskType, the attempt counter Time
' and the Tag of the check button (and of some input controls). That Tag holds an Object array
' whose slot layout for each task type must match the slots the grader reads. Feedback goes out
' through SetText, and AnsweredCorrect or AnsweredInCorrect report the outcome.
Option Strict On
Option Explicit On 
Namespace CommLearning.Editor.Elements.GUI
''' <summary>
''' Every BeginTask disposes and rebuilds the child controls, so references to earlier children are
''' stale afterwards.
''' </summary>
Public Class FracTask
    Inherits System.Windows.Forms.ScrollableControl

    ''' <summary>
    ''' The values are distinct bits, but the shown code only ever tests them one at a time, in
    ''' Select Case and equality checks.
    ''' </summary>
    Public Enum FracTaskConstants
        None = 0
        Add = 1
        Subtract = 2
        Divide = 4
        Multiply = 8
        Expand = 16
        Shorten = 32
        FractionToDecimal = 64
        DecimalToFraction = 128
        Compare = 256
        Guess = 512
    End Enum

    ''' <summary>
    ''' Carries the German feedback text to the host; SetText raises it only while Test is False.
    ''' </summary>
    Public Event SetTextEvent(ByVal Text As String)
    ''' <summary>
    ''' Raised by the Compare, Shorten, FractionToDecimal and DecimalToFraction grading once the
    ''' learner has used up the tries allowed and the answer or relation has been revealed.
    ''' </summary>
    Public Event AnsweredInCorrect()
    ''' <summary>
    ''' Raised for exact answers. The decimal tasks also raise it for answers within 5 percent of
    ''' the exact value.
    ''' </summary>
    Public Event AnsweredCorrect()

#Region "Test Methode"
    ''' <summary>
    ''' When True, SetText shows feedback in a message box instead of raising SetTextEvent, so the
    ''' control can run without a listening host.
    ''' </summary>
    Private _Test As Boolean
    ''' <summary>
    ''' Created on first use by GetFraction or BeginTask and reused after that.
    ''' </summary>
    Private Ra As Random
    ''' <summary>
    ''' The constructor makes this control non-selectable, so focus that lands here is passed on to
    ''' the next control in tab order within the form.
    ''' </summary>
    Private Sub CommFrame_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        CType(Me.FindForm, System.Windows.Forms.Form).SelectNextControl(Me, True, False, True, False)
    End Sub
    Public Property Test() As Boolean
        Get
            Return _Test
        End Get
        Set(ByVal Value As Boolean)
            _Test = Value
        End Set
    End Property

    ''' <summary>
    ''' Single exit for all learner feedback, so switching Test changes where every message of the
    ''' grader appears.
    ''' </summary>
    Public Sub SetText(ByVal Text As String)
        If Test = False Then
            RaiseEvent SetTextEvent(Text)
        Else
            MsgBox(Text, MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, "Hinweis")
        End If
    End Sub
#End Region

#Region "Random Fractions"
    ''' <summary>
    ''' Draws a random fraction within the given ranges. The upper bounds are exclusive, as with
    ''' Random.Next. At levels 1 and 2 the result is a proper fraction with a denominator above
    ''' Min2. At higher levels only a zero denominator is excluded.
    ''' </summary>
    Private Function GetFraction(ByVal Level As Integer, ByVal Min1 As Integer, ByVal Min2 As Integer, ByVal Max1 As Integer, ByVal Max2 As Integer) As Fraction
        If Ra Is Nothing Then
            Ra = New Random
        End If
        Dim Num As Integer = Ra.Next(Min1, Max1)
        Dim Denom As Integer = Ra.Next(Min2, Max2)
        ' AndAlso binds tighter than OrElse, so this redraws when the denominator is zero, or when
        ' it equals Min2 at level 1 or 2. At level 1 this turns the drawn range 1..9 into 2..9.
        Do While Denom = 0 OrElse Denom = Min2 AndAlso Level <= 2
            Denom = Ra.Next(Min2, Max2)
        Loop
        If Level <= 2 Then
            ' Forces numerator below denominator for the low levels. With Level 1 bounds, e.g. a
            ' drawn 7/4 is redrawn until the numerator is 1, 2 or 3.
            Do While Num >= Denom
                Num = Ra.Next(Min1, Max1)
            Loop
        End If
        ' A fraction with both parts negative is flipped to both positive, e.g. -3/-7 becomes 3/7.
        ' A single negative sign stays on whichever part drew it.
        If Num < 0 AndAlso Denom < 0 Then
            Denom = -Denom
            Num = -Num
        End If
        Dim Result As New Fraction(Num, Denom)
        Return Result
    End Function

    ''' <summary>
    ''' Maps a level to its ranges. Level 1 gives numerators 1..8 over 2..9 and level 2 gives 1..14
    ''' over 2..14. Level 3 allows numerators -5..24 over -25..24, and level 4 gives -80..79 for
    ''' both parts.
    ''' </summary>
    Private Function GetFraction(ByVal Level As Integer) As Fraction
        Dim Min1, Min2, Max1, Max2 As Integer
        Select Case Level
            Case 1
                Min1 = 1
                Min2 = 1
                Max1 = 9
                Max2 = 10
            Case 2
                Min1 = 1
                Min2 = 1
                Max1 = 15
                Max2 = 15
            ' From level 3 on, the proper-fraction and minimum-denominator rules in the overload
            ' no longer apply, so improper, negative and zero-numerator fractions can occur.
            Case 3
                Min1 = -5
                Min2 = -25
                Max1 = 25
                Max2 = 25
            Case 4
                Min1 = -80
                Min2 = -80
                Max1 = 80
                Max2 = 80
        End Select
        Return GetFraction(Level, Min1, Min2, Max1, Max2)
    End Function
#End Region

#Region "Vars, Consts"
    ''' <summary>
    ''' Set by BeginTask and read by the grader to pick its branch. Divide grading can switch it to
    ''' Multiply partway through a task.
    ''' </summary>
    Dim _TaskType As FracTaskConstants
    ''' <summary>
    ''' Attempts on the current task. BeginTask resets it to 0 and each check adds one. Incomplete
    ''' input and "correct but reduce further" take the count back, so they do not use up a try.
    ''' </summary>
    Dim Time As Integer
#End Region

#Region "CheckButton_Clicked"
    ''' <summary>
    ''' Grades the current task. Handles both the check button's Click and the Ready events of the
    ''' input controls. It never receives the controls directly; it reads them from the sender's Tag
    ''' array, whose slots BeginTask fills per task type.
    ''' </summary>
    Private Sub CheckButton_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Slot meanings differ by task type; see the Tag assignments in BeginTask for each layout.
        Dim ControlsToGetInfosFrom As Object() = CType(CType(sender, System.Windows.Forms.Control).Tag, Object())
        ' Incremented before grading, so Time is 1 during the first check. The hint thresholds
        ' below (Time = 1, Time > 1, Time > 2, Time < 4) count from there.
        Time += 1
        Select Case _TaskType
            Case FracTaskConstants.Guess

#Region "Guess"
                ' Guess layout: slot 0 is the answer input and slot 1 the display showing the
                ' fraction to recognise.
                Dim FracInput As Fraction = CType(ControlsToGetInfosFrom(0), FracInput).CurrentFraction
                Dim FracToGuess As Fraction = CType(ControlsToGetInfosFrom(1), PartDisplay).Fraction
                If FracInput Is Nothing Then
                    SetText("Bitte vervollständigen Sie die Textfelder oberhalb des Befehles ""Überprüfen"".")
                    ' An incomplete input does not count as an attempt.
                    Time -= 1
                Else
                    Dim Correct As Decimal = FracToGuess.Decimal
                    Dim Input As Decimal = FracInput.Decimal
                    ' A zero input is handled apart because the percentage below divides by the
                    ' input.
                    If Input = 0 Then
                        If Input = Correct Then
                            RaiseEvent AnsweredCorrect()
                        Else
                            SetText("Der eingegebene Bruch ist falsch.")
                        End If
                    Else
                        ' Percent deviation relative to the input. For example, correct 0.5 and
                        ' input 0.4 gives CInt(100 - 125) = -25, reported as 25% too low. Input
                        ' 0.625 gives CInt(100 - 80) = 20.
                        Dim Diff As Integer = CInt(100 - 100 * Correct / Input)
                        If Correct <> Input Then
                            Dim Hint As String
                            Dim SwappedDiff As Integer
                            ' For large deviations, checks whether the reciprocal of the input
                            ' would fit. For example, correct 1/2 entered as 2/1 gives Diff 75.
                            ' The swapped input 1/2 gives SwappedDiff 0, so the swap hint is
                            ' shown.
                            If Diff > 20 OrElse Diff < -20 Then
                                SwappedDiff = Math.Abs(CInt(100 - 100 * Correct / New Fraction(FracInput.Denominator, FracInput.Numerator).Decimal))
                                If SwappedDiff < 5 Then
                                    Hint = "Zähler mit Nenner vertauscht? "
                                Else
                                    Hint = "Das ist eine zu hohe Abweichung. "
                                End If
                            ElseIf Diff > 5 OrElse Diff < -5 Then
                                ' Same reciprocal test for the 6–20 percent band, which otherwise
                                ' asks only for more precision.
                                SwappedDiff = Math.Abs(CInt(100 - 100 * Correct / New Fraction(FracInput.Denominator, FracInput.Numerator).Decimal))
                                If SwappedDiff < 5 Then
                                    Hint = "Zähler mit Nenner vertauscht? "
                                Else
                                    Hint = "Etwas genauer wäre besser... "
                                End If
                            ElseIf Diff < 5 AndAlso Diff > -5 Then
                                ' Within 4 percent the estimate is praised but still not accepted;
                                ' only an exact decimal match raises AnsweredCorrect.
                                Hint = "Gute Schätzung! "
                            End If
                            If Diff < 0 Then
                                ' A negative Diff means the input exceeds the correct value by
                                ' ratio. The message reports the magnitude as "too low" here and a
                                ' positive Diff as "too high".
                                SetText("Der Wert ist um " & CStr(-Diff) & "% zu gering. " & Hint)
                            Else
                                SetText("Der Wert ist um " & CStr(Diff) & "% zu hoch. " & Hint)
                            End If
                        ElseIf Correct = Input Then
                            RaiseEvent AnsweredCorrect()
                        End If
                    End If
                End If

#End Region

            ' Compare layout: slot 0 is the FracCompare whose Check returns flags for both the
            ' chosen and the correct relation.
            Case FracTaskConstants.Compare

#Region "Compare"
                Dim FracComp As FracCompare = CType(ControlsToGetInfosFrom(0), FracCompare)
                Dim Check As FracCompare.CheckResultConstants = FracComp.Check
                Dim Ok As Boolean
                ' The answer is right when the chosen flag and the correct flag agree for any one
                ' of the three relations.
                If (Check And FracCompare.CheckResultConstants.EqualChosen) <> 0 AndAlso _
                    (Check And FracCompare.CheckResultConstants.EqualCorrect) <> 0 Then
                    Ok = True
                ElseIf (Check And FracCompare.CheckResultConstants.HigherChosen) <> 0 AndAlso _
                    (Check And FracCompare.CheckResultConstants.HigherCorrect) <> 0 Then
                    Ok = True
                ElseIf (Check And FracCompare.CheckResultConstants.LowerChosen) <> 0 AndAlso _
                    (Check And FracCompare.CheckResultConstants.LowerCorrect) <> 0 Then
                    Ok = True
                End If
                Dim Word As String
                ' No flag set means the learner has not picked a sign yet, which is not counted as
                ' an attempt.
                If Check = FracCompare.CheckResultConstants.None Then
                    SetText( _
                        "Bitte wählen Sie ein Verhältnis der Brüche aus, indem Sie auf " & _
                        "das Fragezeichen klicken, bis das richtige Zeichen erscheint." _
                        )
                    Time -= 1
                ElseIf Ok Then
                    RaiseEvent AnsweredCorrect()
                Else
                    ' Picks the wording for the correct relation; if several correct flags were
                    ' set, the last matching test wins.
                    If (Check And FracCompare.CheckResultConstants.EqualCorrect) <> 0 Then
                        Word = " genauso groß."
                    End If
                    If (Check And FracCompare.CheckResultConstants.HigherCorrect) <> 0 Then
                        Word = " größer."
                    End If
                    If (Check And FracCompare.CheckResultConstants.LowerCorrect) <> 0 Then
                        Word = " kleiner."
                    End If
                    ' The first wrong answer only says "wrong". From the second on, the correct
                    ' relation is named and the task is reported as failed.
                    If Time = 1 Then
                        SetText("Falsch.")
                    Else
                        SetText("Falsch, der Bruch ist" + Word)
                        RaiseEvent AnsweredInCorrect()
                    End If
                End If

#End Region

            Case FracTaskConstants.Add, FracTaskConstants.Divide, _
                FracTaskConstants.Multiply, FracTaskConstants.Subtract

#Region "Add, Divide, Multiply, Subtract"
                ' Layout for the four arithmetic tasks: slot 0 holds the operand pair, slot 1 the
                ' answer input.
                Dim FracComp As FracCompare = CType(ControlsToGetInfosFrom(0), FracCompare)
                Dim FracInput As Fraction = CType(ControlsToGetInfosFrom(1), FracInput).CurrentFraction
                If FracInput Is Nothing Then
                    SetText("Bitte vervollständigen Sie die Werte oberhalb der Schaltfläche ""Überprüfen"".")
                    Time -= 1
                    Exit Sub
                Else
                    ' The input is reduced before the checks below, which match numerator and
                    ' denominator exactly rather than by value.
                    FracInput.Shorten()
                End If
                Dim Frac1, Frac2 As Fraction
                Frac2 = FracComp.Frac2
                Frac1 = FracComp.Frac1
                Dim SumFrac, DiffFrac1, DiffFrac2, ProdFrac, DivFrac As Fraction
                ' Every operation's result is computed, whatever the task, so a wrong answer can
                ' be matched against the result of the wrong operation or a typical slip.
                SumFrac = Fraction.Add(Frac2, Frac1)
                DiffFrac1 = Fraction.Subtract(Frac1, Frac2)
                DiffFrac2 = Fraction.Subtract(Frac2, Frac1)
                ProdFrac = Fraction.Multiply(Frac1, Frac2)
                ' Dividing can fail, for example when Frac2 is zero, which the generator only
                ' excludes for Divide tasks. Then DivFrac stays Nothing and the division-related
                ' diagnosis is skipped.
                Try
                    DivFrac = Fraction.Divide(Frac1, Frac2)
                Catch
                    DivFrac = Nothing
                End Try
                Dim Result As Fraction
                Dim Action, Explain As String
                ' Chooses the expected result plus the verb stem and the explanation used in the
                ' German feedback.
                If _TaskType = FracTaskConstants.Add Then
                    Result = SumFrac
                    Action = "addier"
                    Explain = _
                        "Um Brüche zu addieren, müssen Sie die Brüche auf den " & _
                        "Hauptnenner erweitern und die Zähler addieren."
                ElseIf _TaskType = FracTaskConstants.Divide Then
                    Result = DivFrac
                    Action = "dividier"
                    Explain = _
                        "Um Brüche zu dividieren, müssen Sie den Kehrwert des " & _
                        "zweiten Bruches bilden und Zähler mal Zähler und Nenner mal Nenner rechnen."
                ElseIf _TaskType = FracTaskConstants.Multiply Then
                    Explain = _
                        "Um Brüche zu multiplizieren, müssen Zähler mal Zähler und " & _
                        "Nenner mal Nenner rechnen."
                    Action = "multiplizier"
                    Result = ProdFrac
                ElseIf _TaskType = FracTaskConstants.Subtract Then
                    Result = DiffFrac1
                    Action = "subtrahier"
                    Explain = _
                        "Um Brüche zu subtrahieren, müssen Sie die Brüche auf den " & _
                        "Hauptnenner erweitern und den zweiten Zähler vom ersten abziehen."
                End If
                ' Result is Nothing if a Divide task's division failed; then no input counts as
                ' correct.
                If Result IsNot Nothing AndAlso FracInput.Numerator = Result.Numerator AndAlso _
                    FracInput.Denominator = Result.Denominator Then
                    RaiseEvent AnsweredCorrect()
                Else
                    ' Reference identity is used deliberately: for a Subtract task Result is the
                    ' very object DiffFrac1, so "you subtracted" is suppressed there. A wrong
                    ' Subtract answer equal to Frac2 - Frac1 instead gets the "wrong way round"
                    ' message below.
                    If DiffFrac1 IsNot Result AndAlso FracInput.Numerator = DiffFrac1.Numerator AndAlso _
                        FracInput.Denominator = DiffFrac1.Denominator Then
                        SetText("Sie haben subtrahiert, nicht " + Action + "t.")
                    ElseIf FracInput.Numerator = DiffFrac2.Numerator AndAlso _
                        FracInput.Denominator = DiffFrac2.Denominator Then
                        If DiffFrac1 Is Result Then
                            SetText("Sie haben falsch herum subtrahiert.")
                        Else
                            SetText("Sie haben subtrahiert, nicht " + Action + "t.")
                        End If
                    ElseIf FracInput.Denominator = Frac1.Denominator + Frac2.Denominator AndAlso _
                        FracInput.Numerator = Frac1.Numerator + Frac2.Numerator Then
                        ' Detects adding numerators and denominators separately. For example, 1/3
                        ' + 1/4 entered as 2/7.
                        SetText("Sie haben Zähler und Nenner addiert. " + Explain)
                    ElseIf FracInput.Denominator = Frac1.Numerator + Frac2.Numerator AndAlso _
                        FracInput.Numerator = Frac1.Denominator + Frac2.Denominator Then
                        ' Same slip with the sums placed the other way up.
                        SetText("Sie haben Zähler und Nenner addiert. " + Explain)
                    ElseIf Not ProdFrac Is Result AndAlso _
                        FracInput.Denominator = ProdFrac.Denominator AndAlso _
                        FracInput.Numerator = ProdFrac.Numerator Then
                        ' Detects the product when multiplying was not the task; for a Multiply
                        ' task ProdFrac is Result and was already accepted above.
                        SetText("Sie haben Zähler und Nenner multipliziert. " + Explain)
                    ElseIf FracInput.Denominator = Frac1.Denominator * Frac2.Numerator AndAlso _
                        FracInput.Numerator = Frac1.Numerator * Frac2.Denominator OrElse _
                        FracInput.Denominator = Frac1.Numerator * Frac2.Denominator AndAlso _
                        FracInput.Numerator = Frac1.Denominator * Frac2.Numerator Then
                        ' Detects cross multiplication in either orientation. For example, 1/2 and
                        ' 3/5 entered as 5/6 (1·5 over 2·3) or as 6/5.
                        SetText("Sie haben Zähler und Nenner über Kreuz multipliziert. " + Explain)
                    ElseIf DivFrac IsNot Nothing AndAlso Not DivFrac Is Result AndAlso _
                        FracInput.Denominator = DivFrac.Denominator AndAlso _
                        FracInput.Numerator = DivFrac.Numerator Then
                        ' Detects the quotient when dividing was not the task, guarding against a
                        ' failed division.
                        SetText("Sie haben Zähler und Nenner dividiert. " + Explain)
                    Else
                        SetText("Der Bruch ist falsch. " + Explain)
                    End If
                    ' From the second attempt on, the operands themselves are changed on screen as
                    ' a hint.
                    If Time > 1 Then
                        If _TaskType = FracTaskConstants.Add OrElse _
                            _TaskType = FracTaskConstants.Subtract Then
                            ' Called on the operand objects themselves; the repaint below is what
                            ' makes any change to them visible.
                            Fraction.FindMainDenominator(Frac1, Frac2)
                        ElseIf _TaskType = FracTaskConstants.Multiply Then
                            ' For Multiply the operands are reduced in place before being redrawn.
                            Frac1.Shorten()
                            Frac2.Shorten()
                        ElseIf Time > 2 Then
                            ' From the third attempt, a division is rewritten as a multiplication
                            ' by the reciprocal. For example, 1/2 : 3/4 becomes 1/2 * 4/3.
                            ' Switching _TaskType makes later checks grade it as a product of the
                            ' same value.
                            Frac2 = New Fraction(Frac2.Denominator, Frac2.Numerator)
                            FracComp.CompDisp.Text = "*"
                            FracComp.Frac2 = Frac2
                            _TaskType = FracTaskConstants.Multiply
                        End If
                        ' Invalidate followed by Update repaints both operand displays immediately
                        ' rather than on the next idle paint.
                        FracComp.FracDisp1.Invalidate()
                        FracComp.FracDisp1.Update()
                        FracComp.FracDisp2.Invalidate()
                        FracComp.FracDisp2.Update()
                    End If
                End If

#End Region

            Case FracTaskConstants.Expand

#Region "Expand"
                ' Expand layout: slot 0 is the FracExpand pair, slot 1 the target expanded
                ' fraction built in BeginTask.
                Dim FracExp As FracExpand = CType(CType(CType(sender, System.Windows.Forms.Control).Tag, Object())(0), FracExpand)
                Dim FracInput As Fraction = FracExp.FracDisp2.CurrentFraction
                Dim FracExpandSettings As Fraction = CType(CType(CType(sender, System.Windows.Forms.Control).Tag, Object())(1), Fraction)
                If FracInput Is Nothing Then
                    SetText("Bitte füllen Sie die fehlenden Zahlen der Brüche aus.")
                    Time -= 1
                Else
                    Dim Frac1 As Fraction = FracExp.FracDisp1.Fraction
                    ' Reduces a copy so the learner's entry stays as typed.
                    Dim FracInputShort As Fraction = FracInput.Clone
                    FracInputShort.Shorten()
                    ' The reduced input is compared with the original fraction through CompareTo.
                    ' Since one part of the answer is fixed and read-only, this effectively checks
                    ' the missing part.
                    If FracInputShort.CompareTo(Frac1) = 0 Then
                        RaiseEvent AnsweredCorrect()
                    ElseIf Time < 2 Then
                        SetText("Ihre Antwort ist falsch.")
                    ElseIf FracExp.FracDisp2.txtDenom.ReadOnly Then
                        ' The hint factor comes from the fixed part. For example, 3/4 expanded by
                        ' 3 to 9/12 with the denominator given: 12 \ 4 = 3.
                        SetText("Ihre Antwort ist falsch. Multiplizieren Sie mit " & CStr(FracExpandSettings.Denominator \ Frac1.Denominator) & ".")
                    Else
                        ' With the numerator given, the factor is taken from the numerators
                        ' instead.
                        SetText("Ihre Antwort ist falsch. Multiplizieren Sie mit " & CStr(FracExpandSettings.Numerator \ Frac1.Numerator) & ".")
                    End If
                End If
#End Region

            Case FracTaskConstants.Shorten

#Region "Shorten"
                ' Shorten layout uses only slot 0, the FracExpand pair.
                Dim FracExp As FracExpand = CType(CType(CType(sender, System.Windows.Forms.Control).Tag, Object())(0), FracExpand)
                Dim FracInput As Fraction = FracExp.FracDisp2.CurrentFraction
                If FracInput Is Nothing Then
                    SetText("Bitte füllen Sie die fehlenden Zahlen der Brüche aus.")
                    Time -= 1
                Else
                    Dim Frac1 As Fraction = FracExp.FracDisp1.Fraction
                    Dim FracShort As Fraction = Frac1.Clone
                    FracShort.Shorten()
                    Dim FracInputShort As Fraction = FracInput.Clone
                    FracInputShort.Shorten()
                    ' Only the fully reduced form counts as correct. For example, for 12/18 only
                    ' 2/3 passes here.
                    If FracInput.Numerator = FracShort.Numerator AndAlso _
                        FracInput.Denominator = FracShort.Denominator Then
                        RaiseEvent AnsweredCorrect()
                    ElseIf FracInputShort.CompareTo(Frac1) = 0 Then
                        ' A partly reduced answer is acknowledged but not counted as an attempt,
                        ' so the learner can continue.
                        SetText("Ihre Antwort ist richtig, Sie können jedoch noch weiter kürzen.")
                        Time -= 1
                    ElseIf Time < 2 Then
                        SetText("Ihre Antwort ist falsch.")
                    Else
                        ' After the second wrong attempt the fully reduced answer is revealed and
                        ' the task reported failed.
                        SetText("Die Antwort lautet: " & CStr(FracShort.Numerator) & "/" & FracShort.Denominator)
                        RaiseEvent AnsweredInCorrect()
                    End If
                End If
#End Region

            Case FracTaskConstants.FractionToDecimal

#Region "FractionToDecimal"
                ' FractionToDecimal layout: slot 0 is the Fraction itself, slot 1 the TextBox
                ' holding the typed decimal.
                Dim FracToTest As Fraction = CType(CType(CType(sender, System.Windows.Forms.Control).Tag, Object())(0), Fraction)
                ' Reduced in place on every check; the stored Tag fraction is the same object each
                ' time.
                FracToTest.Shorten()
                Dim Input As Decimal
                Try
                    ' CDec throws on empty or non-numeric text. That is treated like an incomplete
                    ' answer and not counted.
                    Input = CDec(CType(CType(CType(sender, System.Windows.Forms.Control).Tag, Object())(1), System.Windows.Forms.TextBox).Text)
                Catch
                    SetText("Bitte füllen Sie die fehlenden Zahlen der Brüche aus.")
                    Time -= 1
                    Exit Sub
                End Try
                Dim Diff As Integer
                If FracToTest.Decimal <> 0 Then
                    ' For example, for 1/3 and input 0.33: 100·0.33/0.3333… ≈ 99.0, so Diff = 1.
                    ' That lands in the near-perfect band and counts as correct. Input 0.4 gives
                    ' Diff -20.
                    Diff = CInt(100 - 100 * Input / FracToTest.Decimal)
                ElseIf Input <> 0 Then
                    ' Against a zero value any other input is off by its whole amount.
                    Diff = 100
                End If
                ' Diff rounds to 0 for deviations under half a percent, which also counts as
                ' correct.
                If Input = FracToTest.Decimal OrElse Diff = 0 Then
                    RaiseEvent AnsweredCorrect()
                ElseIf Diff < 5 AndAlso Diff > -5 Then
                    ' Within 4 percent the answer is accepted, and the exact value is shown with
                    ' four decimals.
                    SetText("Das war schon fast perfekt! Exakter wäre: " & FracToTest.Decimal.ToString("F4") & ".")
                    RaiseEvent AnsweredCorrect()
                ElseIf Time < 4 Then
                    ' The first three imprecise attempts get a retry message with the deviation;
                    ' the fourth reveals the value and fails the task.
                    SetText("Sie liegen um " & Math.Abs(Diff).ToString("F0") & "% falsch. Kriegen Sie es noch etwas genauer hin?")
                Else
                    SetText("Das ist zu ungenau. Exakt wäre: " & FracToTest.Decimal.ToString("F4") & ".")
                    RaiseEvent AnsweredInCorrect()
                End If
#End Region

            Case FracTaskConstants.DecimalToFraction

#Region "DecimalToFraction"

                ' DecimalToFraction layout: slot 0 is the target Fraction, slot 1 the FracInput.
                Dim FracToTest As Fraction = CType(CType(CType(sender, System.Windows.Forms.Control).Tag, Object())(0), Fraction)
                FracToTest.Shorten()
                Dim FracInput As Fraction = CType(ControlsToGetInfosFrom(1), FracInput).CurrentFraction
                If FracInput Is Nothing Then
                    SetText("Bitte füllen Sie das freie die fehlenden Zahlen der Brüche aus.")
                    Time -= 1
                    Exit Sub
                Else
                    FracInput.Shorten()
                End If
                ' Both sides are reduced first, so any fraction equal in lowest terms is an exact
                ' match.
                If FracToTest.Numerator = FracInput.Numerator AndAlso _
                    FracToTest.Denominator = FracInput.Denominator Then
                    RaiseEvent AnsweredCorrect()
                    Exit Sub
                End If
                Dim Diff As Integer
                If FracToTest.Decimal <> 0 Then
                    ' For example, target 0.75 and input 7/10: 100·0.7/0.75 ≈ 93.33, so Diff =
                    ' CInt(6.67) = 7, which asks for a retry.
                    Diff = CInt(100 - 100 * FracInput.Decimal / FracToTest.Decimal)
                ElseIf FracInput.Decimal <> 0 Then
                    ' Against a zero value any other input is off by its whole amount.
                    Diff = 100
                End If
                ' Reached only for inputs that are not the same fraction but round to within half
                ' a percent.
                If Diff = 0 Then
                    RaiseEvent AnsweredCorrect()
                ElseIf Diff < 5 AndAlso Diff > -5 Then
                    SetText("Das war schon fast perfekt! Exakter wäre: " & CStr(FracToTest.Numerator) & "/" & FracToTest.Denominator & ".")
                    RaiseEvent AnsweredCorrect()
                ElseIf Time < 4 Then
                    SetText("Sie liegen um " & Math.Abs(Diff).ToString("F0") & "% falsch. Kriegen Sie es noch etwas genauer hin?")
                Else
                    SetText("Das ist zu ungenau. Exakt wäre: " & CStr(FracToTest.Numerator) & "/" & FracToTest.Denominator & ".")
                    RaiseEvent AnsweredInCorrect()
                End If
#End Region

        End Select
    End Sub
#End Region

#Region "Begin/EndTask"
    ''' <summary>
    ''' Removes and disposes every task control, leaving the control empty until the next BeginTask.
    ''' </summary>
    Public Sub EndTask()
        DisposeTaskControls()
        Me.Controls.Clear()
    End Sub
    Private Sub DisposeTaskControls()
        ' Disposing a child also removes it from this control's collection.
        Do While Me.Controls.Count > 0
            Me.Controls(0).Dispose()
        Loop
    End Sub
    ''' <summary>
    ''' Frac1 and Frac2 may be Nothing, in which case they are drawn for Level. Shorten always draws
    ''' a new Frac1, and Expand redraws it while numerator equals denominator. The region then
    ''' builds the task's controls and wires each check to CheckButton_Clicked.
    ''' </summary>
    Public Sub BeginTask(ByVal TaskType As FracTaskConstants, ByVal Frac1 As Fraction, ByVal Frac2 As Fraction, ByVal Level As Integer)
        Me._TaskType = TaskType
        #Region "GetFraction"
        If Frac1 Is Nothing Then
            Frac1 = GetFraction(Level)
            If TaskType = FracTaskConstants.DecimalToFraction Then
                ' Redraws until the fractional part prints in at most four characters. For
                ' example, a value whose fractional part prints as 0.75 passes, while one printing
                ' as 0.3333… does not. This keeps the two-decimal display used below exact.
                Do Until (Decimal.Remainder(Frac1.Decimal, Decimal.One).ToString.Length <= 4)
                    Frac1 = GetFraction(Level)
                Loop
            End If
            If TaskType = FracTaskConstants.Subtract AndAlso Level < 3 Then
                ' At levels 1 and 2 numerators start at 1. A Frac1 of 1/d would leave the Frac2
                ' loop below no second fraction giving a positive difference.
                Do Until Frac1.Numerator >= 2
                    Frac1 = GetFraction(Level)
                Loop
            End If

            If TaskType = FracTaskConstants.Guess Then
                ' Redrawn with level 1 ranges, whose denominators are at most 9, so this loop ends
                ' after one redraw at most.
                Do Until Math.Abs(Frac1.Denominator) <= 14
                    Frac1 = GetFraction(1)
                Loop
            End If
            If TaskType = FracTaskConstants.Expand Then
                ' Level 3 rules with bounds 1..14 for both parts, so Expand starts from positive
                ' fractions that may be improper or already expandable.
                Frac1 = GetFraction(3, 1, 1, 15, 15)
            End If
        End If
        ' Only the two-operand tasks need a second fraction.
        If TaskType = FracTaskConstants.Add OrElse _
            TaskType = FracTaskConstants.Compare OrElse _
            TaskType = FracTaskConstants.Divide OrElse _
            TaskType = FracTaskConstants.Multiply OrElse _
            TaskType = FracTaskConstants.Subtract Then
            If Frac2 Is Nothing Then
                Frac2 = GetFraction(Level)
                ' From level 3 on a zero numerator is possible; Divide redraws it so the division
                ' has a nonzero divisor.
                Do While TaskType = FracTaskConstants.Divide AndAlso Frac2.Numerator = 0
                    Frac2 = GetFraction(Level)
                Loop
                If TaskType = FracTaskConstants.Add AndAlso Level = 1 Then
                    ' Level 1 addition uses equal denominators, so no common denominator has to be
                    ' found.
                    Do Until Frac2.Denominator = Frac1.Denominator
                        Frac2 = GetFraction(Level)

                    Loop
                End If
                If TaskType = FracTaskConstants.Subtract AndAlso Level < 3 Then
                    ' Redraws while, at level 1, the denominators differ, or while the numerator
                    ' of Frac1 - Frac2 is below 1.
                    Do While Frac2.Denominator <> Frac1.Denominator AndAlso Level = 1 OrElse _
                        Fraction.Subtract(Frac1, Frac2).Numerator < 1
                        Frac2 = GetFraction(Level)
                    Loop
                End If
            End If
        End If
        #End Region
        ' The old task's controls are disposed before the new ones are built.
        DisposeTaskControls()
        Me.Controls.Clear()
        ' A new task starts with no attempts counted.
        Time = 0
        Select Case TaskType

#Region "Guess"
            Case FracTaskConstants.Guess
                Dim PartDisp As New PartDisplay(Level > 3)
                ' Next(0, 4) yields 0..3. The loop rejects NormalFraction so the fraction to guess
                ' is never shown in plain fraction form.
                PartDisp.DisplayType = CType(New Random().Next(0, 4), PartDisplay.DisplayTypeConstants)
                Do Until PartDisp.DisplayType <> PartDisplay.DisplayTypeConstants.NormalFraction
                    PartDisp.DisplayType = CType(New Random().Next(0, 4), PartDisplay.DisplayTypeConstants)
                Loop
                PartDisp.Fraction = Frac1
                PartDisp.Size = New Size(24, 24)
                PartDisp.Dock = DockStyle.Fill
                PartDisp.Visible = True

                Dim QuestionText As New System.Windows.Forms.Label
                Dim Check As New System.Windows.Forms.Button

                Dim CheckTab As New System.Windows.Forms.Panel
                With QuestionText
                    .Text = "Um welchen Bruch handelt es sich links?"
                    .Height = 40
                    .Dock = DockStyle.Top
                    .Visible = True
                End With
                Dim FracInput As New FracInput
                FracInput.Dock = DockStyle.Fill
                FracInput.Visible = True
                AddHandler FracInput.Ready, AddressOf CheckButton_Clicked
                With Check
                    .Text = "Überprüfen"
                    ' The array is shared with FracInput so its Ready event finds the same slots
                    ' as a button click: slot 0 input, slot 1 display.
                    .Tag = New Object() {FracInput, PartDisp}
                    FracInput.Tag = .Tag
                    .Dock = DockStyle.Bottom
                    .FlatStyle = FlatStyle.Popup
                    .BackColor = System.Drawing.SystemColors.Control
                    .Visible = True
                    AddHandler .Click, AddressOf CheckButton_Clicked
                End With
                With CheckTab
                    .Dock = DockStyle.Right
                    .Width = 150
                    .DockPadding.All = 8
                    .BackColor = System.Drawing.SystemColors.Control
                    .Visible = True
                    .Controls.Add(FracInput)
                    .Controls.Add(QuestionText)
                    .Controls.Add(Check)
                End With
                Me.DockPadding.All = 2
                Me.Controls.Add(PartDisp)
                Me.Controls.Add(CheckTab)
#End Region

#Region "Compare"
            Case FracTaskConstants.Compare
                Dim FracComp As FracCompare = New FracCompare(Level > 3)
                FracComp.Dock = DockStyle.Fill
                ' Both operands are shown as ordinary fractions.
                FracComp.SetFracs(Frac1, Frac2, PartDisplay.DisplayTypeConstants.NormalFraction, PartDisplay.DisplayTypeConstants.NormalFraction)
                Dim CheckTab As Panel = New Panel
                Dim Check As New System.Windows.Forms.Button
                Dim QuestionText As New System.Windows.Forms.Label
                With QuestionText
                    .Text = "Bitte klicken Sie auf das Fragezeichen, bis das richtige Rechenzeichen erscheint."
                    .Dock = DockStyle.Fill
                End With
                With Check
                    .Text = "Überprüfen"
                    ' Compare grading reads only slot 0.
                    .Tag = New Object() {FracComp}
                    .FlatStyle = FlatStyle.Popup
                    .BackColor = System.Drawing.SystemColors.Control
                    .Dock = DockStyle.Bottom
                    .Visible = True
                    AddHandler .Click, AddressOf CheckButton_Clicked
                End With
                With CheckTab
                    .Dock = DockStyle.Right
                    .Width = 150
                    .DockPadding.All = 8
                    .BackColor = System.Drawing.SystemColors.Control
                    .Visible = True
                    .Controls.Add(Check)
                    .Controls.Add(QuestionText)
                End With
                Me.DockPadding.All = 2
                Me.Controls.Add(FracComp)
                Me.Controls.Add(CheckTab)
#End Region

#Region "Shorten/Expand"
            Case FracTaskConstants.Shorten, FracTaskConstants.Expand
                Dim FracExp As New FracExpand
                ' Ready from the pair is graded just like a click on the check button.
                AddHandler FracExp.Ready, AddressOf CheckButton_Clicked
                FracExp.Dock = DockStyle.Fill
                Dim QuestionText As New System.Windows.Forms.Label
                Dim ExpSetting As Fraction
                Dim x As Integer
                If TaskType = FracTaskConstants.Expand Then
                    #Region "Terminierung"
                    ' Expand must not start from a fraction with equal parts, such as 5/5; Frac1
                    ' is redrawn until they differ.
                    Do Until (Frac1.Denominator <> Frac1.Numerator)
                        Frac1 = GetFraction(Level)
                    Loop
                    #End Region
                    If Ra Is Nothing Then
                        Ra = New Random
                    End If
                    ' Expansion factor from 2 to 6, as Random.Next excludes the upper bound.
                    x = Ra.Next(2, 7)

                    ' For example, 3/4 with x = 3 becomes the target 9/12.
                    ExpSetting = New Fraction(Frac1.Numerator * x, Frac1.Denominator * x)
                    QuestionText.Text = "Bitte erweitern Sie den Bruch entsprechend."
                Else
                    Frac1 = GetFraction(Level)
                    ExpSetting = Frac1.Clone
                    ExpSetting.Shorten()
                    ' Redraws until reducing changes the fraction and numerator differs from
                    ' denominator. For example, 4/6 is kept, while 3/5 (already reduced) and 7/7
                    ' are redrawn.
                    Do Until (ExpSetting.Numerator <> Frac1.Numerator OrElse _
                        ExpSetting.Denominator <> Frac1.Denominator) AndAlso _
                        (Frac1.Denominator <> Frac1.Numerator)
                        Frac1 = GetFraction(Level)
                        ExpSetting = Frac1.Clone
                        ExpSetting.Shorten()
                    Loop
                    QuestionText.Text = "Bitte kürzen Sie den Bruch so weit wie möglich."
                End If
                FracExp.SetFracs(Frac1, ExpSetting)
                #Region "Delete BruchPartDisp"
                ' Coin flip for which part is blanked. Shorten blanks both answer parts. Expand
                ' blanks one and locks the other as a read-only given part, which its grader uses
                ' to pick the hint.
                If Ra.Next(0, 2) = 1 Then
                    FracExp.FracDisp2.txtNum.Text = ""
                    If TaskType = FracTaskConstants.Shorten Then
                        FracExp.FracDisp2.txtDenom.Text = ""
                    Else
                        FracExp.FracDisp2.txtDenom.ReadOnly = True
                        FracExp.FracDisp2.txtDenom.BorderStyle = BorderStyle.None
                    End If
                Else
                    FracExp.FracDisp2.txtDenom.Text = ""
                    If TaskType = FracTaskConstants.Shorten Then
                        FracExp.FracDisp2.txtNum.Text = ""
                    Else
                        FracExp.FracDisp2.txtNum.ReadOnly = True
                        FracExp.FracDisp2.txtNum.BorderStyle = BorderStyle.None
                    End If
                End If
                #End Region
                Dim CheckTab As New Panel
                Dim Check As New System.Windows.Forms.Button
                With QuestionText
                    .Dock = DockStyle.Fill
                End With
                With Check
                    .Text = "Überprüfen"
                    ' Expand grading reads slot 1 as the target; Shorten grading uses only slot 0.
                    .Tag = New Object() {FracExp, ExpSetting}
                    FracExp.FracDisp2.Tag = .Tag
                    .FlatStyle = FlatStyle.Popup
                    .BackColor = System.Drawing.SystemColors.Control
                    .Dock = DockStyle.Bottom
                    .Visible = True
                    AddHandler .Click, AddressOf CheckButton_Clicked
                End With
                With CheckTab
                    .Dock = DockStyle.Right
                    .Width = 150
                    .DockPadding.All = 8
                    .BackColor = System.Drawing.SystemColors.Control
                    .Visible = True
                    .Controls.Add(Check)
                    .Controls.Add(QuestionText)
                End With
                Me.DockPadding.All = 2
                Me.Controls.Add(FracExp)
                Me.Controls.Add(CheckTab)

#End Region

#Region "AddPlus"
            ' The symbol passed to FracCompare is the operator shown between the operands.
            Case FracTaskConstants.Add, FracTaskConstants.Divide, _
                FracTaskConstants.Multiply, FracTaskConstants.Subtract
                Dim FracComp As FracCompare
                If TaskType = FracTaskConstants.Add Then
                    FracComp = New FracCompare("+", Level > 3)
                ElseIf TaskType = FracTaskConstants.Divide Then
                    FracComp = New FracCompare(":", Level > 3)
                ElseIf TaskType = FracTaskConstants.Multiply Then
                    FracComp = New FracCompare("•", Level > 3)
                ElseIf TaskType = FracTaskConstants.Subtract Then
                    FracComp = New FracCompare("-", Level > 3)
                End If
                FracComp.Dock = DockStyle.Fill
                FracComp.SetFracs(Frac1, Frac2, PartDisplay.DisplayTypeConstants.NormalFraction, PartDisplay.DisplayTypeConstants.NormalFraction)
                FracComp.CompDisp.BackColor = Color.White
                Dim Equals As New AutoSizeTextBox
                Dim TextBefore As Panel = New Panel
                Dim TextAfter As Panel = New Panel
                Dim FracInput As New FracInput
                Dim Checker As New Panel
                With Equals
                    .Text = "="
                    .Dock = DockStyle.Fill
                    .Visible = True
                    .UseWidth = True
                End With
                Dim Check As New System.Windows.Forms.Button
                With FracInput
                    .Dock = DockStyle.Fill
                    .BackColor = Color.White
                    AddHandler FracInput.Ready, AddressOf CheckButton_Clicked
                End With
                With Check
                    .Text = "Überprüfen"
                    ' Matches the arithmetic grading slots: operand pair in 0, answer input in 1,
                    ' shared with FracInput for its Ready event.
                    .Tag = New Object() {FracComp, FracInput}
                    FracInput.Tag = .Tag
                    .Dock = DockStyle.Fill
                    .FlatStyle = FlatStyle.Popup
                    .BackColor = System.Drawing.SystemColors.Control
                    .Visible = True
                End With
                With Checker
                    .Dock = DockStyle.Right
                    .Width = 76
                    .Controls.Add(Equals)
                End With
                With TextAfter
                    .Dock = DockStyle.Bottom
                    .BackColor = Color.White
                    .Height = 40
                    .DockPadding.All = 8
                    .Controls.Add(Check)
                End With
                AddHandler Check.Click, AddressOf CheckButton_Clicked
                With TextBefore
                    .Dock = DockStyle.Right
                    .Width = 100
                    .BackColor = System.Drawing.SystemColors.Control
                    .Visible = True
                    .Controls.Add(TextAfter)
                    .Controls.Add(FracInput)
                End With
                Me.DockPadding.All = 2
                ' With docking, later-added controls are docked first. This order puts the operand
                ' pair, the equals sign and the answer panel side by side from left to right.
                Me.Controls.Add(FracComp)
                Me.Controls.Add(Checker)
                Me.Controls.Add(TextBefore)
#End Region


#Region "DtoF"
            Case FracTaskConstants.DecimalToFraction
                Dim TextBefore As Panel = New Panel
                Dim TextAfter As New Panel
                With TextBefore
                    .Dock = DockStyle.Fill
                    .DockPadding.All = 8
                End With
                With TextAfter
                    .Dock = DockStyle.Right
                    .Width = 150
                    .DockPadding.All = 8
                End With
                Dim DezimalZahl As New AutoSizeTextBox
                With DezimalZahl
                    ' Shown with two decimals; the generation loop above keeps drawn fractions
                    ' short enough for this, e.g. 0.75.
                    .Text = Frac1.Decimal.ToString("F2")
                    .UseWidth = True
                End With
                Dim FracInput As New FracInput
                Dim Text As New System.Windows.Forms.Label
                With Text
                    .Text = "Schreiben Sie bitte den entsprechenden Bruch in die freien Felder."
                    .Dock = DockStyle.Fill
                End With
                TextAfter.Controls.Add(Text)
                With FracInput
                    .Visible = True
                End With
                Dim ZweiControle As New TwoControls(DezimalZahl, FracInput, "=")
                With ZweiControle
                    .Dock = DockStyle.Fill
                End With
                TextBefore.Controls.Add(ZweiControle)


                Dim Check As New System.Windows.Forms.Button
                With Check
                    .Text = "Überprüfen"
                    .FlatStyle = FlatStyle.Popup
                    ' Here slot 0 is the target Fraction itself, not a control.
                    .Tag = New Object() {Frac1, FracInput}
                    AddHandler .Click, AddressOf CheckButton_Clicked
                    .Dock = DockStyle.Bottom
                End With
                TextAfter.Controls.Add(Check)

                TextAfter.BackColor = System.Drawing.SystemColors.Control
                Me.Controls.Add(TextBefore)
                Me.Controls.Add(TextAfter)
#End Region


#Region "FtoD"
            Case FracTaskConstants.FractionToDecimal
                Dim TextBefore As Panel = New Panel
                Dim TextAfter As New Panel
                With TextBefore
                    .Dock = DockStyle.Fill
                    .DockPadding.All = 8
                End With
                With TextAfter
                    .Dock = DockStyle.Right
                    .Width = 150
                    .DockPadding.All = 8
                End With
                Dim Dezimalzahl As New TextBox
                With Dezimalzahl
                    .Text = ""
                    ' 18-pixel font in the control's font family for the typed decimal.
                    .Font = New Font(Me.Font.FontFamily, 18, FontStyle.Regular, GraphicsUnit.Pixel)
                    .TextAlign = HorizontalAlignment.Center
                End With
                Dim Frac As New PartDisplay(True)
                With Frac
                    .DisplayType = PartDisplay.DisplayTypeConstants.NormalFraction
                End With
                Dim Text As New System.Windows.Forms.Label
                With Text
                    .Text = "Schreiben Sie bitte den Bruch in Dezimalform in das freie Feld."
                    .Dock = DockStyle.Fill
                End With
                TextAfter.Controls.Add(Text)
                Frac.Fraction = Frac1
                Frac.Visible = True
                ' Disabled so the learner cannot interact with the given fraction.
                Frac.Enabled = False
                Dim ZweiControle As New TwoControls(Frac, Dezimalzahl, "=")
                With ZweiControle
                    .Dock = DockStyle.Fill
                End With
                TextBefore.Controls.Add(ZweiControle)


                Dim Check As New System.Windows.Forms.Button
                With Check
                    .Text = "Überprüfen"
                    .FlatStyle = FlatStyle.Popup
                    ' Slot 1 is the plain TextBox whose text the grader parses with CDec.
                    .Tag = New Object() {Frac1, Dezimalzahl}
                    AddHandler .Click, AddressOf CheckButton_Clicked
                    .Dock = DockStyle.Bottom
                End With
                TextAfter.Controls.Add(Check)

                TextAfter.BackColor = System.Drawing.SystemColors.Control
                Me.Controls.Add(TextBefore)
                Me.Controls.Add(TextAfter)
#End Region
        End Select
    End Sub
#End Region

    Public Sub New()
        MyBase.New()
        ' Not selectable, which pairs with the GotFocus handler that forwards focus to the next
        ' control.
        Me.SetStyle(ControlStyles.Selectable, False)
    End Sub

End Class
End Namespace
