Namespace Docking
    Partial Class DockChild
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (MainForm Is Nothing) Then MainForm.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public WithEvents MainForm As System.Windows.Forms.Panel

        'Required by the Windows Form Designer
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.MainForm = New System.Windows.Forms.Panel()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.MainForm.Location = New System.Drawing.Point(0, 0)
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(448, 352)
            Me.MainForm.TabIndex = 0
            '
            'DockChild
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(448, 352)
            Me.Controls.Add(Me.MainForm)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "DockChild"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "CommTech Dockfenster"
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
