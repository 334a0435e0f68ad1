Namespace GUIExtensions
    Partial Class DialogControl
        Inherits System.Windows.Forms.Control

        'Control überschreibt den Löschvorgang, um Komponenten-Ressourcen zu bereinigen.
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

        Friend WithEvents cmdOK As System.Windows.Forms.Button
        Friend WithEvents cmdCancel As System.Windows.Forms.Button

        'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
        'Kann mit dem Windows Form-Designer geändert werden.  
        'Nicht mit dem Code-Editor bearbeiten.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.cmdOK = New System.Windows.Forms.Button
            Me.cmdCancel = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'cmdOK
            '
            Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdOK.Location = New System.Drawing.Point(841, 9)
            Me.cmdOK.Name = "cmdOK"
            Me.cmdOK.Size = New System.Drawing.Size(89, 24)
            Me.cmdOK.TabIndex = 0
            Me.cmdOK.Text = "OK"
            '
            'cmdCancel
            '
            Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdCancel.Location = New System.Drawing.Point(937, 9)
            Me.cmdCancel.Name = "cmdCancel"
            Me.cmdCancel.Size = New System.Drawing.Size(89, 24)
            Me.cmdCancel.TabIndex = 1
            Me.cmdCancel.Text = "Abbrechen"
            '
            'DialogControl
            '
            Me.Controls.Add(Me.cmdOK)
            Me.Controls.Add(Me.cmdCancel)
            Me.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "DialogControl"
            Me.Size = New System.Drawing.Size(1033, 40)
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
