' Keeps named byte blobs grouped by a section name and an object name, along with a user name and
' password, and stores all of them in one file. SaveToFile writes a UTF-16 text header followed by
' the blobs placed one after another. LoadFromFile finds the end of that header, cuts each entry's
' byte range out of the data block and passes it to AddConfigPart. AddConfigPart, RemoveConfigPart
' and the UserPassword setter set the shared change flag, and a successful load or save clears it,
' so HasChanged reports edits made since the last file operation.
Namespace Extensions.Config
    Public NotInheritable Class Config


        ''' <summary>
        ''' Maps each section name to an inner SortedList from object name to Byte(). Both levels
        ''' are sorted by key, and that order decides how SaveToFile lays out the blobs.
        ''' </summary>
        Private Configuration As New SortedList()
        ''' <summary>
        ''' Names and ObjNames must not contain these separators (the Base64 user data never does);
        ''' otherwise the header no longer splits into the same fields.
        ''' </summary>
        Const Sep1 As String = "/()\"
        ''' <summary>
        ''' Ends each header entry, so when the entry text is split on it, the last element is
        ''' empty.
        ''' </summary>
        Const Sep2 As String = "{[]}"
        ''' <summary>
        ''' Separates the two Base64 user fields from the entry list and also ends the header. Its
        ''' third occurrence marks where the data block starts.
        ''' </summary>
        Const Sep3 As String = "({})"

        Private _HasChanged As Boolean
        Private _UserPassword As String = ""
        ''' <summary>
        ''' A new password counts as a change, so the next save writes it.
        ''' </summary>
        Public Property UserPassword() As String
            Get
                Return _UserPassword
            End Get
            Set(ByVal Value As String)
                If Value <> _UserPassword Then _HasChanged = True
                _UserPassword = Value
            End Set
        End Property
        Public UserName As String = ""
        ''' <summary>
        ''' The last file path that a configuration file has been loaded from (might be the path to the current saved file)
        ''' </summary>
        ''' <remarks></remarks>
        Public LastLoadedPath As String
        ''' <summary>
        ''' Loads the entire Configuration from one file.
        ''' </summary>
        ''' <param name="Path">The file path to load from</param>
        ''' <returns>A value that indicates success</returns>
        ''' <remarks></remarks>
        Public Function LoadFromFile(ByVal Path As String) As Boolean
            Return LoadFromFile(Path, False)
        End Function
        Public Function LoadFromFile(ByVal Path As String, ByVal ShowMessages As Boolean) As Boolean
            '1. Dateisystemprüfungen
            If System.IO.File.Exists(Path) = False Then
                ' A missing file is first created by saving the current contents and is then read
                ' back below. SaveToFile catches its own directory and file errors and returns
                ' False, which is ignored here, so in that case the open below fails instead.
                Try
                    SaveToFile(Path, ShowMessages)
                Catch ex As Exception
                    If ShowMessages Then MsgBox("Auf die Konfigurationsdatei konnte nicht zugegriffen werden. Stellen Sie sicher, dass Sie genügend Zugriffsrechte besitzen. Melden Sie sich evt. als Administrator am System an.", MsgBoxStyle.Exclamation, "Zugriff verweigert")
                    Return False
                End Try
            End If

            'B) Daten importieren
            Dim data() As Byte
            Dim fs As System.IO.FileStream = Nothing
            Try
                'daten laden
                fs = New System.IO.FileStream(Path, System.IO.FileMode.Open, IO.FileAccess.Read)
                ' A zero-length file gives an empty array, so no separator is found and the method
                ' returns False.
                ReDim data(CInt(fs.Length - 1))
                fs.Read(data, 0, CInt(fs.Length))
                fs.Close()
                fs = Nothing
            Catch ex As Exception
                If fs IsNot Nothing Then fs.Close()
                If ShowMessages Then MsgBox("Auf die Konfigurationsdatei konnte nicht zugegriffen werden. Stellen Sie sicher, dass Sie genügend Zugriffsrechte besitzen. Melden Sie sich evt. als Administrator am System an.", MsgBoxStyle.Exclamation, "Zugriff verweigert")
                Return False
            End Try
            'UserName dekodieren
            Dim sepLength As Integer = 0
            Dim LastStartpoint As Integer
            Dim tmp3 As String = Nothing
            Dim Found As Boolean = False
            ' The header is matched as UTF-16 bytes because the bytes after it are raw data and
            ' cannot be decoded as text as a whole.
            Dim ToB() As Byte = System.Text.Encoding.Unicode.GetBytes(Sep3)
            For i As Integer = LBound(data) To UBound(data)
                If data(i) = ToB(0) Then
                    Dim IsSep As Boolean = True
                    For x As Integer = 1 To UBound(ToB)
                        If i + x > UBound(data) OrElse data(i + x) <> ToB(x) Then
                            IsSep = False
                            Exit For
                        End If
                    Next
                    If IsSep Then
                        sepLength += 1
                        ' The first two matches end the user name and password fields, and the
                        ' third ends the header. LastStartpoint then points at the first blob
                        ' byte, and tmp holds bytes 0 to i-1, which is the header without that
                        ' separator.
                        If sepLength >= 3 Then
                            LastStartpoint = i + ToB.Length
                            Dim tmp(i - 1) As Byte
                            Array.Copy(data, 0, tmp, 0, tmp.Length)
                            tmp3 = System.Text.Encoding.Unicode.GetString(tmp)
                            Found = True
                            Exit For
                        End If
                    End If
                End If
            Next
            ' Without a third separator the data is not in this layout, and nothing has been
            ' changed yet.
            If Found = False Then Return False

            Dim Ba2() As String = Split(tmp3, Sep3)
            If Ba2.Length < 3 Then Return False
            'Benutzerdaten ablegen
            UserName = SolbeLio.CommTeaching.Data.Encryption.DecypherBytesToString(Convert.FromBase64String(Ba2(0)))
            UserPassword = SolbeLio.CommTeaching.Data.Encryption.DecypherBytesToString(Convert.FromBase64String(Ba2(1)))
            'Daten auslesen
            Dim PartsText As String = Ba2(2)
            If PartsText <> "" Then
                Dim Parts() As String = Split(PartsText, Sep2)
                'Config-Daten importieren
                For I As Integer = 0 To (UBound(Parts) - 1)
                    Dim tPart() As String = Split(Parts(I), Sep1)
                    If tPart.Length < 4 Then Return False
                    'teil importieren
                    Dim Size As Integer = Integer.Parse(tPart(2), System.Globalization.NumberFormatInfo.InvariantInfo)
                    Dim Start As Integer = Integer.Parse(tPart(3), System.Globalization.NumberFormatInfo.InvariantInfo)
                    ' An empty blob is written with its end equal to start - 1, which this check
                    ' allows. Example: a 4-byte blob at offset 10 has the fields 10 and 13, so
                    ' RealLength is 3, tByte has 4 elements, and bytes LastStartpoint+10 to
                    ' LastStartpoint+13 are copied.
                    If Size < 0 OrElse Start < Size - 1 OrElse Start >= data.Length - LastStartpoint Then Return False
                    Dim RealLength As Integer = Start - Size
                    Dim tByte(RealLength) As Byte
                    Array.Copy(data, LastStartpoint + Size, tByte, 0, RealLength + 1)
                    ' Entries are merged into the current configuration, so sections and objects
                    ' already in memory but absent from the file stay in place.
                    AddConfigPart(tPart(0), tPart(1), tByte)
                Next
            End If
            LastLoadedPath = Path
            ' The flag is cleared only after the loop, because the UserPassword setter and
            ' AddConfigPart set it during loading.
            _HasChanged = False
            Return True
        End Function
        Public ReadOnly Property HasChanged() As Boolean
            Get
                Return _HasChanged
            End Get
        End Property

        Public Function SaveToFile(ByVal Path As String) As Boolean
            Return SaveToFile(Path, False)
        End Function

        Public Function SaveToFile(ByVal Path As String, ByVal ShowMessages As Boolean) As Boolean
            'A) Ablageort erstellen
            'B) Daten exportieren
            If UserName Is Nothing Then UserName = ""
            ' Nothing is replaced by an empty string before the names are encoded into the header.
            If UserPassword Is Nothing Then UserPassword = ""
            ' The cipher bytes are kept as Base64: read as UTF-16 text, many of them would not
            ' survive the round trip through the file.
            Dim LaenS As String = Convert.ToBase64String(SolbeLio.CommTeaching.Data.Encryption.EncypherStringToBytes(UserName)) & Sep3 & Convert.ToBase64String(SolbeLio.CommTeaching.Data.Encryption.EncypherStringToBytes(UserPassword)) & Sep3
            Dim Start, myEnd, Size As Integer
            Dim idEntry As DictionaryEntry
            Dim otherEntry As DictionaryEntry
            'Gesamtlänge der Daten feststellen
            For Each idEntry In Configuration
                ' This first pass only adds up the blob lengths, so the data block can be
                ' allocated once.
                For Each otherEntry In CType(idEntry.Value, SortedList)
                    Size += CType(otherEntry.Value, Byte()).Length
                Next
            Next
            Dim byt(Size - 1) As Byte
            'Basisdaten etc.
            For Each idEntry In Configuration
                Dim d1 As String = idEntry.Key.ToString
                For Each otherEntry In CType(idEntry.Value, SortedList)
                    Dim Data() As Byte = CType(otherEntry.Value, Byte())
                    'Daten
                    myEnd = Start + Data.Length - 1

                    ' Each entry records the section, the object name and the inclusive first and
                    ' last offsets of its blob in the data block. Example: blobs of 3 and 2 bytes
                    ' get 0..2 and 3..4, and an empty blob gets start..start-1.
                    LaenS = LaenS & d1 & Sep1 & otherEntry.Key.ToString & Sep1 & Start.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & Sep1 & myEnd.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & Sep2
                    Data.CopyTo(byt, Start) : Start = myEnd + 1
                Next
            Next
            ' This closing Sep3 is the third occurrence that LoadFromFile searches for.
            LaenS &= Sep3
            'Userdaten-Teil speichern
            Dim tByte() As Byte = System.Text.Encoding.Unicode.GetBytes(LaenS)
            'Ablageort erstellen
            Try
                Dim di As New System.IO.DirectoryInfo(New System.IO.FileInfo(Path).DirectoryName)
                If di.Exists = False Then
                    di.Create()
                End If
            Catch ex As Exception
                If ShowMessages Then MsgBox("Das Konfigurationsverzeichnis kann nicht erstellt werden.", MsgBoxStyle.Exclamation, "Verzeichnis konnte nicht erstellt werden.")
                Return False
            End Try
            Dim fs As System.IO.FileStream = Nothing
            Try
                fs = New System.IO.FileStream(Path, System.IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                ' OpenOrCreate keeps an existing file's length, so SetLength cuts off bytes left
                ' over from a longer earlier file.
                fs.SetLength(tByte.Length + byt.Length)
                fs.Write(tByte, 0, tByte.Length)
                If byt.Length > 0 Then fs.Write(byt, 0, byt.Length)
                fs.Flush()
                fs.Close()
            Catch ex As Exception
                If fs IsNot Nothing Then
                    Try
                        fs.Close()
                    Catch
                    End Try
                End If
                If ShowMessages Then MsgBox("Auf die Konfigurationsdatei konnte nicht zugegriffen werden. Stellen Sie sicher, dass Sie genügend Zugriffsrechte besitzen. Melden Sie sich evt. als Administrator am System an.", MsgBoxStyle.Exclamation, "Zugriff verweigert")
                Return False
            End Try
            ' The flag is cleared only after the whole write has succeeded.
            _HasChanged = False
            Return True
        End Function

        ''' <summary>
        ''' Inserts or replaces a blob. It sets the change flag when the section or object is new or
        ''' when the bytes differ, and the byte comparison runs only while the flag is still clear.
        ''' The array is stored as passed, not copied.
        ''' </summary>
        Public Sub AddConfigPart(ByVal Name As String, ByVal ObjName As String, ByVal Data As Byte())
            'Anzeigen, dass sich etwas verändert hat
            If Configuration.Contains(Name) Then
                If CType(Configuration(Name), SortedList).Contains(ObjName) Then
                    If _HasChanged = False Then
                        'Prüfung wird nur durchgeführt, wenn noch nichts verändert wurde
                        Dim bb As Byte() = CType(CType(Configuration(Name), SortedList)(ObjName), Byte())
                        If bb.Length = Data.Length Then
                            For I As Integer = 0 To bb.Length - 1
                                If bb(I) <> Data(I) Then
                                    _HasChanged = True
                                    Exit For
                                End If
                            Next
                        Else
                            _HasChanged = True
                        End If
                    End If
                    CType(Configuration(Name), SortedList)(ObjName) = Data
                Else
                    _HasChanged = True
                    CType(Configuration(Name), SortedList).Add(ObjName, Data)
                End If
            Else
                _HasChanged = True
                Dim ins As New SortedList
                Configuration.Add(Name, ins)
                ins.Add(ObjName, Data)
            End If
        End Sub

        ''' <summary>
        ''' Only the object entry is removed, and its section's list stays, possibly empty. An empty
        ''' section writes no header entries, so after the next save and load it is gone.
        ''' </summary>
        Public Sub RemoveConfigPart(ByVal Name As String, ByVal ObjName As String)
            If Configuration.Contains(Name) Then
                If CType(Configuration(Name), SortedList).Contains(ObjName) Then
                    CType(Configuration(Name), SortedList).Remove(ObjName)
                    _HasChanged = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the stored array itself, so changing its bytes alters the configuration without
        ''' setting HasChanged. Returns Nothing when either key is missing.
        ''' </summary>
        Public Function GetConfigPart(ByVal Name As String, ByVal ObjName As String) As Byte()
            If Configuration.Contains(Name) Then
                If CType(Configuration(Name), SortedList).Contains(ObjName) Then
                    Return CType(CType(Configuration(Name), SortedList)(ObjName), Byte())
                End If
            End If
            Return Nothing
        End Function
    End Class
End Namespace
