Namespace CommLearning.Editor.Elements.GUI


    Partial Public Class WordListEditor
        Inherits GUIExtensions.IconDialog

        'Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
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

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
        Friend WithEvents CommFrame1 As _
            SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Friend WithEvents DialogControl1 As _
            SolbeLio.CommTeaching.GUIExtensions.DialogControl
        'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.TextBox1 = New System.Windows.Forms.TextBox()
            Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
            Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl()
            Me.CommFrame1.SuspendLayout()
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 8)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(280, 80)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "Geben Sie hier die Wörter und die dazugehörigen Tipps mit einem Doppelpunkt getre" & _
            "nnt zeilenweise ein."
            '
            'TextBox1
            '
            Me.TextBox1.AcceptsReturn = True
            Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.TextBox1.Location = New System.Drawing.Point(1, 1)
            Me.TextBox1.Multiline = True
            Me.TextBox1.Name = "TextBox1"
            Me.TextBox1.Size = New System.Drawing.Size(278, 134)
            Me.TextBox1.TabIndex = 1
            Me.TextBox1.Text = ""
            '
            'CommFrame1
            '
            Me.CommFrame1.Controls.Add(Me.TextBox1)
            Me.CommFrame1.DockPadding.All = 1
            Me.CommFrame1.Location = New System.Drawing.Point(8, 96)
            Me.CommFrame1.Name = "CommFrame1"
            Me.CommFrame1.Size = New System.Drawing.Size(280, 136)
            Me.CommFrame1.TabIndex = 2
            '
            'DialogControl1
            '
            Me.DialogControl1.AutoFormBehaviour = True
            Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DialogControl1.ForeColor = System.Drawing.Color.Black
            Me.DialogControl1.Location = New System.Drawing.Point(0, 240)
            Me.DialogControl1.Name = "DialogControl1"
            Me.DialogControl1.Size = New System.Drawing.Size(296, 40)
            Me.DialogControl1.TabIndex = 3
            Me.DialogControl1.Text = "DialogControl1"
            '
            'WordListEditor
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(296, 280)
            Me.Controls.Add(Me.DialogControl1)
            Me.Controls.Add(Me.CommFrame1)
            Me.Controls.Add(Me.Label1)
            Me.Name = "WordListEditor"
            Me.Text = "Wortliste editieren"
            Me.CommFrame1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
