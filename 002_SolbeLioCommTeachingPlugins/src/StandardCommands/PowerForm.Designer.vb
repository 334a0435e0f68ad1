Namespace StandardCommands
Partial Class PowerForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            connection = Nothing
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkForce As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents rbShutdown As System.Windows.Forms.RadioButton
    Friend WithEvents rbRestart As System.Windows.Forms.RadioButton
    Friend WithEvents rbLogoff As System.Windows.Forms.RadioButton
    Friend WithEvents rbHibernate As System.Windows.Forms.RadioButton
    Friend WithEvents rbStandby As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents HelpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CommLine1 As GUIExtensions.CommLine
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkForce = New System.Windows.Forms.CheckBox
        Me.rbShutdown = New System.Windows.Forms.RadioButton
        Me.rbRestart = New System.Windows.Forms.RadioButton
        Me.rbLogoff = New System.Windows.Forms.RadioButton
        Me.rbHibernate = New System.Windows.Forms.RadioButton
        Me.rbStandby = New System.Windows.Forms.RadioButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.Button1 = New System.Windows.Forms.Button
        Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.MainForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.CommLine1)
        Me.MainForm.Controls.Add(Me.Button1)
        Me.MainForm.Controls.Add(Me.HelpControl1)
        Me.MainForm.Controls.Add(Me.Label7)
        Me.MainForm.Controls.Add(Me.rbStandby)
        Me.MainForm.Controls.Add(Me.rbHibernate)
        Me.MainForm.Controls.Add(Me.rbLogoff)
        Me.MainForm.Controls.Add(Me.rbRestart)
        Me.MainForm.Controls.Add(Me.rbShutdown)
        Me.MainForm.Controls.Add(Me.chkForce)
        Me.MainForm.Location = New System.Drawing.Point(8, 8)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(208, 192)
        '
        'chkForce
        '
        Me.chkForce.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkForce.Location = New System.Drawing.Point(0, 144)
        Me.chkForce.Name = "chkForce"
        Me.chkForce.Size = New System.Drawing.Size(168, 15)
        Me.chkForce.TabIndex = 6
        Me.chkForce.Text = "Aktion erzwingen"
        '
        'rbShutdown
        '
        Me.rbShutdown.Checked = True
        Me.rbShutdown.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.rbShutdown.Location = New System.Drawing.Point(0, 24)
        Me.rbShutdown.Name = "rbShutdown"
        Me.rbShutdown.Size = New System.Drawing.Size(168, 14)
        Me.rbShutdown.TabIndex = 1
        Me.rbShutdown.TabStop = True
        Me.rbShutdown.Text = "Ausschalten"
        '
        'rbRestart
        '
        Me.rbRestart.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.rbRestart.Location = New System.Drawing.Point(0, 48)
        Me.rbRestart.Name = "rbRestart"
        Me.rbRestart.Size = New System.Drawing.Size(168, 14)
        Me.rbRestart.TabIndex = 2
        Me.rbRestart.Text = "Neustarten"
        '
        'rbLogoff
        '
        Me.rbLogoff.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.rbLogoff.Location = New System.Drawing.Point(0, 72)
        Me.rbLogoff.Name = "rbLogoff"
        Me.rbLogoff.Size = New System.Drawing.Size(168, 14)
        Me.rbLogoff.TabIndex = 3
        Me.rbLogoff.Text = "Benutzer abmelden"
        '
        'rbHibernate
        '
        Me.rbHibernate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.rbHibernate.Location = New System.Drawing.Point(0, 96)
        Me.rbHibernate.Name = "rbHibernate"
        Me.rbHibernate.Size = New System.Drawing.Size(168, 14)
        Me.rbHibernate.TabIndex = 4
        Me.rbHibernate.Text = "In Ruhezustand versetzen"
        '
        'rbStandby
        '
        Me.rbStandby.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.rbStandby.Location = New System.Drawing.Point(0, 120)
        Me.rbStandby.Name = "rbStandby"
        Me.rbStandby.Size = New System.Drawing.Size(168, 14)
        Me.rbStandby.TabIndex = 5
        Me.rbStandby.Text = "In Standby- Modus versetzen"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Auswahl:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HelpControl1
        '
        Me.HelpControl1.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.HelpControl1.Location = New System.Drawing.Point(0, 168)
        Me.HelpControl1.Name = "HelpControl1"
        Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl1.TabIndex = 7
        Me.HelpControl1.Text = "HelpControl1"
        '
        'Button1
        '
        Me.Button1.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Location = New System.Drawing.Point(120, 168)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "OK"
        '
        'CommLine1
        '
        Me.CommLine1.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right
        Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Middle
        Me.CommLine1.Location = New System.Drawing.Point(48, 0)
        Me.CommLine1.Name = "CommLine1"
        Me.CommLine1.Size = New System.Drawing.Size(160, 16)
        Me.CommLine1.TabIndex = 9
        Me.CommLine1.TabStop = False
        Me.CommLine1.Text = "CommLine1"
        '
        'PowerForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(224, 208)
        Me.Name = "PowerForm"
        Me.Text = "Computer ausschalten"
        Me.MainForm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
