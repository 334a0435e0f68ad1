' Turns a rich-text questionnaire into an HTML form, checks the answers in the browser, records
' submitted answers as statistics and prints those statistics. The editor keeps RTF in _Text,
' where [Text|…], [Radio|…] and [Check|…] placeholders mark the fields. GetTag converts that text
' to HTML, swaps each placeholder for an input, writes a checking script and rebuilds
' CorrectResults as the answer key. When the form is sent to a QuestComplete URL, _SiteNavigation
' matches the query fields against CorrectResults and adds the counts to the FormStats stored for
' this computer. DrawStat merges the stored FormStats across units for one member or a whole
' group, and DrawStatFromFormStats prints them as bars across as many pages as needed. GetTag must
' run before a submission can be recorded, because CorrectResults is only filled there.
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Stats
Imports SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin
Namespace CommLearning.Editor.Elements
    Public Class Questions
        Inherits ElementBase
        ''' <summary>
        ''' Editor form, set by GetCreateForm. While it is not Nothing its box holds the current
        ''' text, so GetTag and Settings read the RTF from it before they use _Text.
        ''' </summary>
        Private QFrm As GUI.Quest
        ''' <summary>
        ''' Set when the editor is opened or when Visible really changes. HasChanged also reports
        ''' unsaved edits in the editor's box.
        ''' </summary>
        Private _Changed As Boolean = False
        ''' <summary>
        ''' Questionnaire as RTF with placeholders such as [Text|0|Paris]. It is Nothing until it is
        ''' loaded through Settings or written back from the editor.
        ''' </summary>
        Friend _Text As String
        Private _Name As String
        Private _Visible As Boolean = True
        ''' <summary>
        ''' Answer key built by each GetTag call and read by _SiteNavigation. It stays Nothing until
        ''' GetTag has run, and afterwards it holds only the field names from the most recent call.
        ''' </summary>
        Private CorrectResults As SortedList
        ''' <summary>
        ''' Shared by all instances, so every GetTag call on any questionnaire gets a new form name
        ''' (form0, form1, …). Forms on one page therefore never share field names or script
        ''' function names.
        ''' </summary>
        Private Shared LastNum As Integer = 0
        ''' <summary>
        ''' Copies the editor state back before the form closes. For an evaluation the stats flag is
        ''' stored as True whatever the check box says.
        ''' </summary>
        Public Overrides Sub ClosingCreateForm()
            _Text = QFrm.GetRtf()
            _IncludeIntostats = QFrm.chkIncludeResults.Checked OrElse IsEval
        End Sub

        ''' <summary>
        ''' Returns a new, empty element of the same kind. The text and settings of this element are
        ''' not carried over.
        ''' </summary>
        Public Overrides Function CreateInstance() As ElementBase
            Dim m As ElementBase = New Questions(IsEval)
            Return m
        End Function

        Public Overrides ReadOnly Property Description() As String
            Get
                If IsEval Then
                    Return "Fügt einen Evaluations- Fragebogen ein"

                Else
                    Return "Fügt einen Fragebogen oder Lückentext ein"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Marks the element as changed as soon as the editor is created, so HasChanged reports
        ''' True from this point on.
        ''' </summary>
        Public Overrides Function GetCreateForm() As Docking.DockChild
            _Changed = True
            QFrm = New GUI.Quest(Me)
            ' Mono gives the whole text the box's font and colour when the box's window is made, so it
            ' is made before the text is loaded (else bold words and the fields' colours are lost).
            QFrm.rtfB.Handle.ToInt64()
            ' Mono reads the \par that ends the last paragraph as one more, empty line (Windows does not).
            If _Text IsNot Nothing Then QFrm.rtfB.Rtf = System.Text.RegularExpressions.Regex.Replace(_Text, "\\par\s*}\s*$", "}")
            ' Shows the effective flag, so the box is always checked for evaluations.
            QFrm.chkIncludeResults.Checked = Me.IncludeIntostats
            Return QFrm
        End Function

        ''' <summary>
        ''' Builds the element's HTML: a script whose &lt;form&gt;_CheckForm function scores the
        ''' answers, followed by a form that holds the converted text with inputs in place of the
        ''' placeholders. IsPreview only decides whether the check function ends with return false.
        ''' IsWBT chooses the form target and the URL of the Next button.
        ''' </summary>
        Public Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String
            ' The open editor takes precedence over the stored _Text, so unsaved edits are
            ' included in the output.
            If Not (QFrm Is Nothing) Then
                _Text = QFrm.GetRtf()
            End If

            ' With no text, only an empty paragraph carrying the element's name is written, with
            ' no form and no script. CorrectResults then keeps whatever it held before.
            If _Text = Nothing Then Return "<p id=""" & Name & """></p>"
            Dim ht As String = RTFConverter.GetHTML(_Text)

            ' Holds pairs of {placeholder text, replacement HTML}. They are applied only after all
            ' three scans have finished.
            Dim replacements As New ArrayList
            ' Form name used as the prefix of every field, span id and script function from this
            ' call, e.g. form3, t_form3_0 and form3_CheckForm.
            Dim rname As String = "form" & LastNum
            LastNum += 1
            ' SetInnerHTML<form> replaces a field's span with the given text as plain text. For
            ' evaluations its body is only a return, so the fields stay as the learner filled them
            ' in.
            Dim strScript As String = "<script language=""JavaScript"">" _
            & "function SetInnerHTML" & rname & "(obj,val){"

            If IsEval = False Then
                strScript &= "while(obj.hasChildNodes()){obj.removeChild(obj.firstChild);}obj.appendChild(document.createTextNode(val));"
            Else
                strScript &= "return;"
            End If

            strScript &= "}" _
            & "var tot;var right;function " & rname & "_CheckForm(){tot=0;"

            ' Scans the HTML for gap placeholders [Text|mode|answer] in page order. The n in
            ' t_<form>_<n> is therefore also the index of that gap's entry in _texts.
            Dim pos As Integer = ht.IndexOf("[Text|")
            Dim cnt As Integer = 0
            Dim rep() As String
            ' The keys mirror the form field names, which lets _SiteNavigation look submitted
            ' fields up directly. t_<form>_<n> maps to the question text and t_<form>_<n>t to
            ' "mode|answer". r_<form>_<n> maps to the question and r_<form>_<n>_<i> to
            ' "flag|answer". c_<form>_<n> maps to the question and c_<form>_<n>_<i> to
            ' "flag|answer". SortedList.Add throws on a duplicate key.
            CorrectResults = New SortedList
            ' With statistics on, the first run of the check hides the submit button and
            ' overwrites the form's onsubmit.
            If Me.IncludeIntostats Then
                strScript &= "document.getElementById('SubmitButton" & rname & "').style.display='none';"
                strScript &= "document." & rname & ".onsubmit='return false;';"
            End If
            strScript &= "var _texts = new Array("

            While pos > -1
                ' ep is the first ']' after the placeholder start, so for "[Text|0|Paris]" tmp is
                ' "Text|0|Paris". vals(0) is the type, vals(1) the mode and vals(2) the answer. A
                ' ']' or '|' inside the answer would end or shift these fields.
                Dim ep As Integer = ht.IndexOf("]", pos)
                Dim tmp As String = ht.Substring(pos + 1, ep - pos - 1)
                Dim vals() As String = tmp.Split(CChar("|"))

                Dim resname As String = "t_" & rname & "_" & cnt
                ' The question text runs from just after the previous ']' up to this placeholder.
                ' That ']' may belong to any placeholder, and stp is -1 when there is none.
                ' Example: "<p>Capital?</p><p>[Text|0|Paris]" gives "<p>Capital?</p><p>".
                Dim stp As Integer = ht.Substring(0, pos).LastIndexOf("]")
                Dim tmp2 As String = ht.Substring(stp + 1, pos - stp - 1)
                ' Strips opening and closing tags, then decodes entities. For example,
                ' "<b>Capital?</b>&nbsp;" becomes "Capital?" followed by a non-breaking space.
                ' This stripped text identifies the question in the statistics.
                tmp2 = System.Web.HttpUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(tmp2, "(\<[\w]+[^\>]*\>)?(\<\/[\w]+\>)?", ""))
                CorrectResults.Add(resname, tmp2)
                ' The stored mode is the author's value, including -1. The switch to 1 further
                ' down only affects the script.
                CorrectResults.Add(resname & "t", vals(1) & "|" & System.Web.HttpUtility.HtmlDecode(vals(2)))
                'save replacements for later (later, cause of the missing correcct results)
                If IsEval = False Then
                    ' The span id <form>_t_<form>_<n> is what the script passes to SetInnerHTML.
                    ' The field's size is the answer's length, as it appears in the HTML, plus
                    ' two.
                    replacements.Add(New String() {ht.Substring(pos, ep - pos + 1), "<span style=""color:#459623; font-weight: bold"" id=""" & rname & "_t_" & rname & "_" & cnt.ToString & """><input type=""text"" name=""t_" & rname & "_" & cnt.ToString & """ id=""t_" & rname & "_" & cnt.ToString & """ size=""" & vals(2).Length + 2 & """></span>"})
                Else
                    ' Evaluations get a five-row text area instead. It has the same name and id,
                    ' so submission and scoring find it the same way as a text input.
                    replacements.Add(New String() {ht.Substring(pos, ep - pos + 1), "<span style=""color:#459623; font-weight: bold"" id=""" & rname & "_t_" & rname & "_" & cnt.ToString & """><textarea charwidth=""20"" rows=""5"" name=""t_" & rname & "_" & cnt.ToString & """ id=""t_" & rname & "_" & cnt.ToString & """></textarea></span>"})
                End If

                ' The script treats only '0' as case-insensitive. A mode of -1 is written as 1,
                ' which the script handles like any other mode that is not '0', i.e. as an exact
                ' match.
                If vals(1) = "-1" Then vals(1) = "1"
                strScript &= "new Array('" & vals(1) & "','" & System.Web.HttpUtility.HtmlDecode(vals(2)) & "'),"
                pos = ht.IndexOf("[Text|", pos + 1)
                cnt += 1
            End While
            ' The ['-1','-1'] entry closes the array literal after the trailing comma, and the
            ' loops stop at length-1 to skip it. In the script, cnt counts the fields actually
            ' found on the page.
            strScript &= "new Array('-1','-1')); right = 0; var cnt =0;"

            ' Example: for answer 'Paris' with mode 0 the input 'paris' scores, while any other
            ' mode needs 'Paris' exactly. A correct field is replaced by the typed value inside
            ' its green, bold span.
            strScript &= "for (var x=0;x<_texts.length-1; x++){ if(document.getElementById('t_" & rname & "_' + x) != null) { cnt++;var val = eval('document." & rname & ".t_" & rname & "_' + x).value;if(_texts[x][0] == '0' && val.toLowerCase()==_texts[x][1].toLowerCase()){SetInnerHTML" & rname & "(document.getElementById('" & rname & "_t_" & rname & "_' + x),val);right++;}else if(val == _texts[x][1]){SetInnerHTML" & rname & "(document.getElementById('" & rname & "_t_" & rname & "_' + x),val);right++;}}}" _
            & "tot =_texts.length -1 ;"
            '--------------------------------------------Radio groups
            pos = ht.IndexOf("[Radio|")
            ' Radio placeholder fields: vals(1) is the shuffle flag (any non-zero value shuffles),
            ' vals(2) is '0' for a drop-down list and anything else for radio buttons, vals(3) is
            ' the 1-based number of the correct answer, and vals(4) to vals(9) hold up to six
            ' answers, left empty when unused.
            strScript &= "var _radios = new Array("
            cnt = 0
            While pos > -1
                Dim ep As Integer = ht.IndexOf("]", pos)
                Dim tmp As String = ht.Substring(pos + 1, ep - pos - 1)
                Dim vals() As String = tmp.Split(CChar("|"))

                ' Integer.Parse throws on a flag that is not numeric.
                Dim rand As Boolean = Not Integer.Parse(vals(1)) = 0
                ' num maps each display position to an original answer index. Without shuffling it
                ' stays the identity.
                Dim num() As Integer = New Integer() {0, 1, 2, 3, 4, 5}
                If rand Then
                    'Randomize
                    Dim tnum(5) As Integer
                    ' Fills tnum by drawing random slots of num until an unused one (not -1) turns
                    ' up, then marks that slot as taken. The result is a permutation of 0 to 5,
                    ' such as {3,0,5,1,4,2}.
                    Dim rd As New Random
                    Dim x, y As Integer
                    For x = 0 To 5
                        y = rd.Next(0, 6)
                        While num(y) = -1
                            y = rd.Next(0, 6)
                        End While
                        tnum(x) = num(y)
                        num(y) = -1
                    Next
                    num = tnum
                End If
                ' Each script entry is [correct number, correct text]. vals(3 + n) is the n-th
                ' answer because the answers start at vals(4); for example vals(3)='2' selects
                ' vals(5), the second answer.
                strScript &= "new Array(" & vals(3) & ",'" & vals(3 + Integer.Parse(vals(3))) & "'),"

                Dim resname As String = "r_" & rname & "_" & cnt
                Dim stp As Integer = ht.Substring(0, pos).LastIndexOf("]")
                Dim tmp2 As String = ht.Substring(stp + 1, pos - stp - 1)
                tmp2 = System.Web.HttpUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(tmp2, "(\<[\w]+[^\>]*\>)?(\<\/[\w]+\>)?", ""))
                CorrectResults.Add(resname, tmp2)

                ' Drop-down variant. The blank, preselected first option means an untouched list
                ' sends an empty value.
                If vals(2) = "0" Then
                    Dim s As String = "<span id=""" & rname & "_r_" & rname & "_" & cnt.ToString & """><select name=""r_" & rname & "_" & cnt.ToString & """><option selected></option>"
                    Dim rights As Integer = Integer.Parse(vals(3))
                    Dim x As Integer
                    For x = 0 To 5
                        ' Empty slots are left out. Option values stay the original indexes, so
                        ' shuffling changes only the order in which answers are shown, not what
                        ' gets recorded.
                        If Not vals(num(x) + 4) = Nothing Then
                            ' Removes markup tags from the answer text before it is shown and
                            ' recorded.
                            Dim answ As String = System.Text.RegularExpressions.Regex.Replace(vals(num(x) + 4), "(\<(b)?(font)?(i)?[^\>]*\>)?(\<(\/font)?(\/b)?(\/i)?\>)?", "")
                            ' rights - 1 turns the 1-based correct number into a 0-based index.
                            ' Option num(x) is stored under r_<form>_<n>_<index> with flag 1 when
                            ' it is the correct one and flag 0 otherwise.
                            If num(x) = rights - 1 Then
                                CorrectResults.Add(resname & "_" & num(x), 1 & "|" & System.Web.HttpUtility.HtmlDecode(answ))
                                s &= "<option value=""" & num(x) & """>" & answ & "</option>"
                            Else
                                CorrectResults.Add(resname & "_" & num(x), 0 & "|" & System.Web.HttpUtility.HtmlDecode(answ))
                                s &= "<option value=""" & num(x) & """>" & answ & "</option>"
                            End If
                        End If
                    Next

                    s &= "</select></span>"
                    replacements.Add(New String() {ht.Substring(pos, ep - pos + 1), s})
                Else
                    Dim s As String = "<span id=""" & rname & "_r_" & rname & "_" & cnt.ToString & """>"
                    Dim rights As Integer = Integer.Parse(vals(3))
                    Dim x As Integer
                    For x = 0 To 5
                        If Not vals(num(x) + 4) = Nothing Then
                            Dim answ As String = System.Text.RegularExpressions.Regex.Replace(vals(num(x) + 4), "(\<(b)?(font)?(i)?[^\>]*\>)?(\<(\/font)?(\/b)?(\/i)?\>)?", "")
                            If num(x) = rights - 1 Then
                                CorrectResults.Add(resname & "_" & num(x), 1 & "|" & System.Web.HttpUtility.HtmlDecode(answ))
                                s &= "<label><input type=""radio"" name=""r_" & rname & "_" & cnt.ToString & """ value=""" & num(x) & """>" & answ & "</label><br>"
                            Else
                                CorrectResults.Add(resname & "_" & num(x), 0 & "|" & System.Web.HttpUtility.HtmlDecode(answ))
                                s &= "<label><input type=""radio"" name=""r_" & rname & "_" & cnt.ToString & """ value=""" & num(x) & """>" & answ & "</label><br>"
                            End If
                        End If
                    Next

                    ' Drops the trailing <br> after the last label.
                    s = s.Substring(0, s.Length - 4)
                    s &= "</span>"
                    replacements.Add(New String() {ht.Substring(pos, ep - pos + 1), s})
                End If


                ' Radio groups are numbered from 0 separately from the gaps, and that number
                ' matches the group's index in _radios.
                pos = ht.IndexOf("[Radio|", pos + 1)
                cnt += 1
            End While

            ' Closes _radios with the '-1' entry. For each group the script looks up the control
            ' named r_<form>_<x> and searches it for a checked radio whose value equals the
            ' correct number minus one. On a match it shows the correct answer text in green bold
            ' and adds one point.
            strScript &= "'-1');" _
            & "for (var x=0;x<_radios.length-1; x++){if(eval('document." & rname & ".r_" & rname & "_' + x) != null){cnt++;var ok = false;var ind = _radios[x][0]-1; var radArray=eval('document." & rname & ".r_" & rname & "_' + x);for(var curRad=0;curRad<radArray.length;curRad++){var t_rad=eval('document." & rname & ".r_" & rname & "_' + x + '['+curRad+']');if (t_rad.value==ind && t_rad.checked){ok = true;}}if(ok){var val =_radios[x][1];SetInnerHTML" & rname & "(document.getElementById('" & rname & "_r_" & rname & "_' + x),val);document.getElementById('" & rname & "_r_" & rname & "_' + x).style.color=""#459623"";document.getElementById('" & rname & "_r_" & rname & "_' + x).style.fontWeight=""bold"";right++;}}}" & _
            "tot +=_radios.length-1;"

            ' Check placeholders hold up to six text/flag pairs: vals(2+2k) is answer k and
            ' vals(3+2k) its flag, where a non-zero flag means the box must be ticked. vals(1) is
            ' the shuffle flag, as for radios.
            cnt = 0
            pos = ht.IndexOf("[Check|")
            strScript &= "var _checks = new Array("
            While pos > -1
                Dim ep As Integer = ht.IndexOf("]", pos)
                Dim tmp As String = ht.Substring(pos + 1, ep - pos - 1)
                Dim vals() As String = tmp.Split(CChar("|"))

                Dim rand As Boolean = Not Integer.Parse(vals(1)) = 0
                ' One span wraps all of the group's boxes, so the script can replace the whole
                ' group at once.
                Dim s As String = "<span id=""" & rname & "_c_" & rname & "_" & cnt.ToString & """>"
                Dim resname As String = "c_" & rname & "_" & cnt
                Dim stp As Integer = ht.Substring(0, pos).LastIndexOf("]")
                Dim tmp2 As String = ht.Substring(stp + 1, pos - stp - 1)
                tmp2 = System.Web.HttpUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(tmp2, "(\<[\w]+[^\>]*\>)?(\<\/[\w]+\>)?", ""))
                CorrectResults.Add(resname, tmp2)

                Dim num() As Integer = New Integer() {0, 1, 2, 3, 4, 5}
                If rand Then
                    'Randomize
                    Dim tnum(5) As Integer
                    Dim rd As New Random
                    Dim x, y As Integer
                    For x = 0 To 5
                        y = rd.Next(0, 6)
                        While num(y) = -1
                            y = rd.Next(0, 6)
                        End While
                        tnum(x) = num(y)
                        num(y) = -1
                    Next
                    num = tnum
                End If
                ' Each group's script entry lists its text/flag pairs in original order, not
                ' shuffled order, because the script addresses the boxes by their original index.
                strScript &= "new Array("

                For x As Integer = 0 To 5
                    ' The flag is negated before it is written, so a stored -1 reaches the script
                    ' as '1'. The script compares it loosely with a box's checked state, and in
                    ' that comparison true equals '1' and false equals '0'.
                    If Not vals(2 + (x * 2)) = Nothing Then strScript &= "'" & vals(2 + (x * 2)) & "','" & (Integer.Parse(vals(3 + (x * 2))) * -1) & "',"
                    If Not vals(2 + (num(x) * 2)) = Nothing Then
                        Dim answ As String = System.Text.RegularExpressions.Regex.Replace(vals(2 + (num(x) * 2)), "(\<(b)?(font)?(i)?[^\>]*\>)?(\<(\/font)?(\/b)?(\/i)?\>)?", "")
                        ' Integer.Parse gives a number that VB converts to Boolean here: zero
                        ' marks a wrong option and any other value a correct one.
                        If Integer.Parse(vals(3 + (num(x) * 2))) Then
                            CorrectResults.Add(resname & "_" & num(x), 1 & "|" & System.Web.HttpUtility.HtmlDecode(answ))
                            ' Each box gets its own name, c_<form>_<n>_<index>. A browser sends
                            ' only ticked boxes, and each one arrives as a separate key.
                            s &= "<label><input type=""checkbox"" name=""c_" & rname & "_" & cnt.ToString & "_" & num(x).ToString & """ id=""c_" & rname & "_" & cnt.ToString & "_" & num(x).ToString & """ value=""" & num(x) & """>" & answ & "</label><br>"
                        Else
                            CorrectResults.Add(resname & "_" & num(x), 0 & "|" & System.Web.HttpUtility.HtmlDecode(answ))
                            s &= "<label><input type=""checkbox"" name=""c_" & rname & "_" & cnt.ToString & "_" & num(x).ToString & """ id=""c_" & rname & "_" & cnt.ToString & "_" & num(x).ToString & """ value=""" & num(x) & """>" & answ & "</label><br>"
                        End If
                    End If
                Next
                ' The '-1' ends the pair list, and the script's (length-1)/2 gives the number of
                ' pairs. For example, three pairs plus the end marker make seven entries, which
                ' gives 3.
                strScript &= "'-1'),"

                s = s.Substring(0, s.Length - 4)
                s &= "</span>"
                replacements.Add(New String() {ht.Substring(pos, ep - pos + 1), s})


                pos = ht.IndexOf("[Check|", pos + 1)
                cnt += 1
            End While

            ' The inner array ['-1'] is the end marker of the outer list.
            strScript &= "new Array('-1'));"
            ' A group scores only if every box's checked state matches its flag. The script checks
            ' for box _0 to decide whether the group is on the page. On success it writes the
            ' correct answers, one per line, in place of the boxes.
            strScript &= "for (var x=0;x<_checks.length-1; x++){if(document.getElementById('c_" & rname & "_' + x + '_0') != null){cnt++;var allok = true;for(var y=0;y<(_checks[x].length-1)/2;y++){if(eval('document." & rname & ".c_" & rname & "_' + x + '_' + y).checked != _checks[x][y*2+1]){allok = false;}}if (allok){var ht = '';for(var y=0;y< _checks[x].length -1;y+=2){if(_checks[x][y+1]==true){ht = ht + '' + _checks[x][y] + '\n';}}SetInnerHTML" & rname & "(document.getElementById('" & rname & "_c_" & rname & "_' + x),ht.substring(0,ht.length-1));document.getElementById('" & rname & "_c_" & rname & "_' + x).style.color=""#459623"";document.getElementById('" & rname & "_c_" & rname & "_' + x).style.fontWeight=""bold"";right++;}}}tot +=_checks.length-1;"


            ' Questions whose field was not found on the page are added to right before the result
            ' is written into the <form>_Sol span. Example: two gaps found with one correct, plus
            ' a radio group not found, give tot=3, cnt=2 and right=1+1=2.
            strScript &= "right=right+(tot-cnt);SetInnerHTML" & rname & "(document.getElementById('" & rname & "_Sol'),'Sie haben ' + right + ' von ' + tot + ' richtig gelöst.');"
            ' The Next button appears once the result has been shown.
            strScript &= "document.getElementById('SubmitButton2" & rname & "').style.display='block';"
            If Me.IncludeIntostats = False OrElse IsPreview = True Then
                strScript &= "return false;"
            End If
            strScript &= "}</script>"

            ' Placeholders are swapped only now. Swapping them inside the scans would remove the
            ' ']' characters that the later scans use to find where each question starts.
            For Each rep In replacements
                ht = ht.Replace(rep(0), rep(1))
            Next

            ' Label of the submit button: 'Überprüfen', written with HTML entities, for quizzes
            ' and 'Abschicken' for evaluations.
            Dim depot As String = "&Uuml;berpr&uuml;fen"
            If IsEval = True Then depot = "Abschicken"
            If IsWBT = False Then
                Return strScript & "<form name=""" & rname & """ action=""cl://QuestComplete/"" method=""GET"" onsubmit=""window.setTimeout('" & rname & "_CheckForm();',100);return true;""><table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><p id=""" & Name & """>" & ht & "</p></td></tr><tr><td align=""center""><span id=""" & rname & "_Sol""></span></td></tr><tr><td align=""center""><br><input id=""SubmitButton2" & rname & """ type=""button"" name=""SubmitButton2" & rname & """ value=""Weiter &gt;&gt;"" style=""display:none"" onClick=""parent.location='cl://NextPage';""><br><br><input id=""SubmitButton" & rname & """ type=""submit"" name=""Submit"" value=""" & depot & """></td></tr></table></form>"
            Else
                ' WBT output targets ct_navframe with relative ../process/ URLs. The query uses
                ' the same field names, and the lower-cased URL still contains 'questcomplete/?',
                ' so _SiteNavigation handles both variants.
                Return strScript & "<form name=""" & rname & """ action=""../process/QuestComplete/"" target=""ct_navframe"" method=""GET"" onsubmit=""window.setTimeout('" & rname & "_CheckForm();',100);return true;""><table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><p id=""" & Name & """>" & ht & "</p></td></tr><tr><td align=""center""><span id=""" & rname & "_Sol""></span></td></tr><tr><td align=""center""><br><input id=""SubmitButton2" & rname & """ type=""button"" name=""SubmitButton2" & rname & """ value=""Weiter &gt;&gt;"" style=""display:none"" onClick=""parent.location='../process/NextPage';""><br><br><input id=""SubmitButton" & rname & """ type=""submit"" name=""Submit"" value=""" & depot & """></td></tr></table></form>"
            End If
        End Function

        ''' <summary>
        ''' Also True when the editor's box reports unsaved edits.
        ''' </summary>
        Public Overrides ReadOnly Property HasChanged() As Boolean
            Get
                If Not (QFrm Is Nothing) Then
                    Return QFrm.rtfB.Modified Or _Changed
                Else
                    Return _Changed
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property Highlander() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property MustBeAloneOnPage() As Boolean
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

        ''' <summary>
        ''' The first read fills in a category\title default that depends on the kind. The setter
        ''' keeps any value as given, and setting Nothing brings the default back on the next read.
        ''' </summary>
        Public Overrides Property Name() As String
            Get
                If _Name Is Nothing Then
                    If IsEval Then
                        _Name = "Evaluationen und Umfragen\Evaluation"
                    Else
                        _Name = "Aufgaben und Tests\Fragebogen"
                    End If
                End If
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property


        ''' <summary>
        ''' Evaluations always count into the statistics, whatever _IncludeIntostats holds.
        ''' </summary>
        Friend ReadOnly Property IncludeIntostats() As Boolean
            Get
                Return _IncludeIntostats OrElse (IsEval)
            End Get
        End Property
        ''' <summary>
        ''' Defaults to True, so a new quiz counts into the statistics unless the editor's box is
        ''' cleared.
        ''' </summary>
        Private _IncludeIntostats As Boolean = True
        ''' <summary>
        ''' Serialises the element as the UTF-16 little-endian bytes of _Text and reuses byte 1 for
        ''' the stats flag. Byte 1 is the high byte of the first character, which is zero for any
        ''' first character below U+0100, such as the '{' that opens RTF. That lets the setter read
        ''' the flag and then zero the byte again.
        ''' </summary>
        Public Overrides Property Settings() As Byte()
            Get
                If Not (QFrm Is Nothing) Then
                    _Text = QFrm.GetRtf()
                End If

                ' With no text the result is an empty array, which the setter ignores.
                If _Text = Nothing Then Return New Byte() {}
                Dim ln As Byte() = System.Text.Encoding.Unicode.GetBytes(_Text)
                ' CByte(True) is 255 and CByte(False) is 0, and the setter's CBool treats any
                ' non-zero byte as True.
                ln(1) = CByte(Me.IncludeIntostats)
                Return ln
            End Get
            Set(ByVal Value As Byte())
                ' Null or empty data leaves the element unchanged.
                If Not Value Is Nothing AndAlso Value.Length > 0 Then
                    ' Tells the two formats apart by bytes 2 and 3. In the current format they
                    ' form the second UTF-16 character, e.g. the '\' of '{\rtf', which is not
                    ' zero. In the older format bytes 0 to 3 are an Int32 question count, whose
                    ' upper two bytes are zero for any count below 65536.
                    If Value.Length > 4 AndAlso Value(2) = 0 AndAlso Value(3) = 0 Then
                        'old ms form save format
                        Dim ptr As Integer
                        Dim num As Int32
                        If Value Is Nothing Then Return
                        Dim StandAloneMaydayCoordloader As Question
                        Dim alst As New ArrayList
                        Dim strTmp As String
                        ' Layout: an Int32 count, then count Int32 record lengths, then the
                        ' records back to back. Record K starts at 4 + count*4 plus the lengths of
                        ' records 0 to K-1; for example, two records of 40 and 52 bytes start at
                        ' 12 and 52.
                        num = BitConverter.ToInt32(Value, 0)
                        alst.Clear()
                        Dim K As Integer
                        For K = 0 To (num - 1)
                            StandAloneMaydayCoordloader = New Question
                            StandAloneMaydayCoordloader.Restore(Value, 4 + (num * 4) + ptr)
                            ptr += BitConverter.ToInt32(Value, (K * 4) + 4)
                            alst.Add(StandAloneMaydayCoordloader)
                        Next

                        Dim Solutions As Integer
                        Dim TmpQuest As Question

                        ' Each stored question becomes a paragraph with its text, followed by a
                        ' protected radio placeholder. The placeholder holds shuffle flag -1
                        ' (shuffled), display -1 (radio buttons), the 1-based number of the first
                        ' correct answer and six answer slots.
                        Dim RtfStr As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Microsoft " & _
                        "Sans Serif;}{\f1\fnil\fcharset0 Times New Roman;}}" & vbCrLf & _
                        "{\colortbl ;\red0\green0\blue0;\red122\green14\blue14;}"
                        For Each TmpQuest In alst
                            RtfStr &= "\viewkind4\uc1\pard\sa60\cf1\f0\fs24 " & TmpQuest.Quest & "\par" & vbCrLf
                            RtfStr &= "\pard\cf2\protect\f1 [Radio|-1|-1|"
                            Dim CorrectAnswerExists As Boolean = False
                            Dim StrAnswers As String = ""
                            ' Slots beyond the question's number of answers are written empty, so
                            ' the placeholder always gets six answer fields. The trailing '|' left
                            ' by the loop is cut off afterwards.
                            For Solutions = 0 To 5
                                If TmpQuest.Answers.Count >= Solutions + 1 Then
                                    Dim tList As Answer = DirectCast(TmpQuest.Answers.GetByIndex(Solutions), Answer)
                                    StrAnswers &= tList.Answer & "|"
                                    ' Only the first correct answer is written, because a radio
                                    ' placeholder holds a single correct number.
                                    If CorrectAnswerExists = False AndAlso tList.IsCorrect Then
                                        RtfStr &= (Solutions + 1).ToString & "|"
                                        CorrectAnswerExists = True
                                    End If
                                Else
                                    StrAnswers &= "|"
                                End If
                            Next
                            RtfStr &= StrAnswers.Substring(0, StrAnswers.Length - 1)
                            RtfStr &= "]\cf0\protect0\par" & vbCrLf & "\par" & vbCrLf
                        Next
                        RtfStr &= "\pard}"
                        _Text = RtfStr
                        ' Data converted from the older format always counts into the statistics.
                        _IncludeIntostats = True
                    Else
                        ' Reads the flag, then zeroes byte 1 so the first character decodes the
                        ' same as before the flag was stored.
                        _IncludeIntostats = CBool(Value(1))
                        Value(1) = 0
                        _Text = System.Text.Encoding.Unicode.GetString(Value) 'don't delete the hdr here!!
                    End If
                End If
            End Set
        End Property

        Public Overrides ReadOnly Property Tag() As String
            Get
                If IsEval = False Then
                    Return "quiz_cmd_quiz"
                Else
                    Return "quiz_cmd_eval"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Only a real change marks the element as changed.
        ''' </summary>
        Public Overrides Property Visible() As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal Value As Boolean)
                If Not Value = _Visible Then
                    _Changed = True
                    _Visible = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Records one submission. The URL query carries field=value pairs named as in
        ''' CorrectResults. Each known key updates the matching QuestStatItem in the FormStats
        ''' stored under StatDataName for this computer, and the updated stats are stored back
        ''' before Cancel is set.
        ''' </summary>
        Private Sub _SiteNavigation(ByVal URL As String, ByVal PostData As Object, ByRef Cancel As Boolean) Handles Me.SiteNavigation
            ' Without a Player, quiz submissions are cancelled and nothing is recorded. Other URLs
            ' pass through untouched.
            If Player Is Nothing Then
                If URL.ToLower.IndexOf("questcomplete/?") > -1 Then
                    Cancel = True
                End If
                Exit Sub
            End If
            ' Before GetTag has run there is no answer key to match against, so the navigation is
            ' left alone and Cancel is not set.
            If CorrectResults Is Nothing Then Exit Sub
            If URL.ToLower.IndexOf("questcomplete/?") > -1 Then
                Dim stat As New FormStats
                ' Existing statistics are loaded first, so this submission adds to the earlier
                ' counts instead of replacing them.
                Dim dt() As Byte = CurrentUnit.StatForThisComputer.GetStatData(Me, StatDataName)
                If Not dt Is Nothing Then
                    stat.Restore(dt)
                End If
                ' Everything after the first '?' is split on '&' and then on '='. Values arrive
                ' URL-encoded, and only gap answers are decoded.
                Dim str As String = URL.Substring(URL.IndexOf("?") + 1)
                Dim ary() As String = Split(str, "&")
                For Each q As String In ary
                    Dim kv() As String = Split(q, "=")
                    Dim key, val, dec As String
                    key = kv(0)
                    val = kv(1)
                    dec = System.Web.HttpUtility.UrlDecode(val)
                    ' Keys not in the answer key, such as the Submit button's own name, are
                    ' ignored.
                    If CorrectResults.Contains(key) Then
                        ' The first letter of the field name gives the kind: r for a radio group
                        ' or list, c for a checkbox and t for a gap.
                        Select Case key.Substring(0, 1)
                            Case "r"
                                'radio
                                If val = "" Then
                                    Exit Select
                                End If
                                Dim exists As Boolean = False
                                Dim i As Integer
                                Dim q1 As QuestStatItem
                                ' Items are matched by question text and kind. The same question
                                ' in two forms, or in a form rendered again under a new name,
                                ' therefore adds to one item.
                                For Each q1 In stat.Elements
                                    If q1.QuestType = QuestStatItem.QuestTypeConstants.Radio AndAlso q1.Question = CStr(CorrectResults(key)) Then
                                        exists = True
                                        Exit For
                                    End If
                                Next
                                ' When a question is first seen, its item is built with every
                                ' option from the answer key, so options nobody chose appear with
                                ' a count of zero. Evaluations mark every option as correct.
                                If exists = False Then
                                    q1 = New QuestStatItem
                                    q1.Question = CStr(CorrectResults(key))
                                    q1.QuestType = QuestStatItem.QuestTypeConstants.Radio
                                    For i = 0 To 5
                                        If CorrectResults.Contains(key & "_" & i.ToString) Then
                                            Dim tmpdat As String = CType(CorrectResults(key & "_" & i.ToString), String)
                                            Dim ary2() As String = Split(tmpdat, "|")
                                            Dim q2 As New QuestSolution
                                            q2.Text = ary2(1)
                                            q2.IsCorrect = CBool(Integer.Parse(ary2(0), System.Globalization.NumberFormatInfo.InvariantInfo)) OrElse IsEval
                                            q2.Number = i
                                            q1.Solutions.Add(q2)
                                        End If
                                    Next
                                    stat.Elements.Add(q1)
                                End If
                                Dim s As QuestSolution
                                For Each s In q1.Solutions
                                    ' val is the option's original index; for example '2' counts
                                    ' for the option stored as r_<form>_<n>_2.
                                    If s.Number = Integer.Parse(val) Then
                                        Dim joa As QuestSolution = s
                                        joa.AnswerCount += 1
                                    End If
                                Next
                            Case "c"
                                'checkbox
                                Dim q1 As String = key.Substring(0, key.LastIndexOf("_"))
                                Dim q2 As String = key.Substring(key.LastIndexOf("_") + 1)
                                If Not CorrectResults.Contains(q1) Then Exit Select
                                Dim tmp As String = CType(CorrectResults(q1), String)
                                Dim exists As Boolean = False
                                Dim i As Integer
                                Dim q3 As QuestStatItem
                                For Each q3 In stat.Elements
                                    If q3.QuestType = QuestStatItem.QuestTypeConstants.Check AndAlso q3.Question = tmp Then
                                        exists = True
                                        Exit For
                                    End If
                                Next
                                If exists = False Then
                                    q3 = New QuestStatItem
                                    q3.Question = tmp
                                    q3.QuestType = QuestStatItem.QuestTypeConstants.Check
                                    For i = 0 To 5
                                        If CorrectResults.Contains(q1 & "_" & i.ToString) Then
                                            Dim tmpdat As String = CType(CorrectResults(q1 & "_" & i.ToString), String)
                                            Dim ary2() As String = Split(tmpdat, "|")
                                            Dim q4 As New QuestSolution
                                            q4.Text = ary2(1)
                                            ' CBool turns the flag string '1' into True and '0'
                                            ' into False.
                                            q4.IsCorrect = CBool(ary2(0)) OrElse IsEval
                                            q4.Number = i
                                            q3.Solutions.Add(q4)
                                        End If
                                    Next
                                    stat.Elements.Add(q3)
                                End If
                                Dim s As QuestSolution
                                For Each s In q3.Solutions
                                    If s.Number = Integer.Parse(q2) Then
                                        Dim joa As QuestSolution = s
                                        joa.AnswerCount += 1
                                    End If
                                Next
                            Case "t"
                                'text
                                val = dec
                                If val = "" Then
                                    Exit Select
                                End If
                                Dim q1 As String = key
                                ' Only the question key t_<form>_<n> arrives from the page. The
                                ' companion key with the 't' suffix holds the mode and the answer.
                                If Not CorrectResults.Contains(q1 & "t") Then Exit Select
                                Dim exists As Boolean = False
                                Dim q3 As QuestStatItem
                                For Each q3 In stat.Elements
                                    If q3.QuestType = QuestStatItem.QuestTypeConstants.Text AndAlso q3.Question = CStr(CorrectResults(key)) Then
                                        exists = True
                                        Exit For
                                    End If
                                Next
                                Dim tmp As String = CType(CorrectResults(q1 & "t"), String)
                                Dim ary2() As String = Split(tmp, "|")
                                If exists = False Then
                                    q3 = New QuestStatItem
                                    q3.Question = CStr(CorrectResults(key))
                                    q3.QuestType = QuestStatItem.QuestTypeConstants.Text
                                    stat.Elements.Add(q3)
                                End If
                                Dim s As QuestSolution
                                Dim quo As QuestSolution
                                exists = False
                                For Each s In q3.Solutions
                                    If s.Text = ary2(1) Then
                                        quo = s
                                        exists = True
                                        Exit For
                                    End If
                                Next
                                ' For quizzes the expected answer is always present as a solution
                                ' marked correct, numbered by its position, so right answers are
                                ' counted on it.
                                If exists = False AndAlso IsEval = False Then
                                    quo = New QuestSolution
                                    quo.Text = ary2(1)
                                    quo.IsCorrect = True
                                    quo.Number = q3.Solutions.Count
                                    q3.Solutions.Add(quo)
                                End If
                                ' Same matching rule as the page script: any mode other than "0"
                                ' requires an exact match and mode "0" ignores case.
                                If IsEval = False AndAlso ((ary2(0) <> "0" AndAlso val = ary2(1)) OrElse (ary2(0) = "0" AndAlso val.ToLower = ary2(1).ToLower)) Then
                                    exists = True
                                Else
                                    exists = False
                                End If
                                ' Example: with answer 'Paris' in mode 0, the input 'PARIS' adds
                                ' one to the 'Paris' solution. The input 'Lyon' adds one to an
                                ' existing 'Lyon' solution or creates it with a count of 1 and
                                ' IsCorrect False. In evaluations every input takes this path, so
                                ' each distinct text becomes its own solution marked correct.
                                If exists = False Then
                                    Dim answ As Boolean = False
                                    For Each s In q3.Solutions
                                        If s.Text = val Then
                                            Dim joa As QuestSolution = s
                                            joa.AnswerCount += 1
                                            answ = True
                                        End If
                                    Next
                                    If answ = False Then
                                        Dim quo2 As New QuestSolution
                                        quo2.AnswerCount = 1
                                        quo2.IsCorrect = IsEval
                                        quo2.Number = q3.Solutions.Count
                                        quo2.Text = val
                                        q3.Solutions.Add(quo2)
                                    End If
                                Else
                                    Dim joa As QuestSolution = quo
                                    joa.AnswerCount += 1
                                End If
                        End Select

                    End If
                Next
                ' The stats are saved for this computer under the name for this kind. Cancel is
                ' set for every questcomplete URL that reaches this point.
                CurrentUnit.StatForThisComputer.AddStatData(Me, StatDataName, stat.Save)
                Cancel = True
            End If
        End Sub
        ''' <summary>
        ''' Storage name for the statistics. Quizzes and evaluations use different names, so their
        ''' data are kept apart.
        ''' </summary>
        Private ReadOnly Property StatDataName() As String
            Get
                If IsEval Then
                    Return "Evaluations- Resultate"
                Else
                    Return "Fragebogen- Statistik"
                End If
            End Get
        End Property

        ''' <summary>
        ''' IsEval is fixed at construction and selects every evaluation-specific branch in this
        ''' class.
        ''' </summary>
        Public Sub New(ByVal IsEval As Boolean)
            Me.IsEval = IsEval
        End Sub

        Public ReadOnly IsEval As Boolean
        ''' <summary>
        ''' memStat holds the member aggregate and groupStat the group aggregate. A member printout
        ''' is compared against whatever groupStat the last group pass left behind.
        ''' </summary>
        Private memStat As FormStats, groupStat As FormStats
        ''' <summary>
        ''' True while a stats printout spans more than one page. The next DrawStat call then reuses
        ''' the existing aggregate instead of rebuilding it.
        ''' </summary>
        Private Continuing As Boolean = False
        ''' <summary>
        ''' Question index and solution index at which the next page resumes. Both are 0 when a
        ''' printout starts fresh.
        ''' </summary>
        Private LastStatElementEntry As Integer
        Private LastSolutionEntry As Integer
        ''' <summary>
        ''' Prints the statistics of one member or of a whole group. Unless a printout is being
        ''' continued, it merges every unit's stored FormStats into memStat (one member) or
        ''' groupStat (all group members) and then draws. Continuing is cleared before drawing, so
        ''' only a page overflow inside DrawStatFromFormStats sets it again.
        ''' </summary>
        Private Sub Questions_DrawStat(ByVal Group As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group, ByVal Member As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member, ByVal IsGroup As Boolean, ByVal Units() As Unit, ByRef CurPagePos As Single, ByVal Page As System.Drawing.Printing.PrintPageEventArgs) Handles Me.DrawStat
            If Not IsGroup Then
                Dim CurUnit As Unit
                If Not Continuing Then
                    'MemStat is Member Stats
                    Continuing = False
                    memStat = New FormStats
                    Dim bt As SolbeLio.CommTeaching.Plugins.CommLearning.Stats.Stat
                    For Each CurUnit In Units
                        ' Units with no stats for the member are skipped.
                        bt = CurUnit(Member)
                        If Not bt Is Nothing Then
                            Dim btsx As Byte() = bt.GetStatData(Me, StatDataName)
                            If Not btsx Is Nothing Then
                                Dim stat As New FormStats
                                stat.Restore(btsx)
                                Dim qstat As QuestStatItem
                                For Each qstat In stat.Elements
                                    Dim exists As Boolean = False
                                    Dim qlstat As QuestStatItem
                                    For Each qlstat In memStat.Elements
                                        ' Merge rule: the same question text and kind make one
                                        ' item. When the stored item has fewer solutions, the
                                        ' missing solution numbers are copied in, and then counts
                                        ' are added number by number. Example: {0:2, 1:1} merged
                                        ' with {0:1, 1:0} gives {0:3, 1:1}.
                                        If qlstat.Question = qstat.Question AndAlso qlstat.QuestType = qstat.QuestType Then
                                            exists = True
                                            If qlstat.Solutions.Count < qstat.Solutions.Count Then
                                                Dim g As QuestSolution
                                                For Each g In qstat.Solutions
                                                    Dim ex2 As Boolean = False
                                                    Dim gl As QuestSolution
                                                    For Each gl In qlstat.Solutions
                                                        If gl.Number = g.Number Then
                                                            ex2 = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If Not ex2 Then
                                                        Dim nd As New QuestSolution
                                                        nd.AnswerCount = g.AnswerCount
                                                        nd.IsCorrect = g.IsCorrect
                                                        nd.Number = g.Number
                                                        nd.Text = g.Text
                                                        qlstat.Solutions.Add(nd)
                                                    End If
                                                Next
                                            End If
                                            Dim gn As QuestSolution
                                            For Each gn In qstat.Solutions
                                                Dim g As QuestSolution
                                                For Each g In qlstat.Solutions
                                                    If g.Number = gn.Number Then
                                                        Dim joa As QuestSolution = g
                                                        joa.AnswerCount += gn.AnswerCount
                                                    End If
                                                Next
                                            Next
                                            Exit For
                                        End If
                                    Next
                                    ' A question not yet in the aggregate is copied solution by
                                    ' solution rather than shared with the restored FormStats.
                                    If Not exists Then
                                        Dim n As New QuestStatItem
                                        n.Question = qstat.Question
                                        n.QuestType = qstat.QuestType
                                        Dim s As QuestSolution
                                        For Each s In qstat.Solutions
                                            Dim s2 As New QuestSolution
                                            s2.AnswerCount = s.AnswerCount
                                            s2.IsCorrect = s.IsCorrect
                                            s2.Number = s.Number
                                            s2.Text = s.Text
                                            n.Solutions.Add(s2)
                                        Next
                                        memStat.Elements.Add(n)
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                Continuing = False
                ' The member is drawn against groupStat, the aggregate left by the last group
                ' pass.
                DrawStatFromFormStats(memStat, groupStat, CurPagePos, Page)
            Else
                Dim CurUnit As Unit
                ' Same merge as in the member branch, over every member of the group in every
                ' unit.
                If Not Continuing Then
                    Continuing = False
                    groupStat = New FormStats
                    For Each CurUnit In Units
                        Dim bt As SolbeLio.CommTeaching.Plugins.CommLearning.Stats.Stat
                        Dim m As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member
                        For Each m In Group.Members.Values
                            bt = CurUnit(m)
                            If Not bt Is Nothing Then
                                Dim btsx As Byte() = bt.GetStatData(Me, StatDataName)
                                If Not btsx Is Nothing Then
                                    Dim stat As New FormStats
                                    stat.Restore(btsx)
                                    Dim qstat As QuestStatItem
                                    For Each qstat In stat.Elements
                                        Dim exists As Boolean = False
                                        Dim qlstat As QuestStatItem
                                        For Each qlstat In groupStat.Elements
                                            If qlstat.Question = qstat.Question AndAlso qlstat.QuestType = qstat.QuestType Then
                                                exists = True
                                                If qlstat.Solutions.Count < qstat.Solutions.Count Then
                                                    Dim g As QuestSolution
                                                    For Each g In qstat.Solutions
                                                        Dim ex2 As Boolean = False
                                                        Dim gl As QuestSolution
                                                        For Each gl In qlstat.Solutions
                                                            If gl.Number = g.Number Then
                                                                ex2 = True
                                                                Exit For
                                                            End If
                                                        Next
                                                        If Not ex2 Then
                                                            Dim nd As New QuestSolution
                                                            nd.AnswerCount = g.AnswerCount
                                                            nd.IsCorrect = g.IsCorrect
                                                            nd.Number = g.Number
                                                            nd.Text = g.Text
                                                            qlstat.Solutions.Add(nd)
                                                        End If
                                                    Next
                                                End If
                                                Dim gn As QuestSolution
                                                For Each gn In qstat.Solutions
                                                    Dim g As QuestSolution
                                                    For Each g In qlstat.Solutions
                                                        If g.Number = gn.Number Then
                                                            Dim joa As QuestSolution = g
                                                            joa.AnswerCount += gn.AnswerCount
                                                        End If
                                                    Next
                                                Next
                                                Exit For
                                            End If
                                        Next
                                        If Not exists Then
                                            Dim n As New QuestStatItem
                                            n.Question = qstat.Question
                                            n.QuestType = qstat.QuestType
                                            Dim s As QuestSolution
                                            For Each s In qstat.Solutions
                                                Dim s2 As New QuestSolution
                                                s2.AnswerCount = s.AnswerCount
                                                s2.IsCorrect = s.IsCorrect
                                                s2.Number = s.Number
                                                s2.Text = s.Text
                                                n.Solutions.Add(s2)
                                            Next
                                            groupStat.Elements.Add(n)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    Next
                End If
                Continuing = False
                ' Passing groupStat twice makes each option its own group counterpart, so every
                ' option gets one full-height bar.
                DrawStatFromFormStats(groupStat, groupStat, CurPagePos, Page)
            End If
        End Sub

        ''' <summary>
        ''' Draws each question of MemberStats with its options, a member bar above a group bar, and
        ''' the count and percentage on the right. Quizzes get an extra 'Bilanz' item of right and
        ''' wrong totals. It is added before drawing and removed before every return, both at the
        ''' end and on a page break, so repeated calls never stack these items or count them into
        ''' the next totals.
        ''' </summary>
        Private Sub DrawStatFromFormStats(ByVal MemberStats As FormStats, ByVal GroupStats As FormStats, ByRef CurPagePos As Single, ByVal Page As System.Drawing.Printing.PrintPageEventArgs)
            ' With nothing to draw, CurPagePos is left unchanged.
            If MemberStats.Elements.Count = 0 Then Exit Sub

            Dim lm As Single = 10
            Dim TextFont As Font
            Dim Brush As Color
            Dim LayoutSize As SizeF, LayoutArea As RectangleF
            Dim s As [String], Format As StringFormat
            Dim width As Integer = Page.MarginBounds.Width
            Dim TmpQuestStat As New QuestStatItem
            Dim qstatb As QuestStatItem
            Dim layoutWidth As Integer
            If Me.IsEval = False Then
                'farbiges Qestions- Balancing anzeige bauen, yah
                If Not (MemberStats Is GroupStats) Then
                    Dim gPersSolutions As Integer = 0
                    Dim gPersCorrectSolutions As Integer = 0
                    Dim GrElem As QuestStatItem
                    Dim TmpSol As QuestSolution
                    ' Totals over all options: answers on correct options go to Richtig and the
                    ' rest to Falsch. Example: 7 answers, 5 of them on correct options, give
                    ' Richtig 5 and Falsch 2.
                    For Each GrElem In GroupStats.Elements
                        For Each TmpSol In GrElem.Solutions
                            If TmpSol.IsCorrect Then gPersCorrectSolutions += TmpSol.AnswerCount
                            gPersSolutions += TmpSol.AnswerCount
                        Next
                    Next
                    qstatb = New QuestStatItem
                    qstatb.Question = "Bilanz"
                    qstatb.QuestType = QuestStatItem.QuestTypeConstants.Radio
                    Dim soc As New QuestSolution
                    soc.AnswerCount = gPersCorrectSolutions
                    soc.IsCorrect = True
                    soc.Number = 0
                    soc.Text = "Richtig"
                    Dim sxx As New QuestSolution
                    sxx.AnswerCount = gPersSolutions - gPersCorrectSolutions
                    sxx.IsCorrect = False
                    sxx.Number = 1
                    sxx.Text = "Falsch"
                    qstatb.Solutions.Add(soc)
                    qstatb.Solutions.Add(sxx)
                    GroupStats.Elements.Add(qstatb)
                End If

                Dim pPersSolutions As Integer = 0
                Dim pPersCorrectSolutions As Integer = 0
                Dim PersElem As QuestStatItem
                Dim TmpSol2 As QuestSolution
                For Each PersElem In MemberStats.Elements
                    For Each TmpSol2 In PersElem.Solutions
                        If TmpSol2.IsCorrect Then pPersCorrectSolutions += TmpSol2.AnswerCount
                        pPersSolutions += TmpSol2.AnswerCount
                    Next
                Next
                TmpQuestStat.Question = "Bilanz"
                TmpQuestStat.QuestType = QuestStatItem.QuestTypeConstants.Radio
                Dim sox As New QuestSolution
                sox.AnswerCount = pPersCorrectSolutions
                sox.IsCorrect = True
                sox.Number = 0
                sox.Text = "Richtig"
                Dim sndx As New QuestSolution
                sndx.AnswerCount = pPersSolutions - pPersCorrectSolutions
                sndx.IsCorrect = False
                sndx.Number = 1
                sndx.Text = "Falsch"
                TmpQuestStat.Solutions.Add(sox)
                TmpQuestStat.Solutions.Add(sndx)
                MemberStats.Elements.Add(TmpQuestStat)
            End If
            Dim ElementIndex As Integer
            ' Static locals keep these fonts for this instance across calls and pages.
            Static fnt As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular, GraphicsUnit.Pixel)
            Static fntb As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold, GraphicsUnit.Pixel)
            ' Resumes at the question where the last page stopped.
            For ElementIndex = LastStatElementEntry To MemberStats.Elements.Count - 1
                LastStatElementEntry = 0 'set to zero to prevent the for seek (Continue)
                Dim MemberItem As QuestStatItem = DirectCast(MemberStats.Elements.Item(ElementIndex), QuestStatItem)
                Dim GroupItem As QuestStatItem
                ' GroupItem is the group's entry for the same question. Its counts form the comparison
                ' bar.
                For Each GroupItem In GroupStats.Elements
                    If GroupItem.Question = MemberItem.Question AndAlso GroupItem.QuestType = MemberItem.QuestType Then Exit For
                Next
                lm = 5
                s = MemberItem.Question
                TextFont = fntb
                Brush = Color.Black
                layoutWidth = CInt(width - lm)
                If layoutWidth > 0 Then
                    ' The heading wraps to the full margin width minus the indent, and the pen
                    ' moves down by its height plus 10.
                    LayoutSize = Page.Graphics.MeasureString(s, TextFont, layoutWidth)
                    LayoutArea = New RectangleF(Page.MarginBounds.Left + lm, CurPagePos, LayoutSize.Width, LayoutSize.Height)
                    Using HeadingBrush As New SolidBrush(Brush)
                        Page.Graphics.DrawString(s, TextFont, HeadingBrush, LayoutArea)
                    End Using
                    lm = 5
                    CurPagePos += LayoutSize.Height + 10
                End If

                ' When a heading runs past the bottom margin, the page ends and the next page
                ' starts again at this question, heading included, from its first solution.
                If CurPagePos > Page.MarginBounds.Bottom Then
                    LastSolutionEntry = 0
                    LastStatElementEntry = ElementIndex
                    Continuing = True
                    Page.HasMorePages = True
                    CurPagePos += 5
                    If Me.IsEval = False Then
                        MemberStats.Elements.Remove(TmpQuestStat)
                        If Not (MemberStats Is GroupStats) Then GroupStats.Elements.Remove(qstatb)
                    End If
                    Exit Sub
                End If
                ' Totals of all answers to this question. They are the denominators for the bar
                ' lengths and the percentages.
                Dim MemberAnswers As Integer = 0
                Dim Solution As QuestSolution
                For Each Solution In MemberItem.Solutions
                    MemberAnswers += Solution.AnswerCount
                Next
                Dim GroupAnswers As Integer = 0
                For Each Solution In GroupItem.Solutions
                    GroupAnswers += Solution.AnswerCount
                Next
                Dim SolutionIndex As Integer
                ' On a continued page, drawing resumes at the stored solution.
                For SolutionIndex = LastSolutionEntry To MemberItem.Solutions.Count - 1
                    Dim MemberSolution As QuestSolution = DirectCast(MemberItem.Solutions.Item(SolutionIndex), QuestSolution)
                    LastSolutionEntry = 0
                    Dim GroupSolution As QuestSolution
                    For Each GroupSolution In GroupItem.Solutions
                        ' The group counterpart must match in text, number and correctness.
                        If GroupSolution.Text = MemberSolution.Text AndAlso GroupSolution.Number = MemberSolution.Number AndAlso GroupSolution.IsCorrect = MemberSolution.IsCorrect Then Exit For
                    Next
                    s = MemberSolution.Text
                    TextFont = fnt
                    Brush = Color.DarkRed

                    lm = 10
                    ' Label colours: dark red for wrong options, dark green for right ones and
                    ' black for every option of an evaluation.
                    If MemberSolution.IsCorrect Then Brush = Color.DarkGreen
                    If Me.IsEval Then Brush = Color.Black
                    ' The label column takes half the margin width minus the indent. Labels stay
                    ' on one line and end in an ellipsis when they are too long.
                    layoutWidth = CInt((width / 2) - lm)
                    If layoutWidth > 0 Then
                        Format = New StringFormat(StringFormatFlags.NoWrap)
                        Dim TextBrush As New SolidBrush(Brush)
                        Dim GridPen As New Pen(Color.DarkGray, 1)
                        Format.Trimming = StringTrimming.EllipsisCharacter
                        LayoutSize = Page.Graphics.MeasureString(s, TextFont, layoutWidth, Format)
                        LayoutArea = New RectangleF(Page.MarginBounds.Left + lm, CurPagePos - 2, LayoutSize.Width, LayoutSize.Height)
                        Page.Graphics.DrawString(s, TextFont, TextBrush, LayoutArea, Format)
                        ' top is where the bar area ends, a third of the label width before the
                        ' right margin. The count text is centred in the space to the right of it.
                        Dim top As Single = Page.MarginBounds.Right - (layoutWidth / 3)
                        Dim mheight As Integer
                        ' When the member and group option are the same object, as in a group
                        ' printout, the member bar has no height and the group bar fills all 10
                        ' units. Otherwise the member bar takes the top 5 units and the group bar
                        ' the lower 5.
                        If MemberSolution Is GroupSolution Then
                            mheight = 0
                        Else
                            mheight = 5
                        End If
                        If MemberSolution.IsCorrect Then
                            ' Bar length is the bar area's width scaled by this option's share of
                            ' the answers; for example, a 200-wide area with 3 of 4 answers gives
                            ' 150.
                            If Not MemberSolution Is GroupSolution Then FillGradient(Page.Graphics, New PointF(LayoutArea.Left + layoutWidth + 5, 0), New PointF(top, 0), Color.DarkGreen, Color.MediumSeaGreen, New RectangleF(LayoutArea.Left + layoutWidth + 5, CurPagePos, (top - (LayoutArea.Left + layoutWidth + 5)) * MemberSolution.AnswerCount / MemberAnswers, mheight))
                            FillGradient(Page.Graphics, New PointF(LayoutArea.Left + layoutWidth + 5, 0), New PointF(top, 0), Color.LimeGreen, Color.PaleGreen, New RectangleF(LayoutArea.Left + layoutWidth + 5, CurPagePos + mheight, (top - (LayoutArea.Left + layoutWidth + 5)) * GroupSolution.AnswerCount / GroupAnswers, 10 - mheight))
                        Else
                            If Not MemberSolution Is GroupSolution Then FillGradient(Page.Graphics, New PointF(LayoutArea.Left + layoutWidth + 5, 0), New PointF(top, 0), Color.Firebrick, Color.Red, New RectangleF(LayoutArea.Left + layoutWidth + 5, CurPagePos, (top - (LayoutArea.Left + layoutWidth + 5)) * MemberSolution.AnswerCount / MemberAnswers, mheight))
                            FillGradient(Page.Graphics, New PointF(LayoutArea.Left + layoutWidth + 5, 0), New PointF(top, 0), Color.OrangeRed, Color.DarkOrange, New RectangleF(LayoutArea.Left + layoutWidth + 5, CurPagePos + mheight, (top - (LayoutArea.Left + layoutWidth + 5)) * GroupSolution.AnswerCount / GroupAnswers, 10 - mheight))
                        End If
                        Page.Graphics.DrawLine(GridPen, top, CurPagePos, top, CurPagePos + 10)
                        Page.Graphics.DrawLine(GridPen, Page.MarginBounds.Right, CurPagePos, Page.MarginBounds.Right, CurPagePos + 10)
                        Page.Graphics.DrawLine(GridPen, LayoutArea.Left + layoutWidth + 5, CurPagePos, LayoutArea.Left + layoutWidth + 5, CurPagePos + 10)

                        Dim into As Single = LayoutSize.Height
                        lm = top
                        layoutWidth = Page.MarginBounds.Right - CInt(top)
                        ' The percentage is rounded down by integer division; for example, 2 of 3
                        ' answers shows '2x (66%)'.
                        s = MemberSolution.AnswerCount & "x (" & ((MemberSolution.AnswerCount * 100) \ MemberAnswers) & "%)"
                        LayoutSize = Page.Graphics.MeasureString(s, TextFont, layoutWidth, Format)
                        LayoutArea = New RectangleF(lm + (layoutWidth / 2) - (LayoutSize.Width / 2), CurPagePos - 2, LayoutSize.Width, LayoutSize.Height)
                        Page.Graphics.DrawString(s, TextFont, TextBrush, LayoutArea, Format)
                        lm = 10
                        ' The pen moves down by the label's height, not the bar's.
                        CurPagePos += into
                        TextBrush.Dispose()
                        GridPen.Dispose()
                        Format.Dispose()
                    End If
                    ' After each option, running past the bottom margin saves the current
                    ' position, asks for another page and removes the temporary balance items
                    ' before returning.
                    If CurPagePos > Page.MarginBounds.Bottom Then
                        LastSolutionEntry = SolutionIndex
                        LastStatElementEntry = ElementIndex
                        Continuing = True
                        Page.HasMorePages = True
                        CurPagePos += 5
                        If Me.IsEval = False Then
                            MemberStats.Elements.Remove(TmpQuestStat)
                            If Not (MemberStats Is GroupStats) Then GroupStats.Elements.Remove(qstatb)
                        End If
                        Exit Sub
                    End If
                Next
                CurPagePos += 10
            Next
            ' On a normal finish the balance items are removed again, so the stats keep only real
            ' questions.
            MemberStats.Elements.Remove(TmpQuestStat)
            If Not (MemberStats Is GroupStats) Then GroupStats.Elements.Remove(qstatb)
            CurPagePos += 5
        End Sub

        ''' <summary>
        ''' Fills rect with a horizontal gradient that runs from p1 to p2, not from the rectangle's
        ''' own edges. A short bar therefore shows only the start colours, and bars of different
        ''' lengths share one colour scale.
        ''' </summary>
        Private Shared Sub FillGradient(ByVal g As System.Drawing.Graphics, ByVal p1 As PointF, ByVal p2 As PointF, ByVal c1 As Color, ByVal c2 As Color, ByVal rect As RectangleF)
            Using gb As New System.Drawing.Drawing2D.LinearGradientBrush(p1, p2, c1, c2)
                g.FillRectangle(gb, rect)
            End Using
        End Sub

    End Class
End Namespace
