Namespace RemoteControl
Partial Friend Class RCRequest

    Inherits SolbeLio.CommTeaching.Docking.DockChild

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblDemo As System.Windows.Forms.Label
    Friend WithEvents lblRemote As System.Windows.Forms.Label
    Friend WithEvents cboAgain As System.Windows.Forms.CheckBox
    Friend WithEvents cmdNo As System.Windows.Forms.Button
    Friend WithEvents cmdYes As System.Windows.Forms.Button
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblDemo = New System.Windows.Forms.Label()
        Me.cmdNo = New System.Windows.Forms.Button()
        Me.cmdYes = New System.Windows.Forms.Button()
        Me.lblRemote = New System.Windows.Forms.Label()
        Me.cboAgain = New System.Windows.Forms.CheckBox()
        Me.MainForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.cboAgain)
        Me.MainForm.Controls.Add(Me.cmdNo)
        Me.MainForm.Controls.Add(Me.lblDemo)
        Me.MainForm.Controls.Add(Me.cmdYes)
        Me.MainForm.Controls.Add(Me.lblRemote)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(280, 152)
        '
        'lblDemo
        '
        Me.lblDemo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDemo.Location = New System.Drawing.Point(0, 0)
        Me.lblDemo.Name = "lblDemo"
        Me.lblDemo.Size = New System.Drawing.Size(280, 72)
        Me.lblDemo.TabIndex = 0
        Me.lblDemo.Text = "Es wurde eine Aufforderung zum Starten einer Demonstration an Sie gesendet. Wenn " & _
            "Sie die Aufforderung annehmen, können ein oder mehrere Computer Ihren Bildschirm" & _
            " auf ihren Monitoren sehen. Möchten Sie der Aufforderung zustimmen?"
        '
        'cmdNo
        '
        Me.cmdNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.cmdNo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdNo.Location = New System.Drawing.Point(208, 128)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Size = New System.Drawing.Size(72, 24)
        Me.cmdNo.TabIndex = 2
        Me.cmdNo.Text = "&Nein"
        '
        'cmdYes
        '
        Me.cmdYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdYes.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdYes.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdYes.Location = New System.Drawing.Point(128, 128)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.Size = New System.Drawing.Size(72, 24)
        Me.cmdYes.TabIndex = 1
        Me.cmdYes.Text = "&Ja"
        '
        'lblRemote
        '
        Me.lblRemote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemote.Location = New System.Drawing.Point(0, 0)
        Me.lblRemote.Name = "lblRemote"
        Me.lblRemote.Size = New System.Drawing.Size(280, 96)
        Me.lblRemote.TabIndex = 0
        Me.lblRemote.Text = "Es wurde eine Aufforderung zum Starten einer Fernsteuerung an Sie gesendet. Wenn " & _
            "Sie die Aufforderung annehmen, kann ein Benutzer eines anderen Computers die Ste" & _
            "uerung über Ihren Computer übernehmen und den Inhalt Ihres Bildschirms sehen. Möc" & _
            "hten Sie der Aufforderung zustimmen?"
        '
        'cboAgain
        '
        Me.cboAgain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAgain.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboAgain.Location = New System.Drawing.Point(80, 104)
        Me.cboAgain.Name = "cboAgain"
        Me.cboAgain.Size = New System.Drawing.Size(200, 17)
        Me.cboAgain.TabIndex = 3
        Me.cboAgain.Text = "Diesen Dialog nicht erneut anzeigen"
        '
        'RCRequest
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(280, 152)
        Me.Name = "RCRequest"
        Me.Text = "Aufforderung zur "
        Me.MainForm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
