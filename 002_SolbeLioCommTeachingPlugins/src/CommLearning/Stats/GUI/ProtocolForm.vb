' Shows the e-learning protocol entries of one group member and of that member's whole group in
' two list views, and prints either list through a print preview. The constructor stores the
' member and plugin, extends the captions with the names and fills both lists; RefreshProtocol
' later reloads them when a member of the same group changes. Entries come from each member's
' ExtraData, are restored into Protocol objects and are added to a list only once per distinct
' text. Both page-render handlers share the CurIndex, TotNumber, LeftOnThisPage and MainText
' fields, so each page call continues where the previous one stopped.
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommLearning.Stats.GUI
Friend Class ProtocolForm
    Inherits SolbeLio.CommTeaching.Docking.DockChild
    Friend Member As CommGroupPlugin.Group.Member
    Friend Connection As CommLearningPlugin
    Sub New(ByVal Member As CommGroupPlugin.Group.Member, ByVal Connection As CommLearningPlugin)
        MyBase.New()
        InitializeComponent()
        Me.Connection = Connection
        Me.Member = Member

        ' The &= appends the member and group names to whatever text these controls already carry,
        ' rather than replacing it.
        Me.Text &= Member.Name
        Label2.Text &= Member.Name
        Label1.Text &= Member.Parent.Name
        ' Fills both lists once at construction; later updates arrive through RefreshProtocol.
        RefreshProtocols()

    End Sub

    Public Sub RefreshProtocol(ByVal MemberChanged As CommGroupPlugin.Group.Member)
        ' A change to any member of the shown member's group alters the group list, so it also
        ' triggers a full reload, not only a change to the shown member itself.
        If MemberChanged.Parent Is Member.Parent OrElse MemberChanged Is Member Then
            RefreshProtocols()
        End If
    End Sub

    Private Sub RefreshProtocols()
        ' BeginUpdate and EndUpdate suspend repainting while both lists are cleared and refilled.
        ProtocolMember.BeginUpdate()
        ProtocolGroup.BeginUpdate()
        ProtocolMember.Items.Clear()
        ProtocolGroup.Items.Clear()
        Dim User As CommGroupPlugin.Group.Member
        Dim Prot As Protocol
        ' Members without a stored CommLearning/Protocol field are skipped; the shown member's
        ' entries go into both lists, every other member's only into the group list.
        For Each User In Member.Parent.Members.Values
            If User.ExtraData.ContainsField("CommLearning", "Protocol") Then
                Prot = New Protocol()
                Prot.Restore(User.ExtraData.ReadField("CommLearning", "Protocol"))
                If User Is Member Then
                    FillListWithProtocol(ProtocolMember, Prot)
                End If
                FillListWithProtocol(ProtocolGroup, Prot)
            End If
        Next
        ProtocolMember.EndUpdate()
        ProtocolGroup.EndUpdate()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private WithEvents MemberPrinter As EasyPrinter
    Private Sub cmdPrintMember_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintMember.Click
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MsgBox("Sie haben keinen Drucker installiert. Deshalb kann nicht gedruckt werden. Bitte installieren Sie einen Drucker.", MsgBoxStyle.Exclamation, "Kein Drucker installiert")
            Exit Sub
        End If

        ' The preview raises RenderPrint once per page, which MemberPrinter_RenderPrint handles.
        MemberPrinter = New EasyPrinter(EasyPrinter.PrintOptions.PrintPreview)
        MemberPrinter.ShowDialog()
    End Sub

    ''' <summary>
    ''' Pagination state shared by both render handlers: CurIndex is the offset in MainText where
    ''' the next page's body starts, with 0 meaning a new run; TotNumber counts pages of the current
    ''' run; LeftOnThisPage is the vertical space still free.
    ''' </summary>
    Private LeftOnThisPage As Int32
    Private CurIndex As Int32
    Private MainText As String
    Private TotNumber As Int32
    ''' <summary>
    ''' Renders one page: draws the title, rebuilds MainText from the member list, then draws as
    ''' much of it from CurIndex as fits and advances CurIndex by the characters fitted, requesting
    ''' another page until all text is out.
    ''' </summary>
    Private Sub MemberPrinter_RenderPrint(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal PCnt As System.Windows.Forms.PrintPreviewControl) Handles MemberPrinter.RenderPrint

        ' The page count starts again only with a new run, so the preview shows every page.
        If CurIndex = 0 Then TotNumber = 0
        Dim PrintArea As Rectangle = e.PageBounds
        PrintArea.Inflate(-20, -20)

        Dim DrawPosition As RectangleF = New RectangleF(PrintArea.X, PrintArea.Y, PrintArea.Width, PrintArea.Height)

        Dim PrevCurIndex As Int32 = CurIndex

        ' Each page starts with the full printable height available.
        LeftOnThisPage = PrintArea.Height

        ' The title is repeated at the top of every page.
        Dim PageTitle As String = "E-Learning Protokoll des Mitglieds " & Member.Name & " der Gruppe " & Member.Parent.Name

        Dim PageTitleFont As Font = New Font(Me.Font.FontFamily, 15, FontStyle.Bold, GraphicsUnit.Point)
        Dim RectUsed As RectangleF
        RectUsed = DrawPosition
        ' Measuring with the same size limit and format used for drawing keeps the title box and
        ' the height subtracted from LeftOnThisPage in agreement.
        RectUsed.Height = e.Graphics.MeasureString(PageTitle, PageTitleFont, New SizeF(RectUsed.Width, RectUsed.Height), StringFormat.GenericTypographic).Height
        e.Graphics.DrawString(PageTitle, PageTitleFont, Brushes.Blue, RectUsed, StringFormat.GenericTypographic)
        PageTitleFont.Dispose()
        LeftOnThisPage -= RectUsed.Height

        ' When the title leaves 6 units or less, the page ends without body text and CurIndex is
        ' unchanged, so the text starts on the next page.
        If LeftOnThisPage <= 6 Then GoTo FinishedPage

        Dim SB As New System.Text.StringBuilder("Protokollstart." & System.Environment.NewLine & System.Environment.NewLine)
        Dim itm As ListViewItem
        For Each itm In ProtocolMember.Items
            SB.Append(itm.Text)
            SB.Append(System.Environment.NewLine)
        Next
        SB.Append(System.Environment.NewLine & "Protokollende. Protkoll erstellt mit CommTeaching. http://www.lernsoftware.example/commteaching")
        ' MainText is rebuilt on every page, so CurIndex stays meaningful only while the list
        ' content matches that of the earlier pages.
        MainText = SB.ToString

        '******** 
        TotNumber += 1
        Dim EachItemFont As New Font(Me.Font.FontFamily, 10, FontStyle.Regular, GraphicsUnit.Point)

        ' The body starts 5 units below the title, and the height shrinks by the same amount to
        ' stay inside PrintArea.
        DrawPosition.Y += RectUsed.Height + 5
        DrawPosition.Height -= RectUsed.Height + 5

        Dim SpaceUsed As RectangleF = DrawPosition


        Dim charFitted As Integer
        Dim linesFilled As Int32


        ' charFitted receives how many characters of the remaining text fit the box; for a
        ' 3000-character text where 1200 fit, CurIndex becomes 1200 and the next page draws from
        ' there.
        SpaceUsed.Height = e.Graphics.MeasureString(MainText.Substring(CurIndex), EachItemFont, New SizeF(SpaceUsed.Width, SpaceUsed.Height), StringFormat.GenericTypographic, charFitted, linesFilled).Height


        e.Graphics.DrawString(MainText.Substring(CurIndex), EachItemFont, Brushes.Black, SpaceUsed, StringFormat.GenericTypographic)
        EachItemFont.Dispose()
        CurIndex += charFitted

        LeftOnThisPage -= SpaceUsed.Height


        ' Because of Length - 1, reaching the last character counts as done: with length 3000,
        ' CurIndex 2999 also resets to 0, which marks the run as finished for the next call.
        If CurIndex >= MainText.Length - 1 Then
            CurIndex = 0
        End If

        '************

        If LeftOnThisPage > 0 AndAlso CurIndex = 0 Then
            ' A run ends only when all text is printed with space left on the page; the preview
            ' then gets one row per rendered page, and HasMorePages stays False.
            If PCnt.Rows <> TotNumber Then

                PCnt.Rows = TotNumber

            End If
            Exit Sub
        End If

FinishedPage:
        ' Reached when text remains or the page had no room left.
        e.HasMorePages = True


    End Sub

    Private WithEvents GroupPrinter As EasyPrinter
    Private Sub cmdPrintGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintGroup.Click
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MsgBox("Sie haben keinen Drucker installiert. Deshalb kann nicht gedruckt werden. Bitte installieren Sie einen Drucker.", MsgBoxStyle.Exclamation, "Kein Drucker installiert")
            Exit Sub
        End If

        ' The preview raises RenderPrint per page, handled by GroupPrinter_RenderPrint.
        GroupPrinter = New EasyPrinter(EasyPrinter.PrintOptions.PrintPreview)
        GroupPrinter.ShowDialog()

    End Sub
    ''' <summary>
    ''' Same pagination as the member handler, using the same shared fields, but with a title naming
    ''' only the group and the body taken from the group list.
    ''' </summary>
    Private Sub GroupPrinter_RenderPrint(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal PCnt As System.Windows.Forms.PrintPreviewControl) Handles GroupPrinter.RenderPrint
        If CurIndex = 0 Then TotNumber = 0
        Dim PrintArea As Rectangle = e.PageBounds
        PrintArea.Inflate(-20, -20)

        Dim DrawPosition As RectangleF = New RectangleF(PrintArea.X, PrintArea.Y, PrintArea.Width, PrintArea.Height)

        Dim PrevCurIndex As Int32 = CurIndex

        LeftOnThisPage = PrintArea.Height

        Dim PageTitle As String = "E-Learning Protokoll der Gruppe " & Member.Parent.Name

        Dim PageTitleFont As Font = New Font(Me.Font.FontFamily, 15, FontStyle.Bold, GraphicsUnit.Point)
        Dim RectUsed As RectangleF
        RectUsed = DrawPosition
        RectUsed.Height = e.Graphics.MeasureString(PageTitle, PageTitleFont, New SizeF(RectUsed.Width, RectUsed.Height), StringFormat.GenericTypographic).Height
        e.Graphics.DrawString(PageTitle, PageTitleFont, Brushes.Blue, RectUsed, StringFormat.GenericTypographic)
        PageTitleFont.Dispose()
        LeftOnThisPage -= RectUsed.Height

        If LeftOnThisPage <= 6 Then GoTo FinishedPage

        Dim SB As New System.Text.StringBuilder("Protokollstart." & System.Environment.NewLine & System.Environment.NewLine)
        Dim itm As ListViewItem
        For Each itm In ProtocolGroup.Items
            SB.Append(itm.Text)
            SB.Append(System.Environment.NewLine)
        Next
        SB.Append(System.Environment.NewLine & "Protokollende. Protkoll erstellt mit CommTeaching. http://www.lernsoftware.example/commteaching")
        MainText = SB.ToString

        '******** 
        TotNumber += 1
        Dim EachItemFont As New Font(Me.Font.FontFamily, 10, FontStyle.Regular, GraphicsUnit.Point)

        DrawPosition.Y += RectUsed.Height + 5
        DrawPosition.Height -= RectUsed.Height + 5

        Dim SpaceUsed As RectangleF = DrawPosition


        Dim charFitted As Integer
        Dim linesFilled As Int32


        SpaceUsed.Height = e.Graphics.MeasureString(MainText.Substring(CurIndex), EachItemFont, New SizeF(SpaceUsed.Width, SpaceUsed.Height), StringFormat.GenericTypographic, charFitted, linesFilled).Height


        e.Graphics.DrawString(MainText.Substring(CurIndex), EachItemFont, Brushes.Black, SpaceUsed, StringFormat.GenericTypographic)
        EachItemFont.Dispose()
        CurIndex += charFitted

        LeftOnThisPage -= SpaceUsed.Height


        If CurIndex >= MainText.Length - 1 Then
            CurIndex = 0
        End If

        '************

        If LeftOnThisPage > 0 AndAlso CurIndex = 0 Then
            If PCnt.Rows <> TotNumber Then

                PCnt.Rows = TotNumber

            End If
            Exit Sub
        End If

FinishedPage:
        e.HasMorePages = True
    End Sub

    ''' <summary>
    ''' Adds each protocol item as a row of text, time and unit, skipping any item whose text
    ''' already appears in the first column; since the group list gathers items from all members, an
    ''' entry that several members share appears once.
    ''' </summary>
    Private Sub FillListWithProtocol(ByVal List As SortedListView, ByVal Protocol As Protocol)
        Dim p As Protocol.ProtocolItem
        Dim itm As ListViewItem
        For Each p In Protocol.Items

            Dim ProtContained As Boolean = False
            For Each itm In List.Items
                If itm.Text = p.ToString Then
                    ProtContained = True
                End If
            Next
            If Not ProtContained Then
                List.Items.Add(New ListViewItem(New String() {p.ToString, p.Time.ToString, p.Unit}))
            End If
        Next
    End Sub

    Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        ' The help plugin may be absent, in which case a message points to the plugin manager
        ' instead of opening help.
        If Connection.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            Connection.HelpPlug.ShowContent(Connection.ViewStats)
        End If
    End Sub
End Class
End Namespace
