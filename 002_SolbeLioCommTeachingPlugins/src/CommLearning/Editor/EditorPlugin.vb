Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements

Namespace CommLearning.Editor
Public Class EditorPlugin

    'In this plugin reside all functions to edit the Elements


    'Possibility for an element to save binary data (e.g. Pictures)
    'If the element wants to save binary data it must override the
    'Property "BinData"
    ' => In hashtable the Key must be the original filename and the
    '    value the path to the data


#Region "Variables"

    ''' <summary>
    ''' Holds one prototype of each known element kind. LoadPage matches each stored tag against
    ''' these prototypes in list order, stops at the first match, and builds the element through
    ''' that prototype's CreateInstance. The list starts empty, so AddAllElements must run before
    ''' LoadPage, or every element will be treated as unknown and skipped.
    ''' </summary>
    Public TagList As New ArrayList

    ''' <summary>
    ''' A single character built when the type loads, from a two-byte value converted to Int16.
    ''' Every instance shares it.
    ''' </summary>
    Public Shared ReadOnly Seperator As String = ChrW(BitConverter.ToInt16(New Byte() {113, 114}, 0))

    Private _Connection As CommLearningPlugin
    Private _Form As SolbeLio.CommTeaching.Plugins.CommLearning.Student.Player

#End Region


#Region "Methods"

    ''' <summary>
    ''' Each entry here is only a prototype for the tag lookup in LoadPage. A kind that is not added
    ''' cannot be loaded: its elements are skipped when a page is read.
    ''' </summary>
    Public Sub AddAllElements()

        With Me.TagList
            .Add(New Elements.p)
            .Add(New Elements.img)
            .Add(New Elements.a)
            .Add(New Elements.VideoConnection)
            .Add(New Elements.Questions(True))
            .Add(New Elements.Questions(False))
            .Add(New Elements.Crossword)
            .Add(New Elements.FractionEditor)
            .Add(New Elements.Flash)
            .Add(New Elements.CHTML)
            .Add(New Elements.PInfo)
            .Add(New Elements.Agnt)
        End With

    End Sub

    ''' <summary>
    ''' Removes the unit's page file at CLRoot\CommLearning\&lt;DataBaseDirectory&gt;.cl. For
    ''' example, a CLRoot of "C:\Data" gives "C:\Data\CommLearning\&lt;dir&gt;.cl", and the trailing
    ''' backslash is added only when it is missing. Any error during the delete is swallowed, so the
    ''' caller gets no sign of failure.
    ''' </summary>
    Public Sub DeleteUnit(ByVal TheUnit As Unit)

        Dim Path As String = CommLearningPlugin.CLRoot

        If Not Path.EndsWith("\") Then Path &= "\"
        Path &= "CommLearning\" & TheUnit.DataBaseDirectory.ToString & ".cl"

        If System.IO.File.Exists(Path) Then
            Try
                System.IO.File.Delete(Path)
            Catch
            End Try
        End If

    End Sub

#End Region


#Region "Constructor"

    Public Sub New(ByVal connection As CommLearningPlugin, ByVal aForm As Student.Player)

        _Connection = connection
        _Form = aForm

    End Sub

#End Region


#Region "Functions for all Elements"

    ''' <summary>
    ''' Reads the unit's .cl file in the layout written by GetPageData. It returns the elements
    ''' keyed by their Integer index in the file, so the SortedList keeps file order. Elements with
    ''' an unknown tag are left out, which leaves gaps in the keys. Attached files are unpacked to
    ''' CommLearning\Temp\&lt;dir&gt;\&lt;index&gt;\. Each element's BinData then maps the original
    ''' file name to the full path of the unpacked copy.
    ''' </summary>
    Public Function LoadPage(ByVal TheUnit As Unit) As SortedList

        'Returns a SortedList of element objects without problems

        Dim CurElem As ElementBase
        Dim TagLength As Integer
        Dim Count As Integer
        Dim PageCount As Integer
        Dim Returnlist As New SortedList
        Dim Position As Integer
        Dim Name As String
        Dim VideoPosition As Integer
        Dim BinNameLength As Integer

        Dim NewElement As ElementBase
        Dim Reservation As Integer
        Dim BinDataLength As Integer
        Dim BinDataCount As Integer
        Dim BinData As SortedList
        Dim CurBinName As String
        Dim BinPath As String
        Dim BinLength As Integer
        Dim BinFile As System.IO.FileStream

        Dim Path As String = CommLearningPlugin.CLRoot

        If Not Path.EndsWith("\") Then Path &= "\"
        Path &= "CommLearning\"

        Dim B As Byte()

        Dim FStream As System.IO.FileStream
        Try
            ' FileShare.None makes the open fail while another stream has the file open. A missing
            ' file or folder raises an IOException-derived error, and the method returns Nothing
            ' rather than an empty list.
            FStream = New System.IO.FileStream(Path & TheUnit.DataBaseDirectory.ToString & ".cl", System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
        Catch x As System.IO.IOException
            'File exist not
            Return Nothing
        End Try

        Try
        'Length of the Pages - Not used
        B = New Byte(3) {}
        ' This is the byte count of everything after this field, as patched in by GetPageData. It
        ' is read only to move past it.
        FStream.Read(B, 0, 4)
        Count = BitConverter.ToInt32(B, 0)

        'Anzahl der Seiten
        FStream.Read(B, 0, 4)
        ' Despite the variable name, this is the number of elements on the page, as written from
        ' Elements.Count.
        PageCount = BitConverter.ToInt32(B, 0)

        ' Position is the element's index in the file. It becomes both the key in the result and
        ' the name of its temp subfolder.
        For Position = 0 To PageCount - 1

            'Reading length of the Tag
            B = New Byte(3) {}
            FStream.Read(B, 0, 4)
            TagLength = BitConverter.ToInt32(B, 0)
            'Reading the tag
            B = New Byte(TagLength - 1) {}
            FStream.Read(B, 0, TagLength)
            Dim Tag As String = System.Text.Encoding.Unicode.GetString(B)
            Dim TagFound As Boolean = False

            ' The first prototype whose Tag is equal wins. If none matches, TagFound stays False
            ' and the element's bytes are skipped below.
            For Each CurElem In TagList
                If CurElem.Tag = Tag Then
                    TagFound = True
                    Exit For
                End If
            Next

            ' The fields must be read in exactly the order GetPageData writes them, because every
            ' length prefix depends on the stream being positioned correctly.
            If TagFound Then

                'Properties
                NewElement = CurElem.CreateInstance

                '1. Visible
                B = New Byte(0) {}
                ' BinaryWriter writes a Boolean as one byte, so one byte is read back here.
                FStream.Read(B, 0, 1)
                NewElement.Visible = BitConverter.ToBoolean(B, 0)

                '2. Name
                B = New Byte(3) {}
                FStream.Read(B, 0, 4)
                VideoPosition = BitConverter.ToInt32(B, 0)
                ' A length of zero gives an empty array and an empty name.
                B = New Byte(VideoPosition - 1) {}
                FStream.Read(B, 0, VideoPosition)
                Name = System.Text.Encoding.Unicode.GetString(B)
                NewElement.Name = Name

                '3. Settings
                Reservation = 0
                B = New Byte(3) {}
                FStream.Read(B, 0, 4)
                Reservation = BitConverter.ToInt32(B, 0)
                B = Nothing
                ' The settings bytes are handed over as they are. The base ElementBase setter
                ' ignores them, so only elements that override Settings keep them.
                B = New Byte(Reservation - 1) {}
                FStream.Read(B, 0, Reservation)
                NewElement.Settings = B
                B = Nothing

                'BinData-Count
                B = New Byte(3) {}
                FStream.Read(B, 0, 4)
                BinDataLength = BitConverter.ToInt32(B, 0)

                If BinDataLength > 0 Then

                    ' Each entry maps the attachment name to the unpacked file's full path. A name
                    ' that repeats within one element makes SortedList.Add throw, which ends the
                    ' load with that exception; the Finally below still closes the stream.
                    BinData = New SortedList(BinDataLength)

                    For BinDataCount = 1 To BinDataLength

                        'Name des Bindings
                        B = New Byte(3) {}
                        FStream.Read(B, 0, 4)
                        BinNameLength = BitConverter.ToInt32(B, 0)
                        B = New Byte(BinNameLength - 1) {}
                        FStream.Read(B, 0, BinNameLength)
                        CurBinName = System.Text.Encoding.Unicode.GetString(B)
                        B = Nothing

                        'PathConstruction
                        'CommLearning\tmp\UnitID\Position

                        BinPath = Path & "Temp\" & TheUnit.DataBaseDirectory.ToString & "\" & Position.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "\"
                        ' The per-element folder is created before anything is written into it.
                        ' Using the invariant format keeps the folder name as plain digits.
                        If Not System.IO.Directory.Exists(BinPath) Then System.IO.Directory.CreateDirectory(BinPath)
                        Dim BinFolder As String = BinPath
                        BinPath &= CurBinName
                        ' GetFullPath resolves segments such as "..", so a stored name that would
                        ' land outside this element's temp folder is neither registered in BinData
                        ' nor written to disk.
                        Dim BinInFolder As Boolean = IsInsideFolder(BinFolder, BinPath)

                        ' PathConstruction

                        If BinInFolder Then BinData.Add(CurBinName, System.IO.Path.GetFullPath(BinPath))

                        'Read Data
                        B = New Byte(3) {}
                        FStream.Read(B, 0, 4)
                        BinLength = BitConverter.ToInt32(B, 0)

                        'DATA
                        B = New Byte(BinLength - 1) {}
                        ' The data is always consumed, even when it is not written, so that the
                        ' stream stays aligned with the next field.
                        FStream.Read(B, 0, B.Length)

                        If BinInFolder Then
                            ' OpenOrCreate followed by SetLength(0) replaces any older copy left
                            ' from an earlier load. Without the truncation, a shorter file would
                            ' keep the stale tail of the old one.
                            BinFile = New System.IO.FileStream(BinPath, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
                            Try
                            BinFile.Position = 0
                            BinFile.SetLength(0)
                            BinFile.Write(B, 0, B.Length)
                            BinFile.Flush()
                            Finally
                            BinFile.Close()
                            End Try
                        End If

                        B = Nothing

                    Next

                    NewElement.BinData = BinData

                Else
                    NewElement.BinData = New SortedList
                End If

                Returnlist.Add(Position, NewElement)
                NewElement = Nothing

            Else
                'Skip the fields of an element with an unknown tag
                B = New Byte(3) {}
                ' The skips follow the same field order as the read path: one Visible byte, the
                ' name, the settings, the attachment count, and then the name and data of each
                ' attachment. This lets the next element's tag be read from the right offset.
                FStream.Seek(1, System.IO.SeekOrigin.Current)
                FStream.Read(B, 0, 4)
                FStream.Seek(BitConverter.ToInt32(B, 0), System.IO.SeekOrigin.Current)
                FStream.Read(B, 0, 4)
                FStream.Seek(BitConverter.ToInt32(B, 0), System.IO.SeekOrigin.Current)
                FStream.Read(B, 0, 4)
                BinDataLength = BitConverter.ToInt32(B, 0)
                For BinDataCount = 1 To BinDataLength
                    FStream.Read(B, 0, 4)
                    FStream.Seek(BitConverter.ToInt32(B, 0), System.IO.SeekOrigin.Current)
                    FStream.Read(B, 0, 4)
                    FStream.Seek(BitConverter.ToInt32(B, 0), System.IO.SeekOrigin.Current)
                Next
            End If
        Next

        Finally
        ' The stream is closed whether the loop completes or throws. Any exception still reaches
        ' the caller, because there is no Catch.
        FStream.Close()
        End Try
        Return Returnlist

    End Function

    ''' <summary>
    ''' Writes the elements, in the given order, to the page's .cl file (see GetPageData).
    ''' </summary>
    Public Sub SavePage(ByVal TheUnit As Unit, ByVal Elements As ICollection)

        Dim Path As String = CommLearningPlugin.CLRoot

        If Not Path.EndsWith("\") Then Path &= "\"
        Path &= "CommLearning\"
        If Not System.IO.Directory.Exists(Path) Then System.IO.Directory.CreateDirectory(Path)
        ' WriteAllBytes replaces the whole existing file. The data is built completely in memory
        ' first.
        System.IO.File.WriteAllBytes(Path & TheUnit.DataBaseDirectory.ToString & ".cl", GetPageData(Elements))

    End Sub

    ''' <summary>
    ''' The page in the layout LoadPage reads: Int32 byte count of the rest, Int32 element count,
    ''' then per element the tag, one Visible byte, the name, the settings and the count of
    ''' attached files followed by each file's name and content. Strings (UTF-16) and blocks come
    ''' after their Int32 byte count. Attachments whose file is gone are left out.
    ''' </summary>
    Public Function GetPageData(ByVal Elements As ICollection) As Byte()

        Dim Data As New System.IO.MemoryStream
        Dim W As New System.IO.BinaryWriter(Data)
        ' This is a placeholder for the length of the rest of the data. It is overwritten once the
        ' total size is known.
        W.Write(0)
        W.Write(Elements.Count)
        ' Every item must be an ElementBase, or the loop's cast throws.
        For Each Element As ElementBase In Elements
            WriteBlock(W, System.Text.Encoding.Unicode.GetBytes(Element.Tag))
            ' BinaryWriter stores the Boolean as a single byte, which matches the one-byte read in
            ' LoadPage.
            W.Write(Element.Visible)
            WriteBlock(W, System.Text.Encoding.Unicode.GetBytes(Element.Name))
            WriteBlock(W, Element.Settings)
            Dim Files As New ArrayList
            ' Only indexes whose path exists are kept. The count written next must equal the
            ' number of attachment blocks that follow, or LoadPage would lose its alignment.
            For i As Integer = 0 To Element.BinData.Count - 1
                If System.IO.File.Exists(Element.BinData.GetByIndex(i).ToString) Then Files.Add(i)
            Next
            W.Write(Files.Count)
            For Each i As Integer In Files
                ' Only the file name: LoadPage unpacks the file under this name.
                WriteBlock(W, System.Text.Encoding.Unicode.GetBytes(System.IO.Path.GetFileName(Element.BinData.GetKey(i).ToString)))
                WriteBlock(W, System.IO.File.ReadAllBytes(Element.BinData.GetByIndex(i).ToString))
            Next
        Next
        ' This patches the placeholder with the total length minus the 4 bytes of the field
        ' itself. An empty page, for example, is 8 bytes long, so the field holds 4. ToArray
        ' returns the whole buffer no matter where the position is.
        W.Seek(0, System.IO.SeekOrigin.Begin)
        W.Write(CInt(Data.Length - 4))
        Return Data.ToArray

    End Function

    ''' <summary>
    ''' Writes an Int32 byte count followed by the bytes. Nothing is written as a count of 0 with no
    ''' data. For example, the tag "p" in UTF-16 becomes a count of 2 followed by 2 bytes.
    ''' </summary>
    Private Shared Sub WriteBlock(ByVal W As System.IO.BinaryWriter, ByVal Block As Byte())

        If Block Is Nothing Then Block = New Byte() {}
        W.Write(Block.Length)
        W.Write(Block)

    End Sub

    ''' <summary>
    ''' Tells whether target lies strictly below folder after both paths are made absolute.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal folder As String, ByVal target As String) As Boolean

        Dim FullFolder As String = System.IO.Path.GetFullPath(folder)
        ' The trailing separator stops a sibling folder with a longer name from passing. For
        ' example, "...\Temp\1\" does not match "...\Temp\10\x".
        If Not FullFolder.EndsWith(System.IO.Path.DirectorySeparatorChar) Then FullFolder &= System.IO.Path.DirectorySeparatorChar
        Dim FullTarget As String = System.IO.Path.GetFullPath(target)
        ' The length check rejects the folder itself, which is what an empty file name would give.
        ' The comparison ignores case. For example, "...\5\..\x.png" resolves to "...\Temp\x.png"
        ' and returns False.
        Return FullTarget.Length > FullFolder.Length AndAlso FullTarget.StartsWith(FullFolder, StringComparison.OrdinalIgnoreCase)

    End Function


#End Region

End Class
End Namespace
