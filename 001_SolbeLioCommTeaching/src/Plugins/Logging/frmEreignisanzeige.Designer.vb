Namespace Plugins.Logging
Partial Class frmEreignisanzeige
    Inherits SolbeLio.CommTeaching.Docking.DockChild

#Region " Windows Form Designer generated code "

    'Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Me.Mainhandle = Nothing
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents MainMenu1 As Crownwood.Magic.Menus.MenuControl
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As SolbeLio.CommTeaching.GUIExtensions.SortedListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents ShowWhenErrorOccurs As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnuShowLegend As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnuExportList As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnuDelEntries As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents mnuFilterList As Crownwood.Magic.Menus.MenuCommand

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmEreignisanzeige))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.MainMenu1 = New Crownwood.Magic.Menus.MenuControl
        Me.mnuExportList = New Crownwood.Magic.Menus.MenuCommand
        Me.mnuDelEntries = New Crownwood.Magic.Menus.MenuCommand
        Me.ShowWhenErrorOccurs = New Crownwood.Magic.Menus.MenuCommand
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.ListView1 = New SolbeLio.CommTeaching.GUIExtensions.SortedListView
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.mnuFilterList = New Crownwood.Magic.Menus.MenuCommand
        Me.mnuShowLegend = New Crownwood.Magic.Menus.MenuCommand
        Me.MainForm.SuspendLayout()
        Me.CommFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.CommFrame1)
        Me.MainForm.Controls.Add(Me.Button4)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(752, 208)
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'SaveFileDialog1
        '
        '
        'MainMenu1
        '
        Me.MainMenu1.AnimateStyle = Crownwood.Magic.Menus.Animation.System
        Me.MainMenu1.AnimateTime = 100
        Me.MainMenu1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.MainMenu1.Direction = Crownwood.Magic.Common.Direction.Horizontal
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainMenu1.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.MainMenu1.HighlightTextColor = System.Drawing.SystemColors.MenuText
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {Me.mnuExportList, Me.mnuDelEntries, Me.ShowWhenErrorOccurs})
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(0, 25)
        Me.MainMenu1.Style = Crownwood.Magic.Common.VisualStyle.IDE
        Me.MainMenu1.TabIndex = 0
        Me.MainMenu1.TabStop = False
        '
        'mnuExportList
        '
        Me.mnuExportList.Description = "MenuItem"
        Me.mnuExportList.Text = "&Ereignisliste exportieren..."
        '
        'mnuDelEntries
        '
        Me.mnuDelEntries.Description = "MenuItem"
        Me.mnuDelEntries.Text = "&Markierte Ereignisse entfernen"
        '
        'ShowWhenErrorOccurs
        '
        Me.ShowWhenErrorOccurs.Checked = True
        Me.ShowWhenErrorOccurs.Description = "MenuItem"
        Me.ShowWhenErrorOccurs.Text = "Bei wichtigem Ereignis Ereignisanzeige anzeigen"
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(432, 219)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(152, 28)
        Me.Button3.TabIndex = 9
        Me.Button3.Text = "Ereignis(e) entfernen"
        Me.Button3.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(592, 219)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(152, 28)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Ereignis Liste exportieren"
        Me.Button1.Visible = False
        '
        'Button4
        '
        Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(664, 184)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 1
        Me.Button4.Text = "Erweitert >>"
        '
        'CommFrame1
        '
        Me.CommFrame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CommFrame1.Controls.Add(Me.ListView1)
        Me.CommFrame1.DockPadding.All = 1
        Me.CommFrame1.Location = New System.Drawing.Point(0, 0)
        Me.CommFrame1.Name = "CommFrame1"
        Me.CommFrame1.Size = New System.Drawing.Size(752, 176)
        Me.CommFrame1.TabIndex = 0
        '
        'ListView1
        '
        Me.ListView1.AllowColumnReorder = True
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader7, Me.ColumnHeader3, Me.ColumnHeader1, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader2, Me.ColumnHeader6})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(1, 1)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(750, 174)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Datum"
        Me.ColumnHeader8.Width = 71
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Typ"
        Me.ColumnHeader7.Width = 59
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Code"
        Me.ColumnHeader3.Width = 40
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Computer"
        Me.ColumnHeader1.Width = 61
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Ereignis"
        Me.ColumnHeader4.Width = 196
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Tipp/Info"
        Me.ColumnHeader5.Width = 189
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Plugin"
        Me.ColumnHeader2.Width = 56
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Raum"
        Me.ColumnHeader6.Width = 76
        '
        'mnuFilterList
        '
        Me.mnuFilterList.Description = "MenuItem"
        Me.mnuFilterList.Text = "Liste filtern..."
        '
        'mnuShowLegend
        '
        Me.mnuShowLegend.Description = "MenuItem"
        Me.mnuShowLegend.Text = "Legende..."
        '
        'frmEreignisanzeige
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(752, 208)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEreignisanzeige"
        Me.Text = "Ereignisanzeige"
        Me.MainForm.ResumeLayout(False)
        Me.CommFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
