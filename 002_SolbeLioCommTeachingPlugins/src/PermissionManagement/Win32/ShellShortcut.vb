Imports System.IO

Namespace PermissionManagement.Win32
    ''' <summary>
    ''' A shell link (.lnk): its target Path, Arguments and WorkingDirectory, read from the file's
    ''' own format (header, item id list, link info with the local base path, string data). A file
    ''' that is no link gives empty values.
    ''' </summary>
    Public NotInheritable Class ShellShortcut
        Private _Path As String = ""
        Private _Arguments As String = ""
        Private _WorkingDirectory As String = ""

        Public Sub New(ByVal LinkFile As String)
            Try
                Read(File.ReadAllBytes(LinkFile), IO.Path.GetDirectoryName(LinkFile))
            Catch ex As Exception
                'not a link
            End Try
        End Sub

        Public ReadOnly Property Path() As String
            Get
                Return _Path
            End Get
        End Property

        Public ReadOnly Property Arguments() As String
            Get
                Return _Arguments
            End Get
        End Property

        Public ReadOnly Property WorkingDirectory() As String
            Get
                Return _WorkingDirectory
            End Get
        End Property

        Private Sub Read(ByVal Data() As Byte, ByVal LinkFolder As String)
            If BitConverter.ToInt32(Data, 0) <> &H4C Then Exit Sub
            Dim Flags As Integer = BitConverter.ToInt32(Data, &H14)
            Dim Pos As Integer = &H4C
            If (Flags And &H1) <> 0 Then Pos += 2 + BitConverter.ToUInt16(Data, Pos)
            If (Flags And &H2) <> 0 Then
                ' Link info: with a volume and local base path (flag 1) the target is that path
                ' followed by the common path suffix.
                If (BitConverter.ToInt32(Data, Pos + 8) And 1) <> 0 Then
                    _Path = AnsiString(Data, Pos + BitConverter.ToInt32(Data, Pos + 16)) & AnsiString(Data, Pos + BitConverter.ToInt32(Data, Pos + 24))
                End If
                Pos += BitConverter.ToInt32(Data, Pos)
            End If
            Dim Encoding As Text.Encoding = If((Flags And &H80) <> 0, Text.Encoding.Unicode, Text.Encoding.Default)
            Dim RelativePath As String = ""
            ' The strings follow in this order, each present when its flag is set: name, relative
            ' path, working directory, arguments.
            For Each Flag As Integer In New Integer() {&H4, &H8, &H10, &H20}
                If (Flags And Flag) = 0 Then Continue For
                Dim Length As Integer = BitConverter.ToUInt16(Data, Pos) * If((Flags And &H80) <> 0, 2, 1)
                Dim Value As String = Encoding.GetString(Data, Pos + 2, Length)
                Pos += 2 + Length
                If Flag = &H8 Then RelativePath = Value
                If Flag = &H10 Then _WorkingDirectory = Value
                If Flag = &H20 Then _Arguments = Value
            Next
            If _Path = "" AndAlso RelativePath <> "" Then _Path = IO.Path.GetFullPath(IO.Path.Combine(LinkFolder, RelativePath))
        End Sub

        Private Shared Function AnsiString(ByVal Data() As Byte, ByVal Start As Integer) As String
            Dim Ending As Integer = Array.IndexOf(Data, CByte(0), Start)
            Return Text.Encoding.Default.GetString(Data, Start, Ending - Start)
        End Function
    End Class
End Namespace
