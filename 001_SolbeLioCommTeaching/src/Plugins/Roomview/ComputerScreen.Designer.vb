Namespace Plugins.Roomview
    Partial Class ComputerScreen
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public WithEvents pnlScreen As System.Windows.Forms.Panel

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.pnlScreen = New System.Windows.Forms.Panel()
            Me.SuspendLayout()
            '
            'pnlScreen
            '
            Me.pnlScreen.Location = New System.Drawing.Point(8, 32)
            Me.pnlScreen.Name = "pnlScreen"
            Me.pnlScreen.Size = New System.Drawing.Size(96, 72)
            Me.pnlScreen.TabIndex = 0
            '
            'ComputerScreen
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(112, 112)
            Me.Controls.Add(Me.pnlScreen)
            Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            Me.Name = "ComputerScreen"
            Me.Text = "Screen"
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
