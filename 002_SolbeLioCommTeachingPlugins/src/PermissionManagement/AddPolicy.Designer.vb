Namespace PermissionManagement
Partial Class AddPolicy
    Friend WithEvents DialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtValueName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtValueOn As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtCat As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSupportedBy As System.Windows.Forms.TextBox
    Friend WithEvents txtValueOff As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddPolicy))
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDescr = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtKey = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtValueName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtValueOn = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtCat = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtSupportedBy = New System.Windows.Forms.TextBox
        Me.txtValueOff = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.Label9 = New System.Windows.Forms.Label
        Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.MainForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.CommLine1)
        Me.MainForm.Controls.Add(Me.Label9)
        Me.MainForm.Controls.Add(Me.DialogControl1)
        Me.MainForm.Controls.Add(Me.Label7)
        Me.MainForm.Controls.Add(Me.txtSupportedBy)
        Me.MainForm.Controls.Add(Me.txtValueOff)
        Me.MainForm.Controls.Add(Me.txtName)
        Me.MainForm.Controls.Add(Me.txtDescr)
        Me.MainForm.Controls.Add(Me.txtKey)
        Me.MainForm.Controls.Add(Me.txtValueName)
        Me.MainForm.Controls.Add(Me.txtValueOn)
        Me.MainForm.Controls.Add(Me.txtCat)
        Me.MainForm.Controls.Add(Me.Label8)
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Controls.Add(Me.Label2)
        Me.MainForm.Controls.Add(Me.Label3)
        Me.MainForm.Controls.Add(Me.Label4)
        Me.MainForm.Controls.Add(Me.Label5)
        Me.MainForm.Controls.Add(Me.Label6)
        Me.MainForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(337, 312)
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(152, 24)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(176, 20)
        Me.txtName.TabIndex = 3
        Me.txtName.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDescr
        '
        Me.txtDescr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescr.Location = New System.Drawing.Point(152, 52)
        Me.txtDescr.Multiline = True
        Me.txtDescr.Name = "txtDescr"
        Me.txtDescr.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDescr.Size = New System.Drawing.Size(176, 44)
        Me.txtDescr.TabIndex = 5
        Me.txtDescr.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Beschreibung:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtKey
        '
        Me.txtKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtKey.Location = New System.Drawing.Point(152, 132)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(176, 20)
        Me.txtKey.TabIndex = 9
        Me.txtKey.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 132)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Registry- Key:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtValueName
        '
        Me.txtValueName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValueName.Location = New System.Drawing.Point(152, 160)
        Me.txtValueName.Name = "txtValueName"
        Me.txtValueName.Size = New System.Drawing.Size(176, 20)
        Me.txtValueName.TabIndex = 11
        Me.txtValueName.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 20)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Registry- Name:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtValueOn
        '
        Me.txtValueOn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValueOn.Location = New System.Drawing.Point(152, 188)
        Me.txtValueOn.Name = "txtValueOn"
        Me.txtValueOn.Size = New System.Drawing.Size(176, 20)
        Me.txtValueOn.TabIndex = 13
        Me.txtValueOn.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 188)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 20)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Registry- Wert, aktiviert:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCat
        '
        Me.txtCat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCat.Location = New System.Drawing.Point(152, 244)
        Me.txtCat.Name = "txtCat"
        Me.txtCat.Size = New System.Drawing.Size(176, 20)
        Me.txtCat.TabIndex = 17
        Me.txtCat.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 244)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 20)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Kategorie (""Kat1\Kat2"")"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 104)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(136, 20)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Voraussetzungen:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSupportedBy
        '
        Me.txtSupportedBy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSupportedBy.Location = New System.Drawing.Point(152, 104)
        Me.txtSupportedBy.Name = "txtSupportedBy"
        Me.txtSupportedBy.Size = New System.Drawing.Size(176, 20)
        Me.txtSupportedBy.TabIndex = 7
        Me.txtSupportedBy.Text = ""
        '
        'txtValueOff
        '
        Me.txtValueOff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValueOff.Location = New System.Drawing.Point(152, 216)
        Me.txtValueOff.Name = "txtValueOff"
        Me.txtValueOff.Size = New System.Drawing.Size(176, 20)
        Me.txtValueOff.TabIndex = 15
        Me.txtValueOff.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 216)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(136, 20)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Registry- Wert, deaktiviert:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DialogControl1
        '
        Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DialogControl1.Location = New System.Drawing.Point(0, 272)
        Me.DialogControl1.Name = "DialogControl1"
        Me.DialogControl1.Size = New System.Drawing.Size(337, 40)
        Me.DialogControl1.TabIndex = 18
        Me.DialogControl1.Text = "DialogControl1"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Optionen:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CommLine1
        '
        Me.CommLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Center
        Me.CommLine1.Location = New System.Drawing.Point(64, 8)
        Me.CommLine1.Name = "CommLine1"
        Me.CommLine1.Size = New System.Drawing.Size(264, 16)
        Me.CommLine1.TabIndex = 1
        Me.CommLine1.TabStop = False
        Me.CommLine1.Text = "CommLine1"
        '
        'AddPolicy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(337, 312)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AddPolicy"
        Me.Text = "Systemrecht hinzufügen"
        Me.MainForm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
