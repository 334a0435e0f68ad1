' Keeps an ordered list of Policy objects with a collection-level Hash and Name, and serializes
' them as a whole. Save writes Hash, the length-prefixed name, and each policy's Save bytes behind
' a length prefix; Restore reads that layout back and appends the policies. LoadDefault replaces
' the contents with a built-in set while keeping the current Name and Hash.
Imports SolbeLio.CommTeaching.Extensions
Imports System.IO
Imports SolbeLio.CommTeaching.Data

Namespace PermissionManagement
    Public Class PolicyCollection
        Inherits CollectionBase
        Implements IRestorable

        Private _Hash As Integer
        Private _Name As String

        Public Sub Add(ByVal Policy As Policy)
            InnerList.Add(Policy)
        End Sub

        ''' <summary>
        ''' ArrayList.Remove uses Policy.Equals and removes only the first policy equal to the
        ''' argument.
        ''' </summary>
        Public Sub Remove(ByVal Policy As Policy)
            InnerList.Remove(Policy)
        End Sub

        Public Property Hash() As Integer
            Get
                Return _Hash
            End Get
            Set(ByVal Value As Integer)
                _Hash = Value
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

        Public Sub LoadDefault()
            Dim n As String
            Dim i As Integer
            Dim k As Integer
            ' Name and Hash are kept because Restore overwrites them with the values stored in the
            ' resource.
            n = Name
            i = Hash
            ' Clear comes first because Restore appends rather than replaces.
            Clear()
            Dim Assembly As Reflection.Assembly = Me.GetType().Assembly
            Dim str As Stream = Assembly.GetManifestResourceStream("SolbeLio.CommTeaching.DefaultPolicyCollection.txt")
            Dim bytes(str.Length - 1) As Byte
            str.Read(bytes, 0, bytes.Length)
            str.Flush()
            str.Close()
            Dim TextDat As String = System.Text.Encoding.ASCII.GetString(bytes)
            k = 421107
            ' The resource holds ASCII Base64 text; after the Compression.DecompressByteArray
            ' call, the bytes must be in the layout that Restore reads.
            bytes = Convert.FromBase64String(TextDat)
            Compression.DecompressByteArray(bytes, k)
            Restore(bytes)
            Hash = i
            Name = n
        End Sub

        ''' <summary>
        ''' Disabled policies are gathered first and removed afterwards, since removing items while
        ''' enumerating the list would make the enumerator throw.
        ''' </summary>
        Public Sub ClearDisabled()
            Dim list As New ArrayList
            For Each p As Policy In Me
                If Not p.Enabled Then list.Add(p)
            Next
            For Each p As Policy In list
                Remove(p)
            Next
        End Sub

        Public Function CreateInstance() As IRestorable Implements Extensions.IRestorable.CreateInstance
            Return New PolicyCollection(0, "")
        End Function

        Public Sub Restore(ByVal Data() As Byte) Implements Extensions.IRestorable.Restore
            Hash = BitConverter.ToInt32(Data, 0)

            Dim i As Integer = 4
            Dim Length As Integer
            Dim l() As Byte
            Length = BitConverter.ToInt32(Data, i)
            Name = Text.Encoding.UTF8.GetString(Data, i + 4, Length)
            i += 4 + Length
            Dim p As Policy
            ' Reads length-prefixed policy records until the end of Data, copying each record into
            ' its own array for Policy.Restore.
            While i < Data.Length
                Length = BitConverter.ToInt32(Data, i)
                i += 4
                p = New Policy(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ReDim l(Length - 1)
                Array.Copy(Data, i, l, 0, Length)
                p.Restore(l)
                Add(p)
                i += Length
            End While

        End Sub

        Public Function Save() As Byte() Implements Extensions.IRestorable.Save
            Dim s As New MemoryStream
            Dim b As Byte()
            Dim h As Byte()

            h = Text.Encoding.UTF8.GetBytes(Name)
            s.Write(BitConverter.GetBytes(Hash), 0, 4)
            s.Write(BitConverter.GetBytes(h.Length), 0, 4) 'NameLength
            s.Write(h, 0, h.Length)

            For Each p As Policy In Me
                b = p.Save
                s.Write(BitConverter.GetBytes(b.Length), 0, 4)
                s.Write(b, 0, b.Length)
            Next

            Save = s.ToArray()
        End Function

        Public Sub New(ByVal Hash As Integer, ByVal Name As String)
            Me.Hash = Hash
            Me.Name = Name
        End Sub

        ''' <summary>
        ''' Checks only that every policy in obj has an equal one here, and ignores extra policies
        ''' here. So {A, B}.Equals({A}) is True, while {A}.Equals({A, B}) is False.
        ''' </summary>
        Public Function Equals(ByVal obj As PolicyCollection, ByVal IgnoreName As Boolean, ByVal IgnoreHash As Boolean) As Boolean
            If Not IgnoreName AndAlso obj.Name <> Name Then Return False
            If Not IgnoreHash AndAlso obj.Hash <> Hash Then Return False
            For Each p As Policy In obj
                If Not InnerList.Contains(p) Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
