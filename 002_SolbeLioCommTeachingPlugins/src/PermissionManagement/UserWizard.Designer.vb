Namespace PermissionManagement
Partial Friend Class UserWizard
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm

#Region " DISPOSE "
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            MyConnection = Nothing
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

    Private components As System.ComponentModel.IContainer
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CommFrame2 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents CommFrame3 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents CommFrame4 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents PermissionPage As Crownwood.Magic.Controls.WizardPage
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents PermissionPanel As System.Windows.Forms.Panel
    Friend WithEvents SysRightsPage As Crownwood.Magic.Controls.WizardPage
    Friend WithEvents SysRightsPanel As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents InternetRightsPanel As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents InternetRightsPage As Crownwood.Magic.Controls.WizardPage
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents FolderRightsPanel As System.Windows.Forms.Panel
    Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents FolderRightsPage As Crownwood.Magic.Controls.WizardPage
    Friend WithEvents CommLine2 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents StartmenuRightsPanel As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents StartmenuRightsPage As Crownwood.Magic.Controls.WizardPage
    Friend WithEvents ProcMgrPanel As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents FolderAccessList As System.Windows.Forms.ListView
    Friend WithEvents TextBoxCommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents CommFrame5 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Wizard As Crownwood.Magic.Controls.WizardControl
    Friend WithEvents AddProg As System.Windows.Forms.Button
    Friend WithEvents RemoveEntry As System.Windows.Forms.Button
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents ProgsTree As System.Windows.Forms.TreeView
    Friend WithEvents chkAllowOtherProgs As System.Windows.Forms.CheckBox
    Friend WithEvents cmdLoadOtherMenu As System.Windows.Forms.Button
    Friend WithEvents CommLine3 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    Friend WithEvents chkAdjustProgs As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmdLoadMyMenu As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents HelpControl5 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents chkOnlyExact As System.Windows.Forms.CheckBox
    Friend WithEvents SysPresetList As System.Windows.Forms.ListView
    Friend WithEvents AddSysPreset As System.Windows.Forms.Button
    Friend WithEvents ChangeSysPreset As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lvAddresses As System.Windows.Forms.ListView
    Friend WithEvents cmdAddAddress As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtNewAddress As System.Windows.Forms.TextBox
    Friend WithEvents CommLine4 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdDeleteAddress As System.Windows.Forms.Button
    Friend WithEvents chkAllowExtraAddresses As System.Windows.Forms.CheckBox
    Friend WithEvents cmdMoreInternetOps As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteWord As System.Windows.Forms.Button
    Friend WithEvents txtNewWord As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cmdAddWord As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvWords As System.Windows.Forms.ListView
    Friend WithEvents CommFrame8 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Label3 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UserWizard))
        Me.txtName = New System.Windows.Forms.TextBox
        Me.TextBoxCommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.txtNotes = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.AddSysPreset = New System.Windows.Forms.Button
        Me.CommFrame4 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.SysPresetList = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.Button2 = New System.Windows.Forms.Button
        Me.ChangeSysPreset = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.CheckBox9 = New System.Windows.Forms.CheckBox
        Me.CheckBox10 = New System.Windows.Forms.CheckBox
        Me.CommFrame3 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.FolderAccessList = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkOnlyExact = New System.Windows.Forms.CheckBox
        Me.AddProg = New System.Windows.Forms.Button
        Me.chkAllowOtherProgs = New System.Windows.Forms.CheckBox
        Me.cmdLoadOtherMenu = New System.Windows.Forms.Button
        Me.chkAdjustProgs = New System.Windows.Forms.CheckBox
        Me.cmdLoadMyMenu = New System.Windows.Forms.Button
        Me.RemoveEntry = New System.Windows.Forms.Button
        Me.CommFrame2 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.ProgsTree = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.Wizard = New Crownwood.Magic.Controls.WizardControl
        Me.PermissionPage = New Crownwood.Magic.Controls.WizardPage
        Me.PermissionPanel = New System.Windows.Forms.Panel
        Me.InternetRightsPage = New Crownwood.Magic.Controls.WizardPage
        Me.InternetRightsPanel = New System.Windows.Forms.Panel
        Me.CommLine2 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtNewAddress = New System.Windows.Forms.TextBox
        Me.cmdDeleteAddress = New System.Windows.Forms.Button
        Me.cmdMoreInternetOps = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.CommFrame5 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.lvAddresses = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.cmdAddAddress = New System.Windows.Forms.Button
        Me.chkAllowExtraAddresses = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtNewWord = New System.Windows.Forms.TextBox
        Me.cmdAddWord = New System.Windows.Forms.Button
        Me.CommFrame8 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.lvWords = New System.Windows.Forms.ListView
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.cmdDeleteWord = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.FolderRightsPage = New Crownwood.Magic.Controls.WizardPage
        Me.FolderRightsPanel = New System.Windows.Forms.Panel
        Me.CommLine3 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.StartmenuRightsPage = New Crownwood.Magic.Controls.WizardPage
        Me.StartmenuRightsPanel = New System.Windows.Forms.Panel
        Me.CommLine4 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.SysRightsPage = New Crownwood.Magic.Controls.WizardPage
        Me.SysRightsPanel = New System.Windows.Forms.Panel
        Me.Label18 = New System.Windows.Forms.Label
        Me.ProcMgrPanel = New System.Windows.Forms.Panel
        Me.HelpControl5 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.TextBoxCommFrame1.SuspendLayout()
        Me.CommFrame4.SuspendLayout()
        Me.CommFrame3.SuspendLayout()
        Me.CommFrame2.SuspendLayout()
        Me.PermissionPanel.SuspendLayout()
        Me.InternetRightsPanel.SuspendLayout()
        Me.CommFrame5.SuspendLayout()
        Me.CommFrame8.SuspendLayout()
        Me.FolderRightsPanel.SuspendLayout()
        Me.StartmenuRightsPanel.SuspendLayout()
        Me.SysRightsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtName
        '
        Me.txtName.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtName.Location = New System.Drawing.Point(136, 8)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(632, 21)
        Me.txtName.TabIndex = 1
        Me.txtName.Text = ""
        '
        'TextBoxCommFrame1
        '
        Me.TextBoxCommFrame1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TextBoxCommFrame1.Controls.Add(Me.txtNotes)
        Me.TextBoxCommFrame1.DockPadding.All = 1
        Me.TextBoxCommFrame1.Location = New System.Drawing.Point(136, 37)
        Me.TextBoxCommFrame1.Name = "TextBoxCommFrame1"
        Me.TextBoxCommFrame1.Size = New System.Drawing.Size(632, 339)
        Me.TextBoxCommFrame1.TabIndex = 3
        '
        'txtNotes
        '
        Me.txtNotes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNotes.Location = New System.Drawing.Point(1, 1)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtNotes.Size = New System.Drawing.Size(630, 337)
        Me.txtNotes.TabIndex = 0
        Me.txtNotes.Text = ""
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(0, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(128, 21)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Name der Berechtigung:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 40)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(121, 21)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Notizen/Kommentare:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AddSysPreset
        '
        Me.AddSysPreset.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.AddSysPreset.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.AddSysPreset.Location = New System.Drawing.Point(392, 352)
        Me.AddSysPreset.Name = "AddSysPreset"
        Me.AddSysPreset.Size = New System.Drawing.Size(120, 24)
        Me.AddSysPreset.TabIndex = 3
        Me.AddSysPreset.Text = "Vorlage hinzufügen..."
        '
        'CommFrame4
        '
        Me.CommFrame4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommFrame4.Controls.Add(Me.SysPresetList)
        Me.CommFrame4.DockPadding.All = 1
        Me.CommFrame4.Location = New System.Drawing.Point(8, 48)
        Me.CommFrame4.Name = "CommFrame4"
        Me.CommFrame4.Size = New System.Drawing.Size(760, 296)
        Me.CommFrame4.TabIndex = 2
        '
        'SysPresetList
        '
        Me.SysPresetList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SysPresetList.CheckBoxes = True
        Me.SysPresetList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.SysPresetList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysPresetList.HideSelection = False
        Me.SysPresetList.LabelEdit = True
        Me.SysPresetList.LabelWrap = False
        Me.SysPresetList.Location = New System.Drawing.Point(1, 1)
        Me.SysPresetList.Name = "SysPresetList"
        Me.SysPresetList.Size = New System.Drawing.Size(758, 294)
        Me.SysPresetList.TabIndex = 0
        Me.SysPresetList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Vorlage"
        Me.ColumnHeader2.Width = 754
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.Button2.Enabled = False
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button2.Location = New System.Drawing.Point(648, 352)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(120, 24)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Vorlage entfernen"
        '
        'ChangeSysPreset
        '
        Me.ChangeSysPreset.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.ChangeSysPreset.Enabled = False
        Me.ChangeSysPreset.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ChangeSysPreset.Location = New System.Drawing.Point(520, 352)
        Me.ChangeSysPreset.Name = "ChangeSysPreset"
        Me.ChangeSysPreset.Size = New System.Drawing.Size(120, 24)
        Me.ChangeSysPreset.TabIndex = 4
        Me.ChangeSysPreset.Text = "Vorlage bearbeiten..."
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(248, 16)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Wählen, bearbeiten oder erstellen Sie Vorlagen."
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 344)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(760, 32)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Diese Optionen haben keinen Einfluss auf die Daten der Laufwerke. Dem Benutzer wird dadurch lediglich der Zugriff auf die Laufwerke verwehrt oder gestattet. Für diese Optionen wird entweder Windows NT 4.0, Windows 2000 oder Windows XP benötigt."
        '
        'CheckBox9
        '
        Me.CheckBox9.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CheckBox9.Location = New System.Drawing.Point(8, 296)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(240, 16)
        Me.CheckBox9.TabIndex = 5
        Me.CheckBox9.Text = "Zugriff auf das Diskettenlaufwerk gestatten"
        '
        'CheckBox10
        '
        Me.CheckBox10.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CheckBox10.Location = New System.Drawing.Point(8, 320)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(240, 16)
        Me.CheckBox10.TabIndex = 6
        Me.CheckBox10.Text = "Zugriff auf CD- Laufwerke gestatten"
        '
        'CommFrame3
        '
        Me.CommFrame3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommFrame3.Controls.Add(Me.FolderAccessList)
        Me.CommFrame3.DockPadding.All = 1
        Me.CommFrame3.Location = New System.Drawing.Point(8, 24)
        Me.CommFrame3.Name = "CommFrame3"
        Me.CommFrame3.Size = New System.Drawing.Size(760, 184)
        Me.CommFrame3.TabIndex = 1
        '
        'FolderAccessList
        '
        Me.FolderAccessList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FolderAccessList.CheckBoxes = True
        Me.FolderAccessList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.FolderAccessList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderAccessList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.FolderAccessList.Location = New System.Drawing.Point(1, 1)
        Me.FolderAccessList.Name = "FolderAccessList"
        Me.FolderAccessList.Size = New System.Drawing.Size(758, 182)
        Me.FolderAccessList.TabIndex = 0
        Me.FolderAccessList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Zugriffrechte auf virtuelle Laufwerke"
        Me.ColumnHeader1.Width = 756
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 216)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(760, 48)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Hinweis: Unter Windows 98/ME besteht nicht die Möglichkeit einer Differenzierung zwischen den verschiedenen Ordner- Typen. Stattdessen wird, sobald Sie einen dieser Ordner freigegeben haben, der Zugriff auf den Freigabeordner zugelassen, also dem Ordner, den Sie als Freigabeordner festgelegt haben (bzw. der Administrator festgelegt hat)."
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(488, 142)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Anmerkung: Bei diesen Laufwerken handelt es sich um virtuelle Laufwerke, welche als Netzwerklaufwerk bei den Benutzer- Rechnern eingefügt werden. Diese Laufwerke verweisen auf Ihren Rechner oder einen beliebigen anderen Computer, sodass die Benutzer immer Zugriff auf die erlaubten Ordner haben. Die Benutzer sehen die Ordner zum Beispiel im Explorer unter ""Arbeitsplatz"" und können in ihnen Dateien speichern."
        '
        'chkOnlyExact
        '
        Me.chkOnlyExact.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkOnlyExact.Location = New System.Drawing.Point(600, 96)
        Me.chkOnlyExact.Name = "chkOnlyExact"
        Me.chkOnlyExact.Size = New System.Drawing.Size(168, 48)
        Me.chkOnlyExact.TabIndex = 7
        Me.chkOnlyExact.Text = "Nur exakt übereinstimmende Programme freigeben (Hash- Überprüfung)"
        '
        'AddProg
        '
        Me.AddProg.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.AddProg.Location = New System.Drawing.Point(600, 240)
        Me.AddProg.Name = "AddProg"
        Me.AddProg.Size = New System.Drawing.Size(168, 24)
        Me.AddProg.TabIndex = 10
        Me.AddProg.Text = "Programm hinzufügen..."
        '
        'chkAllowOtherProgs
        '
        Me.chkAllowOtherProgs.Checked = True
        Me.chkAllowOtherProgs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowOtherProgs.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkAllowOtherProgs.Location = New System.Drawing.Point(600, 72)
        Me.chkAllowOtherProgs.Name = "chkAllowOtherProgs"
        Me.chkAllowOtherProgs.Size = New System.Drawing.Size(168, 16)
        Me.chkAllowOtherProgs.TabIndex = 6
        Me.chkAllowOtherProgs.Text = "Andere Programme erlauben"
        '
        'cmdLoadOtherMenu
        '
        Me.cmdLoadOtherMenu.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdLoadOtherMenu.Location = New System.Drawing.Point(600, 152)
        Me.cmdLoadOtherMenu.Name = "cmdLoadOtherMenu"
        Me.cmdLoadOtherMenu.Size = New System.Drawing.Size(168, 32)
        Me.cmdLoadOtherMenu.TabIndex = 8
        Me.cmdLoadOtherMenu.Text = "Startmenü eines Computers laden..."
        '
        'chkAdjustProgs
        '
        Me.chkAdjustProgs.Checked = True
        Me.chkAdjustProgs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAdjustProgs.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkAdjustProgs.Location = New System.Drawing.Point(600, 48)
        Me.chkAdjustProgs.Name = "chkAdjustProgs"
        Me.chkAdjustProgs.Size = New System.Drawing.Size(168, 16)
        Me.chkAdjustProgs.TabIndex = 5
        Me.chkAdjustProgs.Text = "Programmrechte anpassen"
        '
        'cmdLoadMyMenu
        '
        Me.cmdLoadMyMenu.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdLoadMyMenu.Location = New System.Drawing.Point(600, 192)
        Me.cmdLoadMyMenu.Name = "cmdLoadMyMenu"
        Me.cmdLoadMyMenu.Size = New System.Drawing.Size(168, 32)
        Me.cmdLoadMyMenu.TabIndex = 9
        Me.cmdLoadMyMenu.Text = "Startmenü des lokalen Computers laden"
        '
        'RemoveEntry
        '
        Me.RemoveEntry.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.RemoveEntry.Location = New System.Drawing.Point(600, 272)
        Me.RemoveEntry.Name = "RemoveEntry"
        Me.RemoveEntry.Size = New System.Drawing.Size(168, 24)
        Me.RemoveEntry.TabIndex = 11
        Me.RemoveEntry.Text = "Markierten Eintrag entfernen"
        '
        'CommFrame2
        '
        Me.CommFrame2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommFrame2.Controls.Add(Me.ProgsTree)
        Me.CommFrame2.DockPadding.All = 1
        Me.CommFrame2.Location = New System.Drawing.Point(8, 48)
        Me.CommFrame2.Name = "CommFrame2"
        Me.CommFrame2.Size = New System.Drawing.Size(584, 328)
        Me.CommFrame2.TabIndex = 2
        '
        'ProgsTree
        '
        Me.ProgsTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgsTree.CheckBoxes = True
        Me.ProgsTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgsTree.ImageList = Me.ImageList1
        Me.ProgsTree.Location = New System.Drawing.Point(1, 1)
        Me.ProgsTree.Name = "ProgsTree"
        Me.ProgsTree.Size = New System.Drawing.Size(582, 326)
        Me.ProgsTree.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(763, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Wählen Sie ""Programmrechte anpassen"" und setzen bzw. entfernen Sie Haken, um den Zugriff auf das jeweilige Element zu gewähren bzw. zu sperren."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Wizard
        '
        Me.Wizard.ButtonBackText = "< Zurück"
        Me.Wizard.ButtonCancelText = "Abbrechen"
        Me.Wizard.ButtonCloseText = "Schließen"
        Me.Wizard.ButtonFinishText = "Fertigstellen"
        Me.Wizard.ButtonNextText = "Weiter >"
        Me.Wizard.ButtonUpdateText = "Aktualisieren"
        Me.Wizard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wizard.Location = New System.Drawing.Point(0, 0)
        Me.Wizard.Name = "Wizard"
        Me.Wizard.Picture = CType(resources.GetObject("Wizard.Picture"), System.Drawing.Image)
        Me.Wizard.Profile = Crownwood.Magic.Controls.WizardControl.Profiles.Controller
        Me.Wizard.SelectedIndex = 0
        Me.Wizard.ShowHelpButton = Crownwood.Magic.Controls.WizardControl.Status.No
        Me.Wizard.Size = New System.Drawing.Size(776, 461)
        Me.Wizard.TabIndex = 0
        Me.Wizard.Title = "Berechtigung anpassen"
        Me.Wizard.WizardPages.AddRange(New Crownwood.Magic.Controls.WizardPage() {Me.PermissionPage, Me.InternetRightsPage, Me.FolderRightsPage, Me.StartmenuRightsPage, Me.SysRightsPage})
        '
        'PermissionPage
        '
        Me.PermissionPage.CaptionTitle = "Berechtigung"
        Me.PermissionPage.Control = Me.PermissionPanel
        Me.PermissionPage.FullPage = False
        Me.PermissionPage.Location = New System.Drawing.Point(0, 0)
        Me.PermissionPage.Name = "PermissionPage"
        Me.PermissionPage.Size = New System.Drawing.Size(744, 231)
        Me.PermissionPage.SubTitle = "Informationen über die Berechtigung"
        Me.PermissionPage.TabIndex = 0
        Me.PermissionPage.Title = "Berechtigung"
        '
        'PermissionPanel
        '
        Me.PermissionPanel.Controls.Add(Me.Label13)
        Me.PermissionPanel.Controls.Add(Me.txtName)
        Me.PermissionPanel.Controls.Add(Me.TextBoxCommFrame1)
        Me.PermissionPanel.Controls.Add(Me.Label14)
        Me.PermissionPanel.Location = New System.Drawing.Point(0, 27)
        Me.PermissionPanel.Name = "PermissionPanel"
        Me.PermissionPanel.Size = New System.Drawing.Size(776, 385)
        Me.PermissionPanel.TabIndex = 0
        '
        'InternetRightsPage
        '
        Me.InternetRightsPage.CaptionTitle = "Internetrechte"
        Me.InternetRightsPage.Control = Me.InternetRightsPanel
        Me.InternetRightsPage.FullPage = False
        Me.InternetRightsPage.Location = New System.Drawing.Point(0, 0)
        Me.InternetRightsPage.Name = "InternetRightsPage"
        Me.InternetRightsPage.Selected = False
        Me.InternetRightsPage.Size = New System.Drawing.Size(488, 142)
        Me.InternetRightsPage.SubTitle = "Internetrechte festlegen"
        Me.InternetRightsPage.TabIndex = 1
        Me.InternetRightsPage.Title = "Internetrechte"
        '
        'InternetRightsPanel
        '
        Me.InternetRightsPanel.Controls.Add(Me.CommLine2)
        Me.InternetRightsPanel.Controls.Add(Me.CommLine1)
        Me.InternetRightsPanel.Controls.Add(Me.Label9)
        Me.InternetRightsPanel.Controls.Add(Me.txtNewAddress)
        Me.InternetRightsPanel.Controls.Add(Me.cmdDeleteAddress)
        Me.InternetRightsPanel.Controls.Add(Me.cmdMoreInternetOps)
        Me.InternetRightsPanel.Controls.Add(Me.Label8)
        Me.InternetRightsPanel.Controls.Add(Me.CommFrame5)
        Me.InternetRightsPanel.Controls.Add(Me.cmdAddAddress)
        Me.InternetRightsPanel.Controls.Add(Me.chkAllowExtraAddresses)
        Me.InternetRightsPanel.Controls.Add(Me.Label3)
        Me.InternetRightsPanel.Controls.Add(Me.Label6)
        Me.InternetRightsPanel.Controls.Add(Me.txtNewWord)
        Me.InternetRightsPanel.Controls.Add(Me.cmdAddWord)
        Me.InternetRightsPanel.Controls.Add(Me.CommFrame8)
        Me.InternetRightsPanel.Controls.Add(Me.cmdDeleteWord)
        Me.InternetRightsPanel.Controls.Add(Me.Label7)
        Me.InternetRightsPanel.Controls.Add(Me.Label11)
        Me.InternetRightsPanel.Location = New System.Drawing.Point(0, 27)
        Me.InternetRightsPanel.Name = "InternetRightsPanel"
        Me.InternetRightsPanel.Size = New System.Drawing.Size(776, 385)
        Me.InternetRightsPanel.TabIndex = 0
        '
        'CommLine2
        '
        Me.CommLine2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommLine2.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Middle
        Me.CommLine2.Location = New System.Drawing.Point(64, 192)
        Me.CommLine2.Name = "CommLine2"
        Me.CommLine2.Size = New System.Drawing.Size(704, 16)
        Me.CommLine2.TabIndex = 11
        Me.CommLine2.TabStop = False
        Me.CommLine2.Text = "CommLine1"
        '
        'CommLine1
        '
        Me.CommLine1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Middle
        Me.CommLine1.Location = New System.Drawing.Point(72, 8)
        Me.CommLine1.Name = "CommLine1"
        Me.CommLine1.Size = New System.Drawing.Size(696, 16)
        Me.CommLine1.TabIndex = 1
        Me.CommLine1.TabStop = False
        Me.CommLine1.Text = "CommLine1"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(104, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Adressfilter:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNewAddress
        '
        Me.txtNewAddress.AcceptsReturn = True
        Me.txtNewAddress.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtNewAddress.Location = New System.Drawing.Point(408, 165)
        Me.txtNewAddress.Name = "txtNewAddress"
        Me.txtNewAddress.Size = New System.Drawing.Size(120, 21)
        Me.txtNewAddress.TabIndex = 6
        Me.txtNewAddress.Text = ""
        '
        'cmdDeleteAddress
        '
        Me.cmdDeleteAddress.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdDeleteAddress.Enabled = False
        Me.cmdDeleteAddress.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDeleteAddress.Location = New System.Drawing.Point(616, 165)
        Me.cmdDeleteAddress.Name = "cmdDeleteAddress"
        Me.cmdDeleteAddress.Size = New System.Drawing.Size(72, 21)
        Me.cmdDeleteAddress.TabIndex = 8
        Me.cmdDeleteAddress.Text = "Entfernen"
        '
        'cmdMoreInternetOps
        '
        Me.cmdMoreInternetOps.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdMoreInternetOps.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdMoreInternetOps.Location = New System.Drawing.Point(696, 165)
        Me.cmdMoreInternetOps.Name = "cmdMoreInternetOps"
        Me.cmdMoreInternetOps.Size = New System.Drawing.Size(72, 21)
        Me.cmdMoreInternetOps.TabIndex = 9
        Me.cmdMoreInternetOps.Text = "Erweitert..."
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.Label8.Location = New System.Drawing.Point(8, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(400, 16)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Angehakte Einträge sind freigegeben, Einträge ohne Haken werden gesperrt."
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CommFrame5
        '
        Me.CommFrame5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommFrame5.Controls.Add(Me.lvAddresses)
        Me.CommFrame5.DockPadding.All = 1
        Me.CommFrame5.Location = New System.Drawing.Point(8, 40)
        Me.CommFrame5.Name = "CommFrame5"
        Me.CommFrame5.Size = New System.Drawing.Size(760, 117)
        Me.CommFrame5.TabIndex = 3
        '
        'lvAddresses
        '
        Me.lvAddresses.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvAddresses.CheckBoxes = True
        Me.lvAddresses.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvAddresses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvAddresses.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvAddresses.Location = New System.Drawing.Point(1, 1)
        Me.lvAddresses.Name = "lvAddresses"
        Me.lvAddresses.Size = New System.Drawing.Size(758, 115)
        Me.lvAddresses.TabIndex = 0
        Me.lvAddresses.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Internetseite, Adresse oder URL"
        Me.ColumnHeader3.Width = 757
        '
        'cmdAddAddress
        '
        Me.cmdAddAddress.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdAddAddress.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdAddAddress.Location = New System.Drawing.Point(536, 165)
        Me.cmdAddAddress.Name = "cmdAddAddress"
        Me.cmdAddAddress.Size = New System.Drawing.Size(72, 21)
        Me.cmdAddAddress.TabIndex = 7
        Me.cmdAddAddress.Text = "Hinzufügen"
        '
        'chkAllowExtraAddresses
        '
        Me.chkAllowExtraAddresses.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.chkAllowExtraAddresses.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkAllowExtraAddresses.Location = New System.Drawing.Point(8, 165)
        Me.chkAllowExtraAddresses.Name = "chkAllowExtraAddresses"
        Me.chkAllowExtraAddresses.Size = New System.Drawing.Size(208, 21)
        Me.chkAllowExtraAddresses.TabIndex = 4
        Me.chkAllowExtraAddresses.Text = "Nicht aufgeführte Adressen erlauben"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.Label3.Location = New System.Drawing.Point(288, 165)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 21)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Adresse hinzufügen:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.Label6.Location = New System.Drawing.Point(344, 357)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 21)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Wort hinzufügen:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNewWord
        '
        Me.txtNewWord.AcceptsReturn = True
        Me.txtNewWord.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtNewWord.Location = New System.Drawing.Point(480, 357)
        Me.txtNewWord.Name = "txtNewWord"
        Me.txtNewWord.Size = New System.Drawing.Size(128, 21)
        Me.txtNewWord.TabIndex = 15
        Me.txtNewWord.Text = ""
        '
        'cmdAddWord
        '
        Me.cmdAddWord.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdAddWord.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdAddWord.Location = New System.Drawing.Point(616, 357)
        Me.cmdAddWord.Name = "cmdAddWord"
        Me.cmdAddWord.Size = New System.Drawing.Size(72, 21)
        Me.cmdAddWord.TabIndex = 16
        Me.cmdAddWord.Text = "Hinzufügen"
        '
        'CommFrame8
        '
        Me.CommFrame8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommFrame8.Controls.Add(Me.lvWords)
        Me.CommFrame8.DockPadding.All = 1
        Me.CommFrame8.Location = New System.Drawing.Point(8, 224)
        Me.CommFrame8.Name = "CommFrame8"
        Me.CommFrame8.Size = New System.Drawing.Size(760, 125)
        Me.CommFrame8.TabIndex = 13
        '
        'lvWords
        '
        Me.lvWords.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvWords.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.lvWords.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvWords.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvWords.Location = New System.Drawing.Point(1, 1)
        Me.lvWords.Name = "lvWords"
        Me.lvWords.Size = New System.Drawing.Size(758, 123)
        Me.lvWords.TabIndex = 0
        Me.lvWords.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Wort oder Phrase"
        Me.ColumnHeader4.Width = 757
        '
        'cmdDeleteWord
        '
        Me.cmdDeleteWord.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdDeleteWord.Enabled = False
        Me.cmdDeleteWord.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDeleteWord.Location = New System.Drawing.Point(696, 357)
        Me.cmdDeleteWord.Name = "cmdDeleteWord"
        Me.cmdDeleteWord.Size = New System.Drawing.Size(72, 21)
        Me.cmdDeleteWord.TabIndex = 17
        Me.cmdDeleteWord.Text = "Entfernen"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 208)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(696, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Liste der Wörter, die zu einem Sperren der Seite führen. Verwenden Sie ""(Jugendschutz)"" als Platzhalter für nicht-jugendfreie Wörter."
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 192)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Wortfilter:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FolderRightsPage
        '
        Me.FolderRightsPage.CaptionTitle = "Ordnerzugriffsrechte"
        Me.FolderRightsPage.Control = Me.FolderRightsPanel
        Me.FolderRightsPage.FullPage = False
        Me.FolderRightsPage.Location = New System.Drawing.Point(0, 0)
        Me.FolderRightsPage.Name = "FolderRightsPage"
        Me.FolderRightsPage.Selected = False
        Me.FolderRightsPage.Size = New System.Drawing.Size(488, 142)
        Me.FolderRightsPage.SubTitle = "Ordnerzugriffsrechte festlegen"
        Me.FolderRightsPage.TabIndex = 2
        Me.FolderRightsPage.Title = "Ordnerzugriffsrechte"
        '
        'FolderRightsPanel
        '
        Me.FolderRightsPanel.Controls.Add(Me.CommLine3)
        Me.FolderRightsPanel.Controls.Add(Me.Label12)
        Me.FolderRightsPanel.Controls.Add(Me.Label4)
        Me.FolderRightsPanel.Controls.Add(Me.Label5)
        Me.FolderRightsPanel.Controls.Add(Me.CheckBox9)
        Me.FolderRightsPanel.Controls.Add(Me.CheckBox10)
        Me.FolderRightsPanel.Controls.Add(Me.CommFrame3)
        Me.FolderRightsPanel.Controls.Add(Me.Label15)
        Me.FolderRightsPanel.Location = New System.Drawing.Point(0, 27)
        Me.FolderRightsPanel.Name = "FolderRightsPanel"
        Me.FolderRightsPanel.Size = New System.Drawing.Size(776, 385)
        Me.FolderRightsPanel.TabIndex = 0
        '
        'CommLine3
        '
        Me.CommLine3.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommLine3.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Middle
        Me.CommLine3.Location = New System.Drawing.Point(136, 272)
        Me.CommLine3.Name = "CommLine3"
        Me.CommLine3.Size = New System.Drawing.Size(632, 16)
        Me.CommLine3.TabIndex = 4
        Me.CommLine3.TabStop = False
        Me.CommLine3.Text = "CommLine3"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(192, 16)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Optionen für Ordnerfreigabe:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 272)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(128, 16)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Physikalische Laufwerke:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StartmenuRightsPage
        '
        Me.StartmenuRightsPage.CaptionTitle = "Ausführbare Programme"
        Me.StartmenuRightsPage.Control = Me.StartmenuRightsPanel
        Me.StartmenuRightsPage.FullPage = False
        Me.StartmenuRightsPage.Location = New System.Drawing.Point(0, 0)
        Me.StartmenuRightsPage.Name = "StartmenuRightsPage"
        Me.StartmenuRightsPage.Selected = False
        Me.StartmenuRightsPage.Size = New System.Drawing.Size(488, 142)
        Me.StartmenuRightsPage.SubTitle = "Ausführbare Programme und Startmenü anpassen"
        Me.StartmenuRightsPage.TabIndex = 3
        Me.StartmenuRightsPage.Title = "Programmrechte"
        '
        'StartmenuRightsPanel
        '
        Me.StartmenuRightsPanel.Controls.Add(Me.CommLine4)
        Me.StartmenuRightsPanel.Controls.Add(Me.Label16)
        Me.StartmenuRightsPanel.Controls.Add(Me.CommFrame2)
        Me.StartmenuRightsPanel.Controls.Add(Me.Label2)
        Me.StartmenuRightsPanel.Controls.Add(Me.chkOnlyExact)
        Me.StartmenuRightsPanel.Controls.Add(Me.AddProg)
        Me.StartmenuRightsPanel.Controls.Add(Me.chkAllowOtherProgs)
        Me.StartmenuRightsPanel.Controls.Add(Me.cmdLoadOtherMenu)
        Me.StartmenuRightsPanel.Controls.Add(Me.chkAdjustProgs)
        Me.StartmenuRightsPanel.Controls.Add(Me.cmdLoadMyMenu)
        Me.StartmenuRightsPanel.Controls.Add(Me.RemoveEntry)
        Me.StartmenuRightsPanel.Controls.Add(Me.Label17)
        Me.StartmenuRightsPanel.Location = New System.Drawing.Point(0, 27)
        Me.StartmenuRightsPanel.Name = "StartmenuRightsPanel"
        Me.StartmenuRightsPanel.Size = New System.Drawing.Size(776, 385)
        Me.StartmenuRightsPanel.TabIndex = 0
        '
        'CommLine4
        '
        Me.CommLine4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommLine4.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Middle
        Me.CommLine4.Location = New System.Drawing.Point(656, 32)
        Me.CommLine4.Name = "CommLine4"
        Me.CommLine4.Size = New System.Drawing.Size(112, 16)
        Me.CommLine4.TabIndex = 4
        Me.CommLine4.TabStop = False
        Me.CommLine4.Text = "CommLine4"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 32)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(80, 16)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "Programme:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(600, 32)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(80, 16)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Optionen:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SysRightsPage
        '
        Me.SysRightsPage.CaptionTitle = "Systemrechte"
        Me.SysRightsPage.Control = Me.SysRightsPanel
        Me.SysRightsPage.FullPage = False
        Me.SysRightsPage.Location = New System.Drawing.Point(0, 0)
        Me.SysRightsPage.Name = "SysRightsPage"
        Me.SysRightsPage.Selected = False
        Me.SysRightsPage.Size = New System.Drawing.Size(488, 215)
        Me.SysRightsPage.SubTitle = "Anpassen der Systemrechte"
        Me.SysRightsPage.TabIndex = 4
        Me.SysRightsPage.Title = "Systemrechte"
        '
        'SysRightsPanel
        '
        Me.SysRightsPanel.Controls.Add(Me.Label18)
        Me.SysRightsPanel.Controls.Add(Me.Button2)
        Me.SysRightsPanel.Controls.Add(Me.ChangeSysPreset)
        Me.SysRightsPanel.Controls.Add(Me.Label10)
        Me.SysRightsPanel.Controls.Add(Me.AddSysPreset)
        Me.SysRightsPanel.Controls.Add(Me.CommFrame4)
        Me.SysRightsPanel.Location = New System.Drawing.Point(0, 27)
        Me.SysRightsPanel.Name = "SysRightsPanel"
        Me.SysRightsPanel.Size = New System.Drawing.Size(776, 385)
        Me.SysRightsPanel.TabIndex = 0
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 32)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 16)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Vorlagen:"
        '
        'ProcMgrPanel
        '
        Me.ProcMgrPanel.Location = New System.Drawing.Point(0, 25)
        Me.ProcMgrPanel.Name = "ProcMgrPanel"
        Me.ProcMgrPanel.Size = New System.Drawing.Size(776, 384)
        Me.ProcMgrPanel.TabIndex = 5
        '
        'HelpControl5
        '
        Me.HelpControl5.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.HelpControl5.Location = New System.Drawing.Point(8, 428)
        Me.HelpControl5.Name = "HelpControl5"
        Me.HelpControl5.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl5.TabIndex = 1
        '
        'UserWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(776, 461)
        Me.Controls.Add(Me.HelpControl5)
        Me.Controls.Add(Me.Wizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserWizard"
        Me.Text = "Berechtigung anpassen"
        Me.TextBoxCommFrame1.ResumeLayout(False)
        Me.CommFrame4.ResumeLayout(False)
        Me.CommFrame3.ResumeLayout(False)
        Me.CommFrame2.ResumeLayout(False)
        Me.PermissionPanel.ResumeLayout(False)
        Me.InternetRightsPanel.ResumeLayout(False)
        Me.CommFrame5.ResumeLayout(False)
        Me.CommFrame8.ResumeLayout(False)
        Me.FolderRightsPanel.ResumeLayout(False)
        Me.StartmenuRightsPanel.ResumeLayout(False)
        Me.SysRightsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
