Namespace CommLearning.FAQCenter
    Partial Friend Class StudentFAQCenter
        Inherits SolbeLio.CommTeaching.Docking.DockChild

#Region " Windows Form Designer generated code "

        'Form overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer. 
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StudentFAQCenter))
            Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
            Me.txtStatus = New System.Windows.Forms.ComboBox
            Me.CommFrame3 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
            Me.txtReply = New System.Windows.Forms.TextBox
            Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
            Me.FAQList = New SolbeLio.CommTeaching.GUIExtensions.TreeListView
            Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
            Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
            Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
            Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
            Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
            Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
            Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
            Me.Label4 = New System.Windows.Forms.Label
            Me.cmdDelete = New System.Windows.Forms.Button
            Me.cmdReply = New System.Windows.Forms.Button
            Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
            Me.txtInfo = New System.Windows.Forms.TextBox
            Me.Label1 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.CommFrame2 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
            Me.txtDescription = New System.Windows.Forms.TextBox
            Me.Label5 = New System.Windows.Forms.Label
            Me.Label3 = New System.Windows.Forms.Label
            Me.Label6 = New System.Windows.Forms.Label
            Me.Label7 = New System.Windows.Forms.Label
            Me.cboCategory = New System.Windows.Forms.ComboBox
            Me.MainForm.SuspendLayout()
            Me.CommFrame3.SuspendLayout()
            Me.CommFrame1.SuspendLayout()
            Me.CommFrame2.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.txtStatus)
            Me.MainForm.Controls.Add(Me.CommFrame3)
            Me.MainForm.Controls.Add(Me.CommFrame1)
            Me.MainForm.Controls.Add(Me.CommLine1)
            Me.MainForm.Controls.Add(Me.Label4)
            Me.MainForm.Controls.Add(Me.cmdDelete)
            Me.MainForm.Controls.Add(Me.cmdReply)
            Me.MainForm.Controls.Add(Me.HelpControl1)
            Me.MainForm.Controls.Add(Me.txtInfo)
            Me.MainForm.Controls.Add(Me.Label1)
            Me.MainForm.Controls.Add(Me.Label2)
            Me.MainForm.Controls.Add(Me.CommFrame2)
            Me.MainForm.Controls.Add(Me.Label5)
            Me.MainForm.Controls.Add(Me.Label3)
            Me.MainForm.Controls.Add(Me.Label6)
            Me.MainForm.Controls.Add(Me.Label7)
            Me.MainForm.Controls.Add(Me.cboCategory)
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(528, 464)
            '
            'ImageList1
            '
            Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
            Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
            '
            'txtStatus
            '
            Me.txtStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.txtStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.txtStatus.Enabled = False
            Me.txtStatus.Items.AddRange(New Object() {"Nicht angefangen", "In Bearbeitung", "Weitere Informationen benötigt", "Lösungsvorschlag eingegeben", "Warte auf Antwort", "Erledigt"})
            Me.txtStatus.Location = New System.Drawing.Point(112, 440)
            Me.txtStatus.Name = "txtStatus"
            Me.txtStatus.Size = New System.Drawing.Size(120, 21)
            Me.txtStatus.TabIndex = 13
            '
            'CommFrame3
            '
            Me.CommFrame3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommFrame3.Controls.Add(Me.txtReply)
            Me.CommFrame3.DockPadding.All = 1
            Me.CommFrame3.Location = New System.Drawing.Point(112, 352)
            Me.CommFrame3.Name = "CommFrame3"
            Me.CommFrame3.Size = New System.Drawing.Size(416, 80)
            Me.CommFrame3.TabIndex = 11
            Me.CommFrame3.Text = "CommFrame3"
            '
            'txtReply
            '
            Me.txtReply.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.txtReply.Dock = System.Windows.Forms.DockStyle.Fill
            Me.txtReply.Enabled = False
            Me.txtReply.Location = New System.Drawing.Point(1, 1)
            Me.txtReply.Multiline = True
            Me.txtReply.Name = "txtReply"
            Me.txtReply.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.txtReply.Size = New System.Drawing.Size(414, 78)
            Me.txtReply.TabIndex = 0
            Me.txtReply.Text = ""
            '
            'CommFrame1
            '
            Me.CommFrame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommFrame1.Controls.Add(Me.FAQList)
            Me.CommFrame1.DockPadding.All = 1
            Me.CommFrame1.Location = New System.Drawing.Point(0, 16)
            Me.CommFrame1.Name = "CommFrame1"
            Me.CommFrame1.Size = New System.Drawing.Size(528, 176)
            Me.CommFrame1.TabIndex = 1
            Me.CommFrame1.Text = "CommFrame1"
            '
            'FAQList
            '
            Me.FAQList.AllowColumnReorder = True
            Me.FAQList.AllowLabelEdit = False
            Me.FAQList.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.FAQList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
            Me.FAQList.Dock = System.Windows.Forms.DockStyle.Fill
            Me.FAQList.ExpandMethod = SolbeLio.CommTeaching.GUIExtensions.TreeListViewExpandMethod.DoubleClick
            Me.FAQList.FullRowSelect = True
            Me.FAQList.HideSelection = False
            Me.FAQList.Location = New System.Drawing.Point(1, 1)
            Me.FAQList.Name = "FAQList"
            Me.FAQList.SelectedItem = Nothing
            Me.FAQList.Size = New System.Drawing.Size(526, 174)
            Me.FAQList.SmallImageList = Me.ImageList1
            Me.FAQList.TabIndex = 0
            Me.FAQList.TimeOutChoice = 0
            '
            'ColumnHeader1
            '
            Me.ColumnHeader1.Text = "Name"
            Me.ColumnHeader1.Width = 112
            '
            'ColumnHeader2
            '
            Me.ColumnHeader2.Text = "Autor"
            Me.ColumnHeader2.Width = 72
            '
            'ColumnHeader3
            '
            Me.ColumnHeader3.Text = "Kategorie"
            Me.ColumnHeader3.Width = 72
            '
            'ColumnHeader4
            '
            Me.ColumnHeader4.Text = "Datum"
            Me.ColumnHeader4.Width = 72
            '
            'ColumnHeader5
            '
            Me.ColumnHeader5.Text = "Status"
            Me.ColumnHeader5.Width = 72
            '
            'ColumnHeader6
            '
            Me.ColumnHeader6.Text = "Beschreibung"
            Me.ColumnHeader6.Width = 256
            '
            'CommLine1
            '
            Me.CommLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Below
            Me.CommLine1.Location = New System.Drawing.Point(48, 224)
            Me.CommLine1.Name = "CommLine1"
            Me.CommLine1.Size = New System.Drawing.Size(480, 16)
            Me.CommLine1.TabIndex = 5
            Me.CommLine1.TabStop = False
            Me.CommLine1.Text = "CommLine1"
            '
            'Label4
            '
            Me.Label4.Location = New System.Drawing.Point(0, 224)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(64, 16)
            Me.Label4.TabIndex = 4
            Me.Label4.Text = "Details:"
            Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'cmdDelete
            '
            Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cmdDelete.Location = New System.Drawing.Point(440, 200)
            Me.cmdDelete.Name = "cmdDelete"
            Me.cmdDelete.Size = New System.Drawing.Size(88, 24)
            Me.cmdDelete.TabIndex = 3
            Me.cmdDelete.Text = "Löschen"
            '
            'cmdReply
            '
            Me.cmdReply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdReply.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdReply.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cmdReply.Location = New System.Drawing.Point(344, 200)
            Me.cmdReply.Name = "cmdReply"
            Me.cmdReply.Size = New System.Drawing.Size(88, 24)
            Me.cmdReply.TabIndex = 2
            Me.cmdReply.Text = "Hinzufügen..."
            '
            'HelpControl1
            '
            Me.HelpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.HelpControl1.Location = New System.Drawing.Point(504, 440)
            Me.HelpControl1.Name = "HelpControl1"
            Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
            Me.HelpControl1.TabIndex = 16
            Me.HelpControl1.Text = "HelpControl1"
            '
            'txtInfo
            '
            Me.txtInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtInfo.Location = New System.Drawing.Point(112, 240)
            Me.txtInfo.Name = "txtInfo"
            Me.txtInfo.ReadOnly = True
            Me.txtInfo.Size = New System.Drawing.Size(416, 20)
            Me.txtInfo.TabIndex = 7
            Me.txtInfo.Text = ""
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 240)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(96, 20)
            Me.Label1.TabIndex = 6
            Me.Label1.Text = "Anfrage:"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(8, 268)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(96, 20)
            Me.Label2.TabIndex = 8
            Me.Label2.Text = "Beschreibung:"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'CommFrame2
            '
            Me.CommFrame2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommFrame2.Controls.Add(Me.txtDescription)
            Me.CommFrame2.DockPadding.All = 1
            Me.CommFrame2.Location = New System.Drawing.Point(112, 268)
            Me.CommFrame2.Name = "CommFrame2"
            Me.CommFrame2.Size = New System.Drawing.Size(416, 76)
            Me.CommFrame2.TabIndex = 9
            '
            'txtDescription
            '
            Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.txtDescription.Dock = System.Windows.Forms.DockStyle.Fill
            Me.txtDescription.Enabled = False
            Me.txtDescription.Location = New System.Drawing.Point(1, 1)
            Me.txtDescription.Multiline = True
            Me.txtDescription.Name = "txtDescription"
            Me.txtDescription.ReadOnly = True
            Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Me.txtDescription.Size = New System.Drawing.Size(414, 74)
            Me.txtDescription.TabIndex = 0
            Me.txtDescription.Text = ""
            '
            'Label5
            '
            Me.Label5.Location = New System.Drawing.Point(0, 0)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(64, 16)
            Me.Label5.TabIndex = 0
            Me.Label5.Text = "Anfragen:"
            Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(8, 352)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(96, 20)
            Me.Label3.TabIndex = 10
            Me.Label3.Text = "Antwort:"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Label6
            '
            Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label6.Location = New System.Drawing.Point(8, 440)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(96, 20)
            Me.Label6.TabIndex = 12
            Me.Label6.Text = "Status:"
            Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Label7
            '
            Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label7.Location = New System.Drawing.Point(240, 440)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(64, 20)
            Me.Label7.TabIndex = 14
            Me.Label7.Text = "Kategorie:"
            Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'cboCategory
            '
            Me.cboCategory.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.cboCategory.Enabled = False
            Me.cboCategory.Items.AddRange(New Object() {"Software", "Hardware", "Benutzer", "Schulung", "Hinweis", "Information", "Dringend", "Nicht dringend"})
            Me.cboCategory.Location = New System.Drawing.Point(304, 440)
            Me.cboCategory.Name = "cboCategory"
            Me.cboCategory.Size = New System.Drawing.Size(120, 21)
            Me.cboCategory.TabIndex = 15
            '
            'StudentFAQCenter
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(528, 464)
            Me.Name = "StudentFAQCenter"
            Me.Text = "StudentFAQCenter"
            Me.MainForm.ResumeLayout(False)
            Me.CommFrame3.ResumeLayout(False)
            Me.CommFrame1.ResumeLayout(False)
            Me.CommFrame2.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

        Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
        Friend WithEvents txtStatus As System.Windows.Forms.ComboBox
        Friend WithEvents CommFrame3 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Friend WithEvents txtReply As System.Windows.Forms.TextBox
        Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Friend WithEvents FAQList As SolbeLio.CommTeaching.GUIExtensions.TreeListView
        Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
        Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
        Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
        Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
        Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
        Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
        Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents cmdDelete As System.Windows.Forms.Button
        Friend WithEvents cmdReply As System.Windows.Forms.Button
        Friend WithEvents HelpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Friend WithEvents txtInfo As System.Windows.Forms.TextBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents CommFrame2 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Friend WithEvents txtDescription As System.Windows.Forms.TextBox
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents cboCategory As System.Windows.Forms.ComboBox
    End Class
End Namespace
