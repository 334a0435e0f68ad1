' Holds a crossword element that is edited in a CrosswordEditor panel; the element keeps the
' editor's saved bytes, its generated HTML, a set of text lines and the letter grid. GetCreateForm
' hands the restored lines, HTML and grid to a new editor, and ClosingCreateForm stops the
' editor's calculation and takes back its HTML and saved bytes. The Settings setter parses those
' bytes with Restore. GetTag returns the cached HTML and refreshes it from a live editor only for
' previews.
Option Strict On

Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI

Namespace CommLearning.Editor.Elements
    Friend NotInheritable Class Crossword
        Inherits ElementBase

        ''' <summary>
        ''' Set True on each close of the editor and never cleared in this class, so HasChanged
        ''' stays True after the first close.
        ''' </summary>
        Dim WasEdited As Boolean
        Dim FormOpened As Boolean

        Dim CrosswordEditor As CrosswordEditor
        Dim _HTML As String
        Dim _Matrix()() As Char
        Dim _Lines() As String
        Dim _Settings() As Byte

        Sub New()


        End Sub

        Public Overloads Overrides ReadOnly Property Highlander As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property HasChanged As Boolean
            Get
                Return WasEdited
            End Get
        End Property

        Public Overloads Overrides Function GetCreateForm() As DockChild
            ' An existing editor is reused unless its window was disposed; a new one starts from
            ' the state last restored.
            If CrosswordEditor Is Nothing OrElse CrosswordEditor.MainForm.IsDisposed Then CrosswordEditor = New CrosswordEditor(_Lines, _HTML, _Matrix)
            Return CrosswordEditor
        End Function

        Public Overloads Overrides ReadOnly Property Description As String
            Get
                Return "Fügt ein Kreuzworträtsel ein"
            End Get
        End Property


        Public Overloads Overrides Sub ClosingCreateForm()
            ' The calculation is stopped before any results are read, in the same order GetTag
            ' uses for previews.
            CrosswordEditor.StopCalculation()
            _HTML = CrosswordEditor.GetHTML()
            ' Through Settings, so the lines and the grid are restored from it too: a new panel starts from them.
            Settings = CrosswordEditor.Save()
            FormOpened = False
            ' Marked changed on every close, whether or not anything was edited.
            WasEdited = True
        End Sub

        Public Overloads Overrides Function CreateInstance() As ElementBase
            Dim E As ElementBase = New Crossword()

            Return E
        End Function

        ''' <summary>
        ''' Layout: four Int32 values at offsets 0, 4, 8 and 12 give the byte length of the lines
        ''' text, the byte length of the HTML, the number of grid rows and the characters per row;
        ''' after them come the lines text, the HTML, and the grid as UTF-16 characters, row by row.
        ''' </summary>
        Sub Restore(ByVal Sets() As Byte)
            Dim t, X, Y As Integer
            Dim SettingsLength As Integer = BitConverter.ToInt32(Sets, 0)
            Dim HTMLLength As Integer = BitConverter.ToInt32(Sets, 4)
            Dim MatrixLength As Integer = BitConverter.ToInt32(Sets, 8)
            Dim LineLength As Integer = BitConverter.ToInt32(Sets, 12)
            Dim ByteArr() As Byte
            ReDim ByteArr(SettingsLength - 1)
            Array.Copy(Sets, 16, ByteArr, 0, SettingsLength)

            Dim hByteArr() As Byte
            ReDim hByteArr(HTMLLength - 1)
            Array.Copy(Sets, 16 + SettingsLength, hByteArr, 0, HTMLLength)

            ' Each row is allocated on its own with LineLength cells, so the jagged array is
            ' rectangular.
            Dim cMatrix(MatrixLength - 1)() As Char
            For t = 0 To MatrixLength - 1
                ReDim cMatrix(t)(LineLength - 1)
            Next

            For X = 0 To MatrixLength - 1
                For Y = 0 To LineLength - 1
                    ' Each cell takes two bytes; e.g. with 10 line bytes, 20 HTML bytes and rows
                    ' of 4, the grid starts at 46 and cell (1, 2) is read at 46 + 8 + 4 = 58.
                    cMatrix(X)(Y) = CChar(System.Text.Encoding.Unicode.GetChars(Sets, 16 + SettingsLength + HTMLLength + (X * LineLength * 2) + (Y * 2), 2)(0))
                Next
            Next


            _HTML = System.Text.Encoding.Unicode.GetString(hByteArr)
            _Lines = Split(System.Text.Encoding.Unicode.GetString(ByteArr), vbCrLf)
            _Matrix = cMatrix
        End Sub

        Public Overloads Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String
            ' Only a preview refreshes from a still-open editor; other output uses the HTML taken
            ' at the last close or restore.
            If IsPreview AndAlso CrosswordEditor IsNot Nothing AndAlso Not CrosswordEditor.MainForm.IsDisposed Then
                CrosswordEditor.StopCalculation()
                _HTML = CrosswordEditor.GetHTML()
            End If
            ' Returns "" rather than Nothing before any HTML exists.
            If _HTML IsNot Nothing Then
                Return _HTML
            Else
                Return ""
            End If
        End Function

        Public Overloads Overrides ReadOnly Property MustBeLastOnPage As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property MustBeFirstOnPage As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property MustBeAloneOnPage As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overloads Overrides Property Settings() As Byte()
            Get
                Return _Settings
            End Get
            Set(ByVal value() As Byte)
                _Settings = value
                ' Arrays of 16 bytes or fewer are stored but not parsed, so the cached lines, HTML
                ' and grid stay as they were.
                If _Settings IsNot Nothing AndAlso _Settings.Length > 16 Then Restore(_Settings)
            End Set
        End Property

        Dim _Name As String
        Public Overloads Overrides Property Name() As String
            Get
                ' The default name is filled in on first read.
                If _Name Is Nothing Then _Name = "Aufgaben und Tests\Kreuzworträtsel"
                Return _Name
            End Get
            Set(ByVal value As String)
                ' Name and Visible store their values without raising the change flag.
                _Name = value
            End Set
        End Property

        Dim _Vis As Boolean
        Public Overloads Overrides Property Visible() As Boolean
            Get
                Return _Vis
            End Get
            Set(ByVal Value As Boolean)
                _Vis = Value
            End Set
        End Property

        Public Overloads Overrides ReadOnly Property Tag As String
            Get
                Return "cross_word_quiz"
            End Get
        End Property
    End Class
End Namespace
