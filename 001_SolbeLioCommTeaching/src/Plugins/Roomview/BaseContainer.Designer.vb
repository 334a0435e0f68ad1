Namespace Plugins.Roomview
Partial Class BaseContainer

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


    ' Component-Designer-Generierter Code 
    ' Setzen Sie die Komponente nicht innerhalb von InitializeComponent() --
    ' Entfernen Sie ihn nicht. Er kann im Designer bearbeitet werden.
    <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
        Me.ControlContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'ControlContainer
        '
        Me.ControlContainer.AllowDrop = True
        Me.ControlContainer.Anchor = CType((AnchorStyles.Bottom Or (AnchorStyles.Left Or AnchorStyles.Top) _
                        Or AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ControlContainer.Location = New System.Drawing.Point(0, 0)
        Me.ControlContainer.Size = New System.Drawing.Size(600, 584)
        '
        'BaseContainer
        '
        Me.Name = "BaseContainer"
        Me.Size = New System.Drawing.Size(608, 592)
        Me.ControlContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
