Namespace CommLearning.Editor.Elements.GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class frmPInfo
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents commFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdBrow As System.Windows.Forms.Button
    Friend WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chkLimitUse As System.Windows.Forms.CheckBox
    Friend WithEvents UseLimit As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.commFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.cmdBrow = New System.Windows.Forms.Button()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.chkLimitUse = New System.Windows.Forms.CheckBox()
        Me.UseLimit = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MainForm.SuspendLayout()
        Me.commFrame1.SuspendLayout()
        CType(Me.UseLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.Label2)
        Me.MainForm.Controls.Add(Me.UseLimit)
        Me.MainForm.Controls.Add(Me.chkLimitUse)
        Me.MainForm.Controls.Add(Me.cmdBrow)
        Me.MainForm.Controls.Add(Me.txtPath)
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Controls.Add(Me.commFrame1)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(408, 296)
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(0, 276)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Symbol:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPath
        '
        Me.txtPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.Location = New System.Drawing.Point(56, 276)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(256, 20)
        Me.txtPath.TabIndex = 2
        Me.txtPath.Text = ""
        '
        'commFrame1
        '
        Me.commFrame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.commFrame1.Controls.Add(Me.txtDesc)
        Me.commFrame1.DockPadding.All = 1
        Me.commFrame1.Location = New System.Drawing.Point(0, 16)
        Me.commFrame1.Name = "commFrame1"
        Me.commFrame1.Size = New System.Drawing.Size(408, 224)
        Me.commFrame1.TabIndex = 1
        '
        'txtDesc
        '
        Me.txtDesc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDesc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDesc.Location = New System.Drawing.Point(1, 1)
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDesc.Size = New System.Drawing.Size(406, 222)
        Me.txtDesc.TabIndex = 0
        Me.txtDesc.Text = ""
        '
        'cmdBrow
        '
        Me.cmdBrow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrow.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdBrow.Location = New System.Drawing.Point(320, 276)
        Me.cmdBrow.Name = "cmdBrow"
        Me.cmdBrow.Size = New System.Drawing.Size(88, 20)
        Me.cmdBrow.TabIndex = 3
        Me.cmdBrow.Text = "Durchsuchen..."
        '
        'ofd
        '
        Me.ofd.Filter = "Bilder|*.gif;*.jpg;*.jpeg;*.bmp|Alle Dateien|*.*"
        '
        'chkLimitUse
        '
        Me.chkLimitUse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLimitUse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkLimitUse.Location = New System.Drawing.Point(112, 248)
        Me.chkLimitUse.Name = "chkLimitUse"
        Me.chkLimitUse.Size = New System.Drawing.Size(200, 20)
        Me.chkLimitUse.TabIndex = 4
        Me.chkLimitUse.Text = "Anzahl der Nutzungen einschränken:"
        '
        'UseLimit
        '
        Me.UseLimit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UseLimit.Increment = 1
        Me.UseLimit.Location = New System.Drawing.Point(320, 248)
        Me.UseLimit.Maximum = 240
        Me.UseLimit.Minimum = 1
        Me.UseLimit.Name = "UseLimit"
        Me.UseLimit.Size = New System.Drawing.Size(88, 20)
        Me.UseLimit.TabIndex = 5
        Me.UseLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.UseLimit.Value = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Kurzbeschreibung:"
        '
        'frmPInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 296)
        Me.Name = "frmPInfo"
        Me.Text = "PInfo"
        Me.MainForm.ResumeLayout(False)
        Me.commFrame1.ResumeLayout(False)
        CType(Me.UseLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
