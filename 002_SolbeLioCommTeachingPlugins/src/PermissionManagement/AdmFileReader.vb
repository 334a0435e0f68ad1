' Parses policy-template text into a PolicyCollection. LoadFromFile reads the whole file and
' passes the bytes to LoadFromBuffer, which decodes them, cuts out the CLASS MACHINE sections,
' builds a lookup from the [strings] entries and then calls CollectCategory. CollectCategory walks
' CATEGORY blocks with FindBlock and FindFirstBeforeSecond, recursing into nested categories and
' handing each POLICY block to GetPolicy, which turns it into a Policy. The instance field KeyName
' and the shared ImportHash carry state across these calls. The shared FindNode and GetOrAddNode
' helpers build backslash-separated paths in a tree list, and the parser does not call them.
Imports System.Text
Imports SolbeLio.CommTeaching.Data
Imports System.IO
Imports System.Collections.Generic
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace PermissionManagement
    Public Class AdmFileReader
        Private _File As String
        ''' <summary>
        ''' Counter behind GetNextHash; it starts at 0 and this class never resets it.
        ''' </summary>
        Private NextHash As Integer
        Private _PolicyCollection As PolicyCollection

        ''' <summary>
        ''' The trailing space in the start keywords keeps them from matching inside END CATEGORY
        ''' and END POLICY lines when such a line ends right after the keyword.
        ''' </summary>
        Const CatText As String = "CATEGORY "
        Const EndCatText As String = "END CATEGORY"
        Const PolText As String = "POLICY "
        Const EndPolText As String = "END POLICY"
        ''' <summary>
        ''' Key of the category being parsed. It is kept across categories and recursion levels, so
        ''' a category without its own KEYNAME inherits the one parsed last.
        ''' </summary>
        Private KeyName As String
        ''' <summary>
        ''' Shared by all readers. LoadFromBuffer sets it to 0, and GetPolicy stamps its value into
        ''' every Policy it builds.
        ''' </summary>
        Private Shared ImportHash As Integer

        Public Sub New(ByVal File As String)
            _File = File
        End Sub

        ''' <summary>
        ''' Reads the whole file into memory and parses it; a missing file makes the FileStream
        ''' constructor throw.
        ''' </summary>
        Public Sub LoadFromFile()
            Dim Outp As FileStream = New FileStream(_File, FileMode.Open, FileAccess.Read)
            Dim B(Outp.Length - 1) As Byte
            Outp.Read(B, 0, B.Length)
            Outp.Close()
            LoadFromBuffer(B)
        End Sub

        ''' <summary>
        ''' Post-increment: the first call returns 0, then 1, 2 and so on.
        ''' </summary>
        Public Function GetNextHash() As Integer
            NextHash += 1
            Return NextHash - 1
        End Function

        ''' <summary>
        ''' Replaces PolicyCollection with a newly parsed collection, and throws a plain Exception
        ''' when the text has no [strings] section.
        ''' </summary>
        Public Sub LoadFromBuffer(ByVal B() As Byte)
            Dim Encoding As Encoding
            ' The bytes 255, 254 at the start are the UTF-16 little-endian byte-order mark. With
            ' them and a zero at byte 3, the text is read as UTF-16; otherwise the system default
            ' encoding is used.
            If B.Length > 4 AndAlso B(0) = 255 AndAlso B(1) = 254 AndAlso B(3) = 0 Then
                Encoding = System.Text.Encoding.Unicode
            Else
                Encoding = System.Text.Encoding.Default
            End If

            ' Tabs are dropped so that the keyword searches and the fixed offsets used later see
            ' no indentation.
            Dim Text As String = Encoding.GetString(B).Replace(vbTab, "")
            Dim UserClass As Integer = Text.IndexOf("CLASS MACHINE")
            Dim UserClassStart As Integer = Text.IndexOf("CLASS USER")
            If UserClassStart = -1 Then UserClassStart = Text.IndexOf("[strings]")

            ' Removes each span from CLASS MACHINE up to the next CLASS USER, or up to [strings]
            ' when no CLASS USER follows, so only user-class content reaches the parser. Example:
            ' "CLASS USER a CLASS MACHINE m CLASS USER u [strings]" first takes the Else branch,
            ' which moves UserClassStart to the second CLASS USER. It then removes "CLASS MACHINE
            ' m ", and the loop ends once no CLASS MACHINE is left.
            While UserClass > -1 AndAlso UserClassStart > -1
                If UserClass < UserClassStart Then
                    Text = Text.Remove(UserClass, UserClassStart - UserClass)

                    If (UserClass + 1 = Text.Length) OrElse (UserClassStart + 1 = Text.Length) Then Exit While

                    UserClass = Text.IndexOf("CLASS MACHINE")
                    UserClassStart = Text.IndexOf("CLASS USER")
                    If UserClassStart = -1 Then UserClassStart = Text.IndexOf("[strings]")
                Else
                    If UserClassStart + 1 = Text.Length Then Exit While
                    ' A CLASS MACHINE that comes after the current CLASS USER has its end marker
                    ' further on, so the search moves to the next CLASS USER.
                    UserClassStart = Text.IndexOf("CLASS USER", UserClassStart + 1)
                    If UserClassStart = -1 Then UserClassStart = Text.IndexOf("[strings]")
                End If
            End While

            Dim Collection As New PolicyCollection(4, "Importierte Vorlage")

            Dim StringText As String = Text
            Dim StringStart As Integer = StringText.IndexOf("[strings]")
            ' Everything from [strings] onward is scanned for key=value lines; lines without "="
            ' are skipped.
            If StringStart > -1 Then StringText = StringText.Substring(StringStart) Else Throw New Exception
            Dim StringDic As New UnsortedDictionary
            Dim Line() As String = Split(StringText, vbCrLf)
            Dim DefPos As Integer
            Dim StringKey As String
            Dim StringValue As String

            For Each Ln As String In Line
                DefPos = Ln.IndexOf("=")
                If DefPos > -1 Then
                    ' Keys lose surrounding quotes, spaces and NUL characters, and values lose
                    ' spaces, NULs and one pair of enclosing quotes. Example: 'Net = "Network"'
                    ' gives key Net and value Network.
                    StringKey = Ln.Substring(0, DefPos).Trim(ControlChars.NullChar, """"c, " "c)
                    StringValue = Ln.Substring(DefPos + 1, Ln.Length - DefPos - 1).Trim(ControlChars.NullChar, " "c)
                    If StringValue.StartsWith("""") AndAlso StringValue.EndsWith("""") Then
                        StringValue = StringValue.Substring(1, StringValue.Length - 2)
                    End If
                    ' UnsortedDictionary lowercases keys, so a repeated key, even one in a
                    ' different case, makes Add throw.
                    StringDic.Add(StringKey, StringValue)
                End If
            Next
            ' Reset before parsing, so every Policy built from this buffer gets 0 as its Hash.
            ImportHash = 0
            ' Passing Nothing as the parent name gives top-level categories no path prefix.
            CollectCategory(Text, Collection, StringDic, Nothing)
            _PolicyCollection = Collection
        End Sub

        Public ReadOnly Property PolicyCollection() As PolicyCollection
            Get
                Return _PolicyCollection
            End Get
        End Property

        ''' <summary>
        ''' Returns the index of Text in Dic, appending Text first when it is absent. ArrayList.Add
        ''' returns the new index, so a new entry gets the Count from before the call.
        ''' </summary>
        Public Function GetAndFind(ByVal Dic As ArrayList, ByVal Text As String) As Integer
            If Dic.Contains(Text) Then
                Return Dic.IndexOf(Text)
            Else
                Return Dic.Add(Text)
            End If
        End Function

        ''' <summary>
        ''' Walks the backslash-separated path below Root and creates any missing nodes. "A\B"
        ''' returns child B of child A, reusing both if they already exist.
        ''' </summary>
        Public Shared Function FindNode(ByVal Category As String, ByVal Root As TreeListViewItem) As TreeListViewItem
            Dim Sections() As String = Split(Category, "\")
            Dim CurrentNode As TreeListViewItem = Root
            For Each Section As String In Sections
                CurrentNode = GetOrAddNode(Section, CurrentNode)
            Next
            Return CurrentNode
        End Function

        ''' <summary>
        ''' Same walk as the item overload, but it starts from a collection and descends through
        ''' each found node's Items.
        ''' </summary>
        Public Shared Function FindNode(ByVal Category As String, ByVal Root As TreeListViewItemCollection) As TreeListViewItem
            Dim Sections() As String = Split(Category, "\")
            Dim CurrentCollection As TreeListViewItemCollection = Root
            Dim CurrentNode As TreeListViewItem
            For Each Section As String In Sections
                CurrentNode = GetOrAddNode(Section, CurrentCollection)
                CurrentCollection = CurrentNode.Items
            Next
            Return CurrentNode
        End Function

        ''' <summary>
        ''' Matches children by exact, case-sensitive Text and returns the first match; it adds a
        ''' new child only when none matches.
        ''' </summary>
        Public Shared Function GetOrAddNode(ByVal Category As String, ByVal Root As TreeListViewItem) As TreeListViewItem
            For Each o As TreeListViewItem In Root.Items
                If o.Text = Category Then
                    Return o
                End If
            Next
            Return Root.Items.Add(Category)
        End Function

        Public Shared Function GetOrAddNode(ByVal Category As String, ByVal Root As TreeListViewItemCollection) As TreeListViewItem
            For Each o As TreeListViewItem In Root
                If o.Text = Category Then
                    Return o
                End If
            Next
            Return Root.Add(Category, 0)
        End Function

        ''' <summary>
        ''' Returns the text from the first Starter at or after StartAt through the Trailer that
        ''' balances it, counting nested pairs, and moves StartAt just past that Trailer. Example:
        ''' "CATEGORY A .. CATEGORY B .. END CATEGORY .. END CATEGORY" counts two starts and then
        ''' two ends, and returns the whole span.
        ''' </summary>
        Public Function FindBlock(ByVal Text As String, ByVal Starter As String, ByVal Trailer As String, ByRef StartAt As Integer) As String
            Dim StartBlock As Integer = -1
            Dim NextStart As Integer = StartAt
            Dim NextEnd As Integer = StartAt
            Dim Started As Integer
            Dim Ends As Integer
            Do
                NextStart = Text.IndexOf(Starter, NextStart)
                NextEnd = Text.IndexOf(Trailer, NextEnd)

                ' Starter and Trailer begin with different text, so the two positions can be equal
                ' only when neither keyword was found.
                If NextStart = NextEnd Then Return Nothing

                ' A Starter that comes first, or one that appears after the last Trailer, opens a
                ' level; both searches then resume after it.
                If (NextEnd > NextStart AndAlso NextStart > -1) OrElse NextEnd = -1 Then
                    Started += 1
                    If StartBlock = -1 Then StartBlock = NextStart
                    NextStart += Starter.Length
                    NextEnd = NextStart

                ElseIf NextStart > NextEnd OrElse NextStart = -1 Then
                    Ends += 1
                    NextEnd += Trailer.Length
                    NextStart = NextEnd
                End If
            Loop Until Started = Ends

            ' Points the caller just past the closing Trailer, so its next call finds the
            ' following sibling block.
            StartAt = NextStart
            Return Text.Substring(StartBlock, NextStart - StartBlock)
        End Function

        ''' <summary>
        ''' Trailers found before the next Starter are stepped over. The result is the position of
        ''' the next Starter at or after StartAt, or -1 once neither keyword is left.
        ''' </summary>
        Public Function FindFirstBeforeSecond(ByVal Text As String, ByVal Starter As String, ByVal Trailer As String, ByVal StartAt As Integer) As Integer
            Dim NextStart As Integer = StartAt
            Dim NextEnd As Integer = StartAt

            Do
                NextStart = Text.IndexOf(Starter, NextStart)
                NextEnd = Text.IndexOf(Trailer, NextEnd)

                If NextStart = NextEnd Then Return -1

                If (NextEnd > NextStart AndAlso NextStart > -1) OrElse NextEnd = -1 Then
                    Return NextStart

                ElseIf NextStart > NextEnd OrElse NextStart = -1 Then
                    NextEnd += Trailer.Length
                    NextStart = NextEnd
                End If
            Loop
        End Function

        ''' <summary>
        ''' Adds the policies found in the CATEGORY blocks of Text to Collection, naming each with
        ''' the backslash path of its enclosing categories. CategoryName is the parent path, or
        ''' Nothing at the top level.
        ''' </summary>
        Public Sub CollectCategory(ByVal Text As String, ByVal Collection As PolicyCollection, ByVal Dictionary As UnsortedDictionary, ByVal CategoryName As String)
            Dim Category As Integer = 0
            Dim CategoryBlock As String
            ' Category is the search position, which FindBlock moves past each consumed block; the
            ' loop ends when no further block is found.
            Do While Category > -1
                CategoryBlock = FindBlock(Text, CatText, EndCatText, Category)
                If CategoryBlock Is Nothing Then Exit Do

                Dim CatName As String
                ' Offset 8 is the length of "CATEGORY", so the name is the rest of the block's
                ' first line.
                CatName = CategoryBlock.Substring(8, CategoryBlock.IndexOf(vbCrLf) - 8).Trim
                ' A "!!" prefix names an entry in the [strings] lookup; an unknown name is kept
                ' without the prefix.
                If CatName.StartsWith("!!") Then
                    CatName = CatName.Substring(2)
                    If Dictionary.Contains(CatName) Then CatName = Dictionary.Item(CatName)
                End If

                ' Example: parent "System" and name "Net" give "System\Net".
                If CategoryName IsNot Nothing Then CatName = CategoryName & "\" & CatName

                Dim KeyStart As Integer = CategoryBlock.IndexOf("KEYNAME ")
                ' When this block has no KEYNAME and none was seen before, parsing at this level
                ' stops, so later sibling categories are skipped as well.
                If KeyStart = -1 AndAlso KeyName Is Nothing Then Exit Do

                If KeyStart > -1 Then
                    ' Offset 8 is the length of "KEYNAME "; the value runs to the end of its line,
                    ' with surrounding quotes removed.
                    KeyName = CategoryBlock.Substring(KeyStart + 8, CategoryBlock.IndexOf(vbCrLf, KeyStart + 1) - KeyStart - 8).Trim.Trim(Chr(34))
                    If KeyName.StartsWith("!!") Then
                        KeyName = KeyName.Substring(2)
                        If Dictionary.Contains(KeyName) Then KeyName = Dictionary.Item(KeyName)
                    End If
                End If

                ' Starting at 1 skips the block's own CATEGORY keyword at position 0.
                Dim FirstPol As Integer = 1
                Dim FirstCat As Integer = 1

                Dim PolicyBlock As String
                Dim CategoryBlock2 As String
                Dim Policy As Policy

                ' Takes policies and nested categories in the order they appear. Whichever starts
                ' first is consumed and the other search restarts after it, so policies inside a
                ' nested category are not also added at this level.
                Do
                    If FirstPol > -1 Then FirstPol = FindFirstBeforeSecond(CategoryBlock, PolText, EndPolText, FirstPol)
                    If FirstCat > -1 Then FirstCat = FindFirstBeforeSecond(CategoryBlock, CatText, EndCatText, FirstCat)
                    If FirstPol = FirstCat Then Exit Do
                    If (FirstCat > FirstPol AndAlso FirstPol > -1) OrElse FirstCat = -1 Then
                        PolicyBlock = FindBlock(CategoryBlock, PolText, EndPolText, FirstPol)
                        If PolicyBlock Is Nothing Then Exit Do

                        Policy = GetPolicy(PolicyBlock, Dictionary, CatName, KeyName)
                        If Policy IsNot Nothing Then Collection.Add(Policy)
                        ' Resumes the category search after the policy just consumed.
                        FirstCat = FirstPol
                    ElseIf FirstPol > FirstCat OrElse FirstPol = -1 Then
                        CategoryBlock2 = FindBlock(CategoryBlock, CatText, EndCatText, FirstCat)
                        If CategoryBlock2 Is Nothing Then Exit Do
                        ' The recursion parses the nested block with this category's path as its
                        ' parent; any KeyName set there stays set when control returns.
                        CollectCategory(CategoryBlock2, Collection, Dictionary, CatName)
                        ' Resumes the policy search after the nested category.
                        FirstPol = FirstCat
                    End If
                Loop
            Loop
        End Sub

        ''' <summary>
        ''' Builds a Policy from one POLICY block, using BlockName as its category and BlockKey as
        ''' its key unless the block has its own KEYNAME. It returns Nothing for text containing
        ''' PART or lacking VALUENAME.
        ''' </summary>
        Public Function GetPolicy(ByVal PolicyText As String, ByVal Dictionary As UnsortedDictionary, ByVal BlockName As String, ByVal BlockKey As String) As Policy
            ' Collapsing runs of spaces lets the " KEYWORD " searches below find keywords
            ' separated by single spaces.
            Do While PolicyText.IndexOf("  ") > -1
                PolicyText = PolicyText.Replace("  ", " ")
            Loop

            Dim NextStart As Integer

            Dim Key As Integer
            Dim Start As Integer
            Dim NextEntry As Integer
            If PolicyText.IndexOf("PART") > -1 Then
                Return Nothing
            Else
                ' Positions in this array are fixed: index 3 is VALUENAME and 4 and 5 are VALUEON
                ' and VALUEOFF. Result holds the default value for each position.
                Dim FooBlock() As String = {"POLICY", "SUPPORTED", "EXPLAIN", "VALUENAME", "VALUEON", "VALUEOFF", "KEYNAME"}
                Dim Result() As String = {"", "", "", Nothing, "1", "0", BlockKey}
                Dim ResultBlock As String

                ' Find ResultBlocks (ValueName & Co) by Searching FooBlock
                For Key = 0 To FooBlock.Length - 1
                    ' Only the first occurrence of each keyword counts; for POLICY, that is the
                    ' opening line.
                    Start = PolicyText.IndexOf(FooBlock(Key))
                    If Start > -1 Then
                        Start += (FooBlock(Key).Length + 1)
                        ' The value ends at the end of its line, or earlier at the nearest "
                        ' KEYWORD " that follows it.
                        NextEntry = PolicyText.IndexOf(vbCrLf, Start)
                        If NextEntry > -1 Then NextStart = NextEntry
                        For Each NextResult As String In FooBlock
                            NextEntry = PolicyText.IndexOf(" " & NextResult & " ", Start)
                            If NextEntry > -1 AndAlso NextEntry < NextStart Then NextStart = NextEntry
                        Next
                        ResultBlock = PolicyText.Substring(Start, NextStart - Start)

                        ' The lookup happens before quote removal; strings-section values were
                        ' already unquoted when they were loaded.
                        If ResultBlock.StartsWith("!!") Then
                            ResultBlock = ResultBlock.Substring(2)
                            If Dictionary.Contains(ResultBlock) Then
                                ResultBlock = Dictionary.Item(ResultBlock)
                            End If
                        End If

                        If ResultBlock.StartsWith("""") AndAlso ResultBlock.EndsWith("""") Then
                            ResultBlock = ResultBlock.Substring(1, ResultBlock.Length - 2)
                        End If

                        ' Example: "VALUEON NUMERIC 2" leaves "2", which parses to ValueOn 2.
                        If Key = 5 OrElse Key = 4 Then
                            If ResultBlock.StartsWith("NUMERIC") Then
                                ResultBlock = ResultBlock.Substring(7).TrimStart()
                            End If
                        End If

                        Result(Key) = ResultBlock
                    End If
                Next

                ' Extract ValueOn/ValueOff
                Dim ValueOn As Integer = 1
                Dim ValueOff As Integer = 0
                ' A value that is not an integer falls back to 1 for on and 0 for off.
                Try
                    ValueOn = Integer.Parse(Result(4))
                Catch ex As Exception
                    ValueOn = 1
                End Try

                Try
                    ValueOff = Integer.Parse(Result(5))
                Catch ex As Exception
                    ValueOff = 0
                End Try

                ' Return
                If Result(3) IsNot Nothing Then
                    ' Result(0) becomes the name, (6) the key, (3) the value name, (1) the
                    ' supported text and (2) the explanation. The category path becomes Category,
                    ' and ImportHash becomes Hash.
                    Return New Policy(Result(0), Result(6), Result(3), Result(1), _
                                      ValueOn, ValueOff, Result(2), BlockName, ImportHash)
                Else
                    Return Nothing
                End If
            End If
        End Function

    End Class


End Namespace
