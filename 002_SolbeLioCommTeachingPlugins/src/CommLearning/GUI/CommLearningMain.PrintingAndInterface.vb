' Handles events of the course-editor window and implements the ICLConnection members that other
' plugin code calls on it. The unit tree gets renaming with a duplicate-name check, double-click
' opening of page editors, and a two-click upload. The upload packs each checked third-level item
' with its two ancestor units into a byte record, compresses it and sends it to a server. The
' statistics list is printed by a RenderPrint handler that draws one page per call. The fields
' CurPage, LastItem, NeedSomeOnNextPage and NextPage carry progress from one page call to the
' next, so each page resumes where the last one stopped.
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Common
Imports SolbeLio.CommTeaching.Plugins.CommLearning.GUI
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Types
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Database
Imports SolbeLio.CommTeaching.Common.Collections
Imports SolbeLio.CommTeaching.Common

Imports System.IO
Imports System.Text

Imports System.Drawing.Printing
Imports System.Drawing.Text

Namespace CommLearning.GUI
    Partial Public NotInheritable Class CommLearningMain
        Inherits SolbeLio.CommTeaching.Docking.DockChild
        Implements ICLConnection


        ''' <summary>
        ''' Validates a label edit in the unit tree before the new name reaches the Unit object. An
        ''' edit is rejected when it is empty or when a node on the same level already has that
        ''' name, ignoring case.
        ''' </summary>
        Private Sub UnitEditorTreeview_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles UnitEditorTreeview.AfterLabelEdit
            Dim Parent As TreeNodeCollection

            ' In VB, comparing Nothing with "" gives True. A Label of Nothing, which comes when
            ' the edit ends without new text, is therefore also cancelled here and the old text
            ' stays.
            If e.Label = "" Then
                e.CancelEdit = True
                Exit Sub
            End If

            ' Root-level nodes have no parent, so their siblings come from the tree's own Nodes
            ' collection.
            If e.Node.Parent Is Nothing Then
                Parent = UnitEditorTreeview.Nodes
            Else
                Parent = e.Node.Parent.Nodes
            End If

            ' The edited node is in this collection too and still holds its old text. Renaming
            ' "Lektion" to "lektion" therefore matches the node itself and is rejected, as is any
            ' change of letter case only.
            For Each node As TreeNode In Parent
                If node.Text.ToLower = e.Label.ToLower Then
                    e.CancelEdit = True
                    MsgBox("Ein Element mit demselben Namen existiert bereits auf gleicher Ebene.", MsgBoxStyle.Exclamation, "Element mit gleichem Namen existiert bereits")
                    Exit Sub
                End If
            Next

            ' The Tag must hold a Unit, or CType throws. The Unit is renamed before
            ' RefreshEditorName receives it, so that call already sees the new name.
            CType(e.Node.Tag, Unit).Name = e.Label
            Me.RefreshEditorName(e.Node.Tag)
        End Sub

        ''' <summary>
        ''' Declared WithEvents so that QuickStatPrinter_RenderPrint receives its RenderPrint event.
        ''' Each print click replaces it with a new printer.
        ''' </summary>
        Private WithEvents QuickStatPrinter As GUIExtensions.EasyPrinter


        ''' <summary>
        ''' Printing needs at least one statistics row and at least one installed printer; otherwise
        ''' the user is told why and nothing is created.
        ''' </summary>
        Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
            If Me.StatList.Items.Count = 0 Then
                MsgBox("Die Statistik kann nur gedruckt werden, wenn mindestens ein Element vorhanden ist.", MsgBoxStyle.Exclamation, "Keine Statistik vorhanden")
                Exit Sub
            ElseIf PrinterSettings.InstalledPrinters.Count = 0 Then
                MsgBox("Sie haben keinen Drucker installiert. Deshalb kann nicht gedruckt werden. Bitte installieren Sie einen Drucker.", MsgBoxStyle.Exclamation, "Kein Drucker installiert")
                Exit Sub
            End If

            ' A new landscape EasyPrinter is created and its dialog shown; all page drawing
            ' happens in the RenderPrint handler below.
            Me.QuickStatPrinter = New EasyPrinter(PaperOrientation.Landscape)
            Me.QuickStatPrinter.ShowDialog()
        End Sub


        ''' <summary>
        ''' Draws one page of StatList as a grid of nine equal columns. For example, a margin width
        ''' of 900 gives TextWidth 100 and OneColWidth 90. Column i then starts at Left + i*100 + 5
        ''' and its text may use 90 units, keeping 5 units clear of each divider. Text that does not
        ''' fit is cut at the character MeasureString reports as fitting, and the rest is saved in
        ''' NextPage for the next page.
        ''' </summary>
        Private Sub QuickStatPrinter_RenderPrint(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal PCnt As System.Windows.Forms.PrintPreviewControl) Handles QuickStatPrinter.RenderPrint
            Dim CharsPrinted As Integer, fnt As Font, LineHeight As Single, OneColWidth As Single, TextWidth As Single

            OneColWidth = (e.MarginBounds.Width / 9) - 10
            TextWidth = (e.MarginBounds.Width / 9)

            Dim sf As StringFormat = StringFormat.GenericDefault
            e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias

            sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.LineLimit

            ' Leftover text or a saved row index means this call continues a running print, so the
            ' page number goes up. Otherwise this is a new run and numbering restarts at 0, which
            ' is why the finished run resets both values at the end.
            If NeedSomeOnNextPage OrElse LastItem > 0 Then
                CurPage += 1
            Else
                CurPage = 0
            End If

            Dim HeaderHeight As Single, f As Font, PageInfoStr As String, fntPageInfo As Font, Head As String
            Dim i As Integer


            ' Zuerst einmal die Kopfzeile drucken
            PageInfoStr = "Statistik vom " & Now.ToShortDateString & " Seite " & CurPage + 1

            fntPageInfo = New Font(Me.Font.FontFamily, 15, FontStyle.Bold, GraphicsUnit.Point)
            ' The header is measured wrapped to the margin width, so a long header pushes the grid
            ' down by its real height.
            HeaderHeight = e.Graphics.MeasureString(PageInfoStr, fntPageInfo, e.MarginBounds.Width).Height
            e.Graphics.DrawString(PageInfoStr, fntPageInfo, Brushes.DarkBlue, New RectangleF(e.MarginBounds.Left, e.MarginBounds.Top, e.MarginBounds.Width, HeaderHeight))
            fntPageInfo.Dispose()

            ' Ten vertical lines, at i = 0 to 9, frame the nine columns from just below the header
            ' down to the bottom margin.
            For i = 0 To 9
                e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + (i * TextWidth), e.MarginBounds.Top + HeaderHeight + 5, e.MarginBounds.Left + i * TextWidth, e.MarginBounds.Bottom)
            Next

            Dim RestHeight As Single
            f = New Font(Me.Font.FontFamily, 10, FontStyle.Regular, GraphicsUnit.Point)
            ' RestHeight is the vertical space still free and LineHeight is the current y
            ' position; every block drawn moves both. For example, Top 100 and a header 30 high
            ' put LineHeight at 135 and leave RestHeight at Height - 35, before the 2 units for
            ' the thick line.
            RestHeight = e.MarginBounds.Height
            LineHeight = 0
            LineHeight += e.MarginBounds.Top + HeaderHeight + 5

            RestHeight -= HeaderHeight + 5
            Dim LineRect As RectangleF, CharSize As SizeF, MaxHeight As Single = 0
            fnt = New Font(f, FontStyle.Italic)
            fnt.Dispose()
            Dim ThickPen As New Pen(Color.Black, 2)
            ' Thick rules mark the top of the table and the bottom margin; the 2 units added next
            ' keep text clear of the upper rule.
            e.Graphics.DrawLine(ThickPen, e.MarginBounds.Left, LineHeight, e.MarginBounds.Right, LineHeight)
            e.Graphics.DrawLine(ThickPen, e.MarginBounds.Left, e.MarginBounds.Bottom, e.MarginBounds.Right, e.MarginBounds.Bottom)
            LineHeight += 2
            RestHeight -= 2
            ' die Tabellenköpfe drucken
            For i = 0 To Me.StatList.Columns.Count - 1
                ' The headers are drawn again on every page and are never split across pages. If
                ' any header does not fit its column, the whole print is cancelled, and the font
                ' and pen are disposed before leaving.
                Head = Me.StatList.Columns(i).Text
                CharSize = e.Graphics.MeasureString(Head, f, New SizeF(OneColWidth, RestHeight - 5), sf, CharsPrinted, Nothing)
                LineRect = New RectangleF(e.MarginBounds.Left + (i * TextWidth) + 5, LineHeight + 5, OneColWidth, CharSize.Height)
                If CharsPrinted < Head.Length Then
                    MsgBox("Die Seite ist zu klein, um das Dokument zu drucken, bitte wählen Sie ein anderes Seitenformat aus.", MsgBoxStyle.Exclamation, "Seitenformat zu klein")
                    e.Cancel = True
                    f.Dispose()
                    ThickPen.Dispose()
                    Exit Sub
                End If
                e.Graphics.DrawString(Head.Substring(0, CharsPrinted), f, Brushes.DarkGoldenrod, LineRect, sf)
                ' MaxHeight keeps the tallest cell of the row plus 5 units of padding, so the row
                ' advances by its highest cell.
                If (MaxHeight < (CharSize.Height + 5)) Then
                    MaxHeight = CharSize.Height + 5
                End If
            Next

            ' Moves past the header row, with 5 extra units of gap, and resets MaxHeight for the
            ' next row.
            RestHeight -= MaxHeight + 5
            LineHeight += MaxHeight + 5
            MaxHeight = 0

            e.Graphics.DrawLine(ThickPen, e.MarginBounds.Left, LineHeight, e.MarginBounds.Right, LineHeight)
            ' Text cut off at the bottom of the previous page is printed first, in the same column
            ' it came from. Empty slots are skipped. Slots whose text now fits are cleared, and
            ' any text that still does not fit is kept for yet another page.
            If NeedSomeOnNextPage Then
                NeedSomeOnNextPage = False

                For i = 0 To NextPage.Length - 1
                    Head = NextPage(i)
                    If Head Is Nothing Then Continue For
                    CharSize = e.Graphics.MeasureString(Head, f, New SizeF(OneColWidth, RestHeight - 5), sf, CharsPrinted, Nothing)
                    LineRect = New RectangleF(e.MarginBounds.Left + (i * TextWidth) + 5, LineHeight + 5, OneColWidth, CharSize.Height)
                    If CharsPrinted < Head.Length Then
                        e.HasMorePages = True
                        NeedSomeOnNextPage = True
                        ' ReDim Preserve with upper bound 8 gives nine slots, one per column, and
                        ' keeps the remainders already stored in other columns.
                        ReDim Preserve NextPage(8)
                        ' Only the unprinted tail is kept. For example, if 80 of 120 characters
                        ' fit, characters 80 to 119 are stored.
                        NextPage(i) = Head.Substring(CharsPrinted)
                    Else
                        NextPage(i) = Nothing
                    End If
                    e.Graphics.DrawString(Head.Substring(0, CharsPrinted), f, Brushes.Black, LineRect, sf)
                    If MaxHeight < (CharSize.Height + 5) Then MaxHeight = CharSize.Height + 5
                Next

                LineHeight += MaxHeight + 5
                e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, LineHeight, e.MarginBounds.Right, LineHeight)

                RestHeight -= MaxHeight + 5
                MaxHeight = 0
            End If

            ' If the carried-over text overflowed again or the page is already full, the page ends
            ' before any new row is started. The next call repeats the headers and continues the
            ' carried-over text.
            If NeedSomeOnNextPage OrElse RestHeight < 0 Then
                e.HasMorePages = True
                f.Dispose()
                ThickPen.Dispose()
                Exit Sub
            End If

            ' nun die Elemente drucken
            e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, LineHeight, e.MarginBounds.Right, LineHeight)
            If Not NeedSomeOnNextPage Then e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, LineHeight, e.MarginBounds.Right, LineHeight)
            ' Rows resume at LastItem, which a previous page set to the row after the one whose
            ' text was cut. That row's remainder has already been printed above.
            For zeile As Integer = LastItem To StatList.Items.Count - 1
                For i = 0 To StatList.Items(zeile).SubItems.Count - 1
                    Head = StatList.Items(zeile).SubItems(i).Text
                    CharSize = e.Graphics.MeasureString(Head, f, New SizeF(OneColWidth, RestHeight - 5), sf, CharsPrinted, Nothing)
                    LineRect = New RectangleF(e.MarginBounds.Left + (i * TextWidth) + 5, LineHeight, OneColWidth, CharSize.Height)
                    ' A cell taller than the remaining space gets CharsPrinted set to 0, so
                    ' nothing of it is drawn here and the whole text moves to NextPage.
                    If (LineRect.Height > RestHeight) Then
                        CharsPrinted = 0
                    End If
                    ' A cut cell marks the page as overflowing and stores the rest of the text
                    ' under the cell's column index.
                    If CharsPrinted < Head.Length Then
                        e.HasMorePages = True
                        NeedSomeOnNextPage = True
                        ReDim Preserve NextPage(8)
                        NextPage(i) = Head.Substring(CharsPrinted)
                    End If

                    e.Graphics.DrawString(Head.Substring(0, CharsPrinted), f, Brushes.Black, LineRect, sf)
                    If MaxHeight < (CharSize.Height + 5) Then MaxHeight = CharSize.Height + 5
                Next

                ' The row advances only by MaxHeight, which already contains the 5 units of
                ' padding.
                LineHeight += MaxHeight
                RestHeight -= MaxHeight
                MaxHeight = 0
                ' The page stops after a row that overflowed or ran out of space. For example, if
                ' row 12 overflows, LastItem becomes 13, and the next page prints row 12's
                ' remainder and then continues from row 13.
                If NeedSomeOnNextPage OrElse RestHeight < 0 Then
                    LastItem = zeile + 1
                    e.HasMorePages = True
                    f.Dispose()
                    ThickPen.Dispose()
                    Exit Sub
                End If
                ' The separator is drawn 2 units above the new position, inside the padding of the
                ' row just printed.
                e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, LineHeight - 2, e.MarginBounds.Right, LineHeight - 2)
            Next


            ' When all rows are printed, the shared state is reset so the next run starts at row
            ' 0, page 0. The preview control's Rows is set to the page count so that every page is
            ' shown one below the other.
            LastItem = 0
            NeedSomeOnNextPage = False
            If PCnt.Rows <> CurPage + 1 Then
                PCnt.Rows = CurPage + 1
            End If
            f.Dispose()
            ThickPen.Dispose()
        End Sub

        ''' <summary>
        ''' CancelHide starts as False. Only when editors are open does HideAllEditors get the
        ''' chance to set it and stop the hide.
        ''' </summary>
        Private Sub CommLearningMain_Hiding(ByRef CancelHide As Boolean) Handles Me.Hiding
            CancelHide = False
            If Me.UnitsInEditor.Count > 0 Then
                Me.HideAllEditors(CancelHide)
            End If
        End Sub

        ''' <summary>
        ''' Only units of type Page open an editor on double-click; other unit types are ignored.
        ''' The Tag must hold a Unit.
        ''' </summary>
        Private Sub UnitEditorTreeview_ItemDoubleClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles UnitEditorTreeview.ItemDoubleClicked
            Dim TmpUnit As Unit = CType(e.Node.Tag, Unit)
            If TmpUnit.UnitType = Unit.UnitTypeEnum.Page Then
                ShowEditorForUnit(TmpUnit)
            End If
        End Sub

#Region " Das Interface "

        ''' <summary>
        ''' Removes every tab except the first by removing index 1 again and again. With one tab or
        ''' none, nothing happens.
        ''' </summary>
        Public Sub HideProceedAndStatsView() Implements ICLConnection.HideProceedAndStatsView
            While Me.TabControl1.TabPages.Count > 1
                Me.TabControl1.TabPages.RemoveAt(1)
            End While
        End Sub

        ''' <summary>
        ''' Returns the same root as GetRoot.
        ''' </summary>
        Public Function GetCurrentUnits() As GUIExtensions.ListItem Implements ICLConnection.GetCurrentUnits
            Return Me.UnitEditorTreeview.GetRoot
        End Function

        Public Function GetCLPlugin() As CommLearningPlugin Implements ICLConnection.GetCLPlugin
            Return Me.Connection
        End Function

        ''' <summary>
        ''' Write-only property: nothing is stored, and every assignment only raises
        ''' OnChangeSoftwareVisibility with the value.
        ''' </summary>
        Public WriteOnly Property SoftwareVisible() As Boolean Implements ICLConnection.SoftwareVisible
            Set(ByVal Value As Boolean)
                RaiseEvent OnChangeSoftwareVisibility(Value)
            End Set
        End Property

        Public Function GetRoot() As ListItem Implements ICLConnection.GetRoot
            Return Me.UnitEditorTreeview.GetRoot
        End Function

        ''' <summary>
        ''' Rebuilds the tree from bytes, with a new Unit passed to Restore as a template. It then
        ''' sets image indices by depth: levels one and two get 0 and 1, level three gets 2 and 3.
        ''' The root and any deeper levels keep their images. The result replaces the tree's root.
        ''' </summary>
        Public Sub LoadBinaryRoot(ByVal B() As Byte) Implements ICLConnection.LoadBinaryRoot
            Dim Root As New ListItem
            Root.Restore(B, New Unit("", 0))
            For Each U As ListItem In Root.SubEntries.Values
                U.SelectedImage = 1
                U.UnSelectedImage = 0
                For Each P As ListItem In U.SubEntries.Values
                    P.SelectedImage = 1
                    P.UnSelectedImage = 0
                    For Each T As ListItem In P.SubEntries.Values
                        T.SelectedImage = 3
                        T.UnSelectedImage = 2
                    Next
                Next
            Next
            Me.UnitEditorTreeview.SetRoot(Root)
        End Sub

        ''' <summary>
        ''' Applies the same image indices by depth as LoadBinaryRoot, changing the given item in
        ''' place before it becomes the tree's root.
        ''' </summary>
        Public Sub FillInRoot(ByVal U As ListItem) Implements ICLConnection.FillInRoot
            For Each L As ListItem In U.SubEntries.Values
                L.SelectedImage = 1
                L.UnSelectedImage = 0
                For Each P As ListItem In L.SubEntries.Values
                    P.SelectedImage = 1
                    P.UnSelectedImage = 0
                    For Each T As ListItem In P.SubEntries.Values
                        T.SelectedImage = 3
                        T.UnSelectedImage = 2
                    Next
                Next
            Next
            Me.UnitEditorTreeview.SetRoot(U)
        End Sub

#End Region

        ''' <summary>
        ''' Each of the three help buttons opens its own help topic. When the help plugin is
        ''' missing, a message is shown instead.
        ''' </summary>
        Private Sub helpControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpControl1.Click
            If Me.Connection.HelpPlug Is Nothing Then
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
                Exit Sub
            End If
            Me.Connection.HelpPlug.ShowContent(Me.Connection.PrepareEL)
        End Sub

        Private Sub helpControl2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpControl2.Click
            If Me.Connection.HelpPlug Is Nothing Then
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
                Exit Sub
            End If
            Me.Connection.HelpPlug.ShowContent(Me.Connection.StartEL)
        End Sub

        Private Sub helpControl3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpControl3.Click
            If Me.Connection.HelpPlug Is Nothing Then
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
                Exit Sub
            End If
            Me.Connection.HelpPlug.ShowContent(Me.Connection.ViewStats)
        End Sub


        ''' <summary>
        ''' True, wenn beim Schließen des Fensters alle geöffneten Editoren geschlossen werden sollen, False, wenn nicht.
        ''' </summary>
        Public Property CloseUnitsOnExit() As Boolean
            Get
                Return Me._CloseUnitsOnExit
            End Get
            Set(ByVal value As Boolean)
                Me._CloseUnitsOnExit = value
            End Set
        End Property

        Private Sub CommLearningMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
            ' Editors are only closed when CloseUnitsOnExit is set; otherwise the window closes
            ' without touching them.
            If Me._CloseUnitsOnExit Then
                Dim Cancel As Boolean = False
                ' Cancel is copied to e, so the window stays open when HideAllEditors is cancelled.
                Me.HideAllEditors(Cancel)
                e.Cancel = Cancel
            End If
        End Sub

        ''' <summary>
        ''' These ICLConnection members do nothing in this window. MainControl always returns
        ''' Nothing and ignores assigned values.
        ''' </summary>
        <Obsolete("Only for player")> Public Sub MoveBack() Implements ICLConnection.MoveBack
        End Sub
        <Obsolete("Only for player")> Public Sub MoveNext() Implements ICLConnection.MoveNext
        End Sub
        <Obsolete("Only for player")> Public Sub StartLesson(ByVal Unit As Unit) Implements ICLConnection.StartLesson
        End Sub
        <Obsolete("Only for player")> Public Sub TaskAnsweredCorrectly() Implements ICLConnection.TaskAnsweredCorrectly
        End Sub
        <Obsolete("Only for player")> Public Sub TaskAnsweredIncorrectly() Implements ICLConnection.TaskAnsweredIncorrectly
        End Sub
        <Obsolete("Only for player")> Public Property MainControl() As System.Windows.Forms.Control Implements ICLConnection.MainControl
            Get
                Return Nothing
            End Get
            Set(ByVal value As System.Windows.Forms.Control)

            End Set
        End Property

        ' Upload starten
        '=============================
        Private Sub UploadToCLServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UploadToCLServer.Click
            ' The upload takes two clicks. The first click turns on checkboxes and returns so the
            ' user can tick items. Only the second click, with checkboxes already showing, opens
            ' the server dialog.
            If Not Me.UnitEditorTreeview.CheckBoxes Then
                Me.UnitEditorTreeview.CheckBoxes = True
                Me.UnitEditorTreeview.NoAdvancedChecking = False
                MsgBox("Bitte haken Sie die Seiten, Bücher und Lektionen an, die Sie exportieren möchten und klicken Sie dann erneut auf ""Inhalt auf CommLearning- Server stellen..."" unter ""Mehr >>"".", MsgBoxStyle.Exclamation, "Bitte haken Sie die zu exportierenden Lektionen an")
                Exit Sub
            End If

            ' The dialog supplies the server address, user name and password used by
            ' SendUnitToCLServer.
            Dim CHD As New CLServerUpload

            If CHD.ShowDialog = DialogResult.OK Then

                ' Satz an Bytearrays erzeugen, in denen die Daten gespeichert sind

                Dim pgr As New ProgressWindow
                Try

                    pgr.SetStatusText("Inhalte werden vorbereitet")

                    ' jetzt der harte Teil: rekursiv die Daten durchsuchen und diejenigen ListItems auswählen, die auch wirklich übertragen werden sollen
                    Dim ListRoot As ListItem = Me.UnitEditorTreeview.GetRoot

                    Dim Result As New ArrayList, TotalSize As Integer, Serialized As MemoryStream
                    ' Walks exactly three levels of the tree. Only checked third-level items are
                    ' exported, each one together with its first- and second-level ancestor units.
                    For Each Unit1 As ListItem In ListRoot.SubEntries

                        Dim U1 As Unit = Unit1.ConnectedValue

                        For Each Unit2 As ListItem In Unit1.SubEntries

                            Dim U2 As Unit = Unit2.ConnectedValue

                            For Each Unit3 As ListItem In Unit2.SubEntries

                                If Unit3.Checked Then
                                    ' Das ist es: Soll übertragen werden

                                    Dim U3 As Unit = Unit3.ConnectedValue, BinDat As Byte() = Me.Connection.GetUnitBinData(U3.DataBaseDirectory), Serialized1 As Byte() = U1.Save, Serialized2 As Byte() = U2.Save, Serialized3 As Byte() = U3.Save, FinalFile As Byte()
                                    ' The array has upper bound 11 + sum, so its length is 12 +
                                    ' sum. Bytes 0 to 11 hold the lengths of the three serialized
                                    ' units. Then come the binary data and the three units in
                                    ' order. The binary data length is not stored; it is the total
                                    ' length minus 12 minus the three unit lengths. For example,
                                    ' data 1000, units 40, 50 and 60 give 1162 bytes, with the
                                    ' units at 1012, 1052 and 1102.
                                    ReDim FinalFile(11 + BinDat.Length + Serialized1.Length + Serialized2.Length + Serialized3.Length)
                                    BitConverter.GetBytes(Serialized1.Length).CopyTo(FinalFile, 0)
                                    BitConverter.GetBytes(Serialized2.Length).CopyTo(FinalFile, 4)
                                    BitConverter.GetBytes(Serialized3.Length).CopyTo(FinalFile, 8)
                                    BinDat.CopyTo(FinalFile, 12)
                                    Serialized1.CopyTo(FinalFile, 12 + BinDat.Length)
                                    Serialized2.CopyTo(FinalFile, 12 + BinDat.Length + Serialized1.Length)
                                    Serialized3.CopyTo(FinalFile, 12 + BinDat.Length + Serialized1.Length + Serialized2.Length)

                                    Result.Add(FinalFile)

                                    TotalSize += FinalFile.Length
                                End If

                            Next

                        Next

                    Next

                    ' Stream layout: 26 bytes of the UTF-16 text (13 characters of 2 bytes each),
                    ' a 4-byte record count, then for each record two 4-byte length fields
                    ' followed by the record bytes.
                    Serialized = New MemoryStream
                    Serialized.SetLength(0)
                    Serialized.Seek(0, SeekOrigin.Begin)
                    Serialized.Write(System.Text.Encoding.Unicode.GetBytes("UnitHandshake"), 0, 26)
                    Serialized.Write(BitConverter.GetBytes(Result.Count), 0, 4)

                    Dim uncomp As Byte()

                    For i As Integer = 0 To Result.Count - 1
                        ' alle unkomprimierten Dateigrößen schon mal unkomprimiert aufzeichnen, später wird allerdings der komprimierte Teil gesendet
                        uncomp = CType(Result(i), Byte())
                        ' The first length field is the record's size before CompressByteArray is
                        ' called.
                        Serialized.Write(BitConverter.GetBytes(uncomp.Length), 0, 4)

                        ' jetzt die Datei komprimieren
                        SolbeLio.CommTeaching.Data.Compression.CompressByteArray(uncomp, 9)
                        Serialized.Write(BitConverter.GetBytes(uncomp.Length), 0, 4)

                        ' Daten schreiben
                        Serialized.Write(uncomp, 0, uncomp.Length)
                    Next

                    Serialized.Flush()
                    Serialized.Close()

                    pgr.SetProgress(50)

                    pgr.SetStatusText("Verbindung wird hergestellt...")
                    ' MemoryStream.ToArray still works after Close, which this call relies on. The
                    ' send returns a status string that decides the message shown.
                    Dim Erg As String = SendUnitToCLServer(Serialized.ToArray, CHD.txtIP.Text, CHD.txtUserName.Text, CHD.txtPassword.Text)

                    pgr.SetProgress(100)
                    pgr.Close()
                    pgr = Nothing

                    ' Any status not listed, including an empty one, is reported as "no answer
                    ' from server".
                    Select Case Erg
                        Case "Unreachable"
                            MsgBox("Der Server konnte nicht erreicht werden. Überprüfen Sie, ob Sie die richtige Adresse eingetragen haben.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Server nicht erreichbar")
                        Case "FalsePass"
                            MsgBox("Passwort oder Benutzername waren falsch.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Falsche Login- Daten")
                        Case "OK"
                            MsgBox("Die Daten wurden erfolgreich hochgeladen und sind ab sofort verfügbar.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Hochladen erfolgreich")
                        Case "ErrorReceiving", "ErrorSending"
                            MsgBox("Die Daten konnten nicht erfolgreich versendet werden", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Fehler beim Senden")
                        Case "Error"
                            MsgBox("Beim Importieren der Daten auf dem Server ist ein Fehler aufgetreten: " & Erg, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Fehler beim Importieren der Daten")
                        Case Else
                            MsgBox("Der Server hat nicht geantwortet", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Keine Antwort vom Server")
                    End Select

                Catch ex As Exception
                    ' Any exception while packing or sending ends up here, and the progress window
                    ' is closed.
                    MsgBox("Es ist ein Fehler beim Vorbereiten der Lektionen für den Upload aufgetreten. Stellen Sie sicher, dass die Editoren geschlossen sind und genügend Speicherplatz vorhanden ist.", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Fehler beim Vorbereiten des Uploads")
                    pgr.Close()
                End Try

            End If

            ' Runs after every second click, whether the dialog was confirmed, cancelled or
            ' failed, so the next click starts the two-step process again.
            Me.UnitEditorTreeview.CheckBoxes = False
            Me.UnitEditorTreeview.NoAdvancedChecking = True

        End Sub

    End Class
End Namespace
