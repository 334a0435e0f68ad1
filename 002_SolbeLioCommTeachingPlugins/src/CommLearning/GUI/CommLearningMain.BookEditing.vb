' Imports and exports book, lesson and page units in a single file, creates new tree entries, and
' manages the open unit editors of the learning window. Export walks the checked pages of the unit
' tree and packs each page's stored content with the saved book, lesson and page units. It
' compresses each packed page and writes it after a 26-byte Unicode marker and a page count.
' Import reads that format back, matches each page against the tree by book, lesson and page, and
' either overwrites stored content or inserts new nodes. The editor routines keep the sorted
' editor list in step with the tab pages it opened.
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports Communication = SolbeLio.CommTeaching.Engine.Communication
Imports Language = SolbeLio.CommTeaching.Engine.Language
Imports CommBase = SolbeLio.CommTeaching.Plugins.CommBase
Imports System.IO
Imports System.Text
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Engine
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Data
Imports SolbeLio.CommTeaching.Components.BaseForms
Imports SolbeLio.CommTeaching.GUI.Forms
Imports Windows = System.Windows

Namespace CommLearning.GUI

#Region "CommLearningMain"

    Partial Public NotInheritable Class CommLearningMain
        Inherits DockChild
        Implements ICLConnection

#Region "Variables"

#End Region

#Region "Book editing"

        ''' <summary>
        ''' Reads an export file page by page and merges each page into the unit tree and the
        ''' database through Connection.SetToDataBase. The changed tree is applied once with SetRoot
        ''' after the whole file was read. Any exception ends the import with one generic message.
        ''' Pages already stored before the failure stay stored, and SetRoot is not reached.
        ''' </summary>
        Private Sub ImportCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportCmd.Click

            With OpenFileDialog1
                .CheckPathExists = True
                .CheckFileExists = True
                ' The file name box gets a hint text instead of a real name; CheckFileExists
                ' rejects it unless the user picks an existing file.
                .FileName = "(bitte wählen Sie oben eine Datei aus)"
                .Filter = "Lektionen und Bücher (*.elu)|*.elu|Alle Dateien(*.*)|*.*"
                .Title = "Bitte wählen Sie eine Datei aus, die importiert werden soll."

                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim ms As FileStream = Nothing
                    Try
                        ' Opened read-only with FileShare.Read, so other readers can keep the file
                        ' open during the import.
                        ms = New FileStream(.FileName, FileMode.Open, FileAccess.Read, FileShare.Read)

                        ' Dim (25) gives 26 bytes, exactly the UTF-16 form of the 13-character
                        ' marker written by ExportCmd_Click.
                        Dim handshakebuffer(25) As Byte
                        ms.Read(handshakebuffer, 0, handshakebuffer.Length)

                        ' The marker check runs before anything else is read, so a foreign file is
                        ' rejected without touching the tree or the database.
                        If Not System.Text.Encoding.Unicode.GetString(handshakebuffer) = "UnitHandshake" Then
                            MsgBox("Die Datei, welche Sie ausgewählt haben, ist ungültig. Bitte wählen Sie nur Dateien aus, die mit " & CommBase.Localization.CurrentSoftwareName & " erstellt wurden.", MsgBoxStyle.Exclamation, "Ungültige Datei")
                            ms.Close()
                            Exit Sub
                        End If

                        Dim TopPages As Integer
                        Dim PageLen As Integer
                        Dim PageOffset As Integer
                        Dim OriPageBuffer() As Byte
                        Dim UnitLen1 As Integer
                        Dim UnitLen2 As Integer
                        Dim UnitLen3 As Integer
                        Dim HeaderLen As Integer

                        ' Set as soon as any page is added as a new tree node; overwriting an
                        ' existing page leaves it False, because the tree itself does not change
                        ' then.
                        Dim SaveToRoot As Boolean = False

                        Dim Buffer(3) As Byte
                        ' Each length field is a 4-byte Int32 read with BitConverter, so the file
                        ' uses the same byte order as the machine that wrote it.
                        If ms.Read(Buffer, 0, 4) < 4 Then Throw New EndOfStreamException()
                        TopPages = BitConverter.ToInt32(Buffer, 0)

                        ' All new nodes are attached to this root object and written back in one
                        ' step at the end.
                        Dim TreeRoot As ListItem = UnitEditorTreeview.GetRoot

                        ' TopPages counts down once per page record, whether the page was
                        ' overwritten, skipped or added.
                        While TopPages > 0
                            If ms.Read(Buffer, 0, 4) < 4 Then Throw New EndOfStreamException()
                            ' First field of a record is the uncompressed size that export wrote
                            ' before compressing; it is handed to the decompressor.
                            PageLen = BitConverter.ToInt32(Buffer, 0)

                            If ms.Read(Buffer, 0, 4) < 4 Then Throw New EndOfStreamException()
                            ' Second field is the compressed byte count that follows; despite its
                            ' name it is a length, not a position in the file.
                            PageOffset = BitConverter.ToInt32(Buffer, 0)

                            ' Rejects negative sizes and a compressed block longer than the rest
                            ' of the file before any buffer is allocated from these values.
                            If PageLen < 0 OrElse PageOffset < 0 OrElse PageOffset > ms.Length - ms.Position Then
                                Throw New InvalidDataException()
                            End If

                            ' A PageOffset of 0 gives an empty array (upper bound -1); the check
                            ' after decompression then throws.
                            ReDim OriPageBuffer(PageOffset - 1)
                            If ms.Read(OriPageBuffer, 0, OriPageBuffer.Length) < OriPageBuffer.Length Then Throw New EndOfStreamException()

                            ' After this call OriPageBuffer is treated as the decompressed page,
                            ' which is why it is checked again for Nothing and for its minimum
                            ' size.
                            Compression.DecompressByteArray(OriPageBuffer, PageLen)

                            ' Twelve bytes are the three Int32 unit lengths that start every page.
                            If OriPageBuffer Is Nothing OrElse OriPageBuffer.Length < 12 Then Throw New InvalidDataException()

                            ' The three lengths are those of the saved book, lesson and page
                            ' units, which sit at the end of the page after its content.
                            UnitLen1 = BitConverter.ToInt32(OriPageBuffer, 0)
                            UnitLen2 = BitConverter.ToInt32(OriPageBuffer, 4)
                            UnitLen3 = BitConverter.ToInt32(OriPageBuffer, 8)

                            ' The sum is done in Long so that three large Int32 values cannot
                            ' overflow and slip past the bounds check.
                            If UnitLen1 < 0 OrElse UnitLen2 < 0 OrElse UnitLen3 < 0 OrElse CLng(UnitLen1) + CLng(UnitLen2) + CLng(UnitLen3) + 12L > OriPageBuffer.Length Then
                                Throw New InvalidDataException()
                            End If

                            ' The content length is whatever remains. Example: a 500-byte page
                            ' with lengths 10, 20 and 30 gives 500-60-12 = 428 bytes of content at
                            ' offset 12. The book unit starts at 440, the lesson at 450 and the
                            ' page unit at 470.
                            HeaderLen = OriPageBuffer.Length - UnitLen1 - UnitLen2 - UnitLen3 - 12

                            Dim BookHeaderBuffer(UnitLen1 - 1) As Byte
                            Array.Copy(OriPageBuffer, 12 + HeaderLen, BookHeaderBuffer, 0, BookHeaderBuffer.Length)

                            ' Each Unit is rebuilt from its own slice with Restore; the values it
                            ' restores are then used for matching and for naming new nodes.
                            Dim Book As New Unit("", Unit.UnitTypeEnum.Book)
                            Book.Restore(BookHeaderBuffer)

                            Dim LessonHeaderBuffer(UnitLen2 - 1) As Byte
                            Array.Copy(OriPageBuffer, 12 + HeaderLen + UnitLen1, LessonHeaderBuffer, 0, LessonHeaderBuffer.Length)

                            Dim Lesson As New Unit("", Unit.UnitTypeEnum.Book)
                            Lesson.Restore(LessonHeaderBuffer)

                            Dim PageHeaderBuffer(UnitLen3 - 1) As Byte
                            Array.Copy(OriPageBuffer, 12 + HeaderLen + UnitLen1 + UnitLen2, PageHeaderBuffer, 0, PageHeaderBuffer.Length)

                            Dim Page As New Unit("", Unit.UnitTypeEnum.Book)
                            Page.Restore(PageHeaderBuffer)

                            ' ExistBook and ExistLesson steer where a new page is inserted;
                            ' ExistPage means the user was already asked about this page.
                            Dim ExistBook As Boolean = False
                            Dim ExistLesson As Boolean = False
                            Dim ExistPage As Boolean = False
                            Dim PageAdded As Boolean = False

                            ' The tree has three levels below the root: books, their lessons, and
                            ' the lessons' pages, each ListItem holding its Unit in
                            ' ConnectedValue.
                            For Each BookListItem As ListItem In TreeRoot.SubEntries
                                Dim BookOnTree As Unit = CType(BookListItem.ConnectedValue, Unit)
                                If BookOnTree.CompareTo(Book) = 0 Then
                                    ExistBook = True
                                    For Each LessonListItem As ListItem In BookListItem.SubEntries
                                        Dim LessonOnTree As Unit = CType(LessonListItem.ConnectedValue, Unit)
                                        If LessonOnTree.CompareTo(Lesson) = 0 Then
                                            ExistLesson = True
                                            For Each PageListItem As ListItem In LessonListItem.SubEntries
                                                Dim PageOnTree As Unit = CType(PageListItem.ConnectedValue, Unit)
                                                ' A page also counts as present when the database
                                                ' directory and the name match, even if CompareTo
                                                ' does not report equality.
                                                If PageOnTree.CompareTo(Page) = 0 OrElse (PageOnTree.DataBaseDirectory.Equals(Page.DataBaseDirectory) AndAlso PageOnTree.Name = Page.Name) Then
                                                    ExistPage = True

                                                    ' Answering No still leaves ExistPage True, so the
                                                    ' page is skipped entirely and not added as a second
                                                    ' copy.
                                                    If MsgBox("Die Seite """ & Page.Name & """ existiert bereits in der Lektion """ & Lesson.Name & """ im Buch """ & Book.Name & """. Soll sie überschrieben werden?" & vbNewLine & vbNewLine & "(Wenn Sie ""Nein"" wählen, wird die betreffende Seite NICHT importiert.)", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, """" & Page.Name & """ überschreiben?") = MsgBoxResult.Yes Then
                                                        'Update page contents
                                                        PageOnTree.Version = Page.Version

                                                        ' Only the content slice at offset 12 is written;
                                                        ' the existing tree node is reused, so the tree
                                                        ' needs no update here.
                                                        Dim PageOriContentBuffer(HeaderLen - 1) As Byte
                                                        Array.Copy(OriPageBuffer, 12, PageOriContentBuffer, 0, PageOriContentBuffer.Length)
                                                        Connection.SetToDataBase(PageOnTree, PageOriContentBuffer, True)
                                                        RefreshEditor(PageOnTree)

                                                        ' Both answers end the page search; the ExistPage
                                                        ' checks below then unwind the lesson and book
                                                        ' loops.
                                                        Exit For
                                                    Else
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                            If ExistPage Then Exit For
                                        End If
                                    Next
                                    If ExistPage Then Exit For
                                End If
                            Next

                            ' Reached only when no page matched, so the page is new at some level
                            ' of the tree.
                            If Not ExistPage Then
                                SaveToRoot = True
                                ' With a known book, the search is repeated to find the same book
                                ' node again, because the first pass did not keep a reference to
                                ' it.
                                If ExistBook Then
                                    For Each BookListItem As ListItem In TreeRoot.SubEntries
                                        Dim BookOnTree As Unit = CType(BookListItem.ConnectedValue, Unit)
                                        If BookOnTree.CompareTo(Book) = 0 Then
                                            ' ExistLesson was set during the first pass only if a
                                            ' matching lesson was found inside a matching book.
                                            If ExistLesson Then
                                                For Each LessonListItem As ListItem In BookListItem.SubEntries
                                                    Dim LessonOnTree As Unit = CType(LessonListItem.ConnectedValue, Unit)
                                                    If LessonOnTree.CompareTo(Lesson) = 0 Then
                                                        'add new page, lesson exists
                                                        Dim PageNewList As New ListItem(Page.Name, Page, LessonListItem.SubEntries.Count)
                                                        ' Pages use image indices 3 and 2, while books and
                                                        ' lessons use 1 and 0, matching the indices passed
                                                        ' by the New*Menu handlers.
                                                        PageNewList.SelectedImage = 3
                                                        PageNewList.UnSelectedImage = 2
                                                        ' The new node is appended at the end, its index
                                                        ' being the current count, which was also passed to
                                                        ' the ListItem constructor.
                                                        LessonListItem.SubEntries.Add(LessonListItem.SubEntries.Count, PageNewList)

                                                        Dim PageOriContentBuffer(HeaderLen - 1) As Byte
                                                        Array.Copy(OriPageBuffer, 12, PageOriContentBuffer, 0, PageOriContentBuffer.Length)
                                                        Connection.SetToDataBase(Page, PageOriContentBuffer, True)
                                                        ' PageAdded stops the book loop once the page was
                                                        ' placed, so a second book comparing equal does not
                                                        ' receive a copy.
                                                        PageAdded = True
                                                        Exit For
                                                    End If
                                                Next
                                                If PageAdded Then Exit For
                                            Else
                                                'add new lesson, page does not exist
                                                Dim LessonNewList As New ListItem(Lesson.Name, Lesson, BookListItem.SubEntries.Count)
                                                LessonNewList.SelectedImage = 1
                                                LessonNewList.UnSelectedImage = 0
                                                ' The lesson node is created first so the page can
                                                ' be placed inside it; both get the next free index
                                                ' of their parent.
                                                BookListItem.SubEntries.Add(BookListItem.SubEntries.Count, LessonNewList)

                                                'add new page
                                                Dim PageNewList As New ListItem(Page.Name, Page, LessonNewList.SubEntries.Count)
                                                PageNewList.SelectedImage = 3
                                                PageNewList.UnSelectedImage = 2
                                                LessonNewList.SubEntries.Add(LessonNewList.SubEntries.Count, PageNewList)

                                                Dim PageOriContentBuffer(HeaderLen - 1) As Byte
                                                Array.Copy(OriPageBuffer, 12, PageOriContentBuffer, 0, PageOriContentBuffer.Length)
                                                Connection.SetToDataBase(Page, PageOriContentBuffer, True)
                                                ' Leaves the book loop after the first matching book
                                                ' got the new lesson and page.
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Else
                                    'add new book, lesson does not exist, page does not exist
                                    'add new book
                                    Dim BookNewList As New ListItem(Book.Name, Book, TreeRoot.SubEntries.Count)
                                    ' With no matching book, the whole chain of book, lesson and
                                    ' page is appended below the root.
                                    BookNewList.SelectedImage = 1
                                    BookNewList.UnSelectedImage = 0
                                    TreeRoot.SubEntries.Add(TreeRoot.SubEntries.Count, BookNewList)

                                    'add new lesson
                                    Dim LessonNewList As New ListItem(Lesson.Name, Lesson, BookNewList.SubEntries.Count)
                                    LessonNewList.SelectedImage = 1
                                    LessonNewList.UnSelectedImage = 0
                                    BookNewList.SubEntries.Add(BookNewList.SubEntries.Count, LessonNewList)

                                    'add new page
                                    Dim PageNewList As New ListItem(Page.Name, Page, LessonNewList.SubEntries.Count)
                                    PageNewList.SelectedImage = 3
                                    PageNewList.UnSelectedImage = 2
                                    LessonNewList.SubEntries.Add(LessonNewList.SubEntries.Count, PageNewList)

                                    ' The stored content is written under the restored Page unit,
                                    ' the same object that the new tree node holds.
                                    Dim PageOriContentBuffer(HeaderLen - 1) As Byte
                                    Array.Copy(OriPageBuffer, 12, PageOriContentBuffer, 0, PageOriContentBuffer.Length)
                                    Connection.SetToDataBase(Page, PageOriContentBuffer, True)
                                End If
                            End If

                            ' Decremented at the end of each record so the loop reads exactly the
                            ' number of pages announced in the header.
                            TopPages -= 1
                        End While

                        ms.Close()

                        ' SetRoot runs only when nodes were added; a file whose pages were all
                        ' overwritten or skipped leaves the tree as it was.
                        If SaveToRoot Then
                            UnitEditorTreeview.SetRoot(TreeRoot)
                        End If
                    Catch ex As Exception
                        ' Closes the stream on every failure path, since the success path closes
                        ' it only after the loop.
                        If ms IsNot Nothing Then ms.Close()
                        MsgBox("Es ist ein Fehler beim Importieren aufgetreten. Stellen Sie sicher, dass die Editoren geschlossen sind, genügend Speicherplatz vorhanden ist und Sie die entsprechenden Dateiberechtigungen besitzen.", MsgBoxStyle.Critical, "Fehler beim Importieren")
                    End Try
                End If
            End With
        End Sub

        ''' <summary>
        ''' Works in two clicks. The first turns on checkboxes so the user can mark pages. The
        ''' second writes every checked page to a file and turns the checkboxes off again.
        ''' </summary>
        Private Sub ExportCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportCmd.Click
            If UnitEditorTreeview.CheckBoxes = False Then
                'Only want to see checkboxes when exporting units.
                UnitEditorTreeview.CheckBoxes = True
                ' NoAdvancedChecking is cleared only while exporting and set again once the export
                ' ends.
                UnitEditorTreeview.NoAdvancedChecking = False
                MsgBox("Bitte haken Sie die Seiten, Bücher und Lektionen an, die Sie exportieren möchten und klicken Sie dann erneut auf ""Exportieren"" unter ""Mehr >>"".", MsgBoxStyle.Exclamation, "Bitte haken Sie die zu exportierenden Lektionen an")
            Else
                'Let the user save to an export file
                With SaveFileDialog1
                    .CheckPathExists = True
                    ' The target may be a new file, so only the folder has to exist.
                    .CheckFileExists = False
                    .DefaultExt = "eLu"
                    .FileName = ""
                    .Filter = "Lektionen und Bücher (*.elu)|*.elu|Alle Dateien(*.*)|*.*"
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then

                        Try

                            ' Only page nodes are inspected for Checked; books and lessons are
                            ' exported only through their checked pages.
                            Dim RootItem As ListItem = UnitEditorTreeview.GetRoot

                            Dim OriPagesList As New ArrayList
                            Dim PageBuffer() As Byte
                            Dim SingleBuffer() As Byte
                            Dim PageLen As Integer

                            Dim BookBuffer() As Byte
                            Dim LessonBuffer() As Byte
                            Dim PageUnitBuffer() As Byte

                            For Each BookListItem As ListItem In RootItem.SubEntries
                                Dim Book As Unit = CType(BookListItem.ConnectedValue, Unit)
                                For Each LessonListItem As ListItem In BookListItem.SubEntries
                                    Dim Lesson As Unit = CType(LessonListItem.ConnectedValue, Unit)
                                    For Each PageListItem As ListItem In LessonListItem.SubEntries
                                        If PageListItem.Checked Then
                                            Dim Page As Unit = CType(PageListItem.ConnectedValue, Unit)

                                            'Get original OriPages
                                            SingleBuffer = Connection.GetUnitBinData(Page.DataBaseDirectory)

                                            ' The book and lesson units are saved again for every
                                            ' checked page, so each page record is self-contained
                                            ' and can be imported alone.
                                            BookBuffer = Book.Save
                                            LessonBuffer = Lesson.Save
                                            PageUnitBuffer = Page.Save

                                            ' The layout mirrors import. Three Int32 lengths come
                                            ' first, then the content, then the book, lesson and
                                            ' page units. Example: 428 content bytes and units of
                                            ' 10, 20 and 30 bytes give a 500-byte buffer.
                                            ReDim PageBuffer(12 + SingleBuffer.Length + BookBuffer.Length + LessonBuffer.Length + PageUnitBuffer.Length - 1)

                                            ' Only the three unit lengths are stored; import
                                            ' derives the content length from the total size minus
                                            ' these.
                                            BitConverter.GetBytes(BookBuffer.Length).CopyTo(PageBuffer, 0)
                                            BitConverter.GetBytes(LessonBuffer.Length).CopyTo(PageBuffer, 4)
                                            BitConverter.GetBytes(PageUnitBuffer.Length).CopyTo(PageBuffer, 8)

                                            Array.Copy(SingleBuffer, 0, PageBuffer, 12, SingleBuffer.Length)
                                            Array.Copy(BookBuffer, 0, PageBuffer, 12 + SingleBuffer.Length, BookBuffer.Length)
                                            Array.Copy(LessonBuffer, 0, PageBuffer, 12 + SingleBuffer.Length + BookBuffer.Length, LessonBuffer.Length)
                                            Array.Copy(PageUnitBuffer, 0, PageBuffer, 12 + SingleBuffer.Length + BookBuffer.Length + LessonBuffer.Length, PageUnitBuffer.Length)

                                            ' Buffers are collected first so a failure while
                                            ' reading the database ends in the outer handler
                                            ' before the file is touched.
                                            OriPagesList.Add(PageBuffer)

                                            PageLen += PageBuffer.Length
                                        End If
                                    Next
                                Next
                            Next

                            Dim fs As FileStream = Nothing
                            Try
                                ' OpenOrCreate keeps an existing file, so SetLength(0) below is
                                ' needed to drop old bytes that would otherwise trail the new
                                ' data.
                                fs = New FileStream(.FileName, FileMode.OpenOrCreate, FileAccess.Write)
                                fs.SetLength(0)
                                fs.Seek(0, SeekOrigin.Begin)

                                ' 26 bytes are the UTF-16 marker that import reads and compares
                                ' before anything else.
                                fs.Write(System.Text.Encoding.Unicode.GetBytes("UnitHandshake"), 0, 26)

                                ' The page count lets import know how many records to read; it
                                ' counts checked pages, so it may be zero.
                                fs.Write(BitConverter.GetBytes(OriPagesList.Count), 0, 4)

                                Dim i As Integer
                                For i = 0 To OriPagesList.Count - 1 Step 1
                                    PageBuffer = OriPagesList.Item(i)

                                    ' The uncompressed size is written before compression, because
                                    ' import needs it to decompress.
                                    fs.Write(BitConverter.GetBytes(PageBuffer.Length), 0, 4)

                                    ' After this call PageBuffer is treated as the compressed
                                    ' data; 9 is passed as the compression setting.
                                    Compression.CompressByteArray(PageBuffer, 9)

                                    ' The compressed size follows, telling import how many bytes
                                    ' belong to this record.
                                    fs.Write(BitConverter.GetBytes(PageBuffer.Length), 0, 4)
                                    fs.Write(PageBuffer, 0, PageBuffer.Length)
                                Next

                                fs.Flush()
                                fs.Close()


                                MsgBox("Die Datei wurde erfolgreich erstellt.", MsgBoxStyle.Information, "Datei erfolgreich erstellt")

                            Catch ex As Exception
                                ' Closing is wrapped again so a second failure cannot escape from
                                ' the error path; the partly written file is left as it is.
                                If fs IsNot Nothing Then
                                    Try
                                        fs.Close()
                                    Catch
                                    End Try
                                End If
                                MsgBox("Beim Schreiben der Datei ist ein Fehler aufgetreten. Der Vorgang wird nun abgebrochen, die Daten wurden NICHT exportiert.", MsgBoxStyle.Information, "Fehler beim Schreiben")
                            End Try
                        Catch ex As Exception
                            MsgBox("Es ist ein Fehler beim Exportieren aufgetreten. Stellen Sie sicher, dass die Editoren geschlossen sind, genügend Speicherplatz vorhanden ist und Sie die entsprechenden Dateiberechtigungen besitzen.", MsgBoxStyle.Critical, "Fehler beim Exportieren")
                            Exit Sub
                        End Try
                    End If

                    ' Reached after success, a write failure or a cancelled dialog, ending export
                    ' mode; only the outer error path exits before this and keeps the checkboxes.
                    UnitEditorTreeview.CheckBoxes = False
                    UnitEditorTreeview.NoAdvancedChecking = True
                End With

            End If
        End Sub

        ''' <summary>
        ''' Shows the unit exchange page inside the plugin's browser when a connection with a plugin
        ''' exists, otherwise in the system's default handler.
        ''' </summary>
        Private Sub ExchangeCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExchangeCmd.Click
            If Not Connection Is Nothing AndAlso Not Connection.SoftPlugin Is Nothing Then
                Connection.SoftPlugin.ShowBrowser("http://www.solbelio.de/commteaching/content/extra/unit_exchange.htm")
            Else
                ProgramLauncher.ShowURL("http://www.solbelio.de/commteaching/extra/unit_exchange.htm")
            End If
        End Sub

        ''' <summary>
        ''' Both start and stop events only redraw the start page with the same argument.
        ''' </summary>
        Friend Sub Connection_ElearningStarted(ByVal Computer As CommSocket)
            Me.RefreshStartUnitPage(False)
        End Sub

        Friend Sub Connection_ElearningStopped(ByVal Computer As CommSocket)
            Me.RefreshStartUnitPage(False)
        End Sub

        ''' <summary>
        ''' Adds a new book at the top level of the tree, whatever node is currently selected.
        ''' </summary>
        Private Sub NewBookMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBookMenu.Click
            Dim newForm As New NewUnit
            If newForm.ShowDialog() = DialogResult.OK Then
                Dim NewName As String = newForm.TextBox1.Text

                ' Only an empty name is rejected; a name of spaces passes.
                If NewName = "" Then
                    MsgBox("Sie haben einen leeren Namen eingegeben. Der Name muss aus mindestens einem Zeichen bestehen.", MsgBoxStyle.Information, "Leerer Name")
                    Exit Sub
                Else
                    ' Names are compared case-insensitively against the top-level nodes only,
                    ' which are the existing books.
                    For Each Node As Windows.Forms.TreeNode In UnitEditorTreeview.Nodes
                        If Node.Text.ToLower = NewName.ToLower Then
                            MsgBox("Auf gleicher Ebene existiert bereits eine Lektion mit dem Namen """ & NewName & """. Die Lektion kann nicht eingefügt werden.", MsgBoxStyle.Exclamation, "Einfügen unmöglich")
                            Exit Sub
                        End If
                    Next
                End If

                Dim Unit As New Unit(NewName, Unit.UnitTypeEnum.Book)
                ' GetCurrentLevel chooses how far up the insert happens. For -1 the new book goes
                ' into the current node. For levels 1, 2 and 3 it goes into the parent,
                ' grandparent or great-grandparent, which is the top level in each case.
                If UnitEditorTreeview.GetCurrentLevel = -1 Then
                    'If the current level of the tree is -1 then we are looking at the intorduction screen which is basically the root.. hence add to root when -1
                    UnitEditorTreeview.AddToCurrentNode(NewName, Unit, 1, 0)
                Else
                    'If the current level of the tree is 1 then we are looking at a book
                    If UnitEditorTreeview.GetCurrentLevel = 1 Then
                        UnitEditorTreeview.AddToCurrentParentNode(NewName, Unit, 1, 0)
                    ElseIf UnitEditorTreeview.GetCurrentLevel = 2 Then
                        UnitEditorTreeview.AddToCurrentParentParentNode(NewName, Unit, 1, 0)
                    ElseIf UnitEditorTreeview.GetCurrentLevel = 3 Then
                        UnitEditorTreeview.AddToCurrentParentParentParentNode(NewName, Unit, 1, 0)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds a new lesson (UnitTypeEnum.Unit) to the book that contains the current selection.
        ''' </summary>
        Private Sub NewUnitMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewUnitMenu.Click
            Dim newForm As New NewUnit
            If newForm.ShowDialog() = DialogResult.OK Then
                Dim NewName As String = newForm.TextBox1.Text

                If NewName = "" Then
                    MsgBox("Sie haben einen leeren Namen eingegeben. Der Name muss aus mindestens einem Zeichen bestehen.", MsgBoxStyle.Information, "Leerer Name")
                    Exit Sub
                Else
                    Dim CurrentItemNodeCollection As Windows.Forms.TreeNodeCollection
                    ' Needs a selected node whose Tag holds a Unit; its type decides which node
                    ' list the name is checked against.
                    Dim CurrentUnit As Unit = CType(UnitEditorTreeview.SelectedNode.Tag, Unit)
                    ' A selected book checks its own children; a selected lesson checks its
                    ' siblings; anything else, meaning a page, checks its grandparent's children.
                    If CurrentUnit.UnitType = Unit.UnitTypeEnum.Book Then
                        CurrentItemNodeCollection = UnitEditorTreeview.SelectedNode.Nodes


                    ElseIf CurrentUnit.UnitType = Unit.UnitTypeEnum.Unit Then
                        CurrentItemNodeCollection = UnitEditorTreeview.SelectedNode.Parent.Nodes
                    Else
                        CurrentItemNodeCollection = UnitEditorTreeview.SelectedNode.Parent.Parent.Nodes
                    End If

                    For Each Node As Windows.Forms.TreeNode In CurrentItemNodeCollection
                        If Node.Text.ToLower = NewName.ToLower Then
                            MsgBox("Auf gleicher Ebene existiert bereits eine Lektion mit dem Namen """ & NewName & """. Die Lektion kann nicht eingefügt werden.", MsgBoxStyle.Exclamation, "Einfügen unmöglich")
                            Exit Sub
                        End If
                    Next
                End If

                Dim NewUnitItem As New Unit(NewName, Unit.UnitTypeEnum.Unit)
                ' Level 1 inserts into the selected book, level 2 into the parent and level 3 into
                ' the grandparent, so the lesson always lands in the book.
                If UnitEditorTreeview.GetCurrentLevel = 1 Then
                    UnitEditorTreeview.AddToCurrentNode(NewName, NewUnitItem, 1, 0)
                Else
                    If UnitEditorTreeview.GetCurrentLevel = 2 Then
                        UnitEditorTreeview.AddToCurrentParentNode(NewName, NewUnitItem, 1, 0)
                    ElseIf UnitEditorTreeview.GetCurrentLevel = 3 Then
                        UnitEditorTreeview.AddToCurrentParentParentNode(NewName, NewUnitItem, 1, 0)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds a new page to the lesson that holds the current selection and opens it in an
        ''' editor.
        ''' </summary>
        Private Sub NewPageMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewPageMenu.Click
            Dim newForm As New NewUnit
            If newForm.ShowDialog() = DialogResult.OK Then
                Dim NewName As String = newForm.TextBox1.Text

                If NewName = "" Then
                    MsgBox("Sie haben einen leeren Namen eingegeben. Der Name muss aus mindestens einem Zeichen bestehen.", MsgBoxStyle.Information, "Leerer Name")
                    Exit Sub
                Else
                    Dim CurrentItemNodeCollection As Windows.Forms.TreeNodeCollection
                    Dim CurrentUnit As Unit = CType(UnitEditorTreeview.SelectedNode.Tag, Unit)
                    ' A selected lesson checks its own children and a selected page checks its
                    ' siblings, the pages of the same lesson.
                    If CurrentUnit.UnitType = Unit.UnitTypeEnum.Unit Then
                        CurrentItemNodeCollection = UnitEditorTreeview.SelectedNode.Nodes


                    ElseIf CurrentUnit.UnitType = Unit.UnitTypeEnum.Page Then
                        CurrentItemNodeCollection = UnitEditorTreeview.SelectedNode.Parent.Nodes
                    End If

                    For Each Node As Windows.Forms.TreeNode In CurrentItemNodeCollection
                        If Node.Text.ToLower = NewName.ToLower Then
                            MsgBox("Auf gleicher Ebene existiert bereits eine Lektion mit dem Namen """ & NewName & """. Die Lektion kann nicht eingefügt werden.", MsgBoxStyle.Exclamation, "Einfügen unmöglich")
                            Exit Sub
                        End If
                    Next
                End If
                Dim NewUnitItem As New Unit(NewName, Unit.UnitTypeEnum.Page)
                ' At level 2 the selection is a lesson, so the page goes into it; otherwise it
                ' goes into the selected node's parent. Images 3 and 2 mark pages.
                If UnitEditorTreeview.GetCurrentLevel = 2 Then
                    UnitEditorTreeview.AddToCurrentNode(NewName, NewUnitItem, 3, 2)
                Else
                    UnitEditorTreeview.AddToCurrentParentNode(NewName, NewUnitItem, 3, 2)
                End If

                ' The editor is opened only after the node exists in the tree, with the same Unit
                ' object the node holds.
                ShowEditorForUnit(NewUnitItem)
            End If
        End Sub

#End Region

#Region "Editor"

        ''' <summary>
        ''' Reloads every open editor showing this exact Unit object; it is called after import has
        ''' overwritten that page's stored content.
        ''' </summary>
        Private Sub RefreshEditor(ByVal Unit As Unit)
            ' Matching is by reference, so an editor holding a different Unit object with equal
            ' values is not reloaded.
            For Each W As UnitEditorStruct In UnitsInEditor.Values
                Dim IsInSortedList As Boolean = False
                If W.Unit Is Unit Then
                    IsInSortedList = True
                    W.Form.LoadUnit()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Renames the tab of the first editor showing the unit; the loop stops there since one
        ''' editor per unit is expected.
        ''' </summary>
        Private Sub RefreshEditorName(ByVal Unit As Unit)
            For Each W As UnitEditorStruct In UnitsInEditor.Values
                If W.Unit Is Unit Then
                    W.Page.Title = "Editor: " & Unit.Name
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Closes the tab of the first editor showing this unit and removes that entry from
        ''' UnitsInEditor.
        ''' </summary>
        Private Sub HideEditor(ByVal Unit As Unit)
            Dim w As UnitEditorStruct
            Dim IsInSortedList As Boolean = False
            For Each w In UnitsInEditor.Values
                If w.Unit Is Unit Then
                    IsInSortedList = True
                    w.Leaf.TabPages.Remove(w.Page)
                    Exit For
                End If
            Next

            ' The entry is removed by its value's index after the loop, because removing from the
            ' collection while enumerating it would invalidate the loop.
            If IsInSortedList Then
                UnitsInEditor.RemoveAt(UnitsInEditor.IndexOfValue(w))
            End If
        End Sub

        ''' <summary>
        ''' Closes editors one by one from the front of UnitsInEditor until none are left or one
        ''' refuses. Cancel reports to the caller whether closing was stopped. With no open editors,
        ''' Cancel keeps the value passed in.
        ''' </summary>
        Public Sub HideAllEditors(ByRef Cancel As Boolean)
            While UnitsInEditor.Count > 0
                Dim EditorInfo As UnitEditorStruct = CType(UnitsInEditor.GetByIndex(0), UnitEditorStruct)

                ' OnHiding lets the editor refuse to close; True keeps it and every later editor
                ' open.
                Cancel = EditorInfo.Form.OnHiding
                If Not Cancel Then
                    ' UnitsInEditor is keyed by the unit's DataBaseDirectory. Removing the entry
                    ' at index 0 on each pass is what lets the While loop end.
                    UnitsInEditor.Remove(EditorInfo.Unit.DataBaseDirectory)
                    EditorInfo.Leaf.TabPages.Remove(EditorInfo.Page)
                Else
                    Exit While
                End If
            End While
        End Sub

#End Region

    End Class


#End Region

End Namespace
