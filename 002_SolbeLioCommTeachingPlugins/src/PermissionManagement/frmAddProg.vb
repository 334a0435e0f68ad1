' Dialog for choosing a program file: it copies the chosen file's bare name into an editable
' description and shows the value MD5Hasher.Hash returns for the full path. The caller reads
' FileName afterwards. It holds the name without its directory and keeps its earlier value when
' the file dialog is cancelled.
Imports SolbeLio.CommTeaching.Extensions
Namespace PermissionManagement
Partial Friend NotInheritable Class frmAddProg
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

#Region " Deklarationen "
    Dim _FileName As String
#End Region

    Public ReadOnly Property FileName() As String
        Get
            Return _FileName
        End Get
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Try
                _FileName = New System.IO.FileInfo(OpenFileDialog1.FileName).Name
                Me.txtDescription.Text = Me._FileName
                Me.txtHash.Text = MD5Hasher.Hash(OpenFileDialog1.FileName)
            Catch ex As Exception
                ' If hashing throws, the name and description have already been updated, so only
                ' the hash box is cleared before the error is shown.
                Me.txtHash.Text = String.Empty
                System.Windows.Forms.MessageBox.Show(Me, ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub txtDescription_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDescription.KeyPress
        If e.KeyChar = "*"c OrElse e.KeyChar = "|" Then
            ' Typed asterisk and pipe characters are discarded before they reach the description
            ' box.
            e.Handled = True
        End If
    End Sub
End Class
End Namespace
