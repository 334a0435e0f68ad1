' Holds a page element that sets a text either when the page is shown or when its caption link is
' clicked, and turns it into HTML with JavaScript. GetCreateForm builds a frmAgnt panel from the
' fields, and while that panel exists the Settings getter reads the user's input back from it.
' Every property setter raises the shared _Changed flag only when the value really differs, and
' GetCreateForm clears it. The Settings getter packs the mode, caption and text into one byte
' array, and the setter unpacks the same layout straight into the backing fields.
Option Strict On

Imports SolbeLio.CommTeaching.Rendering
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI
Imports SolbeLio.CommTeaching.Docking

Namespace CommLearning.Editor.Elements
    Friend NotInheritable Class Agnt
        Inherits ElementBase

        ''' <summary>
        ''' Caption used as the link text in preview output and in click mode; the start-mode script
        ''' does not emit it.
        ''' </summary>
        Dim p_Cap As String
        Dim p_Text As String

        Friend Property _Cap() As String
            Get
                Return p_Cap
            End Get
            Set(ByVal value As String)
                ' VB's = on strings treats Nothing and "" as equal, so swapping one for the other
                ' does not mark the element changed.
                If Not value = p_Cap Then
                    _Changed = True
                    p_Cap = value
                End If
            End Set
        End Property
        Friend Property _Text() As String
            Get
                Return p_Text
            End Get
            Set(ByVal Value As String)
                If Not Value = p_Text Then
                    _Changed = True
                    p_Text = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Default name; _Name and Name both read and write this field, so a change through either
        ''' shows in the other.
        ''' </summary>
        Dim p_Name As String = "Seiteneigenschaften\Assistententext/Textausgabe"
        ''' <summary>
        ''' Shared in the same way by _Vis and Visible; new instances start visible.
        ''' </summary>
        Dim p_Vis As Boolean = True
        Friend Property _Vis() As Boolean
            Get
                Return p_Vis
            End Get
            Set(ByVal value As Boolean)
                If Not value = p_Vis Then
                    _Changed = True
                    p_Vis = value
                End If
            End Set
        End Property

        Friend Property _Name() As String
            Get
                Return p_Name
            End Get
            Set(ByVal value As String)
                If Not p_Name = value Then
                    _Changed = True
                    p_Name = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Filled from byte 1 of a loaded settings array; the Settings getter always leaves that
        ''' byte zero.
        ''' </summary>
        Dim p_Read As Boolean = True
        ''' <summary>
        ''' True sets the text as the page loads, False on a click of the caption link; it maps to
        ''' rbImmd and rbClick on the panel.
        ''' </summary>
        Dim p_SetOnStart As Boolean = True
        Friend Property _SetOnStart() As Boolean
            Get
                Return p_SetOnStart
            End Get
            Set(ByVal value As Boolean)
                ' Like the other setters, this one sets the change flag when the value differs.
                If Not value = p_SetOnStart Then
                    _Changed = True
                    p_SetOnStart = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raised by every setter on a real change and cleared each time a new panel is built.
        ''' </summary>
        Dim _Changed As Boolean = False
        ''' <summary>
        ''' Panel from the last GetCreateForm call; until then it is Nothing and the Settings getter
        ''' uses the fields alone.
        ''' </summary>
        Dim AgntFrm As frmAgnt

        Public Overloads Overrides ReadOnly Property Highlander() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property HasChanged() As Boolean
            Get
                Return _Changed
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
        Public Overloads Overrides ReadOnly Property MustBeAloneOnPage() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Layout: byte 0 the mode flag, byte 1 left zero, bytes 2 to 5 the caption's UTF-16 byte
        ''' count as Int32, then the caption bytes, then the text bytes up to the end of the array.
        ''' </summary>
        Public Overloads Overrides Property Settings() As Byte()
            Get
                ' The open panel's current caption, text and choice are taken first, so the bytes match
                ' what the user sees.
                If AgntFrm IsNot Nothing Then
                    _Cap = AgntFrm.txtCap.Text
                    _Text = AgntFrm.txtText.Text
                    _SetOnStart = AgntFrm.rbImmd.Checked
                End If

                ' Five here plus one from the array bound below gives the six header bytes; e.g.
                ' caption "Hi" and text "Go" are 4 bytes each, so Size is 13.
                Dim Size As Integer = 5

                If _Cap IsNot Nothing Then Size += System.Text.Encoding.Unicode.GetByteCount(_Cap)
                If _Text IsNot Nothing Then Size += System.Text.Encoding.Unicode.GetByteCount(_Text)
                ' A VB array bound is the upper index, so this allocates Size + 1 bytes (14 in the
                ' example), exactly the header plus both strings.
                Dim b(Size) As Byte
                ' CByte(True) yields 255 and CByte(False) yields 0; the setter treats any nonzero
                ' byte as True.
                b(0) = CByte(_SetOnStart)
                ' When the caption is Nothing the length field stays zero, so the setter reads
                ' back an empty caption.
                If _Cap IsNot Nothing Then
                    Array.Copy(BitConverter.GetBytes(System.Text.Encoding.Unicode.GetByteCount(_Cap)), 0, b, 2, 4)
                    Array.Copy(System.Text.Encoding.Unicode.GetBytes(_Cap), 0, b, 6, System.Text.Encoding.Unicode.GetByteCount(_Cap))
                End If
                If _Text IsNot Nothing Then
                    ' With no caption the text starts right after the header, at offset 6.
                    If _Cap Is Nothing Then
                        Array.Copy(System.Text.Encoding.Unicode.GetBytes(_Text), 0, b, 6, System.Text.Encoding.Unicode.GetByteCount(_Text))
                    Else
                        Array.Copy(System.Text.Encoding.Unicode.GetBytes(_Text), 0, b, 6 + System.Text.Encoding.Unicode.GetByteCount(_Cap), System.Text.Encoding.Unicode.GetByteCount(_Text))
                    End If
                End If
                Return b
            End Get

            Set(ByVal value() As Byte)
                If value Is Nothing Then Exit Property

                ' Writes the backing fields directly, so loading settings raises no change flag.
                p_SetOnStart = Not value(0) = CByte(0)
                p_Read = Not value(1) = CByte(0)
                ' The caption length is read from offset 2; the text takes whatever remains, e.g.
                ' 14 - 4 - 6 = 4 bytes in the example above.
                Dim i As Integer = BitConverter.ToInt32(value, 2)

                p_Cap = System.Text.Encoding.Unicode.GetString(value, 6, i)
                p_Text = System.Text.Encoding.Unicode.GetString(value, 6 + i, value.Length - i - 6)

            End Set
        End Property

        Public Overloads Overrides Function GetCreateForm() As DockChild

            ' A fresh panel starts the element unchanged; the Settings getter later pulls the
            ' panel's values through the properties, which flag any real difference.
            _Changed = False

            ' A new panel is built on every call, replacing the reference that Settings and
            ' ClosingCreateForm use.
            AgntFrm = New GUI.frmAgnt()

            AgntFrm.txtCap.Text = _Cap
            AgntFrm.txtText.Text = _Text

            ' The two radio buttons are set as opposites, so exactly one mode is selected when the
            ' panel opens.
            AgntFrm.rbImmd.Checked = _SetOnStart
            AgntFrm.rbClick.Checked = Not _SetOnStart

            Return AgntFrm
        End Function

        Public Overloads Overrides Sub ClosingCreateForm()
            ' Does nothing when no panel was ever built.
            If AgntFrm IsNot Nothing Then AgntFrm.ClosingForm(Me)
        End Sub

        ''' <summary>
        ''' Same backing field and change check as _Name.
        ''' </summary>
        Public Overloads Overrides Property Name() As String
            Get
                Return p_Name
            End Get
            Set(ByVal Value As String)
                If Not Value = p_Name Then
                    _Changed = True
                    p_Name = Value
                End If
            End Set
        End Property
        Public Overloads Overrides ReadOnly Property Description() As String
            Get
                Return "Setzt den Text des Assistenten."
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property Tag() As String
            Get
                Return "agnt"
            End Get
        End Property

        Public Overloads Overrides Function CreateInstance() As ElementBase
            Return New Agnt()
        End Function
        Public Overloads Overrides Property Visible() As Boolean
            Get
                Return p_Vis
            End Get
            Set(ByVal Value As Boolean)
                If Not p_Vis = Value Then
                    _Changed = True
                    p_Vis = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A preview gives a link whose alert describes what will happen; real output sets the node
        ''' value of the element with id WizardText.
        ''' </summary>
        Public Overloads Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String

            If IsPreview Then
                Dim JSS As String
                If _SetOnStart Then
                    ' Single quotes become \' because the message sits inside a single-quoted
                    ' alert argument.
                    JSS = "Beim Anzeigen der Seite wird folgender Text angezeigt:\n" & _Text.Replace("'", "\'")
                Else
                    ' Appending "" turns a Nothing caption into an empty string before Replace is
                    ' called.
                    JSS = "Beim Klicken auf die Verknüpfung \'" & (_Cap & "").Replace("'", "\'") & "\' wird der folgende Text angezeigt:\n" & _Text.Replace("'", "\'")
                End If
                Return "<a href=""javascript:alert('" & JSS & "')"" >" & _Cap & "</a>"
            Else
                If _SetOnStart Then
                    ' The text sits in a string literal nested inside the single-quoted setTimeout
                    ' argument, so quotes need \\\' to survive both levels; the assignment runs
                    ' 200 ms after the script executes.
                    Return "<script language=""JavaScript"">window.setTimeout('document.getElementById(\'WizardText\').firstChild.nodeValue=\'" & _Text.Replace("'", "\\\'") & "\'',200);</script>"
                Else
                    ' HtmlEnc keeps double quotes and angle brackets from ending the onClick
                    ' attribute, and \' escapes single quotes for the JavaScript literal.
                    Return "<a href=""#"" onClick=""document.getElementById('WizardText').firstChild.nodeValue='" & HtmlEnc(_Text).Replace("'", "\'") & "';"">" & _Cap & "</a>"
                End If
            End If
        End Function

        ''' <summary>
        ''' Ampersands are replaced first so the entities added afterwards are not encoded a second
        ''' time; Nothing yields an empty string.
        ''' </summary>
        Private Shared Function HtmlEnc(ByVal s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace("&", "&amp;").Replace("""", "&quot;").Replace("<", "&lt;").Replace(">", "&gt;")
        End Function

    End Class
End Namespace
