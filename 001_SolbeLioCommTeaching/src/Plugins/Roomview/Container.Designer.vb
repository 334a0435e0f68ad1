Option Strict On

Namespace Plugins.Roomview
    Partial Class Container
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.pnlB = New System.Windows.Forms.Panel
            Me.pnlL = New System.Windows.Forms.Panel
            Me.pnlR = New System.Windows.Forms.Panel
            Me.pnlT = New System.Windows.Forms.Panel
            Me.ControlContainer = New SolbeLio.CommTeaching.Plugins.Roomview.ControlContainerPanel
            Me.SuspendLayout()
            '
            'pnlB
            '
            Me.pnlB.BackColor = System.Drawing.SystemColors.Highlight
            Me.pnlB.Location = New System.Drawing.Point(88, 280)
            Me.pnlB.Name = "pnlB"
            Me.pnlB.Size = New System.Drawing.Size(95, 1)
            Me.pnlB.TabIndex = 24
            Me.pnlB.Visible = False
            '
            'pnlL
            '
            Me.pnlL.BackColor = System.Drawing.SystemColors.Highlight
            Me.pnlL.Location = New System.Drawing.Point(88, 48)
            Me.pnlL.Name = "pnlL"
            Me.pnlL.Size = New System.Drawing.Size(1, 232)
            Me.pnlL.TabIndex = 22
            Me.pnlL.Visible = False
            '
            'pnlR
            '
            Me.pnlR.BackColor = System.Drawing.SystemColors.Highlight
            Me.pnlR.Location = New System.Drawing.Point(200, 56)
            Me.pnlR.Name = "pnlR"
            Me.pnlR.Size = New System.Drawing.Size(1, 232)
            Me.pnlR.TabIndex = 21
            Me.pnlR.Visible = False
            '
            'pnlT
            '
            Me.pnlT.BackColor = System.Drawing.SystemColors.Highlight
            Me.pnlT.Location = New System.Drawing.Point(88, 48)
            Me.pnlT.Name = "pnlT"
            Me.pnlT.Size = New System.Drawing.Size(95, 1)
            Me.pnlT.TabIndex = 23
            Me.pnlT.Visible = False
            '
            'ControlContainer
            '
            Me.ControlContainer.Location = New System.Drawing.Point(0, 0)
            Me.ControlContainer.Name = "ControlContainer"
            Me.ControlContainer.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlB, Me.pnlL, Me.pnlR, Me.pnlT})
            Me.ControlContainer.Size = New System.Drawing.Size(144, 152)
            Me.ControlContainer.TabIndex = 25
            '
            'Container
            '
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ControlContainer})
            Me.Name = "Container"
            Me.Size = New System.Drawing.Size(488, 496)
            Me.ResumeLayout(False)

        End Sub

        Public WithEvents ControlContainer As ControlContainerPanel
        Protected pnlB As System.Windows.Forms.Panel
        Protected pnlL As System.Windows.Forms.Panel
        Protected pnlR As System.Windows.Forms.Panel
        Protected pnlT As System.Windows.Forms.Panel
    End Class
End Namespace
