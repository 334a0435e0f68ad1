Imports SolbeLio.CommTeaching.GUIExtensions
Namespace CommLearning.FAQCenter
    Partial Friend Class AddTopic
        Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm

#Region "Windows Form Designer generated code "
        Public Sub New(ByVal ShowFirstLevel As Boolean)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            'Add any initialization after the InitializeComponent() call
            CheckBox1.Enabled = ShowFirstLevel
        End Sub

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
        Friend WithEvents DialogControl1 As GUIExtensions.DialogControl
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents NewName As System.Windows.Forms.TextBox
        Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
            Me.CheckBox1 = New System.Windows.Forms.CheckBox
            Me.NewName = New System.Windows.Forms.TextBox
            Me.Label1 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.SuspendLayout()
            '
            'DialogControl1
            '
            Me.DialogControl1.AutoFormBehaviour = True
            Me.DialogControl1.CancelEnabled = True
            Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DialogControl1.Location = New System.Drawing.Point(0, 84)
            Me.DialogControl1.Name = "DialogControl1"
            Me.DialogControl1.OKEnabled = True
            Me.DialogControl1.Size = New System.Drawing.Size(328, 40)
            Me.DialogControl1.TabIndex = 1
            Me.DialogControl1.Text = "DialogControl1"
            '
            'CheckBox1
            '
            Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.CheckBox1.Location = New System.Drawing.Point(112, 60)
            Me.CheckBox1.Name = "CheckBox1"
            Me.CheckBox1.Size = New System.Drawing.Size(208, 16)
            Me.CheckBox1.TabIndex = 2
            Me.CheckBox1.Text = "Auf erster Ebene einfügen"
            '
            'NewName
            '
            Me.NewName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.NewName.Location = New System.Drawing.Point(112, 32)
            Me.NewName.Name = "NewName"
            Me.NewName.Size = New System.Drawing.Size(208, 21)
            Me.NewName.TabIndex = 0
            Me.NewName.Text = ""
            '
            'Label1
            '
            Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(16, 32)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(88, 20)
            Me.Label1.TabIndex = 1
            Me.Label1.Text = "Anzeigename:"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(8, 8)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(312, 16)
            Me.Label2.TabIndex = 3
            Me.Label2.Text = "Geben Sie den Titel des neuen Themas bzw. Problems ein."
            '
            'AddTopic
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(328, 124)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.DialogControl1)
            Me.Controls.Add(Me.CheckBox1)
            Me.Controls.Add(Me.NewName)
            Me.Controls.Add(Me.Label1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "AddTopic"
            Me.Text = "Problem hinzufügen"
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class
End Namespace
