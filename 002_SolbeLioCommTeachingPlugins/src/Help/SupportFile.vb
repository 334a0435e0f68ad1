Imports System.IO
Namespace Help
''' <summary>
''' Stellt eine Datei dar, welche nicht statisch in das ZHB-Archiv integriert ist
''' </summary>
''' <remarks></remarks>
Public Class SupportFile

    Private _Buffer As Byte()
    Private _Path As String
    Private _ShouldDelete As Boolean    'Falls gesetzt wird die Datei beim exit gelöscht.

    ''' <summary>
    ''' The file is read only on the first call and then cached, so later changes on disk are not
    ''' seen. A missing file throws.
    ''' </summary>
    Public Function ReadFileToBuffer() As Byte()
        If _Buffer Is Nothing Then
            Dim fs As FileStream = New FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' VB array bounds give the upper index, so a 10-byte file gives New Byte(9).
            Dim tmp As Byte() = New Byte(fs.Length - 1) {}
            fs.Read(tmp, 0, tmp.Length)
            fs.Flush()
            fs.Close()

            _Buffer = tmp

        End If

        Return _Buffer
    End Function

    ReadOnly Property Path() As String
        Get
            Return _Path
        End Get
    End Property

    Sub New(ByVal Path As String)
        _Path = Path
    End Sub

    'Erstellt eine Temporäre Datei anhand des Inhalts des Buffers

    Sub New(ByVal Buffer As Byte(), ByVal Path As String)
        Dim tmpFile As FileStream = New FileStream(Path, FileMode.OpenOrCreate, FileAccess.Write)
        ' OpenOrCreate does not truncate. Without this, a longer existing file would keep trailing
        ' old bytes.
        tmpFile.SetLength(0)
        tmpFile.Write(Buffer, 0, Buffer.Length)
        tmpFile.Flush()
        tmpFile.Close()

        _Path = tmpFile.Name
        ' Only the two file-writing constructors mark the file for deletion on exit.
        _ShouldDelete = True

    End Sub

    'Erstellt eine temporäre Datei anhand des Inhalts der eingebetteten Datei
    Sub New(ByVal ResourceType As Object, ByVal ResourceName As String, ByVal Path As String)
        Dim asm As System.Reflection.Assembly = ResourceType.GetType().Assembly
        ' If ResourceName is not found, strm is Nothing and the next line throws.
        Dim strm As Stream = asm.GetManifestResourceStream(ResourceName)

        'Buffer konstruieren
        Dim tmp As Byte() = New Byte(strm.Length - 1) {}
        strm.Read(tmp, 0, tmp.Length)
        strm.Flush()
        strm.Close()

        'Temp-File schreiben
        Dim tmpFile As FileStream = New FileStream(Path, FileMode.OpenOrCreate, FileAccess.Write)
        tmpFile.SetLength(0)
        tmpFile.Write(tmp, 0, tmp.Length)
        tmpFile.Flush()
        tmpFile.Close()

        _Path = tmpFile.Name
        _ShouldDelete = True

    End Sub

End Class

End Namespace
