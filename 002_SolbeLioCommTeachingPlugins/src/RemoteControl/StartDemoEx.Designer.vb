Namespace RemoteControl
Partial Class StartDemoEx
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkVollbild As System.Windows.Forms.CheckBox
    Friend WithEvents chkAussteigen As System.Windows.Forms.CheckBox
    Friend WithEvents chkWechseln As System.Windows.Forms.CheckBox
    Friend WithEvents DialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkVollbild = New System.Windows.Forms.CheckBox()
        Me.chkAussteigen = New System.Windows.Forms.CheckBox()
        Me.chkWechseln = New System.Windows.Forms.CheckBox()
        Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl()
        Me.SuspendLayout()
        '
        'chkVollbild
        '
        Me.chkVollbild.Location = New System.Drawing.Point(8, 8)
        Me.chkVollbild.Name = "chkVollbild"
        Me.chkVollbild.Size = New System.Drawing.Size(400, 20)
        Me.chkVollbild.TabIndex = 0
        Me.chkVollbild.Text = "Demo im Vollbildmodus starten"
        '
        'chkAussteigen
        '
        Me.chkAussteigen.Location = New System.Drawing.Point(8, 32)
        Me.chkAussteigen.Name = "chkAussteigen"
        Me.chkAussteigen.Size = New System.Drawing.Size(400, 20)
        Me.chkAussteigen.TabIndex = 1
        Me.chkAussteigen.Text = "Die Demonehmer dürfen aus der Demo aussteigen"
        '
        'chkWechseln
        '
        Me.chkWechseln.Location = New System.Drawing.Point(8, 56)
        Me.chkWechseln.Name = "chkWechseln"
        Me.chkWechseln.Size = New System.Drawing.Size(400, 20)
        Me.chkWechseln.TabIndex = 2
        Me.chkWechseln.Text = "Die Demonehmer dürfen in den Vollbild- oder Fenstermodus wechseln"
        '
        'DialogControl1
        '
        Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DialogControl1.Name = "DialogControl1"
        Me.DialogControl1.TabIndex = 3
        '
        'StartDemoEx
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(416, 128)
        Me.Controls.Add(Me.chkVollbild)
        Me.Controls.Add(Me.chkAussteigen)
        Me.Controls.Add(Me.chkWechseln)
        Me.Controls.Add(Me.DialogControl1)
        Me.Name = "StartDemoEx"
        Me.Text = "Erweiterte Einstellungen"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
