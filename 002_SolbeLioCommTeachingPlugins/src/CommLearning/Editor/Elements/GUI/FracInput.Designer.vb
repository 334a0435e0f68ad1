Namespace CommLearning.Editor.Elements.GUI
Partial Class FracInput
    Inherits ScrollableControl

    Friend WithEvents txtNum As System.Windows.Forms.TextBox
    Friend WithEvents txtDenom As System.Windows.Forms.TextBox

    Private Sub InitializeComponent()
        Me.txtNum = New System.Windows.Forms.TextBox()
        Me.txtDenom = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txtNum
        '
        Me.txtNum.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtNum.BackColor = System.Drawing.SystemColors.Window
        Me.txtNum.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.txtNum.Location = New System.Drawing.Point(24, 0)
        Me.txtNum.Name = "txtNum"
        Me.txtNum.Size = New System.Drawing.Size(80, 36)
        Me.txtNum.TabIndex = 0
        Me.txtNum.Text = ""
        Me.txtNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDenom
        '
        Me.txtDenom.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtDenom.BackColor = System.Drawing.SystemColors.Window
        Me.txtDenom.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.txtDenom.Location = New System.Drawing.Point(24, 48)
        Me.txtDenom.Name = "txtDenom"
        Me.txtDenom.Size = New System.Drawing.Size(80, 36)
        Me.txtDenom.TabIndex = 1
        Me.txtDenom.Text = ""
        Me.txtDenom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FracInput
        '
        Me.Controls.Add(Me.txtDenom)
        Me.Controls.Add(Me.txtNum)
        Me.Size = New System.Drawing.Size(128, 80)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
