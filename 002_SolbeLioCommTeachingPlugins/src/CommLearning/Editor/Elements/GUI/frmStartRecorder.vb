' Exposes the recorder start dialog's options as typed properties, so callers can preset them
' before showing the form and read them back afterwards. Each Boolean property reads and writes a
' check box's Checked state. Each Integer property reads and writes a numeric spinner. Nothing is
' cached, so a value is always the control's current state. The controls must exist, so the
' constructor has to run InitializeComponent first.
Namespace CommLearning.Editor.Elements.GUI
    Partial Friend NotInheritable Class frmStartRecorder

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Property HideBeforeRecord() As Boolean
            Get
                Return CType(Me.CheckBox1, System.Windows.Forms.CheckBox).Checked
            End Get
            Set(ByVal Value As Boolean)
                CType(Me.CheckBox1, System.Windows.Forms.CheckBox).Checked = Value
            End Set
        End Property

        Public Property TimerStart() As Boolean
            Get
                Return CType(Me.CheckBox2, System.Windows.Forms.CheckBox).Checked
            End Get
            Set(ByVal Value As Boolean)
                CType(Me.CheckBox2, System.Windows.Forms.CheckBox).Checked = Value
            End Set
        End Property

        ''' <summary>
        ''' Decimal.ToInt32 truncates toward zero, so a spinner showing 2.7 returns 2; any fraction
        ''' set on the control is dropped when read.
        ''' </summary>
        Public Property TimerStartTimeOut() As Integer
            Get
                Return Decimal.ToInt32(CType(Me.NumericUpDown1, Global.SolbeLio.CommTeaching.GUIExtensions.NumericUpDown).Value)
            End Get
            Set(ByVal Value As Integer)
                ' The Integer is widened to Decimal on assignment, and the spinner itself decides
                ' what to do with values outside its range.
                CType(Me.NumericUpDown1, Global.SolbeLio.CommTeaching.GUIExtensions.NumericUpDown).Value = Value
            End Set
        End Property

        Public Property TimerStop() As Boolean
            Get
                Return CType(Me.CheckBox3, System.Windows.Forms.CheckBox).Checked
            End Get
            Set(ByVal Value As Boolean)
                CType(Me.CheckBox3, System.Windows.Forms.CheckBox).Checked = Value
            End Set
        End Property

        Public Property TimerStopTimeOut() As Integer
            Get
                Return Decimal.ToInt32(CType(Me.NumericUpDown2, Global.SolbeLio.CommTeaching.GUIExtensions.NumericUpDown).Value)
            End Get
            Set(ByVal Value As Integer)
                CType(Me.NumericUpDown2, Global.SolbeLio.CommTeaching.GUIExtensions.NumericUpDown).Value = Value
            End Set
        End Property

        Public Property OverWriteRecord() As Boolean
            Get
                Return CType(Me.CheckBox4, System.Windows.Forms.CheckBox).Checked
            End Get
            Set(ByVal Value As Boolean)
                CType(Me.CheckBox4, System.Windows.Forms.CheckBox).Checked = Value
            End Set
        End Property

        Private Sub NotifyIcon1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        End Sub

    End Class
End Namespace
