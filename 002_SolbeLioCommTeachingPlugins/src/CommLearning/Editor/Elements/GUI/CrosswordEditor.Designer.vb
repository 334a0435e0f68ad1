Namespace CommLearning.Editor.Elements.GUI
    Partial Public Class CrosswordEditor
        Inherits SolbeLio.CommTeaching.Docking.DockChild

        'Die Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Wird vom Windows Form-Designer benötigt.
        Private components As System.ComponentModel.IContainer

        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents Button2 As System.Windows.Forms.Button
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents MatrixDisplay As SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI.MatrixDisplay
        Friend WithEvents xWidth As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Friend WithEvents yHeight As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Friend WithEvents Button3 As System.Windows.Forms.Button
        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents CoolSplitter1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
        Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
        'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Button1 = New System.Windows.Forms.Button
            Me.Button2 = New System.Windows.Forms.Button
            Me.Label1 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.MatrixDisplay = New SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI.MatrixDisplay
            Me.Label3 = New System.Windows.Forms.Label
            Me.yHeight = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
            Me.xWidth = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
            Me.Button3 = New System.Windows.Forms.Button
            Me.Panel2 = New System.Windows.Forms.Panel
            Me.CoolSplitter1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
            Me.Label4 = New System.Windows.Forms.Label
            Me.Panel3 = New System.Windows.Forms.Panel
            Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
            Me.MainForm.SuspendLayout()
            CType(Me.yHeight, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.xWidth, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.Panel2.SuspendLayout()
            Me.Panel3.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.Panel3)
            Me.MainForm.Controls.Add(Me.Panel2)
            Me.MainForm.Name = "MainForm"
            '
            'Button1
            '
            Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.Button1.Location = New System.Drawing.Point(8, 112)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(128, 32)
            Me.Button1.TabIndex = 6
            Me.Button1.Text = "Kreuzworträtsel erstellen"
            '
            'Button2
            '
            Me.Button2.Enabled = False
            Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.Button2.Location = New System.Drawing.Point(8, 152)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(128, 24)
            Me.Button2.TabIndex = 7
            Me.Button2.Text = "Erstellung abbrechen"
            '
            'Label1
            '
            Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.Label1.Location = New System.Drawing.Point(24, 24)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(48, 20)
            Me.Label1.TabIndex = 1
            Me.Label1.Text = "Breite:"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Label2
            '
            Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.Label2.Location = New System.Drawing.Point(24, 48)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(48, 20)
            Me.Label2.TabIndex = 3
            Me.Label2.Text = "Höhe:"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'MatrixDisplay
            '
            Me.MatrixDisplay.Location = New System.Drawing.Point(0, 0)
            Me.MatrixDisplay.Name = "MatrixDisplay"
            Me.MatrixDisplay.Size = New System.Drawing.Size(88, 64)
            Me.MatrixDisplay.TabIndex = 0
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(8, 184)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(128, 56)
            Me.Label3.TabIndex = 8
            '
            'yHeight
            '
            Me.yHeight.Increment = New Decimal(New Integer() {1, 0, 0, 0})
            Me.yHeight.Location = New System.Drawing.Point(80, 48)
            Me.yHeight.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
            Me.yHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
            Me.yHeight.Name = "yHeight"
            Me.yHeight.Size = New System.Drawing.Size(56, 20)
            Me.yHeight.TabIndex = 4
            Me.yHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            Me.yHeight.Value = New Decimal(New Integer() {15, 0, 0, 0})
            '
            'xWidth
            '
            Me.xWidth.Increment = New Decimal(New Integer() {1, 0, 0, 0})
            Me.xWidth.Location = New System.Drawing.Point(80, 24)
            Me.xWidth.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
            Me.xWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
            Me.xWidth.Name = "xWidth"
            Me.xWidth.Size = New System.Drawing.Size(56, 20)
            Me.xWidth.TabIndex = 2
            Me.xWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            Me.xWidth.Value = New Decimal(New Integer() {15, 0, 0, 0})
            '
            'Button3
            '
            Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.Button3.Location = New System.Drawing.Point(8, 80)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(128, 24)
            Me.Button3.TabIndex = 5
            Me.Button3.Text = "Wortliste bearbeiten..."
            '
            'Panel2
            '
            Me.Panel2.Controls.Add(Me.CommLine1)
            Me.Panel2.Controls.Add(Me.CoolSplitter1)
            Me.Panel2.Controls.Add(Me.Label4)
            Me.Panel2.Controls.Add(Me.Label3)
            Me.Panel2.Controls.Add(Me.yHeight)
            Me.Panel2.Controls.Add(Me.xWidth)
            Me.Panel2.Controls.Add(Me.Button3)
            Me.Panel2.Controls.Add(Me.Button1)
            Me.Panel2.Controls.Add(Me.Button2)
            Me.Panel2.Controls.Add(Me.Label1)
            Me.Panel2.Controls.Add(Me.Label2)
            Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
            Me.Panel2.Location = New System.Drawing.Point(304, 0)
            Me.Panel2.Name = "Panel2"
            Me.Panel2.Size = New System.Drawing.Size(144, 352)
            Me.Panel2.TabIndex = 1
            '
            'CoolSplitter1
            '
            Me.CoolSplitter1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CoolSplitter1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Left
            Me.CoolSplitter1.Location = New System.Drawing.Point(0, 0)
            Me.CoolSplitter1.Name = "CoolSplitter1"
            Me.CoolSplitter1.Size = New System.Drawing.Size(1, 352)
            Me.CoolSplitter1.TabIndex = 9
            Me.CoolSplitter1.TabStop = False
            '
            'Label4
            '
            Me.Label4.Location = New System.Drawing.Point(8, 8)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(128, 16)
            Me.Label4.TabIndex = 0
            Me.Label4.Text = "Optionen:"
            Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Panel3
            '
            Me.Panel3.AutoScroll = True
            Me.Panel3.Controls.Add(Me.MatrixDisplay)
            Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel3.Location = New System.Drawing.Point(0, 0)
            Me.Panel3.Name = "Panel3"
            Me.Panel3.Size = New System.Drawing.Size(304, 352)
            Me.Panel3.TabIndex = 0
            '
            'CommLine1
            '
            Me.CommLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Bottom
            Me.CommLine1.Location = New System.Drawing.Point(64, 8)
            Me.CommLine1.Name = "CommLine1"
            Me.CommLine1.Size = New System.Drawing.Size(72, 16)
            Me.CommLine1.TabIndex = 10
            Me.CommLine1.Text = "CommLine1"
            '
            'CrosswordEditor
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(688, 461)
            Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "CrosswordEditor"
            Me.Text = "CrosswordEditor"
            Me.MainForm.ResumeLayout(False)
            CType(Me.yHeight, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.xWidth, System.ComponentModel.ISupportInitialize).EndInit()
            Me.Panel2.ResumeLayout(False)
            Me.Panel3.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
