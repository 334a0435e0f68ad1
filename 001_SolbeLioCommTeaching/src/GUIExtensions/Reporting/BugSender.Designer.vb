Namespace GUIExtensions.Reporting
Partial Class BugSender
    Inherits IconDialog

#Region " Windows Form-Designer generierter Code "


    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ErrorInfo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ErrorInfo = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.cmdStart = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCancel.Location = New System.Drawing.Point(136, 344)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(144, 24)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Ohne Senden fortfahren"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(272, 96)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Es ist ein Fehler aufgetreten. Helfen Sie uns weiter und schicken Sie uns den fol" & _
        "genden Fehlerbericht. Sie können dies automatisch mit einem Klick auf ""Absenden" & _
        ".."" via Internet tun. Die Daten werden dabei direkt an den Hersteller SolbeLio" & _
        " übertragen und nicht an Dritte weitergegeben. Die Daten werden lediglich zur Fe" & _
        "hlerbehebung genutzt."
        '
        'ErrorInfo
        '
        Me.ErrorInfo.Location = New System.Drawing.Point(8, 112)
        Me.ErrorInfo.Multiline = True
        Me.ErrorInfo.Name = "ErrorInfo"
        Me.ErrorInfo.ReadOnly = True
        Me.ErrorInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ErrorInfo.Size = New System.Drawing.Size(272, 88)
        Me.ErrorInfo.TabIndex = 1
        Me.ErrorInfo.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 304)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 32)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Name oder Email für Rückmeldungen (optional):"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(159, 312)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(121, 21)
        Me.txtEmail.TabIndex = 5
        Me.txtEmail.Text = ""
        '
        'cmdStart
        '
        Me.cmdStart.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdStart.Location = New System.Drawing.Point(40, 344)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(88, 24)
        Me.cmdStart.TabIndex = 6
        Me.cmdStart.Text = "Absenden..."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 208)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(151, 48)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Hinweise; Aktionen, die zu diesem Fehler führten (optional):"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(160, 208)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(121, 88)
        Me.txtComments.TabIndex = 3
        Me.txtComments.Text = ""
        '
        'BugSender
        '
        Me.AcceptButton = Me.cmdStart
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(288, 375)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.ErrorInfo)
        Me.Controls.Add(Me.txtComments)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.Label3)
        Me.Name = "BugSender"
        Me.Text = "Fehlerbericht"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
