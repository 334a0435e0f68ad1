' Provides three fraction layout controls built on designer code. FracExpand shows two fractions
' with a sign between them and passes on its second display's Ready event. TwoControls lays out
' any two supplied controls the same way. FracInput takes a numerator and denominator from two
' text boxes, draws the fraction bar itself and raises Ready when Enter is pressed. The two
' side-by-side classes share one resize rule: a 92-pixel middle column for the sign, with equal
' halves on either side. Each control hands focus on to the next control in tab order when it
' receives focus itself.
Imports System.Web
Imports System.Windows.Forms

Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Applications.CommLearning

Namespace CommLearning.Editor.Elements.GUI
#Region "Erweiterte Bedienelemente"
'======================================================================================================
''' <summary>
''' Ein ScrollableControl beziehungsweise der Brüche- Vergleicher.
''' </summary>
'======================================================================================================
Public Class FracExpand

    ''' <summary>
    ''' Raised when the second fraction display reports Ready, with that display as the sender.
    ''' </summary>
    Public Event Ready As EventHandler

    Private Sub CommFrame_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Passes focus on. With nested search enabled, the next control in tab order can be a
        ' child of this control, so input lands in an inner control rather than in the container.
        Me.FindForm.SelectNextControl(Me, True, False, True, False)
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Erstellt eine neue Instanz dieser Klasse
    ''' </summary>
    '==================================================================================================
    Public Sub New()
        'InitializeComponent rufen
        InitializeComponent()
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Erstellt eine neue Instanz dieser Klasse
    ''' </summary>
    '==================================================================================================
    Public Sub New(ByVal Sign As String)
        ' Chains to the parameterless constructor so that CompDisp exists before its text is set.
        Me.New()
        Me.CompDisp.Text = Sign
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Erweiterter Bruch
    ''' </summary>
    '==================================================================================================
    Public ReadOnly Property Frac1() As Fraction
        Get
            Return _Frac1
        End Get
    End Property
    Private _Frac1 As Fraction

    '==================================================================================================
    ''' <summary>
    ''' Erweiterter Bruch
    ''' </summary>
    '==================================================================================================
    Public ReadOnly Property Frac2() As Fraction
        Get
            Return _Frac2
        End Get
    End Property
    Private _Frac2 As Fraction

    '==================================================================================================
    ''' <summary>
    ''' Setzt die Brüche
    ''' </summary>
    '==================================================================================================
    Public Sub SetFracs(ByVal Frac1 As Fraction, ByVal Frac2 As Fraction)
        ' The fractions are stored as passed and also handed to both displays; Frac1 and Frac2
        ' return the stored values.
        Me._Frac1 = Frac1
        Me._Frac2 = Frac2
        Me.FracDisp1.Fraction = Frac1
        Me.FracDisp2.CurrentFraction = Frac2
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Der Brüche- Ausbreiter änderte seine Größe.
    ''' </summary>
    '==================================================================================================
    Private Sub FracCompare_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Example: a width of 300 gives (300 - 92) \ 2 = 104 per display. The second display
        ' starts at 196 and the sign at 112, inside the 92-pixel middle column. Heights leave a
        ' 16-pixel margin.
        Dim NewWidth As Integer = Me.Width - 92
        NewWidth \= 2
        Me.FracDisp1.Width = NewWidth
        Me.FracDisp2.Width = NewWidth
        Me.FracDisp1.Height = Me.Height - 16
        Me.FracDisp2.Height = Me.Height - 16
        Me.FracDisp2.Left = NewWidth + 92
        Me.CompDisp.Left = NewWidth + 8
        ' The sign is centred vertically; CInt rounds the Double result to whole pixels.
        Me.CompDisp.Top = CInt(Me.Height / 2 - CompDisp.Height / 2)
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Bruch- Info übergeben
    ''' </summary>
    '==================================================================================================
    Private Sub FracDisp2_Ready(ByVal sender As Object, ByVal e As System.EventArgs) Handles FracDisp2.Ready
        RaiseEvent Ready(sender, e)
    End Sub
End Class

'======================================================================================================
''' <summary>
''' Ein ScrollableControl beziehungsweise das Two-Control- unter- Brüche- Fenster.
''' </summary>
'======================================================================================================
Public Class TwoControls

    Private Sub CommFrame_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Same focus hand-off as in FracExpand.
        Me.FindForm.SelectNextControl(Me, True, False, True, False)
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Erstellt eine neue Instanz dieser Klasse
    ''' </summary>
    '==================================================================================================
    Public Sub New(ByVal Control1 As Control, ByVal Control2 As Control, ByVal Sign As String)
        Me.Control1 = Control1
        Me.Control2 = Control2

        'InitializeComponent rufen
        InitializeComponent()
        Me.CompDisp.Text = Sign
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Der Brüche- Ausbreiter änderte seine Größe.
    ''' </summary>
    '==================================================================================================
    Private Sub FracCompare_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Same horizontal split as in FracExpand: two equal halves around a 92-pixel column for
        ' the sign.
        Dim NewWidth As Integer = Me.Width - 92
        NewWidth \= 2
        Me.Control1.Width = NewWidth
        Me.Control2.Width = NewWidth
        Dim newHeigth As Integer = Me.Height - 16
        Me.Control1.Height = newHeigth
        ' The check is true only when the control kept a smaller height than requested, for
        ' example because of its own size limits; the control is then centred vertically. Example:
        ' newHeigth 184 and a control that stays 100 high gives Top = 92 - 50 = 42.
        If Me.Control1.Height < newHeigth Then Me.Control1.Top = newHeigth \ 2 - Me.Control1.Height \ 2
        Me.Control2.Height = newHeigth
        If Me.Control2.Height < newHeigth Then Me.Control2.Top = newHeigth \ 2 - Me.Control2.Height \ 2
        Me.Control2.Left = NewWidth + 92
        Me.CompDisp.Left = NewWidth + 8
        Me.CompDisp.Top = CInt(Me.Height / 2 - CompDisp.Height / 2)
    End Sub
End Class

'======================================================================================================
''' <summary>
''' Ein ScrollableControl zur Eingabe eines Bruchs.
''' </summary>
'======================================================================================================
Public Class FracInput

    Public Event Ready As EventHandler

    Private Sub CommFrame_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Same focus hand-off as in FracExpand, which here can move focus into the numerator box.
        Me.FindForm.SelectNextControl(Me, True, False, True, False)
    End Sub


    Public Sub New()
        MyBase.New()

        ' ResizeRedraw repaints the whole control on resize, so the bar drawn in Paint follows the
        ' new size. AllPaintingInWmPaint paints background and content in one pass.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Public Property CurrentFraction() As Fraction
        Get
            Try
                ' Any parse failure, such as empty, non-numeric or overflowing text, or an
                ' exception from the Fraction constructor, yields Nothing instead of an exception.
                Return New Fraction(Integer.Parse(txtNum.Text), Integer.Parse(txtDenom.Text))
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Fraction)
            txtNum.Text = value.Numerator.ToString
            txtDenom.Text = value.Denominator.ToString
        End Set
    End Property
    Private Sub FracInput_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Draws the fraction bar, 5 pixels high, centred vertically and inset 4 pixels from each
        ' side. Example: a height of 60 puts the bar's top at 60 / 2 - 2.5 = 27.5.
        e.Graphics.FillRectangle(Brushes.Black, 4, CSng(Me.Height / 2 - 2.5), Me.Width - 8, 5)
    End Sub

    Private Sub txtNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNum.KeyPress
        If e.KeyChar = ControlChars.Lf OrElse e.KeyChar = vbCrLf OrElse e.KeyChar = ControlChars.Cr Then
            ' Enter in the numerator moves to the denominator. If the denominator is read-only,
            ' the input counts as complete and Ready is raised at once.
            If Not txtDenom.ReadOnly Then txtDenom.Focus() Else RaiseEvent Ready(Me, EventArgs.Empty)
        End If
    End Sub


    Private Sub txtDenom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDenom.KeyPress
        If e.KeyChar = ControlChars.Lf OrElse e.KeyChar = vbCrLf OrElse e.KeyChar = ControlChars.Cr Then
            ' Enter in the denominator completes the input and signals Ready to the container.
            RaiseEvent Ready(Me, EventArgs.Empty)
        End If
    End Sub


    Private Sub FracInput_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        ' Borders are shown only while the control is enabled, so a disabled input looks like a
        ' printed fraction.
        If Me.Enabled Then
            Me.txtDenom.BorderStyle = BorderStyle.Fixed3D
            Me.txtNum.BorderStyle = BorderStyle.Fixed3D
        Else
            Me.txtDenom.BorderStyle = BorderStyle.None
            Me.txtNum.BorderStyle = BorderStyle.None
        End If
    End Sub
End Class
#End Region
End Namespace
