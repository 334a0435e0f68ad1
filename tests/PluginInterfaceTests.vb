Imports SolbeLio.CommTeaching.PluginIFace
Imports Xunit

Public Class PluginInterfaceTests

    Public Shared Calls As New ArrayList

    Public Class FirstPlugin
        Inherits Plugin
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "First"
            End Get
        End Property
        Public Overrides Sub OnInsert()
            Calls.Add(Name & ".OnInsert")
        End Sub
        Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As Plugin)
            Calls.Add(Name & ".Inserted(" & Plugin.Name & ")")
        End Sub
        Public Overrides Sub OnOtherPluginBeforeRemove(ByVal Plugin As Plugin)
            Calls.Add(Name & ".Removing(" & Plugin.Name & ")")
        End Sub
        Public Overrides Sub OnBeforeRemove()
            Calls.Add(Name & ".OnBeforeRemove")
        End Sub
    End Class

    Public Class SecondPlugin
        Inherits FirstPlugin
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "Second"
            End Get
        End Property
    End Class

    <Fact>
    Public Sub InsertAndRemoveNotifyInOrder()
        Calls.Clear()
        Dim Iface As New PluginInterface
        Assert.True(Iface.AddPluginByReference(New FirstPlugin))
        Assert.True(Iface.AddPlugin(GetType(SecondPlugin).Assembly, GetType(SecondPlugin).FullName))
        Assert.False(Iface.AddPlugin(GetType(SecondPlugin).Assembly, "No.Such.Type"))
        Assert.Equal(New Object() {"First.OnInsert", "Second.OnInsert", "Second.Inserted(First)", "First.Inserted(Second)"}, Calls.ToArray)
        Assert.Same(Iface, Iface.GetPlugin("Second").PluginInterface)

        Calls.Clear()
        Iface.RemovePlugin("First")
        Assert.Equal(New Object() {"First.Removing(Second)", "Second.Removing(First)", "First.OnBeforeRemove"}, Calls.ToArray)
        Assert.False(Iface.ContainsPlugin("First"))
        Assert.Equal(1, Iface.DestroyQueue.Count)
    End Sub

    <Fact>
    Public Sub RestoreDataBringsBackThePlugins()
        Dim Iface As New PluginInterface
        Iface.AddPluginByReference(New SecondPlugin)
        Iface.AddPlugin(GetType(FirstPlugin))
        Dim Data() As Byte = Iface.GetPluginRestoreData()

        Calls.Clear()
        Dim Restored As New PluginInterface
        Restored.LoadPluginsFromRestoreData(Data)
        Assert.IsType(Of SecondPlugin)(Restored.GetPlugin("Second"))
        Assert.IsType(Of FirstPlugin)(Restored.GetPlugin("First"))
        Assert.Equal("Second.OnInsert", Calls(0))

        Calls.Clear()
        Restored.Destroy()
        Assert.Equal(0, Restored.Count)
        Assert.Equal("First.OnBeforeRemove", Calls(2))
    End Sub

End Class
