Namespace RemoteControl
''' <summary>
''' The tip shown when a demonstration goes full screen (RCWarning is its twin for remote control).
''' </summary>
Friend Class DemoWarning
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    Friend WithEvents Label1 As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MainForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(280, 48)
        Me.Label1.Text = "Die Demonstration wird im Vollbildmodus angezeigt. Drücken Sie Strg + Alt, um in den Fenstermodus zu wechseln oder ihn zu verlassen."
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Size = New System.Drawing.Size(280, 48)
        '
        'DemoWarning
        '
        Me.ClientSize = New System.Drawing.Size(280, 48)
        Me.Name = "DemoWarning"
        Me.Text = "Demonstration im Vollbildmodus"
        Me.MainForm.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
