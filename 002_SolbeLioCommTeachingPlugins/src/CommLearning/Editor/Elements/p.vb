' Provides the text-block element of the editor and a converter from the RTF of its rich-text box
' to HTML. The p element keeps its content as an RTF string, re-read from its GUI.frmP editor
' while that form exists, stored as UTF-16 bytes by Settings and rendered by GetTag through
' RTFConverter.GetHTML. RTFConverter keeps all state in shared fields: GetHTML resets them, fills
' font and colour lookups from the header, then walks the body paragraph by paragraph, letting
' GetTag update the current formatting that GetText and GetHTMLAndText read. Two conversions
' running at once would overwrite each other's state.
Imports CommBase
Imports PluginInterface
Imports System.Windows.Forms
Namespace CommLearning.Editor.Elements
    Friend NotInheritable Class p
        Inherits ElementBase
        Private _Key As String
        ''' <summary>
        ''' RTF source of the block. Settings and GetTag refresh it from the open editor; otherwise
        ''' it holds the text last decoded by the Settings setter.
        ''' </summary>
        Public _Text As String
        Private _Name As String = "Inhalte\Text"
        Private _Vis As Boolean = True
        ''' <summary>
        ''' Set only by GetCreateForm and never cleared here, so once a form has been opened
        ''' HasChanged stays True.
        ''' </summary>
        Private _Changed As Boolean
        Private PFrm As GUI.frmP
        Public Overrides ReadOnly Property Highlander() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property MustBeFirstOnPage() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property MustBeLastOnPage() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property MustBeAloneOnPage() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Property Settings() As Byte()
            Get
                ' While the editor form exists its RTF replaces the stored text, so saving picks
                ' up edits made in the form.
                If Not PFrm Is Nothing Then
                    _Text = GUIExtensions.RTFEditor.GetRtf(PFrm.RichtextEditor.RTFControl)

                End If
                ' VB string comparison treats Nothing and "" as equal, so both an unset and an
                ' empty text give an empty array.
                If _Text = Nothing Then
                    Return New Byte() {}
                End If
                ' UTF-16 little-endian without a byte-order mark; the setter decodes with the same
                ' encoding.
                Return System.Text.Encoding.Unicode.GetBytes(_Text)
            End Get
            Set(ByVal value As Byte())
                ' Null or empty input keeps the previous text instead of clearing it.
                If Not value Is Nothing AndAlso value.Length > 0 Then
                    _Text = System.Text.Encoding.Unicode.GetString(value)
                End If
            End Set
        End Property

        Public Overrides Function GetCreateForm() As SolbeLio.CommTeaching.Docking.DockChild
            ' Opening the editor counts as a change even before anything is typed.
            _Changed = True
            PFrm = New GUI.frmP(Me)
            Return PFrm
        End Function

        Public Overrides Sub ClosingCreateForm()
            ' Uses the form from GetCreateForm. PFrm is not reset here, so Settings, GetTag and
            ' HasChanged keep reading that form's editor afterwards.
            PFrm.ClosingForm()
        End Sub

        Public Overrides Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Fügt einen Textblock ein."
            End Get
        End Property

        Public Overrides ReadOnly Property Tag() As String
            Get
                Return "p"
            End Get
        End Property

        Public Overrides Function CreateInstance() As ElementBase
            Return New p
        End Function

        Public Overrides Property Visible() As Boolean
            Get
                Return _Vis
            End Get
            Set(ByVal value As Boolean)
                _Vis = value
            End Set
        End Property

        Public Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String
            If Not PFrm Is Nothing Then
                _Text = GUIExtensions.RTFEditor.GetRtf(PFrm.RichtextEditor.RTFControl)
            End If
            ' Nothing or empty text yields an empty paragraph that still carries the id.
            If _Text <> Nothing Then
                Return "<p id=""" & Name & """>" & RTFConverter.GetHTML(_Text) & "</p>"
            Else
                Return "<p id=""" & Name & """></p>"
            End If
        End Function

        Public Overrides ReadOnly Property HasChanged() As Boolean
            Get
                If Not PFrm Is Nothing Then
                    ' Non-short-circuit Or on two booleans: True if the control reports edits or a
                    ' form was ever opened.
                    Return PFrm.RichtextEditor.RTFControl.Modified Or _Changed
                Else
                    Return _Changed
                End If
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Converts a subset of RTF to HTML. Paragraph words become div or span wrappers, character
    ''' words change the shared current formatting, and each text run is wrapped in a font tag
    ''' carrying that formatting.
    ''' </summary>
    Public Class RTFConverter


        ''' <summary>
        ''' Font keys such as "f0" mapped to the font name read from \fonttbl.
        ''' </summary>
        Private Shared fonts As SortedList
        ''' <summary>
        ''' Keys "cf0", "cf1", … mapped to colours from \colortbl. GetHTML presets "cf0" to black,
        ''' so that key exists even without a table.
        ''' </summary>
        Private Shared colors As SortedList
        ''' <summary>
        ''' Current character formatting. GetTag sets it from control words, and GetText and
        ''' GetHTMLAndText read it; it carries over from one paragraph to the next until changed.
        ''' </summary>
        Private Shared CurrentFont As Integer
        Private Shared CurrentColor As Integer
        Private Shared CurrentSize As Integer
        ''' <summary>
        ''' Paragraph indents in points from \li and \ri. They persist across paragraphs until a
        ''' paragraph starting with \pard resets them.
        ''' </summary>
        Private Shared CurrentIndentLeft As Integer
        Private Shared CurrentIndentRight As Integer
        Private Shared CurrentBold As Boolean
        Private Shared CurrentItalic As Boolean
        Private Shared CurrentUnderLine As Boolean

        ''' <summary>
        ''' Any exception anywhere in the parse returns a German error message instead of partial
        ''' HTML.
        ''' </summary>
        Public Shared Function GetHTML(ByVal rtf As String) As String
            Try
                CurrentFont = 0
                CurrentColor = 0
                ' Default size of 12 pt until a \fs word is seen.
                CurrentSize = 12
                CurrentBold = False
                CurrentItalic = False
                CurrentUnderLine = False
                CurrentIndentLeft = 0
                CurrentIndentRight = 0
                fonts = New SortedList
                colors = New SortedList
                Dim HTML As String
                'HTML-Header bauen:
                colors.Add("cf0", Color.FromArgb(0, 0, 0))
                ' Mono's RichTextBox ends its lines with LF alone; the parsing below reads CRLF.
                rtf = rtf.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
                ' Searching from position 1 skips the outer brace and finds the next group,
                ' normally the font table. For "{\rtf1\ansi{\fonttbl{\f0\fnil Sans;}}…}" the text
                ' becomes "\fonttbl{\f0\fnil Sans;}}…", so everything before the font table is
                ' dropped.
                Dim index As Integer = rtf.IndexOf("{", 1)
                rtf = rtf.Trim.Substring(index + 1, rtf.LastIndexOf("}") - index - 1).Trim()

                Dim HeaderStart As Boolean
                'Schriftarten:
                index = rtf.IndexOf("\fonttbl{")
                Dim WriteHeader As Boolean
                If index > -1 Then
                    WriteHeader = True
                    HeaderStart = True
                Else
                    HeaderStart = False
                End If
                ' Moves to the backslash that starts the first font entry; \fonttbl{ is nine
                ' characters long.
                index = rtf.IndexOf("\", index + 8)
                Dim tmpEnd As Integer
                While HeaderStart
                    ' Parses each entry: the key is the first control word, and the name runs from
                    ' the next space to the semicolon. "\f0\fnil Sans;" gives fonts("f0") =
                    ' "Sans".
                    Dim tmpIndex As Integer = rtf.IndexOf("\", index + 1)
                    Dim key As String = rtf.Substring(index + 1, tmpIndex - index - 1)
                    index = rtf.IndexOf(" ", tmpIndex)
                    tmpEnd = rtf.IndexOf(";", index)
                    Dim value As String = rtf.Substring(index + 1, tmpEnd - index - 1)
                    fonts.Add(key, value)
                    index = rtf.IndexOf("\", tmpEnd + 2)
                    ' ";}}" closes the last entry and the table itself, which ends the loop.
                    If rtf.Substring(tmpEnd + 1, 2) = "}}" Then
                        HeaderStart = False
                    End If
                End While

                index = rtf.IndexOf("\fonttbl{")
                If index > -1 Then
                    ' Removes the whole table from \fonttbl through the closing ";}}", which is
                    ' why three characters are added past tmpEnd.
                    rtf = rtf.Remove(index, tmpEnd - index + 3).Trim
                End If

                'Farben:
                index = rtf.IndexOf("{\colortbl") + 10
                Dim HasColor As Boolean
                ' "{\colortbl" is ten characters long, so a missing table gives -1 + 10 = 9.
                If index > 9 Then
                    HasColor = True
                    HeaderStart = True
                Else
                    HeaderStart = False
                End If
                ' Windows' table starts with an empty entry, so \cf1 is its first colour; Mono's has none and \cf0 is.
                Dim count As Integer = If(HasColor AndAlso rtf.Substring(index).TrimStart.StartsWith(";"), 1, 0)
                Dim red, green, blue As Byte
                While HeaderStart
                    ' Each entry is read as three numbers between the words red, green and blue
                    ' and the following backslash or semicolon. "\red255\green0\blue0;" gives
                    ' (255, 0, 0).
                    index = rtf.IndexOf("red", index)
                    tmpEnd = rtf.IndexOf("\", index + 1)
                    red = Byte.Parse(rtf.Substring(index + 3, tmpEnd - index - 3), Globalization.NumberFormatInfo.InvariantInfo)
                    index = rtf.IndexOf("green", tmpEnd + 1)
                    tmpEnd = rtf.IndexOf("\", index + 1)
                    green = Byte.Parse(rtf.Substring(index + 5, tmpEnd - index - 5), Globalization.NumberFormatInfo.InvariantInfo)
                    index = rtf.IndexOf("blue", tmpEnd + 1)
                    tmpEnd = rtf.IndexOf(";", index + 1)
                    blue = Byte.Parse(rtf.Substring(index + 4, tmpEnd - index - 4), Globalization.NumberFormatInfo.InvariantInfo)

                    ' A semicolon directly followed by "}" marks the last entry.
                    If rtf.Substring(tmpEnd, 2) = ";}" Then
                        HeaderStart = False
                    End If
                    index = tmpEnd + 2
                    ' Assigning through the indexer adds or replaces the entry, so with no leading
                    ' empty entry the table's first colour overwrites the preset black "cf0".
                    colors("cf" & count) = Color.FromArgb(red, green, blue)
                    count += 1
                End While
                tmpEnd = rtf.IndexOf("{\colortbl")
                If tmpEnd > -1 Then
                    ' index now points just past ";}", so the whole colour group is removed.
                    rtf = rtf.Remove(tmpEnd, index - tmpEnd).Trim
                End If


                ' Wraps the whole output in a font tag using the first font. It is closed after
                ' the paragraph loop.
                If WriteHeader Then
                    HTML &= "<font font-size=""12pt"" face=""" & fonts("f0").ToString & """>"
                End If
                ' Opened only when a colour table exists, and closed together with the font tag at
                ' the end.
                If HasColor Then
                    HTML &= "<font color=""#" & GetHexColor(CType(colors("c0"), System.Drawing.Color)) & """>"
                End If

                Dim EndIndex As Integer
                Dim StartIndex As Integer = 1
                Dim lst As New SortedList
                '\par wird als absatzmarker oder neue Zeile verwendet
                Dim LinePos As Integer
                Dim ParPos As Integer
                Dim LineStart As Integer
                Dim BlockEnd As Integer
                Dim StartTagDiv As Boolean
                Do
                    '\par ist ein absatzmarker
                    LineStart = rtf.IndexOf("\par", LineStart)
                    ' Each slice runs from one "\par" to the next. "\pard" matches too, so
                    ' "\pard\f0 Hi\par\r\n" gives the slices "\pard\f0 Hi" and "\par\r\n". Text
                    ' before the first \par is never output.
                    EndIndex = rtf.IndexOf("\par", LineStart + 1)
                    If LineStart = -1 Then Exit Do
                    If EndIndex = -1 Then EndIndex = rtf.Length
                    Dim Line As String = rtf.Substring(LineStart, EndIndex - LineStart)
                    StartIndex = 0
                    Dim LastBlock As Boolean = False
                    lst.Clear()
                    ' The leading run of control words ends at the first space or line break,
                    ' whichever comes first.
                    ParPos = Line.IndexOf(" ")
                    LinePos = Line.IndexOf(vbCrLf)
                    If ParPos = -1 OrElse (LinePos > -1 AndAlso LinePos < ParPos) Then
                        ParPos = LinePos
                    End If

                    Dim StartTags As String = ""
                    Dim EndTags As String = ""
                    If ParPos > -1 Then
                        ' "\pard\qc\sa200 Hi" splits into "", "pard", "qc" and "sa200". Only the
                        ' paragraph words handled by GetTagForElement produce wrappers; \f and \fs
                        ' are handled later in the block walk.
                        Dim Tags() As String = Split(Line.Substring(0, ParPos), "\")
                        If Line.Substring(1, 4) = "pard" Then
                            CurrentIndentLeft = 0
                            CurrentIndentRight = 0
                        End If


                        'StartTag-Liste füllen bzw. aktualisieren
                        For i As Integer = 0 To Tags.Length - 1
                            Dim TmpTag As TagInfo = GetTagForElement(Tags(i))
                            If Not TmpTag Is Nothing Then
                                ' lst is keyed by tag name, so several words asking for the same
                                ' element share one tag. \qc and \sa200 give a single div with
                                ' align="center" and a margin-bottom of 10pt.
                                If Not lst.Contains(TmpTag.OpenTag) Then
                                    lst.Add(TmpTag.OpenTag, TmpTag)
                                Else
                                    Dim tmp As TagInfo = lst(TmpTag.OpenTag)
                                    ' TagInfo is a class, so appending to the instance fetched
                                    ' from lst changes the stored entry.
                                    tmp.TagData &= " " & TmpTag.TagData
                                End If
                            End If
                        Next
                        ' Indents set by \li or \ri in this or an earlier paragraph become a div
                        ' with left and right margins. \li720 gives margin-left: 36pt.
                        If CurrentIndentLeft <> 0 OrElse CurrentIndentRight <> 0 Then
                            Dim tmp As New TagInfo("div", "style=""margin-left: " & CurrentIndentLeft.ToString.Replace(",", ".") & "pt;margin-right: " & CurrentIndentRight.ToString.Replace(",", ".") & "pt;""")
                            If Not lst.Contains(tmp.OpenTag) Then
                                lst.Add(tmp.OpenTag, tmp)
                            Else
                                Dim tmp2 As TagInfo = lst(tmp.OpenTag)
                                tmp2.TagData &= " " & tmp.TagData
                            End If
                        End If

                        ' A paragraph not starting with \pard gets a line break, unless the
                        ' previous paragraph opened a div, which already starts a new line.
                        If Not StartTagDiv AndAlso Line.Substring(1, 4) <> "pard" Then
                            StartTags &= "<br>"
                        End If
                        StartTagDiv = False
                        ' SortedList yields the tags in key order, so they open and close in that
                        ' same order.
                        For Each info As TagInfo In lst.Values
                            If info.OpenTag = "div" Then
                                StartTagDiv = True
                            End If
                            EndTags &= "</" & info.OpenTag & ">"
                            StartTags &= "<" & info.OpenTag & " " & info.TagData & ">"
                        Next
                    End If
                    HTML &= StartTags
                    ' Slices of six characters or fewer, such as "\par" plus CRLF, hold no text
                    ' and are skipped.
                    If Line.Length > 6 Then
                        Do
                            ' Each block runs from one backslash to the next. A one-character
                            ' block comes from an escaped backslash "\\": the following segment is
                            ' then emitted as literal text with a leading backslash.
                            StartIndex = Line.IndexOf("\", StartIndex)
                            BlockEnd = Line.IndexOf("\", StartIndex + 1)
                            If BlockEnd = -1 Then
                                BlockEnd = Line.Length
                                LastBlock = True
                            End If

                            Dim Block As String = Line.Substring(StartIndex, BlockEnd - StartIndex)

                            If Block.Length > 1 Then
                                ' GetTag may return Nothing for blocks it drops, and concatenating
                                ' Nothing adds nothing.
                                HTML &= GetTag(Block)

                                StartIndex = BlockEnd
                            Else
                                StartIndex = BlockEnd + 1
                                BlockEnd = Line.IndexOf("\", StartIndex)
                                If BlockEnd = -1 Then
                                    BlockEnd = Line.Length
                                    LastBlock = True
                                End If
                                Block = Line.Substring(StartIndex, BlockEnd - StartIndex)
                                HTML &= GetHTMLAndText("\", Block)
                                StartIndex = BlockEnd
                            End If
                        Loop Until LastBlock
                    End If
                    HTML &= EndTags
                    ' The next slice starts at the \par that ended this one.
                    LineStart = EndIndex
                Loop
                If HasColor Then
                    HTML &= "</font>"
                End If
                If WriteHeader Then
                    HTML &= "</font>"
                End If
                rtf = Nothing
                Return HTML
            Catch
                Return "<b>Fehler beim Verarbeiten des Textes, bitte überprüfen Sie den Text auf ungültige Zeichen.</b>"
            End Try

        End Function
        ''' <summary>
        ''' Maps a paragraph-level control word to a wrapper. sa and sb give div margins; fi gives a
        ''' span margin; qc and qr give a div alignment. li and ri only update the shared indent
        ''' state and return Nothing, as does any other word. Twips become points by integer
        ''' division by 20, so \sa190 gives 9pt.
        ''' </summary>
        Private Shared Function GetTagForElement(ByVal Tag As String) As TagInfo
            If Not Tag Is Nothing AndAlso Tag.Length > 1 AndAlso Tag.Substring(0, 2) = "sa" Then
                ' "\sa200" gives 10pt. The suffix is parsed without IsNumeric, so a non-numeric
                ' one throws into GetHTML's Catch.
                Dim i As Integer = Integer.Parse(Tag.Substring(2), Globalization.NumberFormatInfo.InvariantInfo) \ 20
                Return New TagInfo("div", "style=""margin-bottom: " & i.ToString.Replace(",", ".") & "pt""")
            ElseIf Not Tag Is Nothing AndAlso Tag.Length > 1 AndAlso Tag.Substring(0, 2) = "sb" Then
                Dim i As Integer = Integer.Parse(Tag.Substring(2), Globalization.NumberFormatInfo.InvariantInfo) \ 20
                Return New TagInfo("div", "style=""margin-top: " & i.ToString.Replace(",", ".") & "pt""")
            ElseIf Not Tag Is Nothing AndAlso Tag.Length > 1 AndAlso Tag.Substring(0, 2) = "li" Then
                ' IsNumeric accepts a sign, so "\fi-360" gives a span with margin-left: -18pt; a
                ' non-numeric suffix falls through to Nothing.
                If IsNumeric(Tag.Substring(2)) Then
                    Dim i As Integer = Integer.Parse(Tag.Substring(2), Globalization.NumberFormatInfo.InvariantInfo) \ 20
                    CurrentIndentLeft = i
                    Return Nothing
                End If
            ElseIf Not Tag Is Nothing AndAlso Tag.Length > 1 AndAlso Tag.Substring(0, 2) = "fi" Then
                If IsNumeric(Tag.Substring(2)) Then
                    Dim i As Integer = Integer.Parse(Tag.Substring(2), Globalization.NumberFormatInfo.InvariantInfo) \ 20
                    Return New TagInfo("span", "style=""margin-left: " & i.ToString.Replace(",", ".") & "pt""")
                End If
            ElseIf Not Tag Is Nothing AndAlso Tag.Length > 1 AndAlso Tag.Substring(0, 2) = "ri" Then
                If IsNumeric(Tag.Substring(2)) Then
                    Dim i As Integer = Integer.Parse(Tag.Substring(2), Globalization.NumberFormatInfo.InvariantInfo) \ 20
                    CurrentIndentRight = i
                    Return Nothing
                End If
            ElseIf Not Tag Is Nothing AndAlso Tag.Length > 1 AndAlso Tag.Substring(0, 2) = "qc" Then
                Return New TagInfo("div", "align=""center""")
            ElseIf Not Tag Is Nothing AndAlso Tag.Length > 1 AndAlso Tag.Substring(0, 2) = "qr" Then
                Return New TagInfo("div", "align=""right""")
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Overrides VB's IsNumeric inside this class. It allows only leading spaces, an optional
        ''' sign and digits under the invariant culture, so "-360" passes while "", "1.5" and "17
        ''' Hi" fail.
        ''' </summary>
        Private Shared Function IsNumeric(ByVal s As String) As Boolean
            Dim d As Double
            Return Double.TryParse(s, Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowLeadingSign, System.Globalization.NumberFormatInfo.InvariantInfo, d)
        End Function
        ''' <summary>
        ''' Handles one block that starts with a backslash. It either updates the current formatting
        ''' and returns the trailing text wrapped in a font tag, returns markup for a symbol, or
        ''' returns Nothing for blocks it cannot use.
        ''' </summary>
        Private Shared Function GetTag(ByVal rtf As String) As String
            ' The control word ends at the first line break or the first space, whichever comes
            ' first, otherwise at the end of the block.
            Dim SpaceIndex As Integer = rtf.IndexOf(vbCrLf)
            Dim HasParam As Boolean
            If SpaceIndex = -1 OrElse (rtf.IndexOf(" ") > -1 AndAlso rtf.IndexOf(" ") < SpaceIndex) Then
                SpaceIndex = rtf.IndexOf(" ")
            End If
            If SpaceIndex = -1 Then
                SpaceIndex = rtf.Length
            End If
            ' Lowercased word between the backslash and its terminator: "\b Bold" gives "b", while
            ' "\f0" alone gives "f0".
            Dim TagName As String = rtf.Substring(1, SpaceIndex - 1).Trim.ToLower
            Dim Ret As String
            Select Case TagName
                Case "-", "*", ":", "_", "{", "|", "}", "~"
                    ' A lone symbol before a space or line break becomes its bare character, and
                    ' any text after it in the block is not output. Symbols fused with text reach
                    ' the Else branches below.
                    Ret = rtf.Substring(1, 1)
                Case "b"
                    ' "\b Bold" switches bold on and returns "Bold" inside <b> within a font tag.
                    CurrentBold = True
                    Ret = GetText(rtf)
                Case "b0"
                    CurrentBold = False
                    Ret = GetText(rtf)
                Case "i"
                    CurrentItalic = True
                    Ret = GetText(rtf)
                Case "i0"
                    CurrentItalic = False
                    Ret = GetText(rtf)
                Case "tab"
                    ' A tab becomes four non-breaking spaces before the text.
                    Ret = "&nbsp;&nbsp;&nbsp;&nbsp;" & GetText(rtf)
                Case "ul"
                    CurrentUnderLine = True
                    Ret = GetText(rtf)
                ' Mono's RichTextBox ends an underline with "\ul0" where Windows writes "\ulnone".
                Case "ulnone", "ul0"
                    CurrentUnderLine = False
                    Ret = GetText(rtf)
                Case Else
                    ' A parameter counts only when the rest of the word is numeric. "\f1 x"
                    ' selects font f1, "\cf2 x" selects colour cf2, and "\fs24 x" sets 12 pt
                    ' because \fs counts half-points (\fs17 gives 8 through integer division).
                    If rtf.Substring(1, 1) = "f" AndAlso IsNumeric(rtf.Substring(2, SpaceIndex - 2)) Then
                        HasParam = True
                        Dim tmp As String = rtf.Substring(2, SpaceIndex - 2)
                        CurrentFont = Integer.Parse(tmp, Globalization.NumberFormatInfo.InvariantInfo)
                    ElseIf rtf.Substring(1, 2) = "cf" AndAlso IsNumeric(rtf.Substring(3, SpaceIndex - 3)) Then
                        'Color
                        HasParam = True
                        Dim tmp As String = rtf.Substring(3, SpaceIndex - 3)
                        CurrentColor = Integer.Parse(tmp, Globalization.NumberFormatInfo.InvariantInfo)
                    ElseIf rtf.Substring(1, 2) = "fs" AndAlso IsNumeric(rtf.Substring(3, SpaceIndex - 3)) Then
                        'Fontsize
                        HasParam = True
                        Dim tmp As String = rtf.Substring(3, SpaceIndex - 3)
                        CurrentSize = Integer.Parse(tmp, Globalization.NumberFormatInfo.InvariantInfo) \ 2
                    Else
                        If rtf.Substring(1, 1) = "~" Then
                            ' A non-breaking space written as "\~" becomes "&nbsp;" before the
                            ' text fused to it.
                            Return GetHTMLAndText("&nbsp;", rtf.Substring(2))
                        ElseIf rtf.Substring(1, 1) = "-" Then
                            Return GetHTMLAndText("", rtf.Substring(2))
                        ElseIf rtf.Substring(1, 1) = ":" Then
                            Return GetHTMLAndText("", rtf.Substring(2))
                        ElseIf rtf.Substring(1, 1) = "'" Then
                            ' "\'fc" becomes "&#xfc;", followed by the text after the two hex
                            ' digits.
                            Return GetHTMLAndText("&#x" & rtf.Substring(2, 2) & ";", rtf.Substring(4))
                        ElseIf rtf.Length > 9 AndAlso rtf.Substring(1, 9) = "ldblquote" Then
                            ' Keeps the text from the space on, so "\ldblquote Hi" gives the
                            ' opening quote followed by " Hi". Without a space the block is
                            ' dropped.
                            Dim i As Integer = rtf.IndexOf(" ")
                            If i > -1 Then
                                Return GetHTMLAndText("&#8220;", rtf.Substring(i))
                            End If
                        ElseIf rtf.IndexOf("{") = -1 AndAlso rtf.IndexOf("}") = -1 Then
                            Return GetText(rtf)
                        End If
                    End If
                    If HasParam Then
                        Ret = GetText(rtf)
                    Else
                        Return Nothing
                    End If
            End Select
            Return Ret
        End Function
        ''' <summary>
        ''' HTML is inserted unescaped ahead of the escaped text, which lets callers pass entities
        ''' such as "&amp;nbsp;" or "&amp;#x…;".
        ''' </summary>
        Private Shared Function GetHTMLAndText(ByVal HTML As String, ByVal rtf As String) As String
            Dim Ret As String
            ' Uses the current colour, font and size. With CurrentColor 1 mapped to (255, 0, 0),
            ' CurrentFont 0 and size 12, this gives <font color="#FF0000" face="…"
            ' style="font-size:12pt">.
            Ret &= "<font color=""#" & GetHexColor(CType(colors("cf" & CurrentColor), System.Drawing.Color)) & """ face=""" & fonts("f" & CurrentFont).ToString & """ style=""font-size:" & CurrentSize.ToString.Replace(",", ".") & "pt"">"
            If CurrentBold Then
                Ret &= "<b>"
            End If
            If CurrentItalic Then
                Ret &= "<i>"
            End If
            If CurrentUnderLine Then
                Ret &= "<u>"
            End If
            rtf = ReplaceHTMLEnts(rtf)
            Ret &= HTML & rtf
            If CurrentUnderLine Then
                Ret &= "</u>"
            End If
            If CurrentItalic Then
                Ret &= "</i>"
            End If
            If CurrentBold Then
                Ret &= "</b>"
            End If
            Ret &= "</font>"
            Return Ret
        End Function
        ''' <summary>
        ''' Returns the text after the control word, wrapped in the current formatting. The word
        ''' ends at the first space, or at a line break coming directly after that space or before
        ''' it, in which case the text starts after the LF. "\b Hi" and "\b\r\nHi" both give "Hi".
        ''' With no space or break the result is "".
        ''' </summary>
        Private Shared Function GetText(ByVal rtf As String) As String
            Dim index As Integer = rtf.IndexOf(" ")
            Dim LineIndex As Integer = rtf.IndexOf(vbCrLf)
            If LineIndex = index + 1 Then
                index = LineIndex + 1
            End If
            If (index = -1 AndAlso LineIndex > -1) OrElse (LineIndex > -1 AndAlso LineIndex < index) Then
                index = LineIndex + 1
            End If
            If index = -1 Then
                Return ""
            Else
                Dim Ret As String
                Ret &= "<font color=""#" & GetHexColor(CType(colors("cf" & CurrentColor), System.Drawing.Color)) & """ face=""" & fonts("f" & CurrentFont).ToString & """ style=""font-size:" & CurrentSize.ToString.Replace(",", ".") & "pt"">"
                If CurrentBold Then
                    Ret &= "<b>"
                End If
                If CurrentItalic Then
                    Ret &= "<i>"
                End If
                If CurrentUnderLine Then
                    Ret &= "<u>"
                End If
                If index > -1 Then
                    rtf = ReplaceHTMLEnts(rtf)
                    ' The escaping runs before the cut; control words contain none of the escaped
                    ' characters, so the offset still lands at the start of the text.
                    Ret &= rtf.Substring(index + 1)
                End If
                If CurrentUnderLine Then
                    Ret &= "</u>"
                End If
                If CurrentItalic Then
                    Ret &= "</i>"
                End If
                If CurrentBold Then
                    Ret &= "</b>"
                End If
                Ret &= "</font>"
                Return Ret
            End If
        End Function

        Private Shared Function ReplaceHTMLEnts(ByVal text As String) As String
            ' The ampersand is replaced first so that the entities added by the later replacements
            ' are not escaped a second time.
            text = text.Replace("&", "&amp;")
            text = text.Replace("<", "&lt;")
            text = text.Replace(">", "&gt;")
            ' German umlauts and ß become named entities, which keeps them readable whatever
            ' encoding the page is served with.
            text = text.Replace("Ö", "&Ouml;")
            text = text.Replace("ö", "&ouml;")
            text = text.Replace("Ä", "&Auml;")
            text = text.Replace("ä", "&auml;")
            text = text.Replace("Ü", "&Uuml;")
            text = text.Replace("ü", "&uuml;")
            text = text.Replace("ß", "&szlig;")
            Return text
        End Function
        Private Shared Function GetHexColor(ByVal Col As Color) As String
            ' Two upper-case hex digits per channel with alpha ignored, so (255, 0, 0) gives
            ' "FF0000".
            Return Col.R.ToString("X2") & Col.G.ToString("X2") & Col.B.ToString("X2")
        End Function
        ''' <summary>
        ''' One HTML wrapper for a paragraph. OpenTag is the element name and also its key in
        ''' GetHTML's list; TagData holds the attributes and may grow when wrappers are merged.
        ''' </summary>
        Public Class TagInfo
            Public OpenTag As String
            Public TagData As String
            Public Sub New(ByVal StartTag As String, ByVal TagData As String)
                OpenTag = StartTag
                Me.TagData = TagData
            End Sub
        End Class
    End Class
End Namespace
