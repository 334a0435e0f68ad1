Imports System.IO
Imports SolbeLio.CommTeaching.ControlSystem.CommEngine.xml

Namespace CommLearning.Editor.Elements.GUI
Friend Class frmImg
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    Private TheTag As img
    Sub New(ByVal Tag As ElementBase)
        MyBase.New()
        InitializeComponent()
        TheTag = Tag
    End Sub

    ''' <summary>
    ''' Replaces the element's only binary entry with the chosen file, keyed by its bare file name,
    ''' so "C:\img\a.gif" gives key "a.gif".
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        If ofd.ShowDialog = DialogResult.OK Then
            If IO.File.Exists(ofd.FileName) Then
                Dim prev As Image = LoadPreview(ofd.FileName)
                If prev Is Nothing Then Exit Sub
                Me.txtPath.Text = ofd.FileName
                TheTag.BinData.Clear()
                TheTag.BinData.Add(ofd.FileName.Substring(ofd.FileName.LastIndexOf("\") + 1), ofd.FileName)
                SetPreview(prev)
            Else
                SetPreview(Nothing)
                MsgBox("Die angegebene Datei existiert nicht!", MsgBoxStyle.Critical, "Datei existiert nicht")
            End If
        End If
    End Sub

    Private Sub txtPath_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPath.KeyPress
        ' Return takes the typed path, as the browse button takes the chosen file; marking the key
        ' handled keeps it out of the text box.
        If e.KeyChar = ChrW(13) Then 'Return-Taste wurde gedrückt
            If IO.File.Exists(txtPath.Text) Then
                Dim prev As Image = LoadPreview(txtPath.Text)
                If prev IsNot Nothing Then
                    TheTag.BinData.Clear()
                    TheTag.BinData.Add(txtPath.Text.Substring(txtPath.Text.LastIndexOf("\") + 1), txtPath.Text)
                    SetPreview(prev)
                End If
            End If
            e.Handled = True
        End If
    End Sub

    Private Function LoadPreview(ByVal Path As String) As Image
        ' Read at once, so the file stays unlocked; the image keeps its stream, and a GIF its frames.
        ' A file that is no image is refused with a message and gives Nothing.
        Try
            Return Image.FromStream(New MemoryStream(File.ReadAllBytes(Path)))
        Catch ex As ArgumentException
            MsgBox("Die angegebene Datei ist kein Bild!", MsgBoxStyle.Critical, "Ungültige Datei")
            Return Nothing
        End Try
    End Function

    Private Sub SetPreview(ByVal img As Image)
        Dim old As Image = Me.picPrev.Image
        Me.picPrev.Image = img
        If old IsNot Nothing Then old.Dispose()
    End Sub

    Sub ShowingForm(ByVal Path As String)
        Me.picPrev.Image = Image.FromFile(Path)
    End Sub
End Class
End Namespace
