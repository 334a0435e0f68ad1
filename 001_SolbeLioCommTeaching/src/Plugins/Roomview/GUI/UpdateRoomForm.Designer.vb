Namespace Plugins.Roomview.GUI
    Partial Class UpdateRoomForm
        Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm
#Region " Windows Form Designer generated code "

        'UserControl überschreibt den Löschvorgang um die Komponentenliste zu bereinigen.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        Friend WithEvents txtName As System.Windows.Forms.TextBox
        Friend WithEvents DialogControl1 As GUIExtensions.DialogControl
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        'Erforderlich für den Windows Form-Designer
        Private components As System.ComponentModel.IContainer

        'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UpdateRoomForm))
            Me.txtName = New System.Windows.Forms.TextBox()
            Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'txtName
            '
            Me.txtName.Location = New System.Drawing.Point(112, 32)
            Me.txtName.Name = "txtName"
            Me.txtName.Size = New System.Drawing.Size(176, 21)
            Me.txtName.TabIndex = 2
            Me.txtName.Text = ""
            '
            'DialogControl1
            '
            Me.DialogControl1.CancelText = "&Abbrechen"
            Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DialogControl1.Location = New System.Drawing.Point(0, 61)
            Me.DialogControl1.Name = "DialogControl1"
            Me.DialogControl1.OKText = "&OK"
            Me.DialogControl1.Size = New System.Drawing.Size(295, 40)
            Me.DialogControl1.TabIndex = 3
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 8)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(280, 16)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "Geben Sie einen neuen Namen für den Raum ein."
            '
            'Label2
            '
            Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.Label2.Location = New System.Drawing.Point(8, 32)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(96, 21)
            Me.Label2.TabIndex = 1
            Me.Label2.Text = "Name:"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'UpdateRoomForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.ClientSize = New System.Drawing.Size(295, 101)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.DialogControl1)
            Me.Controls.Add(Me.txtName)
            Me.Controls.Add(Me.Label2)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "UpdateRoomForm"
            Me.Text = "Einstellungen des Raums ändern"
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class
End Namespace
