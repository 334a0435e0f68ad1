Namespace CommLearning.Editor.Elements.GUI
Partial Class frmAgnt
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    'Das Formular überschreibt den Löschvorgang der Basisklasse.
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

    Friend WithEvents rbImmd As System.Windows.Forms.RadioButton
    Friend WithEvents rbClick As System.Windows.Forms.RadioButton
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents txtCap As System.Windows.Forms.TextBox
    Friend WithEvents lblCap As System.Windows.Forms.Label
    Friend WithEvents CommFrame2 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.rbImmd = New System.Windows.Forms.RadioButton
        Me.rbClick = New System.Windows.Forms.RadioButton
        Me.lblCap = New System.Windows.Forms.Label
        Me.txtCap = New System.Windows.Forms.TextBox
        Me.txtText = New System.Windows.Forms.TextBox
        Me.CommFrame2 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.MainForm.SuspendLayout()
        Me.CommFrame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.CommLine1)
        Me.MainForm.Controls.Add(Me.Label2)
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Controls.Add(Me.CommFrame2)
        Me.MainForm.Controls.Add(Me.txtCap)
        Me.MainForm.Controls.Add(Me.lblCap)
        Me.MainForm.Controls.Add(Me.rbClick)
        Me.MainForm.Controls.Add(Me.rbImmd)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(336, 336)
        '
        'rbImmd
        '
        Me.rbImmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.rbImmd.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.rbImmd.Location = New System.Drawing.Point(0, 292)
        Me.rbImmd.Name = "rbImmd"
        Me.rbImmd.Size = New System.Drawing.Size(128, 16)
        Me.rbImmd.TabIndex = 0
        Me.rbImmd.Text = "Beim Laden der Seite"
        '
        'rbClick
        '
        Me.rbClick.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.rbClick.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.rbClick.Location = New System.Drawing.Point(128, 292)
        Me.rbClick.Name = "rbClick"
        Me.rbClick.Size = New System.Drawing.Size(112, 16)
        Me.rbClick.TabIndex = 1
        Me.rbClick.Text = "Durch einen Klick"
        '
        'lblCap
        '
        Me.lblCap.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.lblCap.Location = New System.Drawing.Point(0, 316)
        Me.lblCap.Name = "lblCap"
        Me.lblCap.Size = New System.Drawing.Size(72, 20)
        Me.lblCap.TabIndex = 2
        Me.lblCap.Text = "Beschriftung:"
        Me.lblCap.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCap
        '
        Me.txtCap.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtCap.Location = New System.Drawing.Point(80, 316)
        Me.txtCap.Name = "txtCap"
        Me.txtCap.Size = New System.Drawing.Size(256, 20)
        Me.txtCap.TabIndex = 3
        Me.txtCap.Text = ""
        '
        'txtText
        '
        Me.txtText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtText.Location = New System.Drawing.Point(1, 1)
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtText.Size = New System.Drawing.Size(334, 242)
        Me.txtText.TabIndex = 0
        Me.txtText.Text = ""
        '
        'CommFrame2
        '
        Me.CommFrame2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommFrame2.Controls.Add(Me.txtText)
        Me.CommFrame2.DockPadding.All = 1
        Me.CommFrame2.Location = New System.Drawing.Point(0, 16)
        Me.CommFrame2.Name = "CommFrame2"
        Me.CommFrame2.Size = New System.Drawing.Size(336, 244)
        Me.CommFrame2.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Text:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(0, 268)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Assistententext erscheint:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CommLine1
        '
        Me.CommLine1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Bottom
        Me.CommLine1.Location = New System.Drawing.Point(136, 268)
        Me.CommLine1.Name = "CommLine1"
        Me.CommLine1.Size = New System.Drawing.Size(200, 16)
        Me.CommLine1.TabIndex = 5
        Me.CommLine1.Text = "CommLine1"
        '
        'frmAgnt
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(336, 360)
        Me.Name = "frmAgnt"
        Me.Text = "frmSpk"
        Me.MainForm.ResumeLayout(False)
        Me.CommFrame2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
