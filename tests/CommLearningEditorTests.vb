Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.Plugins.CommLearning
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements
Imports Xunit

Public Class CommLearningEditorTests

    Private Shared Function Attachment(ByVal Name As String) As String
        Dim P As String = Path.Combine(Path.GetTempPath(), Name)
        File.WriteAllText(P, "Inhalt von " & Name)
        Return P
    End Function

    ''' <summary>The text as the editors' rich text boxes store it.</summary>
    Private Shared Function Rtf(ByVal Text As String) As Byte()
        Return Encoding.Unicode.GetBytes(New System.Windows.Forms.RichTextBox With {.Text = Text}.Rtf)
    End Function

    Private Shared Function Render(ByVal Elements As ICollection) As String
        Dim Out As New MemoryStream
        Dim Builder As New HTMLBuilder(Out)
        Builder.Start("Seite", False, "Buch", "Lektion", "", "", "", "")
        For Each E As ElementBase In Elements
            Builder.ApplyElement(E, False, False)
        Next
        Builder.CloseFile(False)
        Return Encoding.UTF8.GetString(Out.ToArray)
    End Function

    ''' <summary>
    ''' One element of each kind in the palette's order: p, img, a, video, evaluation, quiz,
    ''' crossword, fraction, Flash, HTML code, page properties, assistant text.
    ''' </summary>
    <Fact>
    Public Sub PageWithEveryElementIsSavedLoadedAgainAndRendered()
        Dim Ed As New EditorPlugin(Nothing, Nothing)
        Ed.AddAllElements()
        Dim Page As New Unit("Seite", Unit.UnitTypeEnum.Page)
        Dim Elements As New ArrayList
        For Each Proto As ElementBase In Ed.TagList
            Elements.Add(Proto.CreateInstance())
            Elements(Elements.Count - 1).Visible = True
        Next
        Elements(0).Settings = Rtf("Hebel" & vbLf & "Hebelgesetz: Kraft mal Kraftarm" & vbLf & "Last mal Lastarm")
        Elements(0).Visible = False
        Elements(1).BinData.Add("bild.png", Attachment("bild.png"))
        With CType(Elements(2), a)
            ._Type = a.LinkType.Inet : ._URL = "http://127.0.0.1/weiter" : ._Cap = "Weiter"
        End With
        Elements(3).Settings = New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 0}
        Elements(4).Settings = Rtf("Wie war es? [Radio|0|-1|1|gut|schlecht||||]")
        Elements(5).Settings = Rtf("Hauptstadt? [Text|0|Berlin]")
        ' Three columns of two cells, as the crossword's own editor writes them.
        Elements(6).Settings = New GUI.CrosswordEditor({"ABC:x"}, "<table id=""kreuz""></table>", {"AD".ToCharArray, "BE".ToCharArray, "CF".ToCharArray}).Save()
        Elements(7).Settings = New GUI.LessonInfo With {.PossibleLessonTypes = GUI.FracTask.FracTaskConstants.Add, .Difficulty = 2}.Save()
        With CType(Elements(8), Flash)
            ._Loop = True : ._Width = 320 : ._Height = 240 : .BinData.Add("film.swf", Attachment("film.swf"))
        End With
        CType(Elements(9), CHTML)._HTML = "<b>Code</b>"
        Elements(10).BinData.Add("icon.gif", Attachment("icon.gif"))
        CType(Elements(11), Agnt)._Text = "Hallo"

        Ed.SavePage(Page, Elements)
        Dim Loaded As IList = Ed.LoadPage(Page).GetValueList
        Assert.Equal(12, Loaded.Count)
        For i As Integer = 0 To 11
            Dim Before As ElementBase = Elements(i), After As ElementBase = Loaded(i)
            Assert.Equal(Before.Tag, After.Tag)
            Assert.Equal(Before.Name, After.Name)
            Assert.Equal(Before.Visible, After.Visible)
            Assert.Equal(Before.Settings, After.Settings)
            Assert.Equal(Before.BinData.Keys.Cast(Of String), After.BinData.Keys.Cast(Of String))
            For Each Key As String In Before.BinData.Keys
                Assert.Equal(File.ReadAllBytes(Before.BinData(Key)), File.ReadAllBytes(After.BinData(Key)))
            Next
        Next
        ' The crossword's editor gets the grid back as it was written.
        Dim Cross As ElementBase = Loaded(6)
        Cross.GetCreateForm()
        Cross.ClosingCreateForm()
        Assert.Equal(Elements(6).Settings, Cross.Settings)

        Dim Html As String = Render(Loaded)
        Assert.DoesNotContain("Hebel", Html)
        Assert.Contains("<a href=""http://127.0.0.1/weiter"">Weiter</a>", Html)
        Assert.Contains("<table id=""kreuz""></table>", Html)
        Assert.Matches("<form name=""form\d+"" action=""cl://QuestComplete/""", Html)
        Assert.Matches("<input type=""text"" name=""t_form\d+_0""", Html)
        Assert.Contains(">gut<", Html)
        ' Shown, the text comes out whole in every paragraph, whether its lines end in LF
        ' (Mono's RichTextBox) or in CRLF.
        Loaded(0).Visible = True
        Html = Render({Loaded(0)})
        Assert.Contains(">Hebelgesetz: Kraft mal Kraftarm", Html)
        Assert.Contains(">Last mal Lastarm", Html)
        Loaded(0).Settings = Encoding.Unicode.GetBytes(Encoding.Unicode.GetString(Loaded(0).Settings).Replace(vbLf, vbCrLf))
        Assert.Equal(Html, Render({Loaded(0)}))
    End Sub

    ''' <summary>
    ''' A text typed in the page editor's text panel with a word made bold, one italic and one underlined
    ''' through its toolbar, one red and one blue, and a paragraph centred and one right-aligned, keeps them
    ''' when the panel is closed and opened again, as a preview or a save does: in the box, in the preview
    ''' and in the saved page the pupil's player renders.
    ''' </summary>
    <Fact>
    Public Sub PageTextKeepsItsFormattingInThePreviewAndTheSavedPage()
        Dim Ed As New EditorPlugin(Nothing, Nothing)
        Ed.AddAllElements()
        Dim Page As New Unit("Seite", Unit.UnitTypeEnum.Page), Text As ElementBase = Ed.TagList(0).CreateInstance()
        Dim Host As New Form
        Host.Show()
        Host.Controls.Add(Text.GetCreateForm().MainForm)
        Dim Box As GUIExtensions.RTFEditor = Host.Controls.Find("RichtextEditor", True)(0)
        Box.RTFControl.Text = "Erster Absatz Kraftarm gleich." & vbLf & "Mitte rot" & vbLf & "Rechts blau"
        For Each Format As Object() In {New Object() {14, 8, "B"}, New Object() {0, 6, "I"}, New Object() {23, 6, "U"}, New Object() {31, 0, "AC"}, New Object() {41, 0, "AR"}}
            Box.RTFControl.Select(Format(0), Format(1))
            Click(Host, Format(2))
        Next
        ' as "Schriftfarbe wählen..." sets the colour picked in its dialog
        Box.RTFControl.Select(37, 3)
        Box.RTFControl.SelectionColor = Drawing.Color.Red
        Box.RTFControl.Select(48, 4)
        Box.RTFControl.SelectionColor = Drawing.Color.Blue
        Text.ClosingCreateForm()
        Host.Controls.Clear()
        Host.Controls.Add(Text.GetCreateForm().MainForm)
        Box = Host.Controls.Find("RichtextEditor", True)(0)
        For Each Align As Object() In {New Object() {31, HorizontalAlignment.Center}, New Object() {41, HorizontalAlignment.Right}}
            Box.RTFControl.Select(Align(0), 0)
            Assert.Equal(Align(1), Box.RTFControl.SelectionAlignment)
        Next
        Dim Html As String = Text.GetTag(True, False)
        Ed.SavePage(Page, {Text})
        Host.Dispose()
        ' Windows' colour table starts with an empty entry, so its \cf1 is the first colour
        Assert.Matches("000000""[^>]*>schwarz </font><font color=""#FF0000""[^>]*>rot<", RTFConverter.GetHTML("{\rtf1\ansi\deff0{\fonttbl{\f0\fnil\fcharset0 Arial;}}" & vbCrLf & "{\colortbl ;\red255\green0\blue0;}" & vbCrLf & "\viewkind4\uc1\pard\f0\fs20 schwarz \cf1 rot\cf0\par" & vbCrLf & "}"))
        For Each Shown As String In {Html, Render(Ed.LoadPage(Page).Values)}
            Assert.Contains("<i>Erster</i>", Shown)
            Assert.Matches("<b>Kraftarm ?</b>", Shown)
            Assert.Contains("<u>gleich</u>", Shown)
            Assert.DoesNotContain("<u>.", Shown)
            Assert.Matches("(?s)<div align=""center"">.*Mitte.*FF0000"".*rot.*<div align=""right"">.*Rechts.*0000FF"".*blau", Shown)
        Next
    End Sub

    ''' <summary>Clicks the button with Tag on a tool bar of the page editor's panel in Host.</summary>
    Private Shared Sub Click(ByVal Host As Form, ByVal Tag As String)
        Dim Bar As ToolBar = Host.Controls.Find("tlbFmt", True)(0)
        GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Bar, {New ToolBarButtonClickEventArgs(Bar.Buttons.Cast(Of ToolBarButton).First(Function(B) Equals(B.Tag, Tag)))})
    End Sub

    ''' <summary>The page editor on a new page, in a shown window as its tab is.</summary>
    Private Shared Function PageEditor(ByVal Ed As EditorPlugin, ByVal Page As Unit, ByVal Host As Form) As UnitEditor
        Ed.AddAllElements()
        PageEditor = New UnitEditor(Page, Ed, Nothing)
        Host.Controls.Add(PageEditor.MainForm)
        Host.Show()
    End Function

    ''' <summary>The questionnaire's panel that the page editor shows.</summary>
    Private Shared Function ShownPanel(ByVal Editor As UnitEditor) As GUI.Quest
        Return GetType(UnitEditor).GetField("ShownPanel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Editor)
    End Function

    ''' <summary>A click of the left mouse button on Target at At, in Target's coordinates.</summary>
    Private Shared Sub MouseClick(ByVal Target As Control, ByVal At As Drawing.Point)
        For Each Name As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, {New MouseEventArgs(MouseButtons.Left, 1, At.X, At.Y, 0)})
        Next
    End Sub

    ''' <summary>While it stands, the error reports that the program gets through Application.ThreadException go to Errors.</summary>
    Private Class ErrorReports
        Implements IDisposable
        Private ReadOnly Report As Threading.ThreadExceptionEventHandler

        Public Sub New(ByVal Errors As List(Of Exception))
            Report = Sub(S, E) Errors.Add(E.Exception)
            AddHandler Application.ThreadException, Report
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler Application.ThreadException, Report
        End Sub
    End Class

    ''' <summary>The page editor filling the window, with a questionnaire added.</summary>
    Private Shared Function QuestionnaireEditor(ByVal Ed As EditorPlugin, ByVal Page As Unit, ByVal Host As Form) As UnitEditor
        QuestionnaireEditor = PageEditor(Ed, Page, Host)
        QuestionnaireEditor.MainForm.Dock = DockStyle.Fill
        QuestionnaireEditor.AddElement(Ed.TagList(5))
    End Function

    ''' <summary>
    ''' A questionnaire with a word made bold and, at the end of its line, a Text field with its answer keeps both
    ''' through Vorschau and Speichern: the word in the box and the saved page, the field its colour, so a click
    ''' on it shows its answer, which can then be changed.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireKeepsItsBoldWordAndItsFieldThroughPreviewAndSave()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Page As New Unit("Seite", Unit.UnitTypeEnum.Page), Host As New Form With {.Width = 480}
        Dim Editor As UnitEditor = QuestionnaireEditor(Ed, Page, Host)
        Dim Box As RichTextBox = Host.Controls.Find("rtfB", True)(0)
        ' narrower than its design, as with the Aufgaben and Hilfe panels open, the question keeps its room
        Assert.True(Box.Width > 200, "the question has no room")
        Box.Text = "Die Hauptstadt ist "
        Box.Select(4, 10)
        Click(Host, "B")
        Box.Select(Box.TextLength, 0)
        Click(Host, "Text")
        Host.Controls.Find("txtAns", True)(0).Text = "Bonn"
        CType(Host.Controls.Find("cmdApply", True)(0), Button).PerformClick()
        Editor.cmdPreview.PerformClick()
        Editor.Tabs.SelectedTab = Editor.tpSettings
        Box = Host.Controls.Find("rtfB", True)(0)
        Box.Select(4, 10)
        Assert.True(Box.SelectionFont.Bold, "bold word lost")
        Box.Select(Box.Text.IndexOf("[Text") + 2, 0)
        Dim Answer As Control = Host.Controls.Find("txtAns", True).FirstOrDefault()
        Assert.True(Answer IsNot Nothing AndAlso Answer.Text = "Bonn", "a click on the field shows no answer")
        ' brackets and bars would end the field's marker early, so the answer loses them
        Answer.Text = "[Ber|lin]"
        CType(Host.Controls.Find("cmdApply", True)(0), Button).PerformClick()
        Editor.cmdSave.PerformClick()
        Host.Dispose()
        Dim Quiz As ElementBase = Ed.LoadPage(Page).Values(0)
        Assert.Contains("|Berlin]", Encoding.Unicode.GetString(Quiz.Settings))
        Assert.Matches("<b>Hauptstadt ?</b>", Quiz.GetTag(False, False))
    End Sub

    ''' <summary>
    ''' With the questionnaire's tool bar in one row, a click on the Text button, which X hands to the topmost
    ''' control at its place, reaches the bar and puts a Text field into the question.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireTextButtonTakesAClickInAOneRowToolBar()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Host As New Form With {.Width = 1000}
        QuestionnaireEditor(Ed, New Unit("Seite", Unit.UnitTypeEnum.Page), Host)
        Dim Bar As ToolBar = Host.Controls.Find("tlbFmt", True)(0)
        Dim Rect As Drawing.Rectangle = Bar.Buttons.Cast(Of ToolBarButton).First(Function(B) Equals(B.Tag, "Text")).Rectangle
        Assert.Equal(Bar.Buttons(0).Rectangle.Top, Rect.Top)
        Dim At As Drawing.Point = Bar.PointToScreen(Rect.Location + New Drawing.Size(5, 5)), Target As Control = Host
        Do While Target.GetChildAtPoint(Target.PointToClient(At), GetChildAtPointSkip.Invisible) IsNot Nothing
            Target = Target.GetChildAtPoint(Target.PointToClient(At), GetChildAtPointSkip.Invisible)
        Loop
        MouseClick(Target, Target.PointToClient(At))
        Dim Text As String = Host.Controls.Find("rtfB", True)(0).Text
        Host.Dispose()
        Assert.Contains("[Text|", Text)
    End Sub

    ''' <summary>
    ''' Five times Vorschau and Speichern leave a text and a questionnaire as typed, one line each, with the one
    ''' paragraph mark the box writes.
    ''' </summary>
    <Fact>
    Public Sub PreviewsAndSavesAddNoEmptyParagraph()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Page As New Unit("Seite", Unit.UnitTypeEnum.Page), Host As New Form
        Dim Editor As UnitEditor = PageEditor(Ed, Page, Host)
        For Each Proto As ElementBase In {Ed.TagList(0), Ed.TagList(5)}
            Editor.AddElement(Proto)
            CType(Host.Controls.Find("rtfB", True)(0), RichTextBox).Text = "Wippe."
            For I As Integer = 1 To 5
                Editor.cmdPreview.PerformClick()
                Editor.cmdSave.PerformClick()
            Next
            Assert.Equal("Wippe.", Host.Controls.Find("rtfB", True)(0).Text)
        Next
        Host.Dispose()
        For Each E As ElementBase In Ed.LoadPage(Page).Values
            Assert.Single(Regex.Matches(Encoding.Unicode.GetString(E.Settings), "\\par\b"))
        Next
    End Sub

    ''' <summary>
    ''' A Check field that was clicked, which selects it whole, keeps its colour at the next key, so a later click
    ''' selects it again as a field.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireClickedFieldKeepsItsColourAtTheNextKey()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Host As New Form With {.Width = 1000}
        QuestionnaireEditor(Ed, New Unit("Seite", Unit.UnitTypeEnum.Page), Host)
        Dim Box As RichTextBox = Host.Controls.Find("rtfB", True)(0)
        Box.Text = "Ist die Wippe im Gleichgewicht? "
        Box.Select(Box.TextLength, 0)
        Click(Host, "Check")
        Box.SelectionStart = Box.Text.IndexOf("[Check") + 5
        Dim Field As Drawing.Color = Box.SelectionColor
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Box, {New KeyEventArgs(Keys.End)})
        Box.SelectionStart = Box.TextLength
        Box.SelectionStart = Box.Text.IndexOf("[Check") + 5
        Dim Clicked As String = Box.SelectedText, Colour As Drawing.Color = Box.SelectionColor
        Host.Dispose()
        Assert.Equal(Field, Colour)
        Assert.StartsWith("[Check", Clicked)
    End Sub

    ''' <summary>
    ''' A Check field put in at the very start, before a heading, and its answer taken over leave the heading in its
    ''' own colour on the saved page.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireFieldAtTheStartLeavesTheTextAfterItInItsColour()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Page As New Unit("Seite", Unit.UnitTypeEnum.Page), Host As New Form With {.Width = 1000}
        Dim Editor As UnitEditor = QuestionnaireEditor(Ed, Page, Host)
        Dim Box As RichTextBox = Host.Controls.Find("rtfB", True)(0)
        Box.Text = "Fragen zur Wippe"
        Box.Select(0, 0)
        Click(Host, "Check")
        Host.Controls.Find("txtChAns1", True)(0).Text = "Ja"
        CType(Host.Controls.Find("cmdApply", True)(0), Button).PerformClick()
        Editor.cmdSave.PerformClick()
        Host.Dispose()
        Assert.Matches("000000""[^>]*>Fragen zur Wippe<", Ed.LoadPage(Page).Values(0).GetTag(False, False))
    End Sub

    ''' <summary>
    ''' A Text field in the second line of a first question that wraps, clicked and its answer changed in the panel, then
    ''' Rechtsbündig: the question is right-aligned, the next one is not, and the field stays selected as it was.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireRightAlignsAWrappedFirstQuestionFromItsSecondLine()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Host As New Form With {.Width = 480}, Aligns As New List(Of HorizontalAlignment)
        QuestionnaireEditor(Ed, New Unit("Seite", Unit.UnitTypeEnum.Page), Host)
        Dim Box As RichTextBox = Host.Controls.Find("rtfB", True)(0)
        Box.Text = "Dies ist eine lange erste Frage zur Wippe, die so lang ist, dass sie sicher in die naechste Zeile umbricht: " & vbLf & "Zweite Frage"
        Box.Select(Box.Text.IndexOf(vbLf), 0)
        Click(Host, "Text")
        CType(Host.Controls.Find("cmdApply", True)(0), Button).PerformClick()
        Assert.True(Box.GetLineFromCharIndex(Box.Text.IndexOf("[Text")) > 0, "the first question does not wrap")
        Box.Select(Box.TextLength, 0)
        Box.SelectionStart = Box.Text.IndexOf("[Text") + 2
        Host.Controls.Find("txtAns", True)(0).Text = "Bonn"
        Click(Host, "AR")
        Dim Field As String = Box.SelectedText
        For Each At As Integer In {0, Box.TextLength}
            Box.Select(At, 0)
            Aligns.Add(Box.SelectionAlignment)
        Next
        Host.Dispose()
        Assert.Equal("[Text|-1|]", Field)
        Assert.Equal("Right Left", String.Join(" ", Aligns))
    End Sub

    ''' <summary>
    ''' A centred heading after a Check field, made to wrap, whose second line is deleted, then a click below the text,
    ''' Vorlagen > Aufzählung, the Check button and BackSpace raise no error report, and the field is still one.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireWrappedHeadingAfterAFieldLosesItsSecondLineWithNoError()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Host As New Form With {.Width = 1000}, Errors As New List(Of Exception)
        Dim Editor As UnitEditor = QuestionnaireEditor(Ed, New Unit("Seite", Unit.UnitTypeEnum.Page), Host)
        Dim Box As RichTextBox = Host.Controls.Find("rtfB", True)(0)
        Box.Text = "Fragen zur Wippe"
        Click(Host, "AC")
        Box.Select(0, 0)
        Click(Host, "Check")
        CType(Host.Controls.Find("cmdApply", True)(0), Button).PerformClick()
        Box.Focus()
        Press(Keys.End)
        Box.SelectedText = " - eine sehr lange Ueberschrift, die sicher in die naechste Zeile umbricht"
        Box.Select(Box.GetFirstCharIndexFromLine(1), Box.TextLength - Box.GetFirstCharIndexFromLine(1))
        Using New ErrorReports(Errors)
            Press(Keys.Delete)
            MouseClick(Box, New Drawing.Point(10, Box.Height - 10))
            ShownPanel(Editor).mnBullets.OnClick(EventArgs.Empty)
            Click(Host, "Check")
            Press(Keys.Back)
        End Using
        Box.Select(Box.TextLength, 0)
        Box.SelectionStart = 3
        Dim Clicked As String = Box.SelectedText
        Host.Dispose()
        Assert.Empty(Errors)
        Assert.StartsWith("[Check", Clicked)
    End Sub

    ''' <summary>
    ''' Keys that would change part of a field leave it whole, as its protection does on Windows: a letter typed over the
    ''' field a click selected, Delete just before it and BackSpace just after it at the end of its line. A letter typed
    ''' just after it goes in, and BackSpace just after the letter removes the letter, and only it; BackSpace on the
    ''' selected field removes it whole, and only it.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireKeysLeaveAFieldWhole()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Host As New Form With {.Width = 1000}, Texts As New List(Of String)
        QuestionnaireEditor(Ed, New Unit("Seite", Unit.UnitTypeEnum.Page), Host)
        Dim Box As RichTextBox = Host.Controls.Find("rtfB", True)(0)
        Box.Text = "Antwort: "
        Box.Select(Box.TextLength, 0)
        Click(Host, "Radio")
        CType(Host.Controls.Find("cmdApply", True)(0), Button).PerformClick()
        Dim Field As String = Box.Text
        Box.Focus()
        For Each KeyAt As Object() In {New Object() {12, Keys.A}, New Object() {9, Keys.Delete}, New Object() {Field.Length, Keys.Back}, New Object() {Field.Length, Keys.X}, New Object() {Field.Length + 1, Keys.Back}, New Object() {Field.Length, Keys.X}, New Object() {12, Keys.Back}}
            Box.Select(Box.TextLength, 0)
            Box.SelectionStart = KeyAt(0)
            Press(KeyAt(1))
            Texts.Add(Box.Text)
        Next
        Host.Dispose()
        Assert.Equal({Field, Field, Field, Field & "x", Field, Field & "x", "Antwort: x"}, Texts)
    End Sub

    ''' <summary>
    ''' BackSpace on a letter typed just after a Check field that ends the text, right after the Check button and End,
    ''' removes the letter, and only it, round after round, also with the Fett button clicked at the caret first, and a
    ''' letter then coloured as Schriftfarbe colours it, and the box still paints, with no error report.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireBackSpaceBehindAFieldAtTheEndLeavesTheBoxPainting()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Host As New Form With {.Width = 1000}, Errors As New List(Of Exception)
        QuestionnaireEditor(Ed, New Unit("Seite", Unit.UnitTypeEnum.Page), Host)
        Dim Box As RichTextBox = Host.Controls.Find("rtfB", True)(0)
        Using New ErrorReports(Errors)
            For Each Bold As Boolean In {False, True}
                Box.Text = "Antwort: "
                Box.Select(Box.TextLength, 0)
                Click(Host, "Check")
                Press(Keys.End)
                If Bold Then Click(Host, "B")
                For Each Key As Keys In {Keys.Y, Keys.Back, Keys.Y, Keys.Back}
                    Press(Key)
                Next
                Box.Refresh()
            Next
            Press(Keys.Y)
            Box.Select(Box.TextLength - 1, 1)
            Box.SelectionColor = Drawing.Color.Red
            Press(Keys.End)
            Press(Keys.Back)
            Box.Refresh()
            Application.DoEvents()
        End Using
        Dim Text As String = Box.Text
        Host.Dispose()
        Assert.Empty(Errors)
        Assert.Equal("Antwort: [Check|1||0||0||0||0||0||0]", Text)
    End Sub

    ''' <summary>
    ''' Return just after a Check field at the end of a line starts a new line, and the letters typed there have the colour
    ''' from before the field: in an Überschrift 1 text, with the field taken over and the caret put right of it by a click,
    ''' with no error report, and in plain text right after the Check button and End. A click right of the field then puts
    ''' the caret just after it, where a letter goes in and two BackSpaces remove the letter and stop at the field.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireReturnAfterAFieldStartsALineInTheColourBeforeIt()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Host As New Form With {.Width = 1000}, Errors As New List(Of Exception), Lines As New List(Of String)
        Dim Editor As UnitEditor = QuestionnaireEditor(Ed, New Unit("Seite", Unit.UnitTypeEnum.Page), Host)
        Dim Box As RichTextBox = Host.Controls.Find("rtfB", True)(0)
        Using New ErrorReports(Errors)
            For Each Heading As Boolean In {True, False}
                Box.Text = "Antwort: "
                Box.SelectAll()
                If Heading Then ShownPanel(Editor).mnH1.OnClick(EventArgs.Empty)
                Box.Select(9, 0)
                Click(Host, "Check")
                If Heading Then
                    CType(Host.Controls.Find("cmdApply", True)(0), Button).PerformClick()
                    MouseClick(Box, Box.GetPositionFromCharIndex(Box.Text.IndexOf("]")) + New Drawing.Size(40, 5))
                Else
                    Press(Keys.End)
                End If
                For Each Key As Keys In {Keys.Return, Keys.W, Keys.E}
                    Press(Key)
                Next
                ' a click, not the second of a double click
                Threading.Thread.Sleep(SystemInformation.DoubleClickTime)
                MouseClick(Box, Box.GetPositionFromCharIndex(Box.Text.IndexOf("]")) + New Drawing.Size(40, 5))
                For Each Key As Keys In {Keys.Y, Keys.Back, Keys.Back}
                    Press(Key)
                Next
                Box.Select(0, 1)
                Dim Before As Drawing.Color = Box.SelectionColor
                Box.Select(Box.Text.IndexOf("]") + 2, 1)
                Lines.Add(Box.Text.Substring(Box.Text.IndexOf("]") + 1).TrimEnd(CChar(vbLf)) & " " & Box.SelectionColor.Equals(Before))
            Next
        End Using
        Host.Dispose()
        Assert.Empty(Errors)
        Assert.Equal({vbLf & "we True", vbLf & "we True"}, Lines)
    End Sub

    ''' <summary>
    ''' The answer comes back URL-encoded, as a browser submits the form.
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireAnswerIsCountedInTheStatistics()
        Dim Quiz As New Questions(False)
        Quiz.Settings = Rtf("Wo liegt die Messe? [Text|0|Frankfurt am Main]")
        Quiz.CurrentUnit = New Unit("Seite", Unit.UnitTypeEnum.Page)
        Quiz.Player = New Student.Player(Nothing)
        Dim Field As String = Regex.Match(Quiz.GetTag(False, False), "name=""(t_form\d+_0)""").Groups(1).Value
        Dim Cancel As Boolean
        Quiz.OnSiteNavigation("cl://QuestComplete/?" & Field & "=frankfurt+am+Main&Submit=Absenden", Nothing, Cancel)
        Assert.True(Cancel)

        Dim Stat As New FormStats
        Stat.Restore(Quiz.CurrentUnit.StatForThisComputer.GetStatData(Quiz, "Fragebogen- Statistik"))
        Dim Item As QuestStatItem = Stat.Elements(0)
        Dim Answer As QuestSolution = Item.Solutions(0)
        Assert.Equal(1, Item.Solutions.Count)
        Assert.True(Answer.IsCorrect)
        Assert.Equal(1, Answer.AnswerCount)
    End Sub

    ''' <summary>
    ''' A drop-down left at its empty first option is passed over while the rest of the form is counted;
    ''' eleven choice questions on one page are named apart (question 1's answers and question 10).
    ''' </summary>
    <Fact>
    Public Sub QuestionnaireWithAnEmptyDropDownAndElevenChoicesIsCounted()
        Dim Text As String = "Hauptstadt? [Text|-1|Bonn] Farbe? [Radio|0|0|1|rot|blau||||]"
        For I As Integer = 2 To 11
            Text &= " Frage " & I & "? [Radio|0|-1|2|ja|nein " & I & "||||]"
        Next
        Dim Quiz As New Questions(False)
        Quiz.Settings = Rtf(Text)
        Quiz.CurrentUnit = New Unit("Seite", Unit.UnitTypeEnum.Page)
        Quiz.Player = New Student.Player(Nothing)
        Dim Html As String = Quiz.GetTag(False, False)
        Dim Form As String = Regex.Match(Html, "name=""t_(form\d+)_0""").Groups(1).Value
        Assert.Contains("name=""r_" & Form & "_10""", Html)
        Dim Cancel As Boolean
        Quiz.OnSiteNavigation("cl://QuestComplete/?t_" & Form & "_0=Bonn&r_" & Form & "_0=&r_" & Form & "_10=1&Submit=Absenden", Nothing, Cancel)
        Assert.True(Cancel)

        Dim Stat As New FormStats
        Stat.Restore(Quiz.CurrentUnit.StatForThisComputer.GetStatData(Quiz, "Fragebogen- Statistik"))
        Assert.Equal(2, Stat.Elements.Count)
        Dim Capital As QuestStatItem = Stat.Elements.Cast(Of QuestStatItem).Single(Function(E) E.QuestType = QuestStatItem.QuestTypeConstants.Text)
        Assert.Equal(1, Capital.Solutions.Count)
        Assert.True(CType(Capital.Solutions(0), QuestSolution).IsCorrect)
        Assert.Equal(1, CType(Capital.Solutions(0), QuestSolution).AnswerCount)
        Dim Last As QuestStatItem = Stat.Elements.Cast(Of QuestStatItem).Single(Function(E) E.QuestType = QuestStatItem.QuestTypeConstants.Radio)
        Assert.Equal({0, 1}, Last.Solutions.Cast(Of QuestSolution).Select(Function(S) S.AnswerCount))
    End Sub

    ''' <summary>
    ''' A picture whose path is typed into the picture's panel and taken with Return is the one on the saved page.
    ''' </summary>
    <Fact>
    Public Sub PictureTypedWithItsPathIsTheSavedOne()
        Dim Ed As New EditorPlugin(Nothing, Nothing), Page As New Unit("Seite", Unit.UnitTypeEnum.Page), Host As New Form
        Dim Editor As UnitEditor = PageEditor(Ed, Page, Host)
        Editor.AddElement(Ed.TagList(1))
        Using Bmp As New Drawing.Bitmap(4, 4)
            Bmp.Save("wippe.png", Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim PathBox As Control = Host.Controls.Find("txtPath", True)(0)
        PathBox.Text = "wippe.png"
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(PathBox, {New KeyPressEventArgs(ChrW(13))})
        Editor.cmdSave.PerformClick()
        Host.Dispose()
        Assert.Equal({"wippe.png"}, CType(Ed.LoadPage(Page).Values(0), ElementBase).BinData.Keys.Cast(Of String))
        File.Delete("wippe.png")
    End Sub

    ''' <summary>
    ''' An internet link whose address was never typed renders, and one to https:// keeps its scheme.
    ''' </summary>
    <Fact>
    Public Sub InternetLinkWithoutAddressOrToHttpsRenders()
        Dim Link As New a With {._Type = a.LinkType.Inet, ._Cap = "Weiter"}
        Assert.Equal("<a href=""http://"">Weiter</a>", Link.GetTag(False, False))
        Link._URL = "https://127.0.0.1/weiter"
        Assert.Equal("<a href=""https://127.0.0.1/weiter"">Weiter</a>", Link.GetTag(False, False))
    End Sub

End Class
