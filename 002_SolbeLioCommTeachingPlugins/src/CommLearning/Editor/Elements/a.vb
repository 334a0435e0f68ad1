Option Strict On

Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI
Imports SolbeLio.CommTeaching.Docking

Namespace CommLearning.Editor.Elements
    Friend NotInheritable Class a
        Inherits ElementBase
        ''' <summary>
        ''' Values 0 to 3 move between pages or lessons and need no address; Inet, FTP, EML, Custom
        ''' and CustomLesson use the URL; File takes its target from BinData. The numbers are
        ''' written into Settings, so renumbering changes how stored elements load.
        ''' </summary>
        Enum LinkType
            NextPage = 0
            PrevPage = 1
            NextLsn = 2
            PrevLsn = 3
            Inet = 4
            FTP = 5
            EML = 6
            Custom = 7
            CustomLesson = 8
            File = 9
        End Enum

        Dim p_Type As LinkType
        Dim p_URL As String
        Dim p_Cap As String

        ''' <summary>
        ''' Raised by the three property setters and Visible on a change, and cleared by
        ''' GetCreateForm; Name and the Settings setter leave it alone.
        ''' </summary>
        Dim _Changed As Boolean = False
        ''' <summary>
        ''' Built on the first GetCreateForm call and reused afterwards, so later calls refill the
        ''' same panel.
        ''' </summary>
        Dim AFrm As frmA

        Dim _Name As String = "Inhalte\Verknüpfung"
        Dim _Vis As Boolean = True

        Public Property _Type() As LinkType
            Get
                Return p_Type
            End Get
            Set(ByVal Value As LinkType)
                If Not p_Type = Value Then
                    p_Type = Value
                    _Changed = True
                End If
            End Set
        End Property

        Public Property _URL() As String
            Get
                Return p_URL
            End Get
            Set(ByVal Value As String)
                If Not p_URL = Value Then
                    p_URL = Value
                    _Changed = True
                End If
            End Set
        End Property

        Public Property _Cap() As String
            Get
                Return p_Cap
            End Get
            Set(ByVal Value As String)
                If Not p_Cap = Value Then
                    p_Cap = Value
                    _Changed = True
                End If
            End Set
        End Property

        Public Overloads Overrides ReadOnly Property Highlander() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Requires GetCreateForm to have run first, since AFrm is created there.
        ''' </summary>
        Public Overloads Overrides Sub ClosingCreateForm()
            AFrm.ClosingForm(Me)
        End Sub

        Public Overloads Overrides Function CreateInstance() As ElementBase
            Return New a
        End Function

        Public Overloads Overrides ReadOnly Property Description() As String
            Get
                Return "Fügt eine Verknüpfung ein."
            End Get
        End Property

        Public Overloads Overrides Function GetCreateForm() As DockChild
            _Changed = False

            If AFrm Is Nothing Then AFrm = New frmA(Me)

            AFrm.txtCap.Text = _Cap
            ' The address box gets _URL only for the kinds that use one.
            If Not _Type = a.LinkType.NextPage And
            Not _Type = a.LinkType.PrevPage And
            Not _Type = a.LinkType.NextLsn And
            Not _Type = a.LinkType.PrevLsn And
            Not _Type = a.LinkType.File Then
                AFrm.txtAdd.Text = _URL
            End If

            If _Type = a.LinkType.File Then
                ' A File link shows its single BinData value; with zero or several entries the box
                ' keeps its earlier text.
                If BinData.Count = 1 Then AFrm.txtAdd.Text = BinData.GetByIndex(0).ToString()
            End If

            ' The combo lists CustomLesson right after the four navigation kinds, so Inet to
            ' Custom (4 to 7) sit one index higher; e.g. FTP (5) selects index 6, CustomLesson (8)
            ' selects 4, and File stays at 9.
            If CInt(_Type) < 4 Then
                AFrm.cboType.SelectedIndex = CInt(_Type)
            ElseIf _Type = LinkType.CustomLesson Then
                AFrm.cboType.SelectedIndex = 4
            ElseIf _Type = LinkType.File Then
                AFrm.cboType.SelectedIndex = 9
            Else
                AFrm.cboType.SelectedIndex = CInt(_Type) + 1
            End If

            Return AFrm
        End Function

        Public Overloads Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String
            ' Writes the backing fields directly, so text typed in the panel reaches the output
            ' without raising _Changed.
            If AFrm IsNot Nothing Then
                p_Cap = AFrm.txtCap.Text
                p_URL = AFrm.txtAdd.Text
            End If
            If Not IsPreview Then

                Select Case _Type
                    Case LinkType.NextPage
                        If Not IsWBT Then
                            Return "<a href=""cl://NextPage"">" & _Cap & "</a>"
                        Else
                            Return "<a href=""../process/NextPage"" target=""ct_navframe"">" & _Cap & "</a>"
                        End If
                    Case LinkType.PrevPage
                        If Not IsWBT Then
                            Return "<a href=""cl://PrevPage"">" & _Cap & "</a>"
                        Else
                            Return "<a href=""../process/PrevPage"" target=""ct_navframe"">" & _Cap & "</a>"
                        End If
                    Case LinkType.NextLsn
                        If Not IsWBT Then
                            Return "<a href=""cl://NextLsn"">" & _Cap & "</a>"
                        Else
                            Return "<a href=""../process/NextLsn"" target=""ct_navframe"">" & _Cap & "</a>"
                        End If
                    Case LinkType.PrevLsn
                        If Not IsWBT Then
                            Return "<a href=""cl://PrevLsn"">" & _Cap & "</a>"
                        Else
                            Return "<a href=""../process/PrevLsn"" target=""ct_navframe"">" & _Cap & "</a>"
                        End If

                    Case LinkType.CustomLesson
                        If Not IsWBT Then
                            ' The lesson target follows "|?" inside the same link address.
                            Return "<a href=""cl://GoLesson|?" & _URL & """>" & _Cap & "</a>"
                        Else
                            Return "<a href=""../process/GoLesson|?" & _URL & """ target=""ct_navframe"">" & _Cap & "</a>"
                        End If

                    Case LinkType.EML
                        ' The scheme is added only when it is missing; the check is ordinal and
                        ' case-sensitive, so "MAILTO:x" becomes "mailto:MAILTO:x".
                        If _URL IsNot Nothing AndAlso _URL.StartsWith("mailto:", StringComparison.Ordinal) Then
                            Return "<a href=""" & _URL & """>" & _Cap & "</a>"
                        Else
                            Return "<a href=""mailto:" & _URL & """>" & _Cap & "</a>"
                        End If

                    Case LinkType.FTP
                        If _URL IsNot Nothing AndAlso _URL.StartsWith("ftp://", StringComparison.Ordinal) Then
                            Return "<a href=""" & _URL & """>" & _Cap & "</a>"
                        Else
                            Return "<a href=""ftp://" & _URL & """>" & _Cap & "</a>"
                        End If

                    Case LinkType.Inet
                        If _URL IsNot Nothing AndAlso (_URL.StartsWith("http://", StringComparison.Ordinal) OrElse _URL.StartsWith("https://", StringComparison.Ordinal)) Then
                            Return "<a href=""" & _URL & """>" & _Cap & "</a>"
                        Else
                            Return "<a href=""http://" & _URL & """>" & _Cap & "</a>"
                        End If

                    Case LinkType.Custom
                        ' Custom addresses are used exactly as entered.
                        Return "<a href=""" & _URL & """ >" & _Cap & "</a>"

                    Case LinkType.File
                        ' With zero or several BinData entries nothing is returned here, and the
                        ' method ends with Nothing.
                        If BinData.Count = 1 Then Return "<a href=""" & BinData.GetByIndex(0).ToString() & """>" & _Cap & "</a>"

                End Select

            Else
                ' Address line of the alert; for a Nothing URL, JsText returns Nothing and this is
                ' only the line break.
                Dim part1Js As String = "\n" & JsText(_URL)

                Dim LinkTypeString As String
                ' A File link matches no case, so LinkTypeString stays Nothing and the alert
                ' begins with the line break.
                Select Case _Type
                    Case LinkType.NextPage
                        LinkTypeString = "Nächste Seite"
                        ' Navigation kinds and CustomLesson leave the address line out of the
                        ' alert.
                        part1Js = Nothing
                    Case LinkType.PrevPage
                        LinkTypeString = "Vorherige Seite"
                        part1Js = Nothing
                    Case LinkType.NextLsn
                        LinkTypeString = "Nächste Lektion"
                        part1Js = Nothing
                    Case LinkType.PrevLsn
                        LinkTypeString = "Vorherige Lektion"
                        part1Js = Nothing
                    Case LinkType.CustomLesson
                        LinkTypeString = "Andere Seite"
                        part1Js = Nothing
                    Case LinkType.EML
                        LinkTypeString = "E-Mail"
                    Case LinkType.FTP
                        LinkTypeString = "FTP-Adresse"
                    Case LinkType.Inet
                        LinkTypeString = "Internetadresse"
                    Case LinkType.Custom
                        LinkTypeString = "Benutzerdefiniert"
                End Select

                ' Caption and address go through JsText for the alert, while the visible caption
                ' between the tags is inserted as it is.
                Return "<a onclick=""alert('" & LinkTypeString & "\n" & JsText(_Cap) & part1Js & "');"" href=""#"">" & _Cap & "</a>"
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Backslashes are doubled first so the escapes added next are not doubled again; double
        ''' quotes become &amp;quot; because the alert sits inside a double-quoted onclick
        ''' attribute.
        ''' </summary>
        Private Shared Function JsText(ByVal Text As String) As String
            If Text Is Nothing Then Return Nothing
            Return Text.Replace("\", "\\").Replace("'", "\'").Replace("""", "&quot;")
        End Function

        Public Overrides ReadOnly Property HasChanged() As Boolean
            Get
                Return _Changed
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
        Public Overloads Overrides Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                ' Stores the value without the change check the other setters use.
                _Name = Value
            End Set
        End Property
        ''' <summary>
        ''' Layout: Int32 kind, Int32 URL byte count, URL bytes, Int32 caption byte count, caption
        ''' bytes; an empty or Nothing string writes a zero count and no bytes.
        ''' </summary>
        Public Overrides Property Settings() As Byte()
            Get
                Dim RetData() As Byte
                Dim TempLength As Integer
                RetData = BitConverter.GetBytes(CInt(_Type))

                ' Each ReDim Preserve grows the array and the new tail is then filled; e.g. kind
                ' Inet, URL "x.de" and no caption give 4 + 4 + 8 + 4 = 20 bytes, with the URL at 8
                ' to 15 and the zero caption count at 16 to 19.
                ReDim Preserve RetData(RetData.Length + 3)
                If _URL IsNot Nothing AndAlso _URL.Length > 0 Then
                    TempLength = System.Text.Encoding.Unicode.GetByteCount(_URL)
                    Array.Copy(BitConverter.GetBytes(TempLength), 0, RetData, RetData.Length - 4, 4)
                    ReDim Preserve RetData(RetData.Length + TempLength - 1)
                    Array.Copy(System.Text.Encoding.Unicode.GetBytes(_URL), 0, RetData, RetData.Length - TempLength, TempLength)
                Else
                    Array.Copy(BitConverter.GetBytes(0), 0, RetData, RetData.Length - 4, 4)
                End If

                ReDim Preserve RetData(RetData.Length + 3)
                If _Cap IsNot Nothing AndAlso _Cap.Length > 0 Then
                    TempLength = System.Text.Encoding.Unicode.GetByteCount(_Cap)
                    Array.Copy(BitConverter.GetBytes(TempLength), 0, RetData, RetData.Length - 4, 4)
                    ReDim Preserve RetData(RetData.Length + TempLength - 1)
                    Array.Copy(System.Text.Encoding.Unicode.GetBytes(_Cap), 0, RetData, RetData.Length - TempLength, TempLength)
                Else
                    Array.Copy(BitConverter.GetBytes(0), 0, RetData, RetData.Length - 4, 4)
                End If

                Return RetData
            End Get
            Set(ByVal Value As Byte())
                If Value Is Nothing Then Return

                p_Type = CType(BitConverter.ToInt32(Value, 0), LinkType)
                Dim TempLength As Integer = BitConverter.ToInt32(Value, 4)
                Dim CurPos As Integer = 8

                ' A zero count leaves the current field as it was rather than clearing it, and the
                ' fields are set directly without raising _Changed.
                If TempLength > 0 Then p_URL = System.Text.Encoding.Unicode.GetString(Value, CurPos, TempLength)
                CurPos += TempLength
                TempLength = BitConverter.ToInt32(Value, CurPos)
                CurPos += 4
                If TempLength > 0 Then p_Cap = System.Text.Encoding.Unicode.GetString(Value, CurPos, TempLength)
            End Set
        End Property
        Public Overrides ReadOnly Property Tag() As String
            Get
                Return "a"
            End Get
        End Property
        Public Overrides Property Visible() As Boolean
            Get
                Return _Vis
            End Get
            Set(ByVal Value As Boolean)
                If Not Value = _Vis Then
                    _Vis = Value
                    _Changed = True
                End If
            End Set
        End Property
    End Class
End Namespace
