' A bottom bar holding an OK and a Cancel button, which gives a user control the button row of a
' dialog form. When it lands on a form it registers its buttons as the form's accept and cancel
' buttons, so Enter and Esc trigger them. Each click first raises OkClicked or CancelClicked.
' Unless a handler cancels, and while AutoFormBehaviour is True, the click then sets the form's
' DialogResult. The bar keeps a fixed height of 40 and paints a light background with a dark
' separator line along its top.
Option Strict On
Option Explicit On 

Imports System.ComponentModel

Namespace GUIExtensions
    ''' <summary>
    ''' Ein Dialog-Control, in das ein OK- und Abbrechen-Button hineingezogen werden
    ''' soll. Es imitiert das Verhalten einer Form, indem es das Eigenschaftsfenster
    ''' verfügbar macht und das DialogResult des Formulars verändert, falls die 
    ''' AutoFormBehaviour-Eigenschaft auf True steht
    ''' </summary>
    Public Class DialogControl

        Public Sub New()
            MyBase.New()

            'Das folgende ist für den Windows Form Designer erforderlich.
            InitializeComponent()

            'Eigene Initialisierung kommt hier hin.
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            SetStyle(ControlStyles.UserPaint, True)

            SetStyle(ControlStyles.DoubleBuffer, True)

            Height = 40
        End Sub

        <System.ComponentModel.DefaultValue(True)> _
        Public Property AutoFormBehaviour() As Boolean
            Get
                Return _AutoFormBehaviour
            End Get
            Set(ByVal Value As Boolean)
                _AutoFormBehaviour = Value
            End Set
        End Property
        ''' <summary>
        ''' Text and Enabled of the two buttons are passed straight through, so the designer can set
        ''' them and localize the captions.
        ''' </summary>
        <DefaultValue("OK"), Localizable(True)> _
        Public Property OKText() As String
            Get
                Return cmdOK.Text
            End Get
            Set(ByVal Value As String)
                cmdOK.Text = Value
            End Set
        End Property
        <Localizable(True), _
        DefaultValue("Abbrechen")> _
        Public Property CancelText() As String
            Get
                Return cmdCancel.Text
            End Get
            Set(ByVal Value As String)
                cmdCancel.Text = Value
            End Set
        End Property
        <DefaultValue(True)> _
        Public Property OKEnabled() As Boolean
            Get
                Return cmdOK.Enabled
            End Get
            Set(ByVal Value As Boolean)
                cmdOK.Enabled = Value
            End Set
        End Property
        <DefaultValue(True)> _
        Public Property CancelEnabled() As Boolean
            Get
                Return cmdCancel.Enabled
            End Get
            Set(ByVal Value As Boolean)
                cmdCancel.Enabled = Value
            End Set
        End Property

        Public Event OkClicked As CancelEventHandler
        Public Event CancelClicked As CancelEventHandler

        Private _AutoFormBehaviour As Boolean = True

        'überführt den Focus in das Control, anstatt ihn an das nächste Child-Control abzugeben
        Private Sub CommFrame_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
            ' Arguments: forward, ignoring TabStop, descending into nested children, no wrap.
            FindForm.SelectNextControl(Me, True, False, True, False)
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
            ' Handlers may set Cancel to keep the form as it is. Only an uncancelled click changes
            ' DialogResult.
            Dim ea As New CancelEventArgs
            RaiseEvent OkClicked(Me, ea)
            If ea.Cancel Then
                'do nothing
            Else
                If _AutoFormBehaviour Then
                    ' Setting DialogResult on a form shown modally closes it with that result.
                    If Not FindForm() Is Nothing Then FindForm.DialogResult = DialogResult.OK
                End If
            End If
        End Sub

        Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
            Dim ea As New CancelEventArgs
            RaiseEvent CancelClicked(Me, ea)
            If ea.Cancel Then
                'do nothing
            Else
                If _AutoFormBehaviour Then
                    If Not FindForm() Is Nothing Then FindForm.DialogResult = DialogResult.Cancel
                End If
            End If
        End Sub

        Private Sub DialogControl_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ParentChanged
            ' If the new parent is not yet on a form, nothing is registered here.
            If FindForm() Is Nothing Then Exit Sub
            FindForm.AcceptButton = cmdOK
            FindForm.CancelButton = cmdCancel
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
            ' The background is a lightened BackColor with a one-pixel darker line across the top
            ' as a separator.
            pevent.Graphics.Clear(ControlPaint.Light(BackColor))
            Using linePen As New Pen(ControlPaint.Dark(BackColor), 1)
                pevent.Graphics.DrawLine(linePen, 0, 0, Width - 1, 0)
            End Using
        End Sub

        Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
            ' Assigning Height raises a resize again. That second pass sees 40 and reaches the
            ' base handler, so a resize to 60, for example, ends as 40.
            If Height = 40 Then
                MyBase.OnResize(e)
            Else
                Height = 40
            End If
        End Sub
    End Class
End Namespace
