Namespace RemoteControl
Partial Public NotInheritable Class Display
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If _BitSetter IsNot Nothing Then
                _BitSetter.Dispose()
            End If
            _BitSetter = Nothing
            Connection = Nothing
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuItem4 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents MenuItem5 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents MenuItem3 As Crownwood.Magic.Menus.MenuCommand

    Friend WithEvents PictureBox1 As SolbeLio.CommTeaching.Extensions.Windows.SelfPaintedControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuItem4 = New Crownwood.Magic.Menus.MenuCommand()
        Me.MenuItem5 = New Crownwood.Magic.Menus.MenuCommand()
        Me.MenuItem3 = New Crownwood.Magic.Menus.MenuCommand()
        Me.PictureBox1 = New SolbeLio.CommTeaching.Extensions.Windows.SelfPaintedControl()
        Me.MainForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.AutoScroll = True
        Me.MainForm.Controls.Add(Me.PictureBox1)
        Me.MainForm.Name = "MainForm"
        '
        'MenuItem4
        '
        Me.MenuItem4.Description = "MenuItem"
        Me.MenuItem4.Text = "Aus Demo aussteigen"
        '
        'MenuItem5
        '
        Me.MenuItem5.Description = "MenuItem"
        Me.MenuItem5.Text = "Demo im Vollbild anzeigen"
        '
        'MenuItem3
        '
        Me.MenuItem3.Checked = True
        Me.MenuItem3.Description = "MenuItem"
        Me.MenuItem3.Text = "Maus zentrieren"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(504, 394)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Display
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(432, 310)
        Me.MaximizeBox = True
        Me.Name = "Display"
        Me.MainForm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
