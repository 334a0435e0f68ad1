' Models a unit (book, unit, page or software) that turns itself into a flat byte array with Save
' and rebuilds from one with Restore. It also keeps statistics per computer. CreateInstance gives
' a blank unit, and Restore then fills it from bytes made by Save. Only Page units expose a lazily
' created statistic for this computer. Statistics for other computers sit in a sorted list keyed
' by group and member name.
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin

Namespace CommLearning
Public Class Unit
    Implements IRestorable, IComparable
    Public Enum UnitTypeEnum As Byte
        Book = 0
        Unit = 1
        Page = 2
        Software = 3 ' only a template for Restore, which reads the real type
    End Enum
    Public UnitType As UnitTypeEnum
    Public MaxVisitCount As Byte
    Public Version As Integer
    Public Name As String
    Public Description As String

    Public DataBaseDirectory As Guid


    Private _StatForThisComputer As Stats.Stat
    Public Property StatForThisComputer() As Stats.Stat
        Get
            ' Only Page units carry a local statistic, so for other types the getter returns
            ' Nothing even after a value was set.
            If UnitType = UnitTypeEnum.Page Then
                If _StatForThisComputer Is Nothing Then _StatForThisComputer = New Stats.Stat
                Return _StatForThisComputer
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Stats.Stat)
            _StatForThisComputer = Value
        End Set
    End Property
    Private _Stats As SortedList
    Default Public Property StatForAComputer(ByVal Member As Group.Member) As Stats.Stat
        Get
            If _Stats Is Nothing Then _Stats = New SortedList
            ' Keys take the form "GroupName:MemberName", so two members with the same name in
            ' different groups stay apart.
            If _Stats.Contains(Member.Parent.Name & ":" & Member.Name) Then
                Return _Stats(Member.Parent.Name & ":" & Member.Name)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Stats.Stat)
            If _Stats Is Nothing Then _Stats = New SortedList
            If Not _Stats.Contains(Member.Parent.Name & ":" & Member.Name) Then
                _Stats.Add(Member.Parent.Name & ":" & Member.Name, Value)
            ElseIf Value Is Nothing Then
                _Stats.Remove(Member.Parent.Name & ":" & Member.Name)
            Else
                _Stats(Member.Parent.Name & ":" & Member.Name) = Value
            End If
        End Set
    End Property

    Public Sub New(ByVal Name As String, ByVal Type As UnitTypeEnum, ByVal Description As String)
        Me.Name = Name
        Me.Description = Description
        Version = 0
        ' Each new unit gets a fresh Guid, which Restore overwrites.
        DataBaseDirectory = System.Guid.NewGuid
        UnitType = Type
    End Sub
    Public Sub New(ByVal Name As String, ByVal Type As UnitTypeEnum)
        Me.New(Name, Type, "")
    End Sub

    Public Sub Restore(ByVal Data() As Byte) Implements IRestorable.Restore
        ' Empty input leaves every field as it was constructed.
        If Data.Length = 0 Then Exit Sub
        ' Byte layout: 0-3 hold the name's byte count, 4-6 the version, 7 MaxVisitCount, 8-23 the
        ' Guid and 24 the type, followed by the UTF-16 name and description. For example, the name
        ' "Ab" gives a count of 4, the name fills bytes 25-28 and the description starts at 29.
        Dim Temp As Integer = BitConverter.ToInt32(Data, 0)
        MaxVisitCount = Data(7)
        ' Byte 7 also holds the version's top byte, so it is cleared in the caller's array before
        ' Version is read. Only the low three bytes of Version survive a round trip.
        Data(7) = 0
        Version = BitConverter.ToInt32(Data, 4)
        Dim GuidData(15) As Byte
        Array.Copy(Data, 8, GuidData, 0, 16)
        DataBaseDirectory = New Guid(GuidData)
        UnitType = CType(Data(24), UnitTypeEnum)
        Name = System.Text.Encoding.Unicode.GetString(Data, 25, Temp)
        Description = System.Text.Encoding.Unicode.GetString(Data, 25 + Temp, Data.Length - 25 - Temp)
    End Sub

    Public Function Save() As Byte() Implements IRestorable.Save
        ' Name.Length * 2 equals the UTF-16 byte count, because each char takes two bytes.
        Dim Data((25 + Name.Length * 2) + Description.Length * 2 - 1) As Byte

        BitConverter.GetBytes(Name.Length * 2).CopyTo(Data, 0)
        BitConverter.GetBytes(Version).CopyTo(Data, 4)
        ' This is written after Version and overwrites its top byte.
        Data(7) = MaxVisitCount
        DataBaseDirectory.ToByteArray.CopyTo(Data, 8)
        Data(24) = UnitType
        System.Text.Encoding.Unicode.GetBytes(Name).CopyTo(Data, 25)
        System.Text.Encoding.Unicode.GetBytes(Description).CopyTo(Data, 25 + Name.Length * 2)
        Return Data
    End Function

    Public Function CreateInstance() As IRestorable Implements IRestorable.CreateInstance
        ' CByte(0) makes a Book-typed blank for Restore to fill.
        Return New Unit("", CByte(0))
    End Function


    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is Unit Then
            Dim That As Unit = DirectCast(obj, Unit)
            ' Only equality is meaningful here. The result is 0 when Guid, name, type and version
            ' all match, 1 for any other Unit and -1 for a non-Unit. Description and MaxVisitCount
            ' are ignored.
            If That.DataBaseDirectory.Equals(DataBaseDirectory) AndAlso That.Name = Name AndAlso That.UnitType = UnitType AndAlso That.Version = Version Then Return 0
            Return 1
        End If
        Return -1
    End Function
End Class
End Namespace
