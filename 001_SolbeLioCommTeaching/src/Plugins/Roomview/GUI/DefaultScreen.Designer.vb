Namespace Plugins.Roomview.GUI
Partial Class DefaultScreen
    Inherits ComputerScreen

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            RV = Nothing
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
    Friend WithEvents lblLoggedOn As System.Windows.Forms.TextBox
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents statusBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents infoBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents securityBut As System.Windows.Forms.ToolBarButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DefaultScreen))
        Me.lblLoggedOn = New System.Windows.Forms.TextBox
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.statusBut = New System.Windows.Forms.ToolBarButton
        Me.infoBut = New System.Windows.Forms.ToolBarButton
        Me.securityBut = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlScreen.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlScreen
        '
        Me.pnlScreen.Controls.Add(Me.ToolBar1)
        Me.pnlScreen.Controls.Add(Me.lblLoggedOn)
        Me.pnlScreen.Name = "pnlScreen"
        '
        'lblLoggedOn
        '
        Me.lblLoggedOn.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblLoggedOn.AutoSize = False
        Me.lblLoggedOn.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblLoggedOn.Location = New System.Drawing.Point(0, 0)
        Me.lblLoggedOn.Multiline = True
        Me.lblLoggedOn.Name = "lblLoggedOn"
        Me.lblLoggedOn.ReadOnly = True
        Me.lblLoggedOn.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblLoggedOn.Size = New System.Drawing.Size(96, 48)
        Me.lblLoggedOn.TabIndex = 0
        Me.lblLoggedOn.Text = "Nicht verbunden."
        '
        'ToolBar1
        '
        Me.ToolBar1.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.AutoSize = False
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.statusBut, Me.infoBut, Me.securityBut})
        Me.ToolBar1.Divider = False
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 48)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(96, 24)
        Me.ToolBar1.TabIndex = 1
        '
        'statusBut
        '
        Me.statusBut.ImageIndex = 0
        '
        'infoBut
        '
        Me.infoBut.ImageIndex = 3
        '
        'securityBut
        '
        Me.securityBut.ImageIndex = 4
        Me.securityBut.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'DefaultScreen
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(112, 112)
        Me.Name = "DefaultScreen"
        Me.Text = "Standardansicht"
        Me.pnlScreen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
