Option Strict Off
Option Explicit On

Namespace Plugins.SoftWare.GUI
	Friend NotInheritable Partial Class TipForm
		Inherits SolbeLio.CommTeaching.Docking.DockChild

#Region "Windows Form Designer generated code "
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private components As System.ComponentModel.IContainer
		Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
		Friend WithEvents Label1 As System.Windows.Forms.Label
		Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
		Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
		Friend WithEvents Panel2 As System.Windows.Forms.Panel

		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TipForm))
            Me.PictureBox1 = New System.Windows.Forms.PictureBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Panel2 = New System.Windows.Forms.Panel()
            Me.CheckBox1 = New System.Windows.Forms.CheckBox()
            Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
            Me.MainForm.SuspendLayout()
            Me.Panel2.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.Panel2)
            Me.MainForm.Controls.Add(Me.CheckBox1)
            Me.MainForm.Controls.Add(Me.PictureBox1)
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(362, 167)
            '
            'PictureBox1
            '
            Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
            Me.PictureBox1.Name = "PictureBox1"
            Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
            Me.PictureBox1.TabIndex = 0
            Me.PictureBox1.TabStop = False
            '
            'Label1
            '
            Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Label1.Location = New System.Drawing.Point(0, 0)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(320, 134)
            Me.Label1.TabIndex = 0
            '
            'Panel2
            '
            Me.Panel2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            Me.Panel2.Controls.Add(Me.Label1)
            Me.Panel2.Location = New System.Drawing.Point(40, 0)
            Me.Panel2.Name = "Panel2"
            Me.Panel2.Size = New System.Drawing.Size(320, 134)
            Me.Panel2.TabIndex = 0
            '
            'CheckBox1
            '
            Me.CheckBox1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
            Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.CheckBox1.Location = New System.Drawing.Point(40, 143)
            Me.CheckBox1.Name = "CheckBox1"
            Me.CheckBox1.Size = New System.Drawing.Size(200, 17)
            Me.CheckBox1.TabIndex = 1
            Me.CheckBox1.Text = "Diesen Dialog nicht erneut anzeigen"
            '
            'ImageList1
            '
            Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
            Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
            '
            'TipForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(362, 167)
            Me.Name = "TipForm"
            Me.Text = "TipForm"
            Me.MainForm.ResumeLayout(False)
            Me.Panel2.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
#End Region
    End Class
End Namespace
