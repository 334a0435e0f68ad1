' Holds a block of user-written HTML that is inserted into the page, with file references
' rewritten to the values stored in BinData. GetCreateForm fills a frmCHTML panel, GetTag reads
' the panel's text back before rewriting, and Settings stores the HTML as UTF-16 bytes. Setters
' raise _Changed only on a real change.
Option Strict On

Imports SolbeLio.CommTeaching.Rendering
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI
Imports SolbeLio.CommTeaching.Docking

Namespace CommLearning.Editor.Elements
    Public Class CHTML
        Inherits ElementBase

        ''' <summary>
        ''' Any assignment through _HTML, including those in GetTag and the Settings setter, raises
        ''' _Changed when the text differs.
        ''' </summary>
        Dim p_HTML As String
        Public Property _HTML() As String
            Get
                Return p_HTML
            End Get
            Set(ByVal value As String)
                If Not value = p_HTML Then
                    _Changed = True
                    p_HTML = value
                End If
            End Set
        End Property
        Dim _Changed As Boolean
        ''' <summary>
        ''' Panel from the last GetCreateForm call; while it is set, GetTag takes its text as the
        ''' current HTML.
        ''' </summary>
        Dim HtFrm As frmCHTML

        Public Overloads Overrides Sub ClosingCreateForm()
            If HtFrm IsNot Nothing Then HtFrm.ClosingForm(Me)
        End Sub

        Public Overloads Overrides Function CreateInstance() As ElementBase
            Return New CHTML()
        End Function

        Public Overloads Overrides ReadOnly Property Description() As String
            Get
                Return "Fügt benutzerdefinierten HTML-Code ein."
            End Get
        End Property

        Public Overloads Overrides Function GetCreateForm() As DockChild
            HtFrm = New frmCHTML()
            ' The panel receives this element before its text box is filled.
            HtFrm.LoadFileList(Me)

            HtFrm.txtHTML.Text = _HTML

            Return HtFrm
        End Function

        Public Overloads Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String
            If HtFrm IsNot Nothing Then _HTML = HtFrm.txtHTML.Text
            Dim TempHTML As String = _HTML
            ' BinData entries are applied in index order, each to the result of the previous one.
            For c As Integer = 0 To BinData.Count - 1
                ' A match is the key, optionally preceded by a path ending in a slash or
                ' backslash, between two quote or whitespace characters, ignoring case; the
                ' delimiters are replaced as well, so the value always comes out in double quotes.
                ' E.g. key pic.gif with value res/1.gif turns src='C:\img\pic.gif' into
                ' src="res/1.gif". The key is escaped so dots in file names match literally.
                TempHTML = System.Text.RegularExpressions.Regex.Replace(TempHTML, "['""\s](?([\w\:\.\\/]+[\\/])[\w\:\.\\/]+[\\/]|)" & System.Text.RegularExpressions.Regex.Escape(BinData.GetKey(c).ToString()) & "['""\s]", """" & BinData.GetByIndex(c).ToString() & """", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Next

            Return TempHTML
        End Function

        Public Overrides ReadOnly Property HasChanged() As Boolean
            Get
                Return _Changed
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property Highlander() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property MustBeAloneOnPage() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property MustBeFirstOnPage() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property MustBeLastOnPage() As Boolean
            Get
                Return False
            End Get
        End Property
        Dim _Name As String = "Inhalte\HTML-Code"
        Public Overloads Overrides Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                If Not _Name = Value Then
                    _Changed = True
                    _Name = Value
                End If

            End Set
        End Property
        Public Overloads Overrides Property Settings() As Byte()
            Get
                If _HTML IsNot Nothing Then
                    Return System.Text.Encoding.Unicode.GetBytes(_HTML)
                Else
                    ' An empty array, not Nothing, is returned when no HTML was set.
                    Return New Byte() {}
                End If
            End Get
            Set(ByVal value() As Byte)
                If value Is Nothing Then Exit Property
                ' Goes through _HTML, so loading text that differs marks the element changed.
                _HTML = System.Text.Encoding.Unicode.GetString(value)
            End Set
        End Property
        Public Overloads Overrides ReadOnly Property Tag() As String
            Get
                Return "chtml"
            End Get
        End Property
        ''' <summary>
        ''' Never initialised, so new instances start invisible.
        ''' </summary>
        Dim _Vis As Boolean
        Public Overloads Overrides Property Visible() As Boolean
            Get
                Return _Vis
            End Get
            Set(ByVal Value As Boolean)
                If Not _Vis = Value Then
                    _Changed = True
                    _Vis = Value
                End If
            End Set
        End Property
    End Class
End Namespace
