Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommLearning.Editor.Elements.GUI
    Partial Class frmP
        Inherits DockChild

        Friend WithEvents RichtextEditor As RTFEditor
        Friend WithEvents CommFrame1 As CommFrame
        Private components As System.ComponentModel.IContainer

        'Das Formular überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.RichtextEditor = New GUIExtensions.RTFEditor
            Me.CommFrame1 = New GUIExtensions.CommFrame
            Me.MainForm.SuspendLayout()
            Me.CommFrame1.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.CommFrame1)
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(520, 240)
            '
            'RichtextEditor
            '
            Me.RichtextEditor.Dock = System.Windows.Forms.DockStyle.Fill
            Me.RichtextEditor.Location = New System.Drawing.Point(1, 1)
            Me.RichtextEditor.Name = "RichtextEditor"
            Me.RichtextEditor.Size = New System.Drawing.Size(518, 238)
            Me.RichtextEditor.TabIndex = 0
            '
            'CommFrame1
            '
            Me.CommFrame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.CommFrame1.Controls.Add(Me.RichtextEditor)
            Me.CommFrame1.DockPadding.All = 1
            Me.CommFrame1.Location = New System.Drawing.Point(0, 0)
            Me.CommFrame1.Name = "CommFrame1"
            Me.CommFrame1.Size = New System.Drawing.Size(520, 240)
            Me.CommFrame1.TabIndex = 1
            '
            'frmP
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(520, 240)
            Me.Name = "frmP"
            Me.MainForm.ResumeLayout(False)
            Me.CommFrame1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
    End Class

    Partial Class VidEd
        Inherits DockChild

        Private components As System.ComponentModel.IContainer
        'Das Formular überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub
        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Button1 = New System.Windows.Forms.Button
            Me.CheckBox1 = New System.Windows.Forms.CheckBox
            Me.MainForm.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.AutoScroll = True
            Me.MainForm.Controls.Add(Me.CheckBox1)
            Me.MainForm.Controls.Add(Me.Button1)
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(248, 56)
            '
            'Button1
            '
            Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.Button1.Location = New System.Drawing.Point(0, 0)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(128, 24)
            Me.Button1.TabIndex = 0
            Me.Button1.Text = "Editor öffnen"
            '
            'CheckBox1
            '
            Me.CheckBox1.Checked = True
            Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
            Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.CheckBox1.Location = New System.Drawing.Point(0, 32)
            Me.CheckBox1.Name = "CheckBox1"
            Me.CheckBox1.Size = New System.Drawing.Size(240, 16)
            Me.CheckBox1.TabIndex = 1
            Me.CheckBox1.Text = "Beim Öffnen der Seite automatisch abspielen"
            '
            'VidEd
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(434, 343)
            Me.Name = "VidEd"
            Me.Text = "VidEd"
            Me.MainForm.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
