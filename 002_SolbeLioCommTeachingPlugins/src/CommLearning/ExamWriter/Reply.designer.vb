Namespace CommLearning.ExamWriter
Partial Friend NotInheritable Class Reply
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CommFrame3 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents CommFrame4 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Reply))
        Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.CommFrame4 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.CommFrame3 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.CommFrame4.SuspendLayout()
        Me.CommFrame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'DialogControl1
        '
        Me.DialogControl1.AutoFormBehaviour = False
        Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DialogControl1.ForeColor = System.Drawing.Color.Black
        Me.DialogControl1.Location = New System.Drawing.Point(0, 336)
        Me.DialogControl1.Name = "DialogControl1"
        Me.DialogControl1.OKText = "Abgeben"
        Me.DialogControl1.Size = New System.Drawing.Size(296, 40)
        Me.DialogControl1.TabIndex = 0
        Me.DialogControl1.Text = "DialogControl1"
        '
        'CommFrame4
        '
        Me.CommFrame4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommFrame4.Controls.Add(Me.ListBox1)
        Me.CommFrame4.DockPadding.All = 1
        Me.CommFrame4.Location = New System.Drawing.Point(8, 168)
        Me.CommFrame4.Name = "CommFrame4"
        Me.CommFrame4.Size = New System.Drawing.Size(280, 128)
        Me.CommFrame4.TabIndex = 7
        '
        'ListBox1
        '
        Me.ListBox1.AllowDrop = True
        Me.ListBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.IntegralHeight = False
        Me.ListBox1.Location = New System.Drawing.Point(1, 1)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(278, 126)
        Me.ListBox1.TabIndex = 4
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button2.Location = New System.Drawing.Point(200, 304)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Entfernen"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Location = New System.Drawing.Point(104, 304)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Suchen..."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(280, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Klicken Sie auf ""Suchen"" um eine Datei auszuwählen."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CommFrame3
        '
        Me.CommFrame3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommFrame3.Controls.Add(Me.RichTextBox1)
        Me.CommFrame3.DockPadding.All = 1
        Me.CommFrame3.Location = New System.Drawing.Point(8, 24)
        Me.CommFrame3.Name = "CommFrame3"
        Me.CommFrame3.Size = New System.Drawing.Size(280, 104)
        Me.CommFrame3.TabIndex = 0
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.Location = New System.Drawing.Point(1, 1)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(278, 102)
        Me.RichTextBox1.TabIndex = 0
        Me.RichTextBox1.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Aufgabe:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Dateien für Abgabe:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Reply
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(296, 376)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DialogControl1)
        Me.Controls.Add(Me.CommFrame3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CommFrame4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(302, 370)
        Me.Name = "Reply"
        Me.Text = "Abgabe der Resultate"
        Me.CommFrame4.ResumeLayout(False)
        Me.CommFrame3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
