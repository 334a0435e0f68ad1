Namespace Plugins.CommandList
    Partial Class CommandListForm

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                CLP = Nothing
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents tvCmds As System.Windows.Forms.TreeView
        Friend WithEvents cmdExec As System.Windows.Forms.Button
        Friend WithEvents IList As System.Windows.Forms.ImageList
        Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
        Friend WithEvents txtCmdDesc As System.Windows.Forms.TextBox

        Friend WithEvents RelatedTasksPanel As CollapsiblePanel
        Friend WithEvents InfoPanel As CollapsiblePanel
        Friend WithEvents CmdPanel As CollapsiblePanel

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CommandListForm))
            Me.cmdExec = New System.Windows.Forms.Button()
            Me.tvCmds = New System.Windows.Forms.TreeView()
            Me.IList = New System.Windows.Forms.ImageList(Me.components)
            Me.RelatedTasksPanel = New SolbeLio.CommTeaching.Plugins.CommandList.CollapsiblePanel()
            Me.InfoPanel = New SolbeLio.CommTeaching.Plugins.CommandList.CollapsiblePanel()
            Me.txtCmdDesc = New System.Windows.Forms.TextBox()
            Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
            Me.CmdPanel = New SolbeLio.CommTeaching.Plugins.CommandList.CollapsiblePanel()
            Me.MainForm.SuspendLayout()
            Me.InfoPanel.SuspendLayout()
            Me.CmdPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.CmdPanel)
            Me.MainForm.Controls.Add(Me.RelatedTasksPanel)
            Me.MainForm.Controls.Add(Me.InfoPanel)
            Me.MainForm.Location = New System.Drawing.Point(0, 8)
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(240, 648)
            '
            'cmdExec
            '
            Me.cmdExec.Anchor = System.Windows.Forms.AnchorStyles.Bottom
            Me.cmdExec.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdExec.Location = New System.Drawing.Point(72, 368)
            Me.cmdExec.Name = "cmdExec"
            Me.cmdExec.Size = New System.Drawing.Size(88, 24)
            Me.cmdExec.TabIndex = 1
            Me.cmdExec.Text = "Ausführen"
            '
            'tvCmds
            '
            Me.tvCmds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.tvCmds.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.tvCmds.HideSelection = False
            Me.tvCmds.ImageList = Me.IList
            Me.tvCmds.Indent = 15
            Me.tvCmds.Location = New System.Drawing.Point(8, 48)
            Me.tvCmds.Name = "tvCmds"
            Me.tvCmds.Size = New System.Drawing.Size(224, 312)
            Me.tvCmds.TabIndex = 0
            '
            'IList
            '
            Me.IList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            Me.IList.ImageSize = New System.Drawing.Size(16, 16)
            Me.IList.ImageStream = CType(resources.GetObject("IList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.IList.TransparentColor = System.Drawing.Color.Transparent
            '
            'RelatedTasksPanel
            '
            Me.RelatedTasksPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.RelatedTasksPanel.EndColour = System.Drawing.SystemColors.Control
            Me.RelatedTasksPanel.Image = CType(resources.GetObject("RelatedTasksPanel.Image"), System.Drawing.Image)
            Me.RelatedTasksPanel.Location = New System.Drawing.Point(0, 0)
            Me.RelatedTasksPanel.Name = "RelatedTasksPanel"
            Me.RelatedTasksPanel.PanelState = SolbeLio.CommTeaching.Plugins.CommandList.PanelState.Expanded
            Me.RelatedTasksPanel.Size = New System.Drawing.Size(240, 120)
            Me.RelatedTasksPanel.StartColour = System.Drawing.SystemColors.Control
            Me.RelatedTasksPanel.StoredPanelHeight = 100
            Me.RelatedTasksPanel.TabIndex = 0
            Me.RelatedTasksPanel.TitleFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.RelatedTasksPanel.TitleFontColour = System.Drawing.SystemColors.ControlText
            Me.RelatedTasksPanel.TitleText = "Verwandte Aufgaben"
            '
            'InfoPanel
            '
            Me.InfoPanel.Controls.Add(Me.txtCmdDesc)
            Me.InfoPanel.Controls.Add(Me.LinkLabel1)
            Me.InfoPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.InfoPanel.EndColour = System.Drawing.SystemColors.Control
            Me.InfoPanel.Image = CType(resources.GetObject("InfoPanel.Image"), System.Drawing.Image)
            Me.InfoPanel.Location = New System.Drawing.Point(0, 520)
            Me.InfoPanel.Name = "InfoPanel"
            Me.InfoPanel.PanelState = SolbeLio.CommTeaching.Plugins.CommandList.PanelState.Expanded
            Me.InfoPanel.Size = New System.Drawing.Size(240, 128)
            Me.InfoPanel.StartColour = System.Drawing.SystemColors.Control
            Me.InfoPanel.StoredPanelHeight = 100
            Me.InfoPanel.TabIndex = 2
            Me.InfoPanel.TitleFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.InfoPanel.TitleFontColour = System.Drawing.SystemColors.ControlText
            Me.InfoPanel.TitlePadding = 8
            Me.InfoPanel.TitleText = "Info"
            '
            'txtCmdDesc
            '
            Me.txtCmdDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.txtCmdDesc.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.txtCmdDesc.Location = New System.Drawing.Point(8, 72)
            Me.txtCmdDesc.Multiline = True
            Me.txtCmdDesc.Name = "txtCmdDesc"
            Me.txtCmdDesc.ReadOnly = True
            Me.txtCmdDesc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.txtCmdDesc.Size = New System.Drawing.Size(224, 48)
            Me.txtCmdDesc.TabIndex = 1
            Me.txtCmdDesc.Text = ""
            '
            'LinkLabel1
            '
            Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.LinkLabel1.Enabled = False
            Me.LinkLabel1.Location = New System.Drawing.Point(8, 50)
            Me.LinkLabel1.Name = "LinkLabel1"
            Me.LinkLabel1.Size = New System.Drawing.Size(224, 17)
            Me.LinkLabel1.TabIndex = 0
            Me.LinkLabel1.TabStop = True
            Me.LinkLabel1.Text = "Hilfe zur Aufgabe anzeigen"
            '
            'CmdPanel
            '
            Me.CmdPanel.Controls.Add(Me.cmdExec)
            Me.CmdPanel.Controls.Add(Me.tvCmds)
            Me.CmdPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.CmdPanel.EndColour = System.Drawing.SystemColors.Control
            Me.CmdPanel.Image = CType(resources.GetObject("CmdPanel.Image"), System.Drawing.Image)
            Me.CmdPanel.Location = New System.Drawing.Point(0, 120)
            Me.CmdPanel.Name = "CmdPanel"
            Me.CmdPanel.PanelState = SolbeLio.CommTeaching.Plugins.CommandList.PanelState.Expanded
            Me.CmdPanel.Size = New System.Drawing.Size(240, 400)
            Me.CmdPanel.StartColour = System.Drawing.SystemColors.Control
            Me.CmdPanel.StoredPanelHeight = 100
            Me.CmdPanel.TabIndex = 1
            Me.CmdPanel.TitleFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.CmdPanel.TitleFontColour = System.Drawing.SystemColors.ControlText
            Me.CmdPanel.TitlePadding = 8
            Me.CmdPanel.TitleText = "Alle Aufgaben"
            '
            'CommandListForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(240, 656)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "CommandListForm"
            Me.Text = "Aufgaben"
            Me.MainForm.ResumeLayout(False)
            Me.InfoPanel.ResumeLayout(False)
            Me.CmdPanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
