Namespace CommGroup.GUI

    Partial Class GroupCopy
        Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

        Private components As System.ComponentModel.Container = Nothing

        Private dialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Private label1 As System.Windows.Forms.Label
        Friend txtGroupName As System.Windows.Forms.TextBox
        Private label2 As System.Windows.Forms.Label


        ''' <summary>
        ''' Clean up any resources being used.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Not (components Is Nothing) Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Required method for Designer support - do not modify
        ''' the contents of this method with the code editor.
        ''' </summary>
        Private Sub InitializeComponent()
            Dim resources As New System.Resources.ResourceManager(GetType(GroupCopy))
            Me.label2 = New System.Windows.Forms.Label
            Me.txtGroupName = New System.Windows.Forms.TextBox
            Me.label1 = New System.Windows.Forms.Label
            Me.dialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
            Me.SuspendLayout()
            '
            'label2
            '
            Me.label2.Location = New System.Drawing.Point(8, 8)
            Me.label2.Name = "label2"
            Me.label2.Size = New System.Drawing.Size(288, 17)
            Me.label2.TabIndex = 0
            Me.label2.Text = "Geben Sie hier den neuen Namen der Gruppe an."
            Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'txtGroupName
            '
            Me.txtGroupName.Location = New System.Drawing.Point(112, 32)
            Me.txtGroupName.Name = "txtGroupName"
            Me.txtGroupName.Size = New System.Drawing.Size(192, 21)
            Me.txtGroupName.TabIndex = 2
            Me.txtGroupName.Text = ""
            '
            'label1
            '
            Me.label1.Location = New System.Drawing.Point(8, 32)
            Me.label1.Name = "label1"
            Me.label1.Size = New System.Drawing.Size(100, 20)
            Me.label1.TabIndex = 1
            Me.label1.Text = "Gruppenname:"
            Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'dialogControl1
            '
            Me.dialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.dialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.dialogControl1.ForeColor = System.Drawing.Color.Black
            Me.dialogControl1.Location = New System.Drawing.Point(0, 61)
            Me.dialogControl1.Name = "dialogControl1"
            Me.dialogControl1.Size = New System.Drawing.Size(312, 40)
            Me.dialogControl1.TabIndex = 3
            Me.dialogControl1.Text = "dialogControl1"
            '
            'GroupCopy
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(312, 101)
            Me.Controls.Add(Me.dialogControl1)
            Me.Controls.Add(Me.label2)
            Me.Controls.Add(Me.txtGroupName)
            Me.Controls.Add(Me.label1)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "GroupCopy"
            Me.Text = "Gruppe kopieren"
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
