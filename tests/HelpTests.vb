Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins
Imports SolbeLio.CommTeaching.Plugins.Help
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

Public Class HelpTests

    ''' <summary>
    ''' The title of the open help window, once it reads Expected (the window runs on its own thread).
    ''' </summary>
    Private Shared Function WaitForHelpWindow(ByVal Expected As String) As String
        Dim Title As String = Nothing
        For I As Integer = 1 To 100
            For Each F As Form In Application.OpenForms
                If F.GetType.Name = "HelpTopic" Then Title = CStr(F.Invoke(Function() F.Text))
            Next
            If Title = Expected Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return Title
    End Function

    <Fact>
    Public Sub SearchFindsATopicThatOpensInTheHelpWindow()
        Dim Soft As New SoftPlugin(True, False)
        Dim Panel As Form = Nothing
        AddHandler Soft.OnDoGetApplicationPath, Sub(ByRef Path As String) Path = AppDomain.CurrentDomain.BaseDirectory
        AddHandler Soft.OnDoAddContent, Sub(Type As SoftPlugin.ContentTypeEnum, Content As Object) If TypeOf Content Is QuickStart Then Panel = Content
        Dim Iface As New PluginInterface
        Iface.AddPluginByReference(Soft)
        Iface.AddPluginByReference(New CommBase.BasePlugin)
        Dim Help As New HelpPlugin
        Iface.AddPluginByReference(Help)
        Soft.OnSoftwareLoaded()
        Assert.NotNull(Panel)

        Panel.Show()
        Panel.Controls.Find("txtSearch", True)(0).Text = "verbinden"
        CType(Panel.Controls.Find("cmdSearch", True)(0), Button).PerformClick()
        Dim Results As ListView = Panel.Controls.Find("lvResults", True)(0)
        Assert.Equal(1, Results.Items.Count)
        Assert.Equal("Verwalten der Computer", Results.Items(0).Text)

        Help.ShowContent(Results.Items(0).Tag)
        Assert.Equal("Hilfe: Verwalten der Computer", WaitForHelpWindow("Hilfe: Verwalten der Computer"))
        ' A second topic goes to the window already open.
        Help.ShowContent(Help.Contents(0))
        Assert.Equal("Hilfe: Die Oberfläche", WaitForHelpWindow("Hilfe: Die Oberfläche"))
        Help.CloseHelpWindow()
        Panel.Close()
    End Sub

End Class
