' Tip window showing an icon from ImageList1 plus either text in Label1 or a caller-supplied
' control.
Namespace Plugins.SoftWare.GUI
	Partial Class TipForm

		Public Sub New(ByVal Icon As IconConstants, ByVal Text As String)
			MyBase.New()
			InitializeComponent()
			PictureBox1.Image = ImageList1.Images(Icon)
			Label1.Text = Text
		End Sub

		Public Sub New(ByVal Icon As IconConstants, ByVal Content As Control)
			MyBase.New()
			InitializeComponent()
			PictureBox1.Image = ImageList1.Images(Icon)
			Panel2.Controls.Remove(Label1)
			' Grows MainForm by the size difference so that Content fits Panel2. For example, a
			' 300-wide Content in a 200-wide Panel2 widens the form by 100.
			MainForm.Width += Content.Width - Panel2.Width
			MainForm.Height += Content.Height - Panel2.Height
			Content.Dock = DockStyle.Fill
			Panel2.Controls.Add(Content)
		End Sub
	End Class
End Namespace
