' Lets the user create, load, save or clear the certificate string kept in _Certificate and read
' through Certificate. New certificates come from 16 random bytes passed to
' Extensions.MD5Hasher.Hash. Files pass through Data.Encryption.DecypherBytes when read and
' EncypherBytes when written. Label2 is reset after each change to show whether a certificate is
' held.
Namespace Plugins.Roomview.GUI
Friend NotInheritable Class SecurityForm

    Private _Certificate As String
    Public ReadOnly Property Certificate() As String
        Get
            Return _Certificate
        End Get
    End Property

    Public Sub New(ByVal Certificate As String)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _Certificate = Certificate
        If Certificate <> "" Then
            Me.Label2.Text = "Status: Zertifikat geladen"
        Else
            Me.Label2.Text = "Status: Kein Zertifikat"
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Replacing an existing certificate needs confirmation, and any answer other than Yes
        ' leaves _Certificate untouched.
        If _Certificate <> "" AndAlso MsgBox("Es ist bereits ein Zertifikat geladen. Nicht verbundene Computer, auf denen das aktuelle Zertifikat installiert ist, werden möglicherweise nicht erreichbar sein. Stellen Sie sicher, dass alle Computer, die Sie abgesichert haben, verbunden sind. Möchten Sie fortfahren?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Verbindung bereits zertifiziert") <> MsgBoxResult.Yes Then Exit Sub

        ' seed(15) declares indices 0 to 15, giving 16 random bytes.
        Dim seed(15) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider
            rng.GetBytes(seed)
        End Using
        _Certificate = Extensions.MD5Hasher.Hash(seed)
        Me.Label2.Text = "Status: Zertifikat geladen"
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Me.OpenFileDialog1.ShowDialog = DialogResult.OK Then
            Try
                Dim file As New System.IO.FileStream(OpenFileDialog1.FileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' The upper bound is Length - 1 so the array matches the file size, e.g. a 48-byte
                ' file gives b(47).
                Dim b(CInt(file.Length() - 1)) As Byte
                file.Read(b, 0, b.Length)
                file.Close()
                b = Data.Encryption.DecypherBytes(b)

                ' Only a decoded result of exactly 32 bytes is accepted; any other length is
                ' ignored without a message, keeping the previous certificate and status.
                If b.Length = 32 Then
                    _Certificate = System.Text.Encoding.ASCII.GetString(b)
                    MsgBox("Zertifikat wurde erfolgreich geladen", MsgBoxStyle.Information, "Laden erfolgreich")
                    Me.Label2.Text = "Status: Zertifikat geladen"
                End If
            Catch ex As Exception
                ' Errors from opening, reading or decoding land here with _Certificate unchanged,
                ' since it is assigned only after decoding.
                MsgBox("Fehler beim Dateizugriff: " & Microsoft.VisualBasic.vbCrLf & ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Fehler beim Dateizugriff")
            End Try
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Nothing and the empty string both count as no certificate, checked before any dialog
        ' opens.
        If Me._Certificate Is Nothing OrElse Me._Certificate = "" Then
            MsgBox("Kein Zertifikat geladen, Vorgang wird abgebrochen.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Kein Zertifikat geladen")
            Exit Sub
        End If

        If Me.SaveFileDialog1.ShowDialog = DialogResult.OK Then
            Try
                Using file As New System.IO.FileStream(SaveFileDialog1.FileName, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                Dim b() As Byte
                b = System.Text.Encoding.ASCII.GetBytes(_Certificate)
                ' Same 32-byte rule as loading; other lengths write nothing and show no message.
                If b.Length = 32 Then
                    b = Data.Encryption.EncypherBytes(b)
                    ' OpenOrCreate keeps old content, so truncating stops bytes of a longer
                    ' earlier file trailing the new data.
                    file.SetLength(0)
                    file.Write(b, 0, b.Length)
                    file.Flush()
                    file.Close()
                    MsgBox("Datei wurde erfolgreich erstellt.", MsgBoxStyle.Information, "Datei erfolgreich erstellt")
                End If
                End Using
            Catch ex As Exception
                MsgBox("Fehler beim Dateizugriff: " & Microsoft.VisualBasic.vbCrLf & ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Fehler beim Dateizugriff")
            End Try
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        _Certificate = ""
        Me.Label2.Text = "Status: Kein Zertifikat"
    End Sub
End Class
End Namespace
