' Shows two fractions side by side with a clickable comparison sign between them, for an exercise
' where the learner picks <, = or >. The sign starts as the constructor's text, "?" by default,
' and each click cycles it. Check reads the sign and, when both fractions are set, compares their
' Decimal values, returning both the chosen and the correct answer as bit flags. Frac1 and Frac2
' keep their fields and the two display children in step.
Imports SolbeLio.CommTeaching

Namespace CommLearning.Editor.Elements.GUI

    Partial Public Class FracCompare

        ''' <summary>
        ''' The control itself is not selectable, so any focus it gets is passed on to the next
        ''' control on the form.
        ''' </summary>
        Private Sub CommFrame_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
            Me.FindForm.SelectNextControl(Me, True, False, True, False)
        End Sub

        Public Sub New(ByVal ShowSteps As Boolean)
            Me.New("?", ShowSteps)
        End Sub

        Public Sub New(ByVal Sign As String, ByVal ShowSteps As Boolean)
            Me._ShowSteps = ShowSteps
            InitializeComponent()
            Me.CompDisp.Text = Sign
            SetStyle(ControlStyles.Selectable, False)
        End Sub

        Public Sub RandomizeDisplayTypes()
            Dim R As New Random
            ' Next(0, 4) yields 0 to 3, so each display independently gets one of the first four
            ' display type values.
            FracDisp1.DisplayType = R.Next(0, 4)
            FracDisp2.DisplayType = R.Next(0, 4)
        End Sub

#Region " Accessors "
        Public Property Frac1() As Fraction
            Get
                Return _Frac1
            End Get
            Set(ByVal Value As Fraction)
                _Frac1 = Value
                Me.FracDisp1.Fraction = _Frac1
            End Set
        End Property
        Private _Frac1 As Fraction
        Public Property Frac2() As Fraction
            Get
                Return _Frac2
            End Get
            Set(ByVal Value As Fraction)
                _Frac2 = Value
                Me.FracDisp2.Fraction = _Frac2
            End Set
        End Property
        Private _Frac2 As Fraction

        Public Sub SetFracs(ByVal Frac1 As Fraction, ByVal Frac2 As Fraction, ByVal DispType1 As PartDisplay.DisplayTypeConstants, ByVal DispType2 As PartDisplay.DisplayTypeConstants)
            Me._Frac1 = Frac1
            Me._Frac2 = Frac2
            Me.FracDisp1.Fraction = Frac1
            Me.FracDisp2.Fraction = Frac2
            Me.FracDisp1.DisplayType = DispType1
            Me.FracDisp2.DisplayType = DispType2
        End Sub
#End Region

        Private Sub CompDisp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompDisp.Click
            ' The cycle runs from ? or < to >, then > to =, then = to <. Any other text stays
            ' unchanged.
            If Me.CompDisp.Text = "?" OrElse CompDisp.Text = "<" Then
                CompDisp.Text = ">"
            ElseIf CompDisp.Text = ">" Then
                CompDisp.Text = "="
            ElseIf CompDisp.Text = "=" Then
                CompDisp.Text = "<"
            End If
        End Sub

        ''' <summary>
        ''' Each Correct bit is 16 times its Chosen bit, so an answer is right when (Result And 7) *
        ''' 16 equals (Result And 112).
        ''' </summary>
        Public Enum CheckResultConstants
            None = 0
            LowerChosen = 1
            EqualChosen = 2
            HigherChosen = 4
            NoneChosen = 8
            LowerCorrect = 16
            EqualCorrect = 32
            HigherCorrect = 64
            NoneAvailable = 128
        End Enum

        ''' <summary>
        ''' For example, Frac1 = 1/2, Frac2 = 1/3 and sign "&gt;" give HigherChosen Or HigherCorrect
        ''' = 4 + 64 = 68.
        ''' </summary>
        Public Function Check() As CheckResultConstants
            Dim Result As CheckResultConstants = CheckResultConstants.None
            If CompDisp.Text = "?" Then Result = Result Or CheckResultConstants.NoneChosen
            If CompDisp.Text = ">" Then Result = Result Or CheckResultConstants.HigherChosen
            If CompDisp.Text = "=" Then Result = Result Or CheckResultConstants.EqualChosen
            If CompDisp.Text = "<" Then Result = Result Or CheckResultConstants.LowerChosen
            ' Without both Frac1 and Frac2 no Correct bit is set.
            If Not _Frac1 Is Nothing AndAlso Not _Frac2 Is Nothing Then
                If _Frac1.Decimal > _Frac2.Decimal Then
                    Result = Result Or CheckResultConstants.HigherCorrect
                ElseIf _Frac1.Decimal < _Frac2.Decimal Then
                    Result = Result Or CheckResultConstants.LowerCorrect
                Else
                    Result = Result Or CheckResultConstants.EqualCorrect
                End If
            End If
            Return Result
        End Function


        Private Sub FracCompare_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            ' The 92 px middle strip holds the sign. A width of 200 gives t = 54, so each display
            ' is 54 wide, CompDisp starts at 62 and FracDisp2 at 146, and both displays are 16 px
            ' shorter than the control.
            Dim t As Integer = Me.Width - 92
            t \= 2
            Me.FracDisp1.Width = t
            Me.FracDisp2.Width = t
            Me.FracDisp1.Height = Me.Height - 16
            Me.FracDisp2.Height = Me.Height - 16
            Me.FracDisp2.Left = t + 92
            Me.CompDisp.Left = t + 8
            Me.CompDisp.Top = Me.Height / 2 - Me.CompDisp.Height / 2
        End Sub
        Private _ShowSteps As Boolean

    End Class

End Namespace
