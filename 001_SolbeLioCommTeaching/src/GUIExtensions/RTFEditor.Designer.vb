Namespace GUIExtensions
Partial Class RTFEditor
    Inherits System.Windows.Forms.ScrollableControl

    'Control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents rtfB As System.Windows.Forms.RichTextBox
    Friend WithEvents tlbFmt As System.Windows.Forms.ToolBar
    Friend WithEvents tlbFmt_Templates As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_btnB As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_btnI As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_btnU As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_btnFnt As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_btnC As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_btnAL As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_btnAC As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_btnAR As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_cut As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_copy As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_paste As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents ContextMenu1 As Crownwood.Magic.Menus.PopupMenu
    Friend WithEvents mnH1 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnH2 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnH3 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents MenuItem1 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnText As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents MenuItem3 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnStrong As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnCode As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnQuote As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnBullets As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RTFEditor))
        Me.rtfB = New System.Windows.Forms.RichTextBox()
        Me.tlbFmt = New System.Windows.Forms.ToolBar()
        Me.tlbFmt_Templates = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_btnB = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_btnI = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_btnU = New System.Windows.Forms.ToolBarButton()
        Me.Sep1 = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_btnFnt = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_btnC = New System.Windows.Forms.ToolBarButton()
        Me.Sep2 = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_btnAL = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_btnAC = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_btnAR = New System.Windows.Forms.ToolBarButton()
        Me.Sep3 = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_cut = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_copy = New System.Windows.Forms.ToolBarButton()
        Me.tlbFmt_paste = New System.Windows.Forms.ToolBarButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.mnH1 = New Crownwood.Magic.Menus.MenuCommand()
        Me.mnH2 = New Crownwood.Magic.Menus.MenuCommand()
        Me.mnH3 = New Crownwood.Magic.Menus.MenuCommand()
        Me.MenuItem1 = New Crownwood.Magic.Menus.MenuCommand()
        Me.mnText = New Crownwood.Magic.Menus.MenuCommand()
        Me.MenuItem3 = New Crownwood.Magic.Menus.MenuCommand()
        Me.mnStrong = New Crownwood.Magic.Menus.MenuCommand()
        Me.mnCode = New Crownwood.Magic.Menus.MenuCommand()
        Me.mnQuote = New Crownwood.Magic.Menus.MenuCommand()
        Me.mnBullets = New Crownwood.Magic.Menus.MenuCommand()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.SuspendLayout()
        '
        'rtfB
        '
        Me.rtfB.AcceptsTab = True
        Me.rtfB.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfB.DetectUrls = False
        Me.rtfB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfB.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfB.Location = New System.Drawing.Point(0, 26)
        Me.rtfB.Name = "rtfB"
        Me.rtfB.Size = New System.Drawing.Size(384, 254)
        Me.rtfB.TabIndex = 1
        Me.rtfB.Text = ""
        '
        'tlbFmt
        '
        Me.tlbFmt.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbFmt.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tlbFmt_Templates, Me.tlbFmt_btnB, Me.tlbFmt_btnI, Me.tlbFmt_btnU, Me.Sep1, Me.tlbFmt_btnFnt, Me.tlbFmt_btnC, Me.Sep2, Me.tlbFmt_btnAL, Me.tlbFmt_btnAC, Me.tlbFmt_btnAR, Me.Sep3, Me.tlbFmt_cut, Me.tlbFmt_copy, Me.tlbFmt_paste})
        Me.tlbFmt.Divider = False
        Me.tlbFmt.DropDownArrows = True
        Me.tlbFmt.ImageList = Me.ImageList1
        Me.tlbFmt.Location = New System.Drawing.Point(0, 0)
        Me.tlbFmt.Name = "tlbFmt"
        Me.tlbFmt.ShowToolTips = True
        Me.tlbFmt.Size = New System.Drawing.Size(384, 26)
        Me.tlbFmt.TabIndex = 0
        Me.tlbFmt.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tlbFmt_Templates
        '
        Me.tlbFmt_Templates.ImageIndex = 7
        Me.tlbFmt_Templates.Text = "Vorlagen"
        Me.tlbFmt_Templates.ToolTipText = "Bietet Vorlagen zur Auswahl."
        '
        'tlbFmt_btnB
        '
        Me.tlbFmt_btnB.ImageIndex = 0
        Me.tlbFmt_btnB.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tlbFmt_btnB.Tag = "B"
        Me.tlbFmt_btnB.ToolTipText = "Fett"
        '
        'tlbFmt_btnI
        '
        Me.tlbFmt_btnI.ImageIndex = 4
        Me.tlbFmt_btnI.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tlbFmt_btnI.Tag = "I"
        Me.tlbFmt_btnI.ToolTipText = "Kursiv"
        '
        'tlbFmt_btnU
        '
        Me.tlbFmt_btnU.ImageIndex = 8
        Me.tlbFmt_btnU.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tlbFmt_btnU.Tag = "U"
        Me.tlbFmt_btnU.ToolTipText = "Unterstrichen"
        '
        'Sep1
        '
        Me.Sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tlbFmt_btnFnt
        '
        Me.tlbFmt_btnFnt.ImageIndex = 3
        Me.tlbFmt_btnFnt.Tag = "Fnt"
        Me.tlbFmt_btnFnt.ToolTipText = "Schriftart wählen..."
        '
        'tlbFmt_btnC
        '
        Me.tlbFmt_btnC.ImageIndex = 2
        Me.tlbFmt_btnC.Tag = "C"
        Me.tlbFmt_btnC.ToolTipText = "Schriftfarbe wählen..."
        '
        'Sep2
        '
        Me.Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tlbFmt_btnAL
        '
        Me.tlbFmt_btnAL.ImageIndex = 5
        Me.tlbFmt_btnAL.Tag = "AL"
        Me.tlbFmt_btnAL.ToolTipText = "Linksbündig"
        '
        'tlbFmt_btnAC
        '
        Me.tlbFmt_btnAC.ImageIndex = 1
        Me.tlbFmt_btnAC.Tag = "AC"
        Me.tlbFmt_btnAC.ToolTipText = "Zentriert"
        '
        'tlbFmt_btnAR
        '
        Me.tlbFmt_btnAR.ImageIndex = 6
        Me.tlbFmt_btnAR.Tag = "AR"
        Me.tlbFmt_btnAR.ToolTipText = "Rechtsbündig"
        '
        'Sep3
        '
        Me.Sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tlbFmt_cut
        '
        Me.tlbFmt_cut.ImageIndex = 9
        Me.tlbFmt_cut.ToolTipText = "Ausschneiden"
        '
        'tlbFmt_copy
        '
        Me.tlbFmt_copy.ImageIndex = 10
        Me.tlbFmt_copy.ToolTipText = "Kopieren"
        '
        'tlbFmt_paste
        '
        Me.tlbFmt_paste.ImageIndex = 11
        Me.tlbFmt_paste.ToolTipText = "Einfügen"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        '
        'mnH1
        '
        Me.mnH1.Description = "MenuItem"
        Me.mnH1.Text = "Überschrift 1"
        '
        'mnH2
        '
        Me.mnH2.Description = "MenuItem"
        Me.mnH2.Text = "Überschrift 2"
        '
        'mnH3
        '
        Me.mnH3.Description = "MenuItem"
        Me.mnH3.Text = "Überschrift 3"
        '
        'MenuItem1
        '
        Me.MenuItem1.Description = "MenuItem"
        Me.MenuItem1.Text = "-"
        '
        'mnText
        '
        Me.mnText.Description = "MenuItem"
        Me.mnText.Text = "Text"
        '
        'MenuItem3
        '
        Me.MenuItem3.Description = "MenuItem"
        Me.MenuItem3.Text = "-"
        '
        'mnStrong
        '
        Me.mnStrong.Description = "MenuItem"
        Me.mnStrong.Text = "Hervorhebung"
        '
        'mnCode
        '
        Me.mnCode.Description = "MenuItem"
        Me.mnCode.Text = "Quelltext"
        '
        'mnQuote
        '
        Me.mnQuote.Description = "MenuItem"
        Me.mnQuote.Text = "Zitat"
        '
        'mnBullets
        '
        Me.mnBullets.Description = "MenuItem"
        Me.mnBullets.Text = "Aufzählung"
        '
        'RTFEditor
        '
        Me.Controls.Add(Me.rtfB)
        Me.Controls.Add(Me.tlbFmt)
        Me.Size = New System.Drawing.Size(384, 280)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
