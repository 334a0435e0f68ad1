Partial Class MasterMain

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents FileMnu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents ExtrasMnu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents QMenu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents SaveMnu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents LogoffMenu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents ExitMnu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents OptionsMenu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents InfoMnu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents MainMenu As Crownwood.Magic.Menus.MenuControl
    Friend WithEvents DockingContainer As System.Windows.Forms.ContainerControl
    Friend WithEvents SepMnu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents LockSftMnu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents ChangePassMnu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Panel1 As SolbeLio.CommTeaching.GUIExtensions.Filler
    Friend WithEvents Panel2 As SolbeLio.CommTeaching.GUIExtensions.Filler
    Friend WithEvents MasterStatus As System.Windows.Forms.Label

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainMenu = New Crownwood.Magic.Menus.MenuControl
        Me.FileMnu = New Crownwood.Magic.Menus.MenuCommand
        Me.SaveMnu = New Crownwood.Magic.Menus.MenuCommand
        Me.LogoffMenu = New Crownwood.Magic.Menus.MenuCommand
        Me.ExitMnu = New Crownwood.Magic.Menus.MenuCommand
        Me.ExtrasMnu = New Crownwood.Magic.Menus.MenuCommand
        Me.OptionsMenu = New Crownwood.Magic.Menus.MenuCommand
        Me.SepMnu = New Crownwood.Magic.Menus.MenuCommand
        Me.ChangePassMnu = New Crownwood.Magic.Menus.MenuCommand
        Me.LockSftMnu = New Crownwood.Magic.Menus.MenuCommand
        Me.QMenu = New Crownwood.Magic.Menus.MenuCommand
        Me.InfoMnu = New Crownwood.Magic.Menus.MenuCommand
        Me.DockingContainer = New System.Windows.Forms.ContainerControl
        Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.MasterStatus = New System.Windows.Forms.Label
        Me.Panel1 = New SolbeLio.CommTeaching.GUIExtensions.Filler
        Me.Panel2 = New SolbeLio.CommTeaching.GUIExtensions.Filler
        Me.CommFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.AnimateStyle = CType(1048576, Crownwood.Magic.Menus.Animation)
        Me.MainMenu.AnimateTime = 100
        Me.MainMenu.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.MainMenu.Direction = Crownwood.Magic.Common.Direction.Horizontal
        Me.MainMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainMenu.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.MainMenu.HighlightTextColor = System.Drawing.SystemColors.MenuText
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {Me.FileMnu})
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(584, 25)
        Me.MainMenu.Style = Crownwood.Magic.Common.VisualStyle.IDE
        Me.MainMenu.TabIndex = 0
        Me.MainMenu.TabStop = False

        '
        'FileMnu
        '
        Me.FileMnu.Description = "MenuItem"
        Me.FileMnu.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {Me.SaveMnu, Me.LogoffMenu, Me.ExitMnu})
        Me.FileMnu.Text = "Datei"

        '
        'SaveMnu
        '
        Me.SaveMnu.Description = "MenuItem"
        Me.SaveMnu.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.SaveMnu.Text = "Speichern"

        '
        'LogoffMenu
        '
        Me.LogoffMenu.Description = "MenuItem"
        Me.LogoffMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlW
        Me.LogoffMenu.Text = "Abmelden"

        '
        'ExitMnu
        '
        Me.ExitMnu.Description = "MenuItem"
        Me.ExitMnu.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.ExitMnu.Text = "Beenden"

        '
        'ExtrasMnu
        '
        Me.ExtrasMnu.Description = "MenuItem"
        Me.ExtrasMnu.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {Me.OptionsMenu, Me.SepMnu, Me.ChangePassMnu, Me.LockSftMnu})
        Me.ExtrasMnu.Text = "Extras"

        '
        'OptionsMenu
        '
        Me.OptionsMenu.Description = "MenuItem"
        Me.OptionsMenu.Shortcut = System.Windows.Forms.Shortcut.F10
        Me.OptionsMenu.Text = "Optionen"

        '
        'SepMnu
        '
        Me.SepMnu.Description = "MenuItem"
        Me.SepMnu.Text = "-"

        '
        'ChangePassMnu
        '
        Me.ChangePassMnu.Description = "MenuItem"
        Me.ChangePassMnu.Text = "Passwort ändern..."

        '
        'LockSftMnu
        '
        Me.LockSftMnu.Description = "MenuItem"
        Me.LockSftMnu.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.LockSftMnu.Text = "Software sperren"

        '
        'QMenu
        '
        Me.QMenu.Description = "MenuItem"
        Me.QMenu.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {Me.InfoMnu})
        Me.QMenu.Text = "?"

        '
        'InfoMnu
        '
        Me.InfoMnu.Description = "MenuItem"
        Me.InfoMnu.Text = "Info..."

        '
        'DockingContainer
        '
        Me.DockingContainer.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.DockingContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockingContainer.Location = New System.Drawing.Point(0, 30)
        Me.DockingContainer.Name = "DockingContainer"
        Me.DockingContainer.Size = New System.Drawing.Size(584, 281)
        Me.DockingContainer.TabIndex = 2
        Me.DockingContainer.Text = "ContainerControl1"

        '
        'CommFrame1
        '
        Me.CommFrame1.Controls.Add(Me.MasterStatus)
        Me.CommFrame1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CommFrame1.DockPadding.Bottom = 1
        Me.CommFrame1.DockPadding.Left = 1
        Me.CommFrame1.DockPadding.Right = 1
        Me.CommFrame1.DockPadding.Top = 1
        Me.CommFrame1.Location = New System.Drawing.Point(0, 315)
        Me.CommFrame1.Name = "CommFrame1"
        Me.CommFrame1.Size = New System.Drawing.Size(584, 18)
        Me.CommFrame1.TabIndex = 4


        '
        'MasterStatus
        '
        Me.MasterStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MasterStatus.Location = New System.Drawing.Point(1, 1)
        Me.MasterStatus.Name = "MasterStatus"
        Me.MasterStatus.Size = New System.Drawing.Size(582, 16)
        Me.MasterStatus.TabIndex = 0
        Me.MasterStatus.Text = "Bereit."
        Me.MasterStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(584, 5)
        Me.Panel1.TabIndex = 1

        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.DrawLine = False
        Me.Panel2.Location = New System.Drawing.Point(0, 311)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(584, 4)
        Me.Panel2.TabIndex = 3

        '
        'MasterMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(584, 333)
        Me.Controls.Add(Me.DockingContainer)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.CommFrame1)
        Me.Controls.Add(Me.MainMenu)
        Me.Name = "MasterMain"
        Me.Text = "MasterMain"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

        Me.CommFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
