Imports SolbeLio.CommTeaching.Data
Imports SolbeLio.CommTeaching.Extensions.Collections
Imports Xunit

Public Class EncryptionAndListTests

    <Fact>
    Public Sub EncryptionRoundTrips()
        Dim Cipher() As Byte = Encryption.EncypherStringToBytes("Passwort ä")
        Assert.Equal("Passwort ä", Encryption.DecypherBytesToString(Cipher))

        Dim Data() As Byte = {1, 2, 3, 250}
        Dim Sealed() As Byte = Encryption.EncypherBytes(Data, "Schlüssel", "iv")
        Assert.NotEqual(Data, Sealed)
        Assert.Equal(Data, Encryption.DecypherBytes(Sealed, "Schlüssel", "iv"))
        Assert.ThrowsAny(Of Exception)(Function() Encryption.DecypherBytes(Sealed, "anders", "iv"))
    End Sub

    <Fact>
    Public Sub ListKeepsKeysAndValuesPaired()
        Dim L As New List
        L.Add("a", 1)
        L.Add("b", 2)
        L.Add("c", 3)
        Assert.Equal(2, L("b"))
        Assert.Equal(3, L.GetByIndex(2))
        Assert.Equal("c", L.GetKey(2))
        Assert.Null(L("x"))
        L("x") = 9
        Assert.False(L.ContainsKey("x"))

        L.Remove("b")
        Assert.Equal(2, L.Count)
        Assert.Equal(1, L.IndexOfKey("c"))
        Assert.Equal(3, L("c"))

        Dim Seen As New ArrayList
        For Each E As DictionaryEntry In L
            Seen.Add(E.Key & "=" & E.Value)
        Next
        Assert.Equal(New Object() {"a=1", "c=3"}, Seen.ToArray)

        Dim Copy As List = L.Clone
        Copy.RemoveAt(0)
        Assert.Equal(2, L.Count)
        Assert.Equal(1, Copy.Count)
    End Sub

End Class
