Namespace RemoteControl
Partial Class StartDemo
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then

            MyConnection = Nothing
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.DemoChildren = New System.Windows.Forms.ListBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.DemoMaster = New System.Windows.Forms.ComboBox
        Me.RemoteControl = New System.Windows.Forms.ComboBox
        Me.cmdErweitert = New System.Windows.Forms.Button
        Me.cmdStart = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.DoDemo = New System.Windows.Forms.RadioButton
        Me.DoRC = New System.Windows.Forms.RadioButton
        Me.TextBoxCommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.MainForm.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TextBoxCommFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.HelpControl1)
        Me.MainForm.Controls.Add(Me.TextBoxCommFrame1)
        Me.MainForm.Controls.Add(Me.DoDemo)
        Me.MainForm.Controls.Add(Me.cmdStart)
        Me.MainForm.Controls.Add(Me.DemoMaster)
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Controls.Add(Me.Panel1)
        Me.MainForm.Controls.Add(Me.cmdErweitert)
        Me.MainForm.Controls.Add(Me.Label2)
        Me.MainForm.Controls.Add(Me.DoRC)
        Me.MainForm.Location = New System.Drawing.Point(16, 8)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(224, 360)
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(0, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(224, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Vorführender Computer:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(0, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(208, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Zuschauer:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DemoChildren
        '
        Me.DemoChildren.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DemoChildren.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DemoChildren.IntegralHeight = False
        Me.DemoChildren.Location = New System.Drawing.Point(1, 1)
        Me.DemoChildren.Name = "DemoChildren"
        Me.DemoChildren.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.DemoChildren.Size = New System.Drawing.Size(222, 238)
        Me.DemoChildren.Sorted = True
        Me.DemoChildren.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(223, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Steuerungs- Computer:"
        '
        'DemoMaster
        '
        Me.DemoMaster.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DemoMaster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DemoMaster.ItemHeight = 13
        Me.DemoMaster.Location = New System.Drawing.Point(0, 48)
        Me.DemoMaster.Name = "DemoMaster"
        Me.DemoMaster.Size = New System.Drawing.Size(224, 21)
        Me.DemoMaster.Sorted = True
        Me.DemoMaster.TabIndex = 3
        '
        'RemoteControl
        '
        Me.RemoteControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoteControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RemoteControl.ItemHeight = 13
        Me.RemoteControl.Location = New System.Drawing.Point(0, 16)
        Me.RemoteControl.Name = "RemoteControl"
        Me.RemoteControl.Size = New System.Drawing.Size(223, 21)
        Me.RemoteControl.Sorted = True
        Me.RemoteControl.TabIndex = 1
        '
        'cmdErweitert
        '
        Me.cmdErweitert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdErweitert.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdErweitert.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdErweitert.Location = New System.Drawing.Point(40, 336)
        Me.cmdErweitert.Name = "cmdErweitert"
        Me.cmdErweitert.Size = New System.Drawing.Size(88, 24)
        Me.cmdErweitert.TabIndex = 8
        Me.cmdErweitert.Text = "Erweitert..."
        '
        'cmdStart
        '
        Me.cmdStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStart.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdStart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdStart.Location = New System.Drawing.Point(136, 336)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(88, 24)
        Me.cmdStart.TabIndex = 9
        Me.cmdStart.Text = "Starten"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.RemoteControl)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(0, 291)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(224, 37)
        Me.Panel1.TabIndex = 6
        Me.Panel1.Visible = False
        '
        'DoDemo
        '
        Me.DoDemo.Checked = True
        Me.DoDemo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.DoDemo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DoDemo.Location = New System.Drawing.Point(0, 8)
        Me.DoDemo.Name = "DoDemo"
        Me.DoDemo.Size = New System.Drawing.Size(88, 16)
        Me.DoDemo.TabIndex = 0
        Me.DoDemo.TabStop = True
        Me.DoDemo.Text = "Demo starten"
        '
        'DoRC
        '
        Me.DoRC.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.DoRC.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DoRC.Location = New System.Drawing.Point(88, 8)
        Me.DoRC.Name = "DoRC"
        Me.DoRC.Size = New System.Drawing.Size(136, 16)
        Me.DoRC.TabIndex = 1
        Me.DoRC.Text = "Fernsteuerung starten"
        '
        'TextBoxCommFrame1
        '
        Me.TextBoxCommFrame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCommFrame1.Controls.Add(Me.DemoChildren)
        Me.TextBoxCommFrame1.DockPadding.All = 1
        Me.TextBoxCommFrame1.Location = New System.Drawing.Point(0, 88)
        Me.TextBoxCommFrame1.Name = "TextBoxCommFrame1"
        Me.TextBoxCommFrame1.Size = New System.Drawing.Size(224, 240)
        Me.TextBoxCommFrame1.TabIndex = 5
        '
        'HelpControl1
        '
        Me.HelpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HelpControl1.Location = New System.Drawing.Point(0, 336)
        Me.HelpControl1.Name = "HelpControl1"
        Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl1.TabIndex = 7
        Me.HelpControl1.Text = "HelpControl1"
        '
        'StartDemo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(506, 447)
        Me.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.MinimumSize = New System.Drawing.Size(352, 400)
        Me.Name = "StartDemo"
        Me.Text = "Demo und Fernsteuerung"
        Me.MainForm.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TextBoxCommFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DemoChildren As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DemoMaster As System.Windows.Forms.ComboBox
    Friend WithEvents RemoteControl As System.Windows.Forms.ComboBox
    Friend WithEvents cmdErweitert As System.Windows.Forms.Button
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DoDemo As System.Windows.Forms.RadioButton
    Friend WithEvents DoRC As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxCommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents HelpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
End Class
End Namespace
