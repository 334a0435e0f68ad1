Namespace PermissionManagement
Partial Class frmSetCmdPanel
    Inherits SolbeLio.CommTeaching.Docking.DockChild

#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Myc = Nothing
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
    'Das die Konstrukt kann mit dem Windows Form-Designer geändert werden. 
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSetCmdPanel))
        Me.ListView1 = New SolbeLio.CommTeaching.GUIExtensions.SortedListView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button1 = New System.Windows.Forms.Button
        Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.Label1 = New System.Windows.Forms.Label
        Me.MainForm.SuspendLayout()
        Me.CommFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.HelpControl1)
        Me.MainForm.Controls.Add(Me.Button1)
        Me.MainForm.Controls.Add(Me.CommFrame1)
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(256, 352)
        '
        'ListView1
        '
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.HideSelection = False
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(1, 1)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(254, 302)
        Me.ListView1.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(120, 328)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Berechtigung übertragen"
        '
        'HelpControl1
        '
        Me.HelpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HelpControl1.Location = New System.Drawing.Point(0, 328)
        Me.HelpControl1.Name = "HelpControl1"
        Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl1.TabIndex = 2
        Me.HelpControl1.Text = "HelpControl1"
        '
        'CommFrame1
        '
        Me.CommFrame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommFrame1.Controls.Add(Me.ListView1)
        Me.CommFrame1.DockPadding.All = 1
        Me.CommFrame1.Location = New System.Drawing.Point(0, 16)
        Me.CommFrame1.Name = "CommFrame1"
        Me.CommFrame1.Size = New System.Drawing.Size(256, 304)
        Me.CommFrame1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(352, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Berechtigungen:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmSetCmdPanel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(256, 367)
        Me.Name = "frmSetCmdPanel"
        Me.Text = "Berechtigungen übertragen"
        Me.MainForm.ResumeLayout(False)
        Me.CommFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As SolbeLio.CommTeaching.GUIExtensions.SortedListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents HelpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Label1 As System.Windows.Forms.Label


#End Region

End Class
End Namespace
