' Holds one policy setting (name, key, value name, on and off values, explanation, supported-by
' text, category path, hash and two flags) and converts it to and from bytes through IRestorable.
' Save writes the fields in a fixed order and Restore reads them back in that same order, so the
' two must change together. Equals compares every field, which governs how PolicyCollection finds
' and removes policies.
Imports SolbeLio.CommTeaching.Extensions
Imports System.IO

Namespace PermissionManagement
    Public Class Policy
        Implements IRestorable

        Private _SupportedBy As String
        Private _Name As String
        Private _Key As String
        Private _ValueName As String
        Private _ValueOn As Integer
        Private _ValueOff As Integer
        Private _Explanation As String
        Private _Category As String
        Private _Hash As Integer
        Private _Enabled As Boolean
        ''' <summary>
        ''' The constructor sets Activated to True, while Enabled stays False until it is set.
        ''' </summary>
        Private _Activated As Boolean

        ''' <summary>
        ''' Arguments are stored as given. Note the order: ValueName comes before SupportedBy, and
        ''' Explanation comes after the two values.
        ''' </summary>
        Sub New(ByVal Name As String, ByVal Key As String, ByVal ValueName As String, _
                ByVal SupportedBy As String, ByVal ValueOn As Integer, ByVal ValueOff As Integer, _
                ByVal Explanation As String, ByVal Category As String, ByVal Hash As Integer)
            _Name = Name
            _Key = Key
            _ValueName = ValueName
            _SupportedBy = SupportedBy
            _ValueOn = ValueOn
            _ValueOff = ValueOff
            _Explanation = Explanation
            _Category = Category
            _Hash = Hash
            _Activated = True
        End Sub

        Public Property SupportedBy() As String
            Get
                Return _SupportedBy
            End Get
            Set(ByVal Value As String)
                _SupportedBy = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property

        Public Property Key() As String
            Get
                Return _Key
            End Get
            Set(ByVal Value As String)
                _Key = Value
            End Set
        End Property

        Public Property ValueName() As String
            Get
                Return _ValueName
            End Get
            Set(ByVal Value As String)
                _ValueName = Value
            End Set
        End Property

        Public Property ValueOn() As Integer
            Get
                Return _ValueOn
            End Get
            Set(ByVal Value As Integer)
                _ValueOn = Value
            End Set
        End Property

        Public Property ValueOff() As Integer
            Get
                Return _ValueOff
            End Get
            Set(ByVal Value As Integer)
                _ValueOff = Value
            End Set
        End Property

        Public Property Explanation() As String
            Get
                Return _Explanation
            End Get
            Set(ByVal Value As String)
                _Explanation = Value
            End Set
        End Property

        Public Property Category() As String
            Get
                Return _Category
            End Get
            Set(ByVal Value As String)
                _Category = Value
            End Set
        End Property

        Public Property Hash() As Integer
            Get
                Return _Hash
            End Get
            Set(ByVal Value As Integer)
                _Hash = Value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
            Set(ByVal Value As Boolean)
                _Enabled = Value
            End Set
        End Property

        Public Property Activated() As Boolean
            Get
                Return _Activated
            End Get
            Set(ByVal Value As Boolean)
                _Activated = Value
            End Set
        End Property


        Public Function CreateInstance() As IRestorable Implements Extensions.IRestorable.CreateInstance
            ' Nothing passed for the Integer arguments becomes 0, so the blank instance has zero
            ' values and hash, Enabled False and Activated True.
            Return New Policy(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' Reads the layout written by Save: six strings, each an Int32 byte count followed by that
        ''' many UTF-8 bytes, then ValueOn, ValueOff and Hash as Int32, then Enabled and Activated
        ''' as one byte each. BitConverter uses the machine's byte order in both directions.
        ''' </summary>
        Public Sub Restore(ByVal Data() As Byte) Implements Extensions.IRestorable.Restore
            Dim l As Integer
            Dim i As Integer
            l = BitConverter.ToInt32(Data, i)
            i += 4
            Name = Text.Encoding.UTF8.GetString(Data, i, l)
            ' i is the running offset; each string advances it by its 4-byte length prefix plus
            ' its content.
            i += l

            l = BitConverter.ToInt32(Data, i)
            i += 4
            Key = Text.Encoding.UTF8.GetString(Data, i, l)
            i += l

            l = BitConverter.ToInt32(Data, i)
            i += 4
            ValueName = Text.Encoding.UTF8.GetString(Data, i, l)
            i += l

            l = BitConverter.ToInt32(Data, i)
            i += 4
            SupportedBy = Text.Encoding.UTF8.GetString(Data, i, l)
            i += l

            l = BitConverter.ToInt32(Data, i)
            i += 4
            Explanation = Text.Encoding.UTF8.GetString(Data, i, l)
            i += l

            l = BitConverter.ToInt32(Data, i)
            i += 4
            Category = Text.Encoding.UTF8.GetString(Data, i, l)
            i += l

            ValueOn = BitConverter.ToInt32(Data, i)
            i += 4

            ValueOff = BitConverter.ToInt32(Data, i)
            i += 4

            Hash = BitConverter.ToInt32(Data, i)
            i += 4

            ' BitConverter.ToBoolean reads any nonzero byte as True.
            Enabled = BitConverter.ToBoolean(Data, i)
            i += 1

            Activated = BitConverter.ToBoolean(Data, i)

        End Sub

        ''' <summary>
        ''' Example: the strings "A", "K", "V", "", "", "C" take 24 prefix bytes plus 4 content
        ''' bytes; with 12 bytes of integers and 2 flag bytes, the result is 42 bytes.
        ''' </summary>
        Public Function Save() As Byte() Implements Extensions.IRestorable.Save
            Dim s As New MemoryStream
            Dim b As Byte()
            Dim sa() As String
            ' This order must match the order in which Restore reads the strings.
            sa = New String() {Name, Key, ValueName, SupportedBy, Explanation, Category}

            For Each Line As String In sa
                b = Text.Encoding.UTF8.GetBytes(Line)
                s.Write(BitConverter.GetBytes(b.Length), 0, 4)
                s.Write(b, 0, b.Length)
            Next

            s.Write(BitConverter.GetBytes(ValueOn), 0, 4)
            s.Write(BitConverter.GetBytes(ValueOff), 0, 4)
            s.Write(BitConverter.GetBytes(Hash), 0, 4)
            ' GetBytes of a Boolean yields a single byte, 1 or 0.
            s.Write(BitConverter.GetBytes(Enabled), 0, 1)
            s.Write(BitConverter.GetBytes(Activated), 0, 1)

            Return s.ToArray()
        End Function

        ''' <summary>
        ''' All eleven fields must match, including Hash, Enabled and Activated, so toggling Enabled
        ''' makes a policy unequal to an otherwise identical one. ArrayList.Contains and Remove in
        ''' PolicyCollection depend on this. The 0 in the mismatch branch converts to False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is Policy Then
                Dim p As Policy = obj

                If p._Activated <> _Activated OrElse p._Category <> _Category OrElse p._Enabled <> _Enabled _
                OrElse p._Explanation <> _Explanation OrElse p._Hash <> _Hash OrElse p._Key <> _Key OrElse _
                p._Name <> _Name OrElse p._SupportedBy <> _SupportedBy OrElse p._ValueName <> _ValueName _
                OrElse p._ValueOff <> _ValueOff OrElse p._ValueOn <> _ValueOn Then Return 0

                Return True
            End If
        End Function

    End Class

End Namespace
