Imports SolbeLio.CommTeaching.Extensions

Namespace CommLearning.FAQCenter
    ''' <summary>
    ''' One question of the help desk ("Problemzentrale"), kept as the Tag of its row and as the
    ''' ConnectedValue of the ListItem tree that travels between teacher and pupils.
    ''' </summary>
    Public Class FAQTopic
        Implements IRestorable

        Public Topic As String = ""
        Public Completed As Boolean
        Public Author As String = ""
        Public AuthorGroup As String = ""
        Public Category As String = ""
        Public [Date] As DateTime
        Public Text As String = ""
        Public Reply As String = ""
        Public Status As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal Topic As String, ByVal Author As String, ByVal AuthorGroup As String)
            Me.New(Topic, False, Author, AuthorGroup, "(Keine Kategorie)", Now, "", "", "Nicht angefangen")
        End Sub

        Public Sub New(ByVal Topic As String, ByVal Completed As Boolean, ByVal Author As String, ByVal AuthorGroup As String, ByVal Category As String, ByVal [Date] As DateTime, ByVal Text As String, ByVal Reply As String, ByVal Status As String)
            Me.Topic = Topic
            Me.Completed = Completed
            Me.Author = Author
            Me.AuthorGroup = AuthorGroup
            Me.Category = Category
            Me.Date = [Date]
            Me.Text = Text
            Me.Reply = Reply
            Me.Status = Status
        End Sub

        Public Function Save() As Byte() Implements IRestorable.Save
            Dim ms As New IO.MemoryStream
            Dim w As New IO.BinaryWriter(ms, System.Text.Encoding.Unicode)
            w.Write(Topic) : w.Write(Completed) : w.Write(Author) : w.Write(AuthorGroup) : w.Write(Category)
            w.Write([Date].ToBinary) : w.Write(Text) : w.Write(Reply) : w.Write(Status)
            w.Flush()
            Return ms.ToArray
        End Function

        Public Sub Restore(ByVal Data() As Byte) Implements IRestorable.Restore
            Dim r As New IO.BinaryReader(New IO.MemoryStream(Data), System.Text.Encoding.Unicode)
            Topic = r.ReadString : Completed = r.ReadBoolean : Author = r.ReadString : AuthorGroup = r.ReadString : Category = r.ReadString
            [Date] = DateTime.FromBinary(r.ReadInt64) : Text = r.ReadString : Reply = r.ReadString : Status = r.ReadString
        End Sub

        Public Function CreateInstance() As IRestorable Implements IRestorable.CreateInstance
            Return New FAQTopic
        End Function
    End Class
End Namespace
