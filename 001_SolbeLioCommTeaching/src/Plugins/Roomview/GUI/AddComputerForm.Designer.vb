Option Explicit On
Option Strict On

Namespace Plugins.Roomview.GUI

    Partial Class AddComputerForm
        Inherits CommTeaching.GUIExtensions.IconForm

        'Die Dispose-Methode überschreibt Dispose, um die Komponentenliste zu bereinigen.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                Me.RV = Nothing
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        '- Windows Form Designer erforderlich
        Private components As System.ComponentModel.IContainer

        '- Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        '  Das Bearbeiten ist nur mit dem Windows Form Designer möglich.  
        '  Verwenden Sie zum Bearbeiten nicht den Code-Editor.
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents DialogControl1 As CommTeaching.GUIExtensions.DialogControl
        Friend WithEvents txtNet As System.Windows.Forms.TextBox
        Friend WithEvents txtAlias As System.Windows.Forms.TextBox
        Private WithEvents lstPCs As System.Windows.Forms.ListBox
        Friend WithEvents CommFrame1 As CommTeaching.GUIExtensions.CommFrame
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents numPort As CommTeaching.GUIExtensions.NumericUpDown
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents CommLine1 As CommTeaching.GUIExtensions.CommLine
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddComputerForm))
            Me.Label1 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.Label3 = New System.Windows.Forms.Label
            Me.txtNet = New System.Windows.Forms.TextBox
            Me.txtAlias = New System.Windows.Forms.TextBox
            Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
            Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
            Me.lstPCs = New System.Windows.Forms.ListBox
            Me.numPort = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
            Me.Label4 = New System.Windows.Forms.Label
            Me.Label5 = New System.Windows.Forms.Label
            Me.Label6 = New System.Windows.Forms.Label
            Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
            Me.CommFrame1.SuspendLayout()
            CType(Me.numPort, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 8)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(256, 65)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "Um einen Computer hinzuzufügen, wählen Sie diesen in der Liste aus oder geben Sie " & _
                "seine Daten unten manuell ein. Der Alias dient als Name des Computers in der Rau" & _
                "mansicht, um diesen leichter identifizieren zu können."
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(8, 256)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(140, 14)
            Me.Label2.TabIndex = 5
            Me.Label2.Text = "Netzwerkname/IP-Adresse:"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(8, 296)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(83, 16)
            Me.Label3.TabIndex = 7
            Me.Label3.Text = "Alias (optional):"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'txtNet
            '
            Me.txtNet.Location = New System.Drawing.Point(8, 272)
            Me.txtNet.Name = "txtNet"
            Me.txtNet.Size = New System.Drawing.Size(256, 21)
            Me.txtNet.TabIndex = 6
            Me.txtNet.Text = ""
            '
            'txtAlias
            '
            Me.txtAlias.Location = New System.Drawing.Point(8, 312)
            Me.txtAlias.Name = "txtAlias"
            Me.txtAlias.Size = New System.Drawing.Size(256, 21)
            Me.txtAlias.TabIndex = 8
            Me.txtAlias.Text = ""
            '
            'DialogControl1
            '
            Me.DialogControl1.CancelText = "&Abbrechen"
            Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DialogControl1.ForeColor = System.Drawing.Color.Black
            Me.DialogControl1.Location = New System.Drawing.Point(0, 381)
            Me.DialogControl1.Name = "DialogControl1"
            Me.DialogControl1.OKText = "&OK"
            Me.DialogControl1.Size = New System.Drawing.Size(271, 40)
            Me.DialogControl1.TabIndex = 11
            '
            'CommFrame1
            '
            Me.CommFrame1.Controls.Add(Me.lstPCs)
            Me.CommFrame1.DockPadding.All = 1
            Me.CommFrame1.Location = New System.Drawing.Point(8, 96)
            Me.CommFrame1.Name = "CommFrame1"
            Me.CommFrame1.Size = New System.Drawing.Size(256, 136)
            Me.CommFrame1.TabIndex = 2
            '
            'lstPCs
            '
            Me.lstPCs.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.lstPCs.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lstPCs.IntegralHeight = False
            Me.lstPCs.Location = New System.Drawing.Point(1, 1)
            Me.lstPCs.Name = "lstPCs"
            Me.lstPCs.Size = New System.Drawing.Size(254, 134)
            Me.lstPCs.TabIndex = 0
            '
            'numPort
            '
            Me.numPort.Increment = New Decimal(New Integer() {1, 0, 0, 0})
            Me.numPort.Location = New System.Drawing.Point(8, 352)
            Me.numPort.Maximum = New Decimal(New Integer() {65534, 0, 0, 0})
            Me.numPort.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
            Me.numPort.Name = "numPort"
            Me.numPort.Size = New System.Drawing.Size(256, 21)
            Me.numPort.TabIndex = 10
            Me.numPort.TextAfter = Nothing
            Me.numPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            Me.numPort.Value = New Decimal(New Integer() {23001, 0, 0, 0})
            '
            'Label4
            '
            Me.Label4.Location = New System.Drawing.Point(8, 336)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(32, 16)
            Me.Label4.TabIndex = 9
            Me.Label4.Text = "Port:"
            Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label5
            '
            Me.Label5.Location = New System.Drawing.Point(8, 80)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(120, 16)
            Me.Label5.TabIndex = 1
            Me.Label5.Text = "Erkannte Computer:"
            Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label6
            '
            Me.Label6.Location = New System.Drawing.Point(8, 240)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(120, 16)
            Me.Label6.TabIndex = 3
            Me.Label6.Text = "Manuelle Eingabe:"
            Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'CommLine1
            '
            Me.CommLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Middle
            Me.CommLine1.Location = New System.Drawing.Point(104, 240)
            Me.CommLine1.Name = "CommLine1"
            Me.CommLine1.Size = New System.Drawing.Size(160, 16)
            Me.CommLine1.TabIndex = 4
            Me.CommLine1.TabStop = False
            Me.CommLine1.Text = "CommLine1"
            '
            'AddComputerForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(271, 421)
            Me.Controls.Add(Me.CommLine1)
            Me.Controls.Add(Me.Label5)
            Me.Controls.Add(Me.DialogControl1)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.CommFrame1)
            Me.Controls.Add(Me.txtAlias)
            Me.Controls.Add(Me.txtNet)
            Me.Controls.Add(Me.numPort)
            Me.Controls.Add(Me.Label4)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.Label3)
            Me.Controls.Add(Me.Label6)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "AddComputerForm"
            Me.Text = "Neuen Computer hinzufügen"
            Me.CommFrame1.ResumeLayout(False)
            CType(Me.numPort, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
