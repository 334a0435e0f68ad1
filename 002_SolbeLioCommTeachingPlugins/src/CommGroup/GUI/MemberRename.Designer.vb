Namespace CommGroup.GUI

    Partial Friend NotInheritable Class MemberRename
        Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

        Private components As System.ComponentModel.Container = Nothing

        Private dialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Private label1 As System.Windows.Forms.Label
        Private label2 As System.Windows.Forms.Label
        Friend txtMemberName As System.Windows.Forms.TextBox

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Method for designer support - do not change contents
        ''' </summary>
        Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager
            resources = New System.Resources.ResourceManager(GetType(MemberRename))
            Me.label2 = New System.Windows.Forms.Label()
            Me.txtMemberName = New System.Windows.Forms.TextBox()
            Me.label1 = New System.Windows.Forms.Label()
            Me.dialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl()
            Me.SuspendLayout()
            '
            'label2
            '
            Me.label2.Location = New System.Drawing.Point(8, 8)
            Me.label2.Name = "label2"
            Me.label2.Size = New System.Drawing.Size(304, 16)
            Me.label2.TabIndex = 0
            Me.label2.Text = "Bitte geben Sie hier den neuen Namen des Mitglieds an."
            Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'txtMemberName
            '
            Me.txtMemberName.Location = New System.Drawing.Point(112, 32)
            Me.txtMemberName.Name = "txtMemberName"
            Me.txtMemberName.Size = New System.Drawing.Size(200, 21)
            Me.txtMemberName.TabIndex = 2
            Me.txtMemberName.Text = ""
            '
            'label1
            '
            Me.label1.Location = New System.Drawing.Point(8, 32)
            Me.label1.Name = "label1"
            Me.label1.Size = New System.Drawing.Size(100, 21)
            Me.label1.TabIndex = 1
            Me.label1.Text = "Mitgliedsname:"
            Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'dialogControl1
            '
            Me.dialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.dialogControl1.Font = New System.Drawing.Font("Tahoma", 8, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.dialogControl1.ForeColor = System.Drawing.Color.Black
            Me.dialogControl1.Location = New System.Drawing.Point(0, 61)
            Me.dialogControl1.Name = "dialogControl1"
            Me.dialogControl1.Size = New System.Drawing.Size(320, 40)
            Me.dialogControl1.TabIndex = 3
            Me.dialogControl1.Text = "dialogControl1"
            '
            'MemberRename
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(320, 101)
            Me.Controls.Add(Me.dialogControl1)
            Me.Controls.Add(Me.label2)
            Me.Controls.Add(Me.txtMemberName)
            Me.Controls.Add(Me.label1)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "MemberRename"
            Me.Text = "Mitglied umbenennen"
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
