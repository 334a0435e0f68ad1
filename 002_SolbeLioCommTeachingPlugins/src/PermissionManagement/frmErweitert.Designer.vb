Namespace PermissionManagement
    Partial Friend NotInheritable Class frmErweitert
        Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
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
            Me.txtExtension = New System.Windows.Forms.TextBox
            Me.Label1 = New System.Windows.Forms.Label
            Me.cmdDelete = New System.Windows.Forms.Button
            Me.TextBoxCommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
            Me.lvExtensions = New System.Windows.Forms.ListView
            Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
            Me.TextBox1 = New System.Windows.Forms.Label
            Me.cmdAdd = New System.Windows.Forms.Button
            Me.chkOtherPorts = New System.Windows.Forms.CheckBox
            Me.TextBox2 = New System.Windows.Forms.Label
            Me.DialogControl2 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
            Me.TextBoxCommFrame1.SuspendLayout()
            Me.SuspendLayout()
            '
            'txtExtension
            '
            Me.txtExtension.AcceptsReturn = True
            Me.txtExtension.Location = New System.Drawing.Point(104, 144)
            Me.txtExtension.Name = "txtExtension"
            Me.txtExtension.Size = New System.Drawing.Size(88, 21)
            Me.txtExtension.TabIndex = 4
            Me.txtExtension.Text = ""
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 144)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(96, 21)
            Me.Label1.TabIndex = 3
            Me.Label1.Text = "Dateierweiterung:"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'cmdDelete
            '
            Me.cmdDelete.Enabled = False
            Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdDelete.Location = New System.Drawing.Point(280, 144)
            Me.cmdDelete.Name = "cmdDelete"
            Me.cmdDelete.Size = New System.Drawing.Size(64, 21)
            Me.cmdDelete.TabIndex = 2
            Me.cmdDelete.Text = "Entfernen"
            '
            'TextBoxCommFrame1
            '
            Me.TextBoxCommFrame1.Controls.Add(Me.lvExtensions)
            Me.TextBoxCommFrame1.DockPadding.All = 1
            Me.TextBoxCommFrame1.Location = New System.Drawing.Point(8, 40)
            Me.TextBoxCommFrame1.Name = "TextBoxCommFrame1"
            Me.TextBoxCommFrame1.Size = New System.Drawing.Size(336, 99)
            Me.TextBoxCommFrame1.TabIndex = 1
            '
            'lvExtensions
            '
            Me.lvExtensions.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.lvExtensions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
            Me.lvExtensions.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lvExtensions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
            Me.lvExtensions.Location = New System.Drawing.Point(1, 1)
            Me.lvExtensions.Name = "lvExtensions"
            Me.lvExtensions.Size = New System.Drawing.Size(334, 97)
            Me.lvExtensions.TabIndex = 0
            Me.lvExtensions.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader1
            '
            Me.ColumnHeader1.Text = "Dateierweiterung"
            Me.ColumnHeader1.Width = 332
            '
            'TextBox1
            '
            Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TextBox1.Cursor = System.Windows.Forms.Cursors.Arrow
            Me.TextBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.TextBox1.Location = New System.Drawing.Point(8, 8)
            Me.TextBox1.Name = "TextBox1"
            Me.TextBox1.Size = New System.Drawing.Size(336, 26)
            Me.TextBox1.TabIndex = 0
            Me.TextBox1.Text = "Folgende Dateierweiterungen sind gesperrt und können nicht heruntergeladen werden" & _
            ":"
            Me.TextBox1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'cmdAdd
            '
            Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdAdd.Location = New System.Drawing.Point(200, 144)
            Me.cmdAdd.Name = "cmdAdd"
            Me.cmdAdd.Size = New System.Drawing.Size(72, 21)
            Me.cmdAdd.TabIndex = 2
            Me.cmdAdd.Text = "Hinzufügen"
            '
            'chkOtherPorts
            '
            Me.chkOtherPorts.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkOtherPorts.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.chkOtherPorts.Location = New System.Drawing.Point(8, 208)
            Me.chkOtherPorts.Name = "chkOtherPorts"
            Me.chkOtherPorts.Size = New System.Drawing.Size(240, 16)
            Me.chkOtherPorts.TabIndex = 1
            Me.chkOtherPorts.Text = "Alle Ports außer Port 80 verbieten"
            '
            'TextBox2
            '
            Me.TextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TextBox2.Cursor = System.Windows.Forms.Cursors.Arrow
            Me.TextBox2.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.TextBox2.Location = New System.Drawing.Point(8, 173)
            Me.TextBox2.Name = "TextBox2"
            Me.TextBox2.Size = New System.Drawing.Size(336, 27)
            Me.TextBox2.TabIndex = 0
            Me.TextBox2.Text = "Mit der folgenden Funktion können Sie verbieten, ob auf Ports außer dem Standardpo" & _
            "rt 80 zugegriffen werden kann."
            '
            'DialogControl2
            '
            Me.DialogControl2.CancelText = "&Abbrechen"
            Me.DialogControl2.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.DialogControl2.Font = New System.Drawing.Font("Tahoma", 8.0!)
            Me.DialogControl2.ForeColor = System.Drawing.Color.Black
            Me.DialogControl2.Location = New System.Drawing.Point(0, 232)
            Me.DialogControl2.Name = "DialogControl2"
            Me.DialogControl2.OKText = "&OK"
            Me.DialogControl2.Size = New System.Drawing.Size(352, 40)
            Me.DialogControl2.TabIndex = 2
            '
            'frmErweitert
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(352, 272)
            Me.Controls.Add(Me.DialogControl2)
            Me.Controls.Add(Me.txtExtension)
            Me.Controls.Add(Me.TextBox1)
            Me.Controls.Add(Me.cmdAdd)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.cmdDelete)
            Me.Controls.Add(Me.TextBoxCommFrame1)
            Me.Controls.Add(Me.chkOtherPorts)
            Me.Controls.Add(Me.TextBox2)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmErweitert"
            Me.Text = "Erweiterte Einstellungen"
            Me.TextBoxCommFrame1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents TextBox1 As System.Windows.Forms.Label
        Friend WithEvents DialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Friend WithEvents TextBox2 As System.Windows.Forms.Label
        Friend WithEvents chkOtherPorts As System.Windows.Forms.CheckBox
        Friend WithEvents DialogControl2 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Friend WithEvents TextBoxCommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Friend WithEvents lvExtensions As System.Windows.Forms.ListView
        Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents txtExtension As System.Windows.Forms.TextBox
        Friend WithEvents cmdDelete As System.Windows.Forms.Button
        Friend WithEvents cmdAdd As System.Windows.Forms.Button
    End Class
End Namespace
