Imports System.IO
Imports SolbeLio.CommTeaching.Extensions

Namespace PermissionManagement
    Public Enum EntryType
        Link
        Folder
    End Enum

    ''' <summary>
    ''' One folder of a Start menu: its links and subfolders as StartmenuEntry items, read from disk
    ''' (ScanSubDirs) or from text (FromString: the items' text joined by "|" at the outer level).
    ''' Entries are known by their path below the menu ("Zubehör\Editor"). A hidden entry is hidden
    ''' on disk with the Hidden attribute (ApplyPolicy) until FreeSubDirs shows it again.
    ''' </summary>
    Public NotInheritable Class StartmenuFolder
        Public Delegate Sub FileAllowedHandler(ByVal Entry As StartmenuEntry, ByVal File As FileInfo)

        Private _Path As String
        Private _Items As ArrayList

        Public Sub New()
            Me.New("")
        End Sub

        Public Sub New(ByVal Path As String)
            _Path = Path
        End Sub

        ''' <summary>
        ''' The entries; Nothing until the folder was scanned or read.
        ''' </summary>
        Public ReadOnly Property Items() As ArrayList
            Get
                Return _Items
            End Get
        End Property

        Public Sub ScanSubDirs(ByVal CheckAvailability As Boolean, ByVal DontHash As Boolean)
            ScanSubDirs(_Path, CheckAvailability, DontHash)
        End Sub

        ''' <summary>
        ''' Reads the folder at Path with its subfolders. With CheckAvailability links whose program
        ''' does not exist are left out; unless DontHash each link carries the MD5 hash of its program.
        ''' </summary>
        Public Sub ScanSubDirs(ByVal Path As String, ByVal CheckAvailability As Boolean, ByVal DontHash As Boolean)
            _Path = Path
            _Items = New ArrayList
            If Path = "" OrElse Not Directory.Exists(Path) Then Exit Sub
            For Each SubDir As DirectoryInfo In New DirectoryInfo(Path).GetDirectories()
                Dim SubFolder As New StartmenuFolder
                SubFolder.ScanSubDirs(SubDir.FullName, CheckAvailability, DontHash)
                _Items.Add(New StartmenuEntry(SubDir.Name, "", "", False, EntryType.Folder, SubFolder))
            Next
            For Each Link As FileInfo In New DirectoryInfo(Path).GetFiles("*.lnk")
                Dim WorkingDirectory As String = "", Args As String = ""
                Dim Target As String = PermissionManagementPlugin.GetLinkExecutable(Link.FullName, WorkingDirectory, Args)
                Dim Exists As Boolean = Target IsNot Nothing AndAlso File.Exists(Target)
                If CheckAvailability AndAlso Not Exists Then Continue For
                Dim Hash As String = ""
                If Not DontHash AndAlso Exists Then Hash = MD5Hasher.Hash(Target)
                _Items.Add(New StartmenuEntry(IO.Path.GetFileNameWithoutExtension(Link.Name), IO.Path.GetFileName(Target), Hash, False, EntryType.Link, Nothing))
            Next
        End Sub

        ''' <summary>
        ''' Both menus in one: entries of B that A lacks (same name and type) are added, folders of
        ''' both are merged.
        ''' </summary>
        Public Shared Function Merge(ByVal A As StartmenuFolder, ByVal B As StartmenuFolder) As StartmenuFolder
            Dim Result As New StartmenuFolder(A._Path)
            Result._Items = New ArrayList
            For Each Source As StartmenuFolder In New StartmenuFolder() {A, B}
                If Source._Items Is Nothing Then Continue For
                For Each Entry As StartmenuEntry In Source._Items
                    Dim Found As StartmenuEntry = Result.Find(Entry.Name, Entry.Type)
                    If Found Is Nothing Then
                        Result._Items.Add(Entry)
                    ElseIf Entry.Type = EntryType.Folder Then
                        Result._Items(Result._Items.IndexOf(Found)) = New StartmenuEntry(Found.Name, Found.FileName, Found.Hash, Found.Hide, EntryType.Folder, Merge(Found.SubFolder, Entry.SubFolder))
                    End If
                Next
            Next
            Return Result
        End Function

        Private Function Find(ByVal Name As String, ByVal Type As EntryType) As StartmenuEntry
            For Each Entry As StartmenuEntry In _Items
                If Entry.Type = Type AndAlso String.Equals(Entry.Name, Name, StringComparison.OrdinalIgnoreCase) Then Return Entry
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Collects the paths of the hidden entries into DontSave and those of the shown ones into
        ''' Names.
        ''' </summary>
        Public Shared Sub FillInNames(ByVal Root As StartmenuFolder, ByVal DontSave As ArrayList, ByVal Names As ArrayList)
            FillInNames(Root, DontSave, Names, "")
        End Sub

        Private Shared Sub FillInNames(ByVal Root As StartmenuFolder, ByVal DontSave As ArrayList, ByVal Names As ArrayList, ByVal Prefix As String)
            If Root Is Nothing OrElse Root._Items Is Nothing Then Exit Sub
            For Each Entry As StartmenuEntry In Root._Items
                If Entry.Hide Then DontSave.Add(Prefix & Entry.Name) Else Names.Add(Prefix & Entry.Name)
                If Entry.Type = EntryType.Folder Then FillInNames(Entry.SubFolder, DontSave, Names, Prefix & Entry.Name & "\")
            Next
        End Sub

        ''' <summary>
        ''' The hashes of all links, each with whether it may run (not hidden), in the same order.
        ''' </summary>
        Public Shared Sub FillInHashes(ByVal Root As StartmenuFolder, ByVal Hashes As ArrayList, ByVal AllowedBooleans As ArrayList)
            If Root Is Nothing OrElse Root._Items Is Nothing Then Exit Sub
            For Each Entry As StartmenuEntry In Root._Items
                If Entry.Type = EntryType.Folder Then
                    FillInHashes(Entry.SubFolder, Hashes, AllowedBooleans)
                ElseIf Entry.Hash <> "" Then
                    Hashes.Add(Entry.Hash)
                    AllowedBooleans.Add(Not Entry.Hide)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Applies a set to this scanned folder: entries named in Names are allowed, those in
        ''' DontSave are not, others only with AllowUnlisted. Entries not allowed are hidden (or, with
        ''' Delete, deleted); Allowed is called for each allowed link. With Recursive the subfolders of
        ''' allowed folders are treated the same way.
        ''' </summary>
        Public Sub ApplyPolicy(ByVal DontSave As ArrayList, ByVal Names As ArrayList, ByVal AllowUnlisted As Boolean, ByVal Recursive As Boolean, ByVal Delete As Boolean, ByVal Allowed As FileAllowedHandler)
            ApplyPolicy(DontSave, Names, AllowUnlisted, Recursive, Delete, Allowed, "")
        End Sub

        Private Sub ApplyPolicy(ByVal DontSave As ArrayList, ByVal Names As ArrayList, ByVal AllowUnlisted As Boolean, ByVal Recursive As Boolean, ByVal Delete As Boolean, ByVal Allowed As FileAllowedHandler, ByVal Prefix As String)
            If _Items Is Nothing Then Exit Sub
            For Each Entry As StartmenuEntry In _Items
                Dim RelativeName As String = Prefix & Entry.Name
                Dim Permitted As Boolean = Names.Contains(RelativeName) OrElse (AllowUnlisted AndAlso Not DontSave.Contains(RelativeName))
                If Entry.Type = EntryType.Folder Then
                    Dim Folder As New DirectoryInfo(Path.Combine(_Path, Entry.Name))
                    If Not Permitted Then
                        If Delete Then Folder.Delete(True) Else Folder.Attributes = Folder.Attributes Or FileAttributes.Hidden
                    ElseIf Recursive Then
                        Entry.SubFolder.ApplyPolicy(DontSave, Names, AllowUnlisted, Recursive, Delete, Allowed, RelativeName & "\")
                    End If
                Else
                    Dim Link As New FileInfo(Path.Combine(_Path, Entry.Name & ".lnk"))
                    If Permitted Then
                        If Allowed IsNot Nothing Then Allowed(Entry, Link)
                    ElseIf Delete Then
                        Link.Delete()
                    Else
                        Link.Attributes = Link.Attributes Or FileAttributes.Hidden
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Shows every link and folder below this folder's path again.
        ''' </summary>
        Public Sub FreeSubDirs()
            If _Path = "" OrElse Not Directory.Exists(_Path) Then Exit Sub
            Dim Folder As New DirectoryInfo(_Path)
            For Each Item As FileSystemInfo In Folder.GetDirectories("*", SearchOption.AllDirectories)
                Item.Attributes = Item.Attributes And Not FileAttributes.Hidden
            Next
            For Each Item As FileSystemInfo In Folder.GetFiles("*.lnk", SearchOption.AllDirectories)
                Item.Attributes = Item.Attributes And Not FileAttributes.Hidden
            Next
        End Sub

        Public Overloads Function toString() As String
            If _Items Is Nothing Then Return ""
            Dim Parts(_Items.Count - 1) As String
            For i As Integer = 0 To _Items.Count - 1
                Parts(i) = CType(_Items(i), StartmenuEntry).toString
            Next
            Return String.Join("|", Parts)
        End Function

        Public Shared Function FromString(ByVal Text As String) As StartmenuFolder
            Dim Result As New StartmenuFolder
            Result._Items = New ArrayList
            Dim Depth, Start As Integer
            For i As Integer = 0 To Text.Length
                If i = Text.Length OrElse (Text(i) = "|"c AndAlso Depth = 0) Then
                    If i > Start Then Result._Items.Add(StartmenuEntry.FromString(Text.Substring(Start, i - Start)))
                    Start = i + 1
                ElseIf Text(i) = "{"c Then
                    Depth += 1
                ElseIf Text(i) = "}"c Then
                    Depth -= 1
                End If
            Next
            Return Result
        End Function
    End Class
End Namespace
