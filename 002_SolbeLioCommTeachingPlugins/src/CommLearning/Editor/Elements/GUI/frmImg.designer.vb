Namespace CommLearning.Editor.Elements.GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmImg
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents commFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents picPrev As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.commFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
        Me.picPrev = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MainForm.SuspendLayout()
        Me.commFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.cmdBrowse)
        Me.MainForm.Controls.Add(Me.txtPath)
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Controls.Add(Me.commFrame1)
        Me.MainForm.Controls.Add(Me.Label2)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(240, 216)
        '
        'commFrame1
        '
        Me.commFrame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.commFrame1.Controls.Add(Me.picPrev)
        Me.commFrame1.DockPadding.All = 1
        Me.commFrame1.Location = New System.Drawing.Point(0, 44)
        Me.commFrame1.Name = "commFrame1"
        Me.commFrame1.Size = New System.Drawing.Size(240, 172)
        Me.commFrame1.TabIndex = 0
        '
        'picPrev
        '
        Me.picPrev.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPrev.BackColor = System.Drawing.Color.White
        Me.picPrev.Location = New System.Drawing.Point(1, 1)
        Me.picPrev.Name = "picPrev"
        Me.picPrev.Size = New System.Drawing.Size(238, 170)
        Me.picPrev.TabIndex = 0
        Me.picPrev.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Pfad:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPath
        '
        Me.txtPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.Location = New System.Drawing.Point(32, 0)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(112, 20)
        Me.txtPath.TabIndex = 1
        Me.txtPath.Text = ""
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdBrowse.Location = New System.Drawing.Point(152, 0)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(88, 20)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "Durchsuchen..."
        '
        'ofd
        '
        Me.ofd.Filter = "Bilder|*.gif;*.jpg;*.jpeg;*.bmp|Alle Dateien|*.*"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(0, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Vorschau:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmImg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(240, 216)
        Me.Name = "frmImg"
        Me.MainForm.ResumeLayout(False)
        Me.commFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
