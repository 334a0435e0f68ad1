Namespace CommLearning.Editor.Elements.GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class evnSetAssistant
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
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(evnSetAssistant))
        Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.TextBoxCommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxCommFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DialogControl1
        '
        Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DialogControl1.Location = New System.Drawing.Point(0, 240)
        Me.DialogControl1.Name = "DialogControl1"
        Me.DialogControl1.OKText = "Speichern"
        Me.DialogControl1.Size = New System.Drawing.Size(328, 40)
        Me.DialogControl1.TabIndex = 1
        Me.DialogControl1.Text = "DialogControl1"
        '
        'TextBoxCommFrame1
        '
        Me.TextBoxCommFrame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TextBoxCommFrame1.Controls.Add(Me.TextBox1)
        Me.TextBoxCommFrame1.DockPadding.All = 1
        Me.TextBoxCommFrame1.Location = New System.Drawing.Point(8, 24)
        Me.TextBoxCommFrame1.Name = "TextBoxCommFrame1"
        Me.TextBoxCommFrame1.Size = New System.Drawing.Size(312, 208)
        Me.TextBoxCommFrame1.TabIndex = 1
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.HideSelection = False
        Me.TextBox1.Location = New System.Drawing.Point(1, 1)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(310, 206)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = ""
        Me.TextBox1.WordWrap = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(312, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Text, der im Assistenten während der Lektion angezeigt wird:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'evnSetAssistant
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(328, 280)
        Me.Controls.Add(Me.DialogControl1)
        Me.Controls.Add(Me.TextBoxCommFrame1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(248, 232)
        Me.Name = "evnSetAssistant"
        Me.Text = "Aktion festlegen"
        Me.TextBoxCommFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
