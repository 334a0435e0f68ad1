' Describes one registry value that a permission setting controls: the value name, its key path
' below a caller-supplied root, whether it is applied, and the integer to write. SetRight writes
' that integer when RightValue is True and otherwise calls UnsetRight, which deletes the value and
' removes emptied keys up the path. toString and FromString store the fields as text joined by the
' %-% separator, with two hash integers carried along.
Imports System.Globalization
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Namespace PermissionManagement
    Friend NotInheritable Class WindowsRight
        Private _RightName As String ' Contains name key of the registry key entry set
        Private _RightOldDesc As String
        Private _RightValue As Boolean ' Contains whether key is to be applied
        Private _OptionEnabledValue As Integer
        Private _RightKey As String ' Contains the registry key where the value that stores the code is stored
        Private _Hash1 As Integer
        Private _Hash2 As Integer

        Private Const Seperator As String = "%-%"

#Region "Properties"
        ReadOnly Property RightName() As String
            Get
                Return _RightName
            End Get
        End Property

        ReadOnly Property RightOldDesc() As String
            Get
                Return _RightOldDesc
            End Get
        End Property

        Property RightValue() As Boolean
            Get
                Return _RightValue
            End Get
            Set(ByVal Value As Boolean)
                _RightValue = Value
            End Set
        End Property

        ReadOnly Property OptionEnabledValue() As Integer
            Get
                Return _OptionEnabledValue
            End Get
        End Property

        ReadOnly Property RightKey() As String
            Get
                Return _RightKey
            End Get
        End Property

        ReadOnly Property Hash1() As Integer
            Get
                Return _Hash1
            End Get
        End Property

        ''' <summary>
        ''' The only way to change Hash1 after construction.
        ''' </summary>
        Friend Sub SetFirstHash(ByVal Val As Integer)
            _Hash1 = Val
        End Sub

        ReadOnly Property Hash2() As Integer
            Get
                Return _Hash2
            End Get
        End Property
#End Region

#Region "Registry Functions"
        Sub SetRight(ByVal CurrentUserRoot As RegistryKey)
            If RightValue Then
                With CurrentUserRoot.CreateSubKey(RightKey)
                    .SetValue(RightName, OptionEnabledValue)
                    .Close()
                End With
            Else
                UnsetRight(CurrentUserRoot)
            End If
        End Sub

        ''' <summary>
        ''' CreateSubKey opens the key or creates it, so a missing key is created empty and then
        ''' pruned. DeleteValue with False ignores an absent value.
        ''' </summary>
        Sub UnsetRight(ByVal CurrentUserRoot As RegistryKey)
            Dim v_CurrentRightKey As String = RightKey
            Dim v_CurrentKey As RegistryKey

            v_CurrentKey = CurrentUserRoot.CreateSubKey(v_CurrentRightKey)
            v_CurrentKey.DeleteValue(RightName, False)

            If v_CurrentKey.ValueCount > 0 OrElse v_CurrentKey.SubKeyCount > 0 Then
                v_CurrentKey.Close()
                Exit Sub
            Else
                Dim v_NewSepPos As Integer = v_CurrentRightKey.LastIndexOf("\")
                Dim v_Part As String
                ' Walks up the path removing each emptied key. For RightKey A\B\C with C now
                ' empty, C is deleted from A\B, then B is deleted from A if A\B is empty. Once the
                ' path has no backslash the loop ends, so the first segment A is never deleted.
                While v_NewSepPos > -1
                    v_Part = v_CurrentRightKey.Substring(v_NewSepPos + 1, v_CurrentRightKey.Length - v_NewSepPos - 1)
                    v_CurrentRightKey = v_CurrentRightKey.Substring(0, v_NewSepPos)

                    v_CurrentKey.Close()

                    v_CurrentKey = CurrentUserRoot.CreateSubKey(v_CurrentRightKey)
                    v_CurrentKey.DeleteSubKey(v_Part, False)
                    ' Stops as soon as a parent still holds values or subkeys, leaving it and
                    ' every key above it in place.
                    If v_CurrentKey.ValueCount > 0 OrElse v_CurrentKey.SubKeyCount > 0 Then
                        Exit While
                    End If

                    v_NewSepPos = v_CurrentRightKey.LastIndexOf("\")
                End While

                v_CurrentKey.Close()
            End If
        End Sub
#End Region

#Region "Constructors"
        Sub New(ByVal RightName As String, ByVal RightKey As String, ByVal RightValue As Boolean, ByVal OptionEnabledValue As Integer, ByVal Hash1 As Integer, ByVal Hash2 As Integer)
            _RightValue = RightValue
            _RightName = RightName
            _RightKey = RightKey
            _OptionEnabledValue = OptionEnabledValue
            _Hash1 = Hash1
            _Hash2 = Hash2
        End Sub
#End Region

#Region "String Conversion"
        Overloads Function toString() As String
            ' Split on %-%, the fields are Hash1, the literal _, RightKey, Hash2, RightName,
            ' RightValue as -1 or 0, OptionEnabledValue and a constant 0.
            Return Hash1.ToString(NumberFormatInfo.InvariantInfo) + "%-%_%-%" + RightKey + Seperator + Hash2.ToString(NumberFormatInfo.InvariantInfo) + Seperator + RightName + Seperator + CInt(RightValue).ToString(NumberFormatInfo.InvariantInfo) + Seperator + OptionEnabledValue.ToString(NumberFormatInfo.InvariantInfo) + Seperator + 0.ToString(NumberFormatInfo.InvariantInfo)
        End Function

        Shared Function FromString(ByVal Str As String) As WindowsRight
            ' The pattern has no regex metacharacters, so Regex.Split matches it literally, and a
            ' field containing %-% would shift the others. Index 1, the _ written by toString,
            ' becomes RightOldDesc, index 7 is ignored, and any nonzero RightValue reads as True.
            Dim v_Restrs() As String = Regex.Split(Str, Seperator)
            Dim v_Right As WindowsRight = New WindowsRight(v_Restrs(4), v_Restrs(2), Integer.Parse(v_Restrs(5), NumberFormatInfo.InvariantInfo) <> 0, Integer.Parse(v_Restrs(6), NumberFormatInfo.InvariantInfo), Integer.Parse(v_Restrs(0), NumberFormatInfo.InvariantInfo), Integer.Parse(v_Restrs(3), NumberFormatInfo.InvariantInfo))
            v_Right._RightOldDesc = v_Restrs(1)

            Return v_Right
        End Function
#End Region
    End Class
End Namespace
