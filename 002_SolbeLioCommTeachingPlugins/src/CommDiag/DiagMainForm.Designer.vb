Namespace CommDiag
Partial Class DiagMainForm
    Inherits SolbeLio.CommTeaching.Docking.DockChild

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button4 As System.Windows.Forms.Button

    Friend WithEvents lvRes As SolbeLio.CommTeaching.GUIExtensions.SortedListView
    Friend WithEvents cVerbunden As System.Windows.Forms.ColumnHeader
    Friend WithEvents cAngemeldet As System.Windows.Forms.ColumnHeader
    Friend WithEvents cPlugins As System.Windows.Forms.ColumnHeader
    Friend WithEvents cAdminPW As System.Windows.Forms.ColumnHeader
    Friend WithEvents cPC As System.Windows.Forms.ColumnHeader
    Friend WithEvents cService As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents helpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DiagMainForm))
        Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.lvRes = New SolbeLio.CommTeaching.GUIExtensions.SortedListView
        Me.cPC = New System.Windows.Forms.ColumnHeader
        Me.cVerbunden = New System.Windows.Forms.ColumnHeader
        Me.cAngemeldet = New System.Windows.Forms.ColumnHeader
        Me.cPlugins = New System.Windows.Forms.ColumnHeader
        Me.cAdminPW = New System.Windows.Forms.ColumnHeader
        Me.cService = New System.Windows.Forms.ColumnHeader
        Me.cmdStart = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.helpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.MainForm.SuspendLayout()
        Me.CommFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.helpControl1)
        Me.MainForm.Controls.Add(Me.Button4)
        Me.MainForm.Controls.Add(Me.Label8)
        Me.MainForm.Controls.Add(Me.cmdStart)
        Me.MainForm.Controls.Add(Me.CommFrame1)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(773, 352)
        '
        'CommFrame1
        '
        Me.CommFrame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CommFrame1.Controls.Add(Me.lvRes)
        Me.CommFrame1.DockPadding.All = 1
        Me.CommFrame1.Location = New System.Drawing.Point(0, 16)
        Me.CommFrame1.Name = "CommFrame1"
        Me.CommFrame1.Size = New System.Drawing.Size(773, 304)
        Me.CommFrame1.TabIndex = 1
        '
        'lvRes
        '
        Me.lvRes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvRes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cPC, Me.cVerbunden, Me.cAngemeldet, Me.cPlugins, Me.cAdminPW, Me.cService})
        Me.lvRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvRes.FullRowSelect = True
        Me.lvRes.GridLines = True
        Me.lvRes.HideSelection = False
        Me.lvRes.Location = New System.Drawing.Point(1, 1)
        Me.lvRes.MultiSelect = False
        Me.lvRes.Name = "lvRes"
        Me.lvRes.Size = New System.Drawing.Size(771, 302)
        Me.lvRes.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvRes.TabIndex = 0
        Me.lvRes.View = System.Windows.Forms.View.Details
        '
        'cPC
        '
        Me.cPC.Text = "Computer"
        Me.cPC.Width = 153
        '
        'cVerbunden
        '
        Me.cVerbunden.Text = "Verbindung"
        Me.cVerbunden.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.cVerbunden.Width = 96
        '
        'cAngemeldet
        '
        Me.cAngemeldet.Text = "Anmeldung"
        Me.cAngemeldet.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.cAngemeldet.Width = 96
        '
        'cPlugins
        '
        Me.cPlugins.Text = "Plugins"
        Me.cPlugins.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.cPlugins.Width = 96
        '
        'cAdminPW
        '
        Me.cAdminPW.Text = "Sicherheit"
        Me.cAdminPW.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.cAdminPW.Width = 96
        '
        'cService
        '
        Me.cService.Text = "Installation"
        Me.cService.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.cService.Width = 96
        '
        'cmdStart
        '
        Me.cmdStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStart.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdStart.Location = New System.Drawing.Point(701, 328)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(72, 24)
        Me.cmdStart.TabIndex = 4
        Me.cmdStart.Text = "Starten"
        '
        'Button4
        '
        Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button4.Location = New System.Drawing.Point(597, 328)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(96, 24)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "Fehlerbericht..."
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Diagnose:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'helpControl1
        '
        Me.helpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.helpControl1.Location = New System.Drawing.Point(0, 328)
        Me.helpControl1.Name = "helpControl1"
        Me.helpControl1.Size = New System.Drawing.Size(24, 24)
        Me.helpControl1.TabIndex = 2
        Me.helpControl1.Text = "Button1"
        '
        'DiagMainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(773, 352)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DiagMainForm"
        Me.Text = "Diagnose"
        Me.MainForm.ResumeLayout(False)
        Me.CommFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
