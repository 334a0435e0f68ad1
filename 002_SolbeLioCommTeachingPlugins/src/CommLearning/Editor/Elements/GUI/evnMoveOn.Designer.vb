Namespace CommLearning.Editor.Elements.GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class evnMoveOn
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TreeView1 As SolbeLio.CommTeaching.GUIExtensions.ShiftTreeView
    Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(evnMoveOn))
        Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.TreeView1 = New SolbeLio.CommTeaching.GUIExtensions.ShiftTreeView
        Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.CommFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DialogControl1
        '
        Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DialogControl1.ForeColor = System.Drawing.Color.Black
        Me.DialogControl1.Location = New System.Drawing.Point(0, 335)
        Me.DialogControl1.Name = "DialogControl1"
        Me.DialogControl1.OKText = "Speichern"
        Me.DialogControl1.Size = New System.Drawing.Size(368, 40)
        Me.DialogControl1.TabIndex = 1
        Me.DialogControl1.Text = "DialogControl1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(352, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Bitte wählen Sie hier die Lektion aus, zu der gesprungen werden soll:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TreeView1
        '
        Me.TreeView1.AllowLabelEdit = True
        Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.LabelEdit = True
        Me.TreeView1.Location = New System.Drawing.Point(1, 1)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(351, 302)
        Me.TreeView1.TabIndex = 0
        '
        'CommFrame1
        '
        Me.CommFrame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CommFrame1.Controls.Add(Me.TreeView1)
        Me.CommFrame1.DockPadding.All = 1
        Me.CommFrame1.Location = New System.Drawing.Point(8, 24)
        Me.CommFrame1.Name = "CommFrame1"
        Me.CommFrame1.Size = New System.Drawing.Size(353, 304)
        Me.CommFrame1.TabIndex = 2
        Me.CommFrame1.Text = "CommFrame1"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'evnMoveOn
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(368, 375)
        Me.Controls.Add(Me.CommFrame1)
        Me.Controls.Add(Me.DialogControl1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(376, 409)
        Me.Name = "evnMoveOn"
        Me.Text = "Aktion festlegen"
        Me.CommFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
