Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommLearning.Editor.Elements.GUI
    Partial Friend NotInheritable Class frmStartRecorder
        Inherits IconDialog

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents DialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
        Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
        Friend WithEvents NumericUpDown1 As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents NumericUpDown2 As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStartRecorder))
            Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
            Me.CheckBox4 = New System.Windows.Forms.CheckBox
            Me.NumericUpDown1 = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
            Me.Label1 = New System.Windows.Forms.Label
            Me.CheckBox1 = New System.Windows.Forms.CheckBox
            Me.CheckBox2 = New System.Windows.Forms.CheckBox
            Me.NumericUpDown2 = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
            Me.CheckBox3 = New System.Windows.Forms.CheckBox
            Me.Label2 = New System.Windows.Forms.Label
            CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'DialogControl1
            '
            Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DialogControl1.Location = New System.Drawing.Point(0, 160)
            Me.DialogControl1.Name = "DialogControl1"
            Me.DialogControl1.OKText = "Starten"
            Me.DialogControl1.Size = New System.Drawing.Size(242, 40)
            Me.DialogControl1.TabIndex = 1
            Me.DialogControl1.Text = "DialogControl1"
            '
            'CheckBox4
            '
            Me.CheckBox4.Checked = True
            Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
            Me.CheckBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.CheckBox4.Location = New System.Drawing.Point(8, 128)
            Me.CheckBox4.Name = "CheckBox4"
            Me.CheckBox4.Size = New System.Drawing.Size(224, 24)
            Me.CheckBox4.TabIndex = 7
            Me.CheckBox4.Text = "Vorherige Aufnahme überschreiben"
            '
            'NumericUpDown1
            '
            Me.NumericUpDown1.Increment = New Decimal(New Integer() {1, 0, 0, 0})
            Me.NumericUpDown1.Location = New System.Drawing.Point(76, 53)
            Me.NumericUpDown1.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
            Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
            Me.NumericUpDown1.Name = "NumericUpDown1"
            Me.NumericUpDown1.Size = New System.Drawing.Size(38, 21)
            Me.NumericUpDown1.TabIndex = 3
            Me.NumericUpDown1.TextAfter = Nothing
            Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 56)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(216, 24)
            Me.Label1.TabIndex = 2
            Me.Label1.Text = "Aufnahme in                Sekunden starten."
            '
            'CheckBox1
            '
            Me.CheckBox1.Checked = True
            Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
            Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.CheckBox1.Location = New System.Drawing.Point(8, 8)
            Me.CheckBox1.Name = "CheckBox1"
            Me.CheckBox1.Size = New System.Drawing.Size(240, 18)
            Me.CheckBox1.TabIndex = 0
            Me.CheckBox1.Text = "Vor der Aufnahme die Software verbergen"
            '
            'CheckBox2
            '
            Me.CheckBox2.Checked = True
            Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
            Me.CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.CheckBox2.Location = New System.Drawing.Point(8, 32)
            Me.CheckBox2.Name = "CheckBox2"
            Me.CheckBox2.Size = New System.Drawing.Size(240, 18)
            Me.CheckBox2.TabIndex = 1
            Me.CheckBox2.Text = "Zeitgesteuerte Aufnahme:"
            '
            'NumericUpDown2
            '
            Me.NumericUpDown2.Increment = New Decimal(New Integer() {1, 0, 0, 0})
            Me.NumericUpDown2.Location = New System.Drawing.Point(91, 101)
            Me.NumericUpDown2.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
            Me.NumericUpDown2.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
            Me.NumericUpDown2.Name = "NumericUpDown2"
            Me.NumericUpDown2.Size = New System.Drawing.Size(39, 21)
            Me.NumericUpDown2.TabIndex = 6
            Me.NumericUpDown2.TextAfter = Nothing
            Me.NumericUpDown2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            Me.NumericUpDown2.Value = New Decimal(New Integer() {30, 0, 0, 0})
            '
            'CheckBox3
            '
            Me.CheckBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.CheckBox3.Location = New System.Drawing.Point(8, 80)
            Me.CheckBox3.Name = "CheckBox3"
            Me.CheckBox3.Size = New System.Drawing.Size(240, 18)
            Me.CheckBox3.TabIndex = 4
            Me.CheckBox3.Text = "Aufnahme begrenzen:"
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(8, 104)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(240, 24)
            Me.Label2.TabIndex = 5
            Me.Label2.Text = "Aufnahme nach                Sekunden beenden."
            '
            'frmStartRecorder
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(242, 200)
            Me.Controls.Add(Me.DialogControl1)
            Me.Controls.Add(Me.NumericUpDown1)
            Me.Controls.Add(Me.CheckBox3)
            Me.Controls.Add(Me.CheckBox4)
            Me.Controls.Add(Me.CheckBox1)
            Me.Controls.Add(Me.CheckBox2)
            Me.Controls.Add(Me.NumericUpDown2)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.Label1)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "frmStartRecorder"
            Me.Text = "Aufnahme starten"
            CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
