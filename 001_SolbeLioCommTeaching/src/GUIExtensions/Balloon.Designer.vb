Namespace GUIExtensions

    Partial Public NotInheritable Class Balloon
        Inherits IconForm

        Private components As System.ComponentModel.IContainer
        Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
        Friend WithEvents InnerControl As System.Windows.Forms.Panel
        Public WithEvents CloseBut As Crownwood.Magic.Controls.InertButton

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Balloon))
            Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
            Me.CloseBut = New Crownwood.Magic.Controls.InertButton
            Me.InnerControl = New System.Windows.Forms.Panel
            Me.SuspendLayout()
            '
            'ImageList1
            '
            Me.ImageList1.ImageSize = New System.Drawing.Size(11, 11)
            Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
            '
            'CloseBut
            '
            Me.CloseBut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CloseBut.Cursor = System.Windows.Forms.Cursors.Default
            Me.CloseBut.ImageIndexDisabled = 0
            Me.CloseBut.ImageIndexEnabled = 0
            Me.CloseBut.ImageList = Me.ImageList1
            Me.CloseBut.Location = New System.Drawing.Point(250, 8)
            Me.CloseBut.Name = "CloseBut"
            Me.CloseBut.Size = New System.Drawing.Size(14, 13)
            Me.CloseBut.TabIndex = 0
            '
            'InnerControl
            '
            Me.InnerControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
              Or System.Windows.Forms.AnchorStyles.Left) _
              Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.InnerControl.Cursor = System.Windows.Forms.Cursors.Default
            Me.InnerControl.Location = New System.Drawing.Point(8, 24)
            Me.InnerControl.Name = "InnerControl"
            Me.InnerControl.Size = New System.Drawing.Size(256, 113)
            Me.InnerControl.TabIndex = 1
            '
            'Balloon
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.BackColor = System.Drawing.SystemColors.Info
            Me.ClientSize = New System.Drawing.Size(272, 168)
            Me.ControlBox = False
            Me.Controls.Add(Me.CloseBut)
            Me.Controls.Add(Me.InnerControl)
            Me.Cursor = System.Windows.Forms.Cursors.SizeAll
            Me.ForeColor = System.Drawing.SystemColors.InfoText
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            Me.Name = "Balloon"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Me.Text = "Meldung"
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
