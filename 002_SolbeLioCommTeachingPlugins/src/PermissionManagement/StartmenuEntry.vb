' Holds one start-menu item or folder: its name, numeric type, hide flag, hash, file name and an
' optional nested StartmenuFolder. It converts the entry to and from a colon-separated text form.
' toString writes the subfolder's own text inside braces, and FromString rebuilds it through
' StartmenuFolder.FromString, so nested folders round-trip recursively.
Imports System.Globalization
Imports SolbeLio.CommTeaching.Extensions

Namespace PermissionManagement
    Public NotInheritable Class StartmenuEntry
        Private _Type As EntryType ' Can either be Entry or folder
        Private _Name As String
        Private _Hash As String ' If this changes -> update the item
        Private _FileName As String
        Private _Hide As Boolean
        Private _SubFolder As StartmenuFolder

        ReadOnly Property Type() As EntryType
            Get
                Return _Type
            End Get
        End Property

        ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property

        ReadOnly Property Hash() As String
            Get
                Return _Hash
            End Get
        End Property

        ReadOnly Property FileName() As String
            Get
                Return _FileName
            End Get
        End Property

        ''' <summary>
        ''' Hide is the only field that can change after construction.
        ''' </summary>
        Property Hide() As Boolean
            Get
                Return _Hide
            End Get
            Set(ByVal Value As Boolean)
                _Hide = Value
            End Set
        End Property

        ReadOnly Property SubFolder() As StartmenuFolder
            Get
                Return _SubFolder
            End Get
        End Property

        ''' <summary>
        ''' CInt(True) is -1 in VB, so a hidden entry writes -1 in the third field; FromString reads
        ''' any nonzero value as hidden.
        ''' </summary>
        Overloads Function toString() As String
            ' Name:Type:Hide:Hash:FileName:{SubFolder} (with a subfolder)
            ' Name:Type:Hide:Hash:FileName:{} (without a subfolder)
            If Not SubFolder Is Nothing Then
                Return Name + ":" + CInt(Type).ToString(NumberFormatInfo.InvariantInfo) + ":" + CInt(Hide).ToString(NumberFormatInfo.InvariantInfo) + ":" + Hash + ":" + FileName + ":{" + SubFolder.ToString + "}"
            Else
                Return Name + ":" + CInt(Type).ToString(NumberFormatInfo.InvariantInfo) + ":" + CInt(Hide).ToString(NumberFormatInfo.InvariantInfo) + ":" + Hash + ":" + FileName + ":{}"
            End If
        End Function

        Public Shared Function FromString(ByVal Input As String) As StartmenuEntry
            Dim v_Name, v_FileName, v_Hash As String
            Dim v_Hide As Boolean
            Dim v_Type As EntryType
            Dim v_SubFolder As StartmenuFolder
            ' Splitting on every colon means a name, hash or file name that contains a colon would
            ' shift the later fields. For Tools:1:-1:ab:x.lnk:{} the parts are Tools, 1, -1, ab,
            ' x.lnk and {}, giving type 1, hidden, hash ab and file name x.lnk.
            Dim v_Parts() As String = Split(Input, ":")

            v_Name = v_Parts(0)
            v_Type = CType(Integer.Parse(v_Parts(1), NumberFormatInfo.InvariantInfo), EntryType)
            v_Hide = Not Integer.Parse(v_Parts(2), NumberFormatInfo.InvariantInfo) = 0
            ' A fourth field that starts with a brace marks text with no hash or file name; the
            ' hash becomes empty and the file name stays Nothing.
            If Not v_Parts(3).StartsWith("{") Then
                v_Hash = v_Parts(3)
                v_FileName = v_Parts(4)
            Else
                v_Hash = ""
            End If
            ' The entry gets a fresh empty folder only when the fourth field is {} and no sixth
            ' field starts with {}. Otherwise the braced section of the whole input is passed to
            ' StartmenuFolder.FromString as the subfolder.
            If Not v_Parts(3).StartsWith("{}") OrElse (v_Parts.Length > 5 AndAlso v_Parts(5).StartsWith("{}")) Then
                v_SubFolder = StartmenuFolder.FromString(StringFunction.GetStringInsideBrackets(Input, "{", "}", 0, 0))
            Else
                v_SubFolder = New StartmenuFolder
            End If

            Return New StartmenuEntry(v_Name, v_FileName, v_Hash, v_Hide, v_Type, v_SubFolder)
        End Function

        Sub New(ByVal Name As String, ByVal FileName As String, ByVal Hash As String, ByVal Hide As Boolean, ByVal Type As EntryType, ByVal SubFolder As StartmenuFolder)
            _Name = Name
            _FileName = FileName
            _Hash = Hash
            _Hide = Hide
            _Type = Type
            _SubFolder = SubFolder
        End Sub
    End Class
End Namespace
