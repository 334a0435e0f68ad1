' Builds one HTML page from a sequence of element tags and writes it UTF-8 encoded to a stream.
' Calls run Start, then ApplyElement once per element, then CloseFile. In preview mode, Start
' writes a bare head and title at once, and CloseFile appends the collected markup. Otherwise,
' Start fills a fixed page template, and nothing reaches the stream until CloseFile puts the
' collected markup into #CONTENT#. CloseFile closes the stream, so each instance produces exactly
' one page.
Imports System
Imports System.IO
Imports System.Text
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements

Namespace CommLearning.Editor

Class HTMLBuilder
    ''' <summary>
    ''' Written only by Start in preview mode and by CloseFile, which also closes it.
    ''' </summary>
    Dim destFile As Stream
    ''' <summary>
    ''' Start replaces each #NAME# placeholder except #CONTENT#, which CloseFile fills with the
    ''' markup collected by ApplyElement.
    ''' </summary>
    Const html As String = "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN""><html><head><title>#TITEL#</title><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css""><!--body {font-family: Verdana, Arial, Helvetica, sans-serif;}--></style><style type=""text/css""><!--td {font-size: 12px;}a:link {font-family: Arial, Helvetica, sans-serif;text-decoration: none;color: #000000;}a:hover {font-family: Arial, Helvetica, sans-serif;color: #222222;text-decoration: underline;}a:visited {font-family: Arial, Helvetica, sans-serif;color: #333333;text-decoration: none;}a:active {font-family: Arial, Helvetica, sans-serif;color: #111111;text-decoration: none;}body {margin: 0px;padding: 0px;}.td_page{padding:2px 2px 6px 10px;font-size: 12px;font-family: Arial, Helvetica, sans-serif;font-weight:normal;}.td_page_disabled{padding:2px 2px 6px 10px;font-size: 12px;font-family: Arial, Helvetica, sans-serif;font-weight:normal;}.td_unit {padding:2px 2px 6px 6px;font-size: 12px;font-family: Arial, Helvetica, sans-serif;font-weight:bold}.td_book {padding:2px 2px 5px 2px;font-size: 13px;font-family: Arial, Helvetica, sans-serif;font-weight:bold}--></style></head><body leftmargin=""0"" topmargin=""0"" marginwidth=""0"" marginheight=""0"" bgcolor=""#6694DA""><table width=""100%"" height=""100%"" border=""0"" cellpadding=""0"" cellspacing=""0""><tr><td width=""4"" height=""4""></td><td width=""200""></td><td width=""6""></td><td></td><td width=""4""></td></tr><tr><td width=""4"" height=""90""></td><td width=""200"" height=""90"" align=""center"" valign=""middle"" bgcolor=""#17407E"">#ICON#</td><td width=""4"" height=""90"" valign=""middle"" bgcolor=""#17407E"">&nbsp;</td><td height=""90"" valign=""top"" bgcolor=""#17407E""><table width=""100%"" height=""100%"" border=""0"" cellpadding=""0"" cellspacing=""0""><tr><td style=""padding:8px 0px 0px 8px;"" valign=""top""><p style=""margin:0px 0px 6px 0px;""><font style=""font-size:16px;""><font color=""#EFFD8C""><b>#BOOK#</b></font><font color=""#FFFFFF""> :: #UNIT#</font></font></p><p style=""margin:0px 0px 6px 0px;""><font color=""#FFFFFF""><b>#PAGE#</b></font></p><p style=""margin:0px 0px 0px 0px;""><font color=""#FFFFFF"">#DESCR#</font></p></td><td width=""41"" align=""right"" valign=""top""><img src=""ecke-titel.gif"" width=""41"" height=""41""></td></tr></table></td><td width=""4""></td></tr><tr><td width=""4"" height=""4""></td><td width=""200""></td><td width=""4""></td><td></td><td width=""4""></td></tr><tr><td width=""4""></td><td width=""200"" style=""padding:8px;"" valign=""top"" bgcolor=""#FFFFFF""><div style=""overflow: auto; width: 100%; height: 100%;"">#NAVIG#</div></td><td width=""4""></td><td rowspan=""3"" valign=""top"" bgcolor=""#FFFFFF"" style=""padding:8px;""><div style=""overflow: auto; width: 100%; height: 100%;"">#CONTENT#</div></td><td width=""4""></td></tr><tr><td width=""4"" height=""4""></td><td width=""200"" style=""padding:0px;"" valign=""top"" bgcolor=""#6694DA""></td><td width=""4""></td><td width=""4""></td></tr><tr><td width=""4"" height=""90""></td><td height=""90"" valign=""top"" bgcolor=""#BAD5FF""><table width=""100%"" height=""100%"" border=""0"" cellpadding=""0"" cellspacing=""0""><tr><td style=""padding:0px;""><div style=""overflow: auto; width: 100%; height: 100%;padding:4px; margin: 0px"" id=""WizardText"">&nbsp;</div></td></tr><tr><td height=""24"" align=""right"" valign=""bottom""><table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td valign=""bottom""><img src=""ecke-unten.gif"" width=""22"" height=""22""></td><td align=""right"">#NAVIG2#</td></tr></table></td></tr></table></td><td height=""90"" valign=""top"" bgcolor=""#6694DA"">&nbsp;</td><td width=""4""></td></tr><tr><td width=""4"" height=""4""></td><td width=""200""></td><td width=""4""></td><td></td><td width=""4""></td></tr></table></body></html>"
    ''' <summary>
    ''' The template with all header and navigation placeholders filled in; it is set only when
    ''' Start runs in template mode.
    ''' </summary>
    Dim CurHTMLStringBase As String
    ''' <summary>
    ''' Element markup accumulated by ApplyElement, in call order.
    ''' </summary>
    Dim CurHTMLString As String

    ''' <summary>
    ''' The builder writes to a stream the caller supplies; CloseFile closes that stream.
    ''' </summary>
    Sub New(ByVal Stream As Stream)
        destFile = Stream
    End Sub

    ''' <summary>
    ''' Path and Filename are joined by plain concatenation, so Path needs a trailing separator:
    ''' "out\" &amp; "page.htm" gives "out\page.htm".
    ''' </summary>
    Sub New(ByVal Path As String, ByVal Filename As String)
        If File.Exists(Path & Filename) Then
            ' The old file is deleted so the page starts from an empty file; any error from the
            ' delete is swallowed and construction continues.
            Try
                File.Delete(Path & Filename)
            Catch
            End Try
        End If
        If Not Directory.Exists(Path) Then
            Directory.CreateDirectory(Path)
        End If
        ' FileShare.None keeps other openers out until CloseFile closes the stream.
        destFile = New FileStream(Path & Filename, FileMode.OpenOrCreate, FileAccess.Write, FileShare.None)
    End Sub

    Sub Start(ByVal Title As String, ByVal IsPreview As Boolean, ByVal Book As String, ByVal Lesson As String, ByVal Icon As String, ByVal Desc As String, ByVal Navig As String, ByVal Navig2 As String)
        With destFile
            If IsPreview Then
                Dim s As String = "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN""><html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><title>"
                ' GetByteCount equals the length of the GetBytes array, so the whole string is
                ' written.
                .Write(Encoding.UTF8.GetBytes(s), 0, Encoding.UTF8.GetByteCount(s))
                .Write(Encoding.UTF8.GetBytes(Title), 0, Encoding.UTF8.GetByteCount(Title))
                .Write(Encoding.UTF8.GetBytes("</title></head><body>"), 0, Encoding.UTF8.GetByteCount("</title></head><body>"))
            Else
                ' Title fills both #TITEL# and #PAGE#. The replacements run left to right, so
                ' placeholder text inside an earlier value is also replaced; for example, a Book
                ' containing #UNIT# gets the Lesson text.
                CurHTMLStringBase = html.Replace("#TITEL#", Title).Replace("#BOOK#", Book).Replace("#UNIT#", Lesson).Replace("#ICON#", Icon).Replace("#PAGE#", Title).Replace("#NAVIG#", Navig).Replace("#NAVIG2#", Navig2).Replace("#DESCR#", Desc)
                ' This clears markup left from any earlier template-mode Start before new elements
                ' are collected.
                CurHTMLString = ""
            End If
        End With
    End Sub

    Sub ApplyElement(ByVal Element As ElementBase, ByVal IsPreview As Boolean, ByVal IsWBT As Boolean)
        ' Hidden elements, and elements whose GetTag returns Nothing, add no markup.
        If Not Element.Visible Then Exit Sub
        Dim s As String = Element.GetTag(IsPreview, IsWBT)
        If s Is Nothing Then Exit Sub
        CurHTMLString = CurHTMLString & s
    End Sub

    ''' <summary>
    ''' This must be the last call, because it closes the stream.
    ''' </summary>
    Sub CloseFile(ByVal IsPreview As Boolean)
        With destFile
            If IsPreview Then
                ' In preview mode, CurHTMLString may still be Nothing if no element was applied.
                ' VB concatenation treats Nothing as empty, so the result is an empty body.
                Dim s As String = CurHTMLString & "</body></html>"
                .Write(Encoding.UTF8.GetBytes(s), 0, Encoding.UTF8.GetByteCount(s))
                .Flush()
                .Close()
            Else
                ' Template mode needs the template built by a template-mode Start; the whole page
                ' is encoded and written only here.
                CurHTMLStringBase = CurHTMLStringBase.Replace("#CONTENT#", CurHTMLString)
                Dim b() As Byte = Encoding.UTF8.GetBytes(CurHTMLStringBase)
                .Write(b, 0, b.Length)
                .Flush()
                .Close()
            End If
        End With
    End Sub

End Class

End Namespace
