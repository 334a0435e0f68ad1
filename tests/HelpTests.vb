Imports System.Windows.Forms
Imports Crownwood.Magic.Menus
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins
Imports SolbeLio.CommTeaching.Plugins.Help
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

Public Class HelpTests
    Implements IDisposable

    Private Soft As SoftPlugin
    Private Started As New List(Of PluginInterface)
    Private Help As HelpPlugin
    Private Panel As Form
    Private ViewMenu As MenuCommand
    Private Config As New Hashtable
    ' The teacher's plugins and windows on one message loop, as in the program.
    Private UI As LoopWindow = LoopWindow.Start()

    ''' <summary>
    ''' The teacher's plugins as the teacher program inserts them, with the config in a table; the
    ''' program is then reported loaded, which shows the panel unless the config says otherwise.
    ''' </summary>
    Private Sub Start()
        Soft = New SoftPlugin(True, False)
        Panel = Nothing
        AddHandler Soft.OnDoGetApplicationPath, Sub(ByRef Path As String) Path = AppDomain.CurrentDomain.BaseDirectory
        AddHandler Soft.OnDoAddContent, Sub(Type As SoftPlugin.ContentTypeEnum, Content As Object)
                                            If TypeOf Content Is QuickStart Then Panel = Content
                                            If TypeOf Content Is MenuCommand Then ViewMenu = Content
                                        End Sub
        AddHandler Soft.OnDoRemoveContent, Sub(Type As SoftPlugin.ContentTypeEnum, Content As Object) If Content Is Panel Then Panel = Nothing
        AddHandler Soft.OnDoSaveIntoConfig, Sub(Name As String, Key As String, Data As Byte()) Config(Key) = Data
        AddHandler Soft.OnDoLoadFromConfig, Sub(ByRef Data As Byte(), Name As String, Key As String) Data = Config(Key)
        Dim Iface As New PluginInterface
        Iface.AddPluginByReference(Soft)
        Iface.AddPluginByReference(New CommBase.BasePlugin)
        Help = New HelpPlugin
        Iface.AddPluginByReference(Help)
        Soft.OnSoftwareLoaded()
        Started.Add(Iface)
    End Sub

    ''' <summary>Ends the plugins' threads, as the program does when it closes.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        UI.Invoke(Sub()
                      For Each Iface As PluginInterface In Started
                          Iface.Destroy()
                      Next
                  End Sub)
        UI.Quit()
    End Sub

    ''' <summary>
    ''' The title of the open help window, once it reads Expected.
    ''' </summary>
    Private Shared Function WaitForHelpWindow(ByVal Expected As String) As String
        Dim Title As String = Nothing
        For I As Integer = 1 To 100
            For Each F As Form In Application.OpenForms
                If F.GetType.Name = "HelpTopic" Then Title = CStr(LoopWindow.InvokeOn(F, New Func(Of String)(Function() F.Text)))
            Next
            If Title = Expected Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return Title
    End Function

    Private Sub CloseHelpWindow()
        UI.Invoke(Sub() Help.CloseHelpWindow())
        For I As Integer = 1 To 200
            If Not Application.OpenForms.Cast(Of Form).Any(Function(F) F.GetType.Name = "HelpTopic") Then Return
            Threading.Thread.Sleep(50)
        Next
        Assert.Fail("the help window stayed open")
    End Sub

    Private Shared Sub ClickLink(ByVal Container As Control, ByVal Text As String)
        For Each L As LinkLabel In Container.Controls.OfType(Of LinkLabel)()
            For Each Link As LinkLabel.Link In L.Links
                If L.Text.Substring(Link.Start, Link.Length) = Text Then
                    GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(L, New Object() {New LinkLabelLinkClickedEventArgs(Link)})
                    Exit Sub
                End If
            Next
        Next
        Throw New Exception("Kein Link " & Text)
    End Sub

    <Fact>
    Public Sub SearchFindsATopicThatOpensInTheHelpWindow()
        UI.Invoke(Sub()
                      Start()
                      Assert.NotNull(Panel)
                      Panel.Show()
                      Panel.Controls.Find("txtSearch", True)(0).Text = "verbinden"
                      CType(Panel.Controls.Find("cmdSearch", True)(0), Button).PerformClick()
                      Dim Results As ListView = Panel.Controls.Find("lvResults", True)(0)
                      Assert.Equal(1, Results.Items.Count)
                      Assert.Equal("Verwalten der Computer", Results.Items(0).Text)
                      Help.ShowContent(Results.Items(0).Tag)
                  End Sub)
        Assert.Equal("Hilfe: Verwalten der Computer", WaitForHelpWindow("Hilfe: Verwalten der Computer"))
        ' A second topic goes to the window already open.
        UI.Invoke(Sub() Help.ShowContent(Help.Contents(0)))
        Assert.Equal("Hilfe: Die Oberfläche", WaitForHelpWindow("Hilfe: Die Oberfläche"))
        CloseHelpWindow()
        UI.Invoke(Sub() Panel.Close())
    End Sub

    <Fact>
    Public Sub QuickStartLeadsFromCategoryToTopicAndF1IsRemembered()
        Dim Quick As CommandList.CollapsiblePanel = Nothing
        UI.Invoke(Sub()
                      Start()
                      Panel.Show()
                      Quick = Panel.Controls.Find("QuickHelpPanel", True)(0)
                      Quick.PanelState = CommandList.PanelState.Expanded
                      Dim Tasks As Control = Panel.Controls.Find("QuickStartContainer", True)(0)
                      ClickLink(Tasks, "Unterricht")
                      ' The links "Online- Hilfe" and "Zurück" stay below the tasks, inside the unfolded panel.
                      Assert.InRange(Panel.Controls.Find("lnkOnline", True)(0).Top, Tasks.Bottom, Panel.Controls.Find("lnkBack", True)(0).Top)
                      Assert.InRange(Panel.Controls.Find("lnkBack", True)(0).Bottom, 0, Quick.Height)
                      ClickLink(Tasks, "Computer eintragen")
                  End Sub)
        Assert.Equal("Hilfe: Verwalten der Computer", WaitForHelpWindow("Hilfe: Verwalten der Computer"))
        CloseHelpWindow()
        UI.Invoke(Sub()
                      ClickLink(Quick, "Zurück")
                      Assert.Equal("Anwendungsbereich", Quick.TitleText)

                      Dim Index As TreeView = Panel.Controls.Find("tvContents", True)(0)
                      Assert.Equal("2. Verwalten der Computer", Index.Nodes(0).Nodes(1).Text)
                      Panel.Close()

                      Dim F1 As MenuCommand = ViewMenu.MenuCommands.Cast(Of MenuCommand).First(Function(M) M.Text = "Erste Schritte anzeigen")
                      F1.OnClick(EventArgs.Empty)
                      Assert.Null(Panel)
                      Soft.OnBeforeConfigSave()
                      Start()
                      Assert.Null(Panel)
                      ' Removed while its panel was never opened, the plugin takes its menu item along.
                      Started.Last.RemovePlugin(Help.Name)
                      Assert.DoesNotContain("Erste Schritte anzeigen", ViewMenu.MenuCommands.Cast(Of MenuCommand).Select(Function(M) M.Text))
                  End Sub)
    End Sub

End Class
