' Adds a help feature to the admin software. A menu command (F1) toggles a quick-start panel that
' shows a tree of help topics and a two-level list of quick tasks. Topics open in a separate help
' window or in the program's browser. OnInsert must run first: it fetches the software and base
' plugins, registers the menu item and fills the topic and task lists, all of which stay unset on
' non-admin installations. The panel is created on the first menu click, the Add/Remove methods
' refresh it only once it exists, and whether it is shown is saved to and restored from the
' software configuration.
Imports SolbeLio.CommTeaching.Plugins.CommTeaching
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.GUIExtensions.Browser
Imports SolbeLio.CommTeaching

Namespace Help
Partial Public Class HelpPlugin
  Inherits CommBase.PluginPrototypes.CommPluginPrototype
#Region "Plugin Infos"
  ''' <summary>
  ''' Built from the localized software name, so the text follows whichever product variant is
  ''' running.
  ''' </summary>
  Public Overrides ReadOnly Property Description() As String
    Get
      Return "Hilfe zu " & SolbeLio.CommTeaching.Plugins.CommBase.Localization.CurrentSoftwareName
    End Get
  End Property

  ''' <summary>
  ''' Shared copy of Name, so other code can look this plugin up through GetPlugin without an
  ''' instance, the same way OnInsert finds the software and base plugins.
  ''' </summary>
  Public Shared ReadOnly Property DefaultName() As String
    Get
      Return "SolbeLio.CommTeaching.Plugins.Help.HelpPlugin"
    End Get
  End Property

  Public Overrides ReadOnly Property Name() As String
    Get
      Return "SolbeLio.CommTeaching.Plugins.Help.HelpPlugin"
    End Get
  End Property

  Public Overrides ReadOnly Property ReloadOnNextStartup() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Overrides ReadOnly Property GUIName() As String
    Get
      Return "Hilfe"
    End Get
  End Property
#End Region

#Region "Variables"
  ''' <summary>
  ''' Set by OnInsert; its SoftwareLoaded and BeforeConfigSave events restore and store the panel
  ''' visibility.
  ''' </summary>
  Friend WithEvents SoftPlugin As SoftPlugin
  ''' <summary>
  ''' The F1 menu command that toggles the quick-start panel; SoftwareLoaded and OnBeforeRemove also
  ''' click it from code.
  ''' </summary>
  Private WithEvents ShowMenu2 As Crownwood.Magic.Menus.MenuCommand
  ''' <summary>
  ''' Created for the first topic shown outside the browser, and reused while its handle exists.
  ''' </summary>
  Private WithEvents HelpWindow As HelpTopic
  Friend BasePlugin As CommBase.BasePlugin

  ''' <summary>
  ''' Backing list for Contents; topics enter the help tree in this list's insertion order.
  ''' </summary>
  Private _Contents As ArrayList
#End Region

#Region "Local Variables"
  ''' <summary>
  ''' Whether the quick-start panel should be visible; the menu handler flips it, and it is
  ''' persisted under the key "ShowQuickTasks".
  ''' </summary>
  Private ShowQuickTasks As Boolean
  Private _QuickTasks As QuickTaskCollection
  ''' <summary>
  ''' Starts as CategoryView (0); QuickTaskExecute switches to TaskListView and Quick_GoBack
  ''' switches back.
  ''' </summary>
  Private CurrentView As QuickTaskViewConstants
  Private CurrentQuickTask As QuickTask
  ''' <summary>
  ''' Category whose tasks the task list shows; it also becomes the panel title in that view.
  ''' </summary>
  Private CurrentCategory As String
  Private SubCurrentCategory As String
  Private BackLink As LinkLabel
#End Region

#Region "Help Window Threading"
  Private HelpThreadCaller As Control
#End Region

#Region "Cleanup"
  ''' <summary>
  ''' Non-admin installs exit here because OnInsert set up nothing for them beyond SoftPlugin.
  ''' </summary>
  Public Overrides Sub OnBeforeRemove()
    If SoftPlugin.IsAdminSoftware = False Then Exit Sub
    If QuickStartForm Is Nothing = False Then
      ' Goes through the menu click handler, which flips ShowQuickTasks and the check mark and
      ' adds or removes the panel from the documentation content, before the panel is removed once
      ' more and disposed.
      ShowMenu2.OnClick(EventArgs.Empty)
      SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.Documentation, QuickStartForm)
      QuickStartForm.Dispose()
      QuickStartForm = Nothing
    End If
    ' OnInsert added the menu item whether or not the panel was ever opened.
    BasePlugin.RemoveSubMenu(ShowMenu2)
    ShowMenu2 = Nothing
    ' The window is closed before the reference is dropped, so a later ShowHelpInCentral builds a
    ' new one.
    If HelpWindow Is Nothing = False Then
      CloseHelpWindow()
      HelpWindow = Nothing
    End If
    BasePlugin = Nothing
    SoftPlugin = Nothing
    ' The lists are cleared and released last, after every UI element that reads them is gone.
    _Contents.Clear()
    _Contents = Nothing
    _QuickTasks.Clear()
    _QuickTasks = Nothing
  End Sub
#End Region

#Region "Content Hinzufügen"
  ''' <summary>
  ''' Created on first access, so AddContent works before anything else has touched the list.
  ''' </summary>
  Public ReadOnly Property Contents() As ArrayList
    Get
      If _Contents Is Nothing Then
        _Contents = New ArrayList
      End If
      Return _Contents
    End Get
  End Property

  Public Overrides Sub OnInsert()
    ' The software plugin is fetched before the admin check because that check is made on it.
    SoftPlugin = CType(CType(Me, PluginIFace.Plugin).PluginInterface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin)
    If SoftPlugin.IsAdminSoftware = False Then Exit Sub

    BasePlugin = CType(CType(Me, PluginIFace.Plugin).PluginInterface.GetPlugin(CommBase.BasePlugin.DefaultName), CommBase.BasePlugin)
    ShowMenu2 = New Crownwood.Magic.Menus.MenuCommand("Erste Schritte anzeigen", Shortcut.F1)
    BasePlugin.AddSubMenu(ShowMenu2)

    ' Each section pairs a display title with a backslash-separated tree path that decides where
    ' the topic sits in the index, e.g. "Erste Schritte\1. Die Oberfläche" becomes a leaf under
    ' the folder "Erste Schritte".
    Dim Section1, Section2, Section3, Section4, Section5, Section6, Section7, Section8, Section9, Section10 As HelpContent

    Section1 = New HelpContent("Die Oberfläche", "Erste Schritte\1. Die Oberfläche", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\GuiInfo.htm"))
    Section2 = New HelpContent("Verwalten der Computer", "Erste Schritte\2. Verwalten der Computer", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\ManageComputers.htm"))
    Section3 = New HelpContent("Ausführen von Aufgaben", "Erste Schritte\3. Ausführen von Aufgaben", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\ExecuteCommand.htm"))
    Section4 = New HelpContent("Weitere Schritte", "Erste Schritte\4. Weitere Schritte", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\FurtherSteps.htm"))
    Section5 = New HelpContent("Support", "Support\Online- Support", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\Support.htm"))
    Section6 = New HelpContent("Der Optionendialog", "Informationen für Administratoren\Der Optionendialog", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\OptionDialog.htm"))
    Section7 = New HelpContent("Zertifizierung und Verschlüsselung", "Informationen für Administratoren\Zertifizierung und Verschlüsselung", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\EncryptionRules.htm"))
    Section8 = New HelpContent("Das Administrations- Passwort", "Informationen für Administratoren\Das Administrations- Passwort", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\AdminPassword.htm"))
    Section9 = New HelpContent("Lizenzvertrag", "Rechtliche Informationen\Lizenzvertrag", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\EULA.htm"))
    Section10 = New HelpContent("Haftungsbeschränkung", "Rechtliche Informationen\Haftungsbeschränkung", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\Adhesion.htm"))
    ' Added in display order; sections sharing a first path segment end up under the same folder
    ' node.
    AddContent(Section1)
    AddContent(Section2)
    AddContent(Section3)
    AddContent(Section4)
    AddContent(Section5)
    AddContent(Section6)
    AddContent(Section7)
    AddContent(Section8)
    AddContent(Section9)
    AddContent(Section10)

    ' Each variant gets four quick tasks, each in its own category but with the same subcategory
    ' and task name, all pointing to the computer-management topic. The category view therefore
    ' shows four links, and each task list shows one header and one link.
    If CommBase.Localization.IsCommTeaching = True Then
      AddQuickTask(New QuickTask("Unterricht", "Einrichtung", "Computer eintragen", Section2, 0))
      AddQuickTask(New QuickTask("Seminar", "Einrichtung", "Computer eintragen", Section2, 0))
      AddQuickTask(New QuickTask("Helpdesk", "Einrichtung", "Computer eintragen", Section2, 0))
      AddQuickTask(New QuickTask("Training", "Einrichtung", "Computer eintragen", Section2, 0))
    Else
      AddQuickTask(New QuickTask("Teamwork", "Einrichtung", "Computer eintragen", Section2, 0))
      AddQuickTask(New QuickTask("Kommunikation", "Einrichtung", "Computer eintragen", Section2, 0))
      AddQuickTask(New QuickTask("Meeting", "Einrichtung", "Computer eintragen", Section2, 0))
      AddQuickTask(New QuickTask("Administration", "Einrichtung", "Computer eintragen", Section2, 0))
    End If
  End Sub
  Public Overrides ReadOnly Property RequiredOnStudentPCs() As Boolean
    Get
      Return False
    End Get
  End Property

  ''' <summary>
  ''' Defaults to the separate help window rather than the program's browser.
  ''' </summary>
  Public Sub ShowContent(ByVal Content As HelpContent)
    ShowContent(Content, False)
  End Sub

  Public Sub ShowContent(ByVal Content As HelpContent, ByVal ShowInMDIWindow As Boolean)
    Try
      ' The browser path gets the first support file's path, or Nothing when no topic is given. On
      ' either path a failure, including a topic with no support files, ends in the message box
      ' below instead of propagating.
      If ShowInMDIWindow = True Then
        Dim Target As String
        If Content Is Nothing = False Then
          Target = DirectCast(Content.SupportFiles(0), SupportFile).Path
        Else
          Target = Nothing
        End If
        SoftPlugin.ShowBrowser(Target)
      Else
        ShowHelpInCentral(Content)
      End If
    Catch ex As Exception
      MsgBox("Das Hilfethema konnte nicht angezeigt werden.", MsgBoxStyle.Critical, "Hilfe konnte nicht angezeigt werden")
    End Try
  End Sub

  ''' <summary>
  ''' Rebuilds the whole index only when the panel exists; otherwise the tree is built from Contents
  ''' when the panel is first created.
  ''' </summary>
  Public Sub AddContent(ByVal Content As HelpContent)
    Contents.Add(Content)
    If QuickStartForm Is Nothing = False Then RefreshHelpIndex()
  End Sub


  ''' <summary>
  ''' Walks the topic's HelpPath segment by segment, descending into a child whose text matches and
  ''' creating any missing node. Example: with "Support" already present, "Support\Online- Support"
  ''' reuses that folder and adds only the leaf. Intermediate nodes get folder images 0/1, and the
  ''' last segment gets topic images 2/3 and carries the HelpContent in Tag. A path whose leaf
  ''' already exists adds nothing.
  ''' </summary>
  Public Function AddContentToNode(ByVal Content As HelpContent, ByVal LastNodes As TreeNodeCollection) As HelpContent
    Dim NewTreeNode As TreeNode
    Dim I As Integer
    Dim Found As Boolean
    Dim ProcessedContents() As String

    ProcessedContents = Split(Content.HelpPath, "\")

    For I = 0 To ProcessedContents.Length - 1
      Found = False
      For Each NewTreeNode In LastNodes
        ' The comparison ignores case, so "support" and "Support" share one node.
        If NewTreeNode.Text.ToLower = ProcessedContents(I).ToLower Then
          LastNodes = NewTreeNode.Nodes
          Found = True
          Exit For
        End If
      Next

      If Found = False Then
        If I = ProcessedContents.Length - 1 Then
          NewTreeNode = New TreeNode(ProcessedContents(I), 2, 3)
          NewTreeNode.Tag = Content
        Else
          NewTreeNode = New TreeNode(ProcessedContents(I), 0, 1)
        End If
        LastNodes.Add(NewTreeNode)
        LastNodes = NewTreeNode.Nodes
      ElseIf I = ProcessedContents.Length Then
        If NewTreeNode.Tag Is Content = False Then
          Throw New Exception("A different Content with the same name was already added")
        End If
      Else
        LastNodes = NewTreeNode.Nodes
      End If
    Next

  End Function

  ''' <summary>
  ''' Same refresh rule as AddContent.
  ''' </summary>
  Public Sub RemoveContent(ByVal Content As HelpContent)
    Contents.Remove(Content)
    If QuickStartForm Is Nothing = False Then RefreshHelpIndex()
  End Sub
#End Region

#Region "Quicktasks"
  ''' <summary>
  ''' Created on first access, like Contents.
  ''' </summary>
  Public ReadOnly Property QuickTasks() As QuickTaskCollection
    Get
      If _QuickTasks Is Nothing Then
        _QuickTasks = New QuickTaskCollection
      End If
      Return _QuickTasks
    End Get
  End Property

  ''' <summary>
  ''' The task list is refreshed only when the panel exists; otherwise RefreshQuickTaskList runs
  ''' when the panel is first shown.
  ''' </summary>
  Public Sub AddQuickTask(ByVal QuickTask As QuickTask)
    QuickTasks.Add(QuickTask)
    If QuickStartForm Is Nothing = False Then RefreshQuickTaskList()
  End Sub

  Public Sub RemoveQuickTask(ByVal QuickTask As QuickTask)
    QuickTasks.Remove(QuickTask)
    If QuickStartForm Is Nothing = False Then RefreshQuickTaskList()
  End Sub

  ''' <summary>
  ''' Adds every task and then refreshes once, instead of once per task as repeated AddQuickTask
  ''' calls would.
  ''' </summary>
  Public Sub AddQuickTasks(ByVal QuickTasks As QuickTaskCollection)
    Dim _QuickTask As QuickTask
    For Each _QuickTask In QuickTasks
      Me.QuickTasks.Add(_QuickTask)
    Next
    If QuickStartForm Is Nothing = False Then RefreshQuickTaskList()
  End Sub

  Public Sub RemoveQuickTasks(ByVal QuickTasks As QuickTaskCollection)
    Dim _QuickTask As QuickTask
    For Each _QuickTask In QuickTasks
      Me.QuickTasks.Remove(_QuickTask)
    Next
    If QuickStartForm Is Nothing = False Then RefreshQuickTaskList()
  End Sub
#End Region

#Region "Quicktaskliste Anzeigen"
  ''' <summary>
  ''' Created on the first menu click and kept until OnBeforeRemove; Nothing means the panel has not
  ''' been shown yet.
  ''' </summary>
  Private WithEvents QuickStartForm As QuickStart
  ''' <summary>
  ''' Rebuilds the panel's controls from scratch for the current view, then resizes the help panel
  ''' to fit. The category view lists each distinct category once, with a play icon, in the order
  ''' the tasks were added. The task list view shows only the tasks of CurrentCategory, sorted and
  ''' grouped under a bold header per subcategory, with every task name of a group joined into one
  ''' link label.
  ''' </summary>
  Public Sub RefreshQuickTaskList()
    Dim QSForm As Panel
    Dim LastCategory As String
    Dim LastCategorySwitch As LinkLabel
    Dim I As Integer
    Dim Found As Boolean
    Dim NewTextPosition As Integer
    Dim SortedTasks As ArrayList
    Dim TempQuickTask As QuickTask
    Dim CurrentControl As Control
    Dim CurrentLinkLabel As LinkLabel
    Dim DescriptorTextBox As Label
    Dim CategoryPlayPic As PictureBox
    Dim CategorySwitchLink As LinkLabel
    Dim HelpPanel As CommandList.CollapsiblePanel
    Dim BackLink As LinkLabel
    Dim LinkLabelMeasure As SizeF
    If QuickStartForm Is Nothing = True Then Exit Sub
    QSForm = QuickStartForm.QuickStartContainer
    ' Clearing first means the category scan below only sees links created in this pass.
    QSForm.Controls.Clear()
    ' Starts at minus the container height, so adding the content height at the end gives how far
    ' the content overflows (positive) or underfills (negative) the container.
    NewTextPosition = 0 - QSForm.Height
    If CurrentView = QuickTaskViewConstants.CategoryView Then
      QuickStartForm.QuickHelpPanel.TitleText = "Anwendungsbereich"
    End If
    If CurrentView = QuickTaskViewConstants.TaskListView Then
      QuickStartForm.QuickHelpPanel.TitleText = CurrentCategory
    End If
    I = 0
    ' Works on a copy, so sorting never reorders the stored collection.
    SortedTasks = New ArrayList(QuickTasks)
    If CurrentView = QuickTaskViewConstants.TaskListView Then
      SortedTasks.Sort()
    End If
    LastCategory = Nothing
    LastCategorySwitch = Nothing
    For Each TempQuickTask In SortedTasks
      If CurrentView = QuickTaskViewConstants.CategoryView Then
        Found = False

        ' A category is skipped if a link tagged with it was already placed in this pass, so each
        ' category appears once.
        For Each CurrentControl In QSForm.Controls
          If TypeOf CurrentControl Is LinkLabel Then
            CurrentLinkLabel = DirectCast(CurrentControl, LinkLabel)
            If TypeOf CurrentLinkLabel.Tag Is String AndAlso CurrentLinkLabel.Tag.ToString = TempQuickTask.Category Then
              Found = True
              Exit For
            End If
          End If
        Next
      End If
      ' Only a new category in the category view, or a matching category in the task list view,
      ' gets past this test.
      If CurrentView = QuickTaskViewConstants.CategoryView AndAlso Found = False Then
      ElseIf CurrentView = QuickTaskViewConstants.TaskListView AndAlso TempQuickTask.Category = CurrentCategory Then
      Else
        Continue For
      End If
      If CurrentView = QuickTaskViewConstants.TaskListView Then
        ' Grouping relies on tasks with the same SubCategory being adjacent after the sort. A new
        ' subcategory first places the previous group's link label, then starts a header and a new
        ' label.
        If TempQuickTask.SubCategory <> LastCategory Then
          If LastCategorySwitch Is Nothing = False Then
            LastCategorySwitch.Top = I
            LastCategorySwitch.Left = 0
            LastCategorySwitch.Width = QSForm.Width

            ' Auto size height of link label to fit text
            Try
              ' Measures the wrapped text height at the container width, so a long list of names
              ' gets a label tall enough for all its lines; if measuring fails, the usual
              ' single-line height of 16 is used.
              LinkLabelMeasure = Drawing.Graphics.FromImage(New Bitmap(1, 1)).MeasureString(LastCategorySwitch.Text, LastCategorySwitch.Font, QSForm.Width + 3)
              LastCategorySwitch.Height = CInt(LinkLabelMeasure.Height)
            Catch ex As Exception
              LastCategorySwitch.Height = 16 ' Default height of links
            End Try

            ' The 8 pixels leave a gap before the next subcategory header.
            I = I + LastCategorySwitch.Height + 8
            AddHandler LastCategorySwitch.LinkClicked, AddressOf QuickTaskExecute
            QSForm.Controls.Add(LastCategorySwitch)
          End If
          DescriptorTextBox = New Label()
          DescriptorTextBox.Text = TempQuickTask.SubCategory
          DescriptorTextBox.Font = New Drawing.Font(QSForm.Font, FontStyle.Bold)
          DescriptorTextBox.TextAlign = ContentAlignment.MiddleLeft
          DescriptorTextBox.Left = 0
          DescriptorTextBox.Width = QSForm.Width
          DescriptorTextBox.Top = I
          DescriptorTextBox.Height = 16
          ' 16 pixels for the header plus a 2-pixel gap.
          I = I + 18
          QSForm.Controls.Add(DescriptorTextBox)
          LastCategory = TempQuickTask.SubCategory
          LastCategorySwitch = New LinkLabel()
          LastCategorySwitch.BorderStyle = BorderStyle.None
          LastCategorySwitch.TextAlign = ContentAlignment.TopLeft
        End If
        If LastCategorySwitch.Text <> "" Then LastCategorySwitch.Text += ", "
        LastCategorySwitch.Text += TempQuickTask.Name
        ' Each name becomes its own link region carrying its task. Example: text "A" plus task
        ' "Bc" gives "A, Bc" (length 5), so the region starts at 5 - 2 = 3 with length 2.
        LastCategorySwitch.Links.Add(LastCategorySwitch.Text.Length - TempQuickTask.Name.Length, TempQuickTask.Name.Length, TempQuickTask)
      Else
        ' Category rows are 22 pixels apart, with a play icon at the left and a link starting 24
        ' pixels in.
        CategoryPlayPic = New PictureBox()
        CategoryPlayPic.Image = QuickStartForm.PlayPic.Image
        CategoryPlayPic.Top = I
        CategoryPlayPic.Size = CategoryPlayPic.Image.Size
        CategoryPlayPic.Left = 0
        CategorySwitchLink = New LinkLabel()
        CategorySwitchLink.Top = I
        CategorySwitchLink.Height = 16
        CategorySwitchLink.Text = TempQuickTask.Category
        CategorySwitchLink.Left = 24
        CategorySwitchLink.Tag = TempQuickTask.Category
        CategorySwitchLink.TextAlign = ContentAlignment.MiddleLeft
        CategorySwitchLink.Width = QSForm.Width - CategorySwitchLink.Left
        CategorySwitchLink.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        CategorySwitchLink.FlatStyle = FlatStyle.System
        ' The link data is the category string, which QuickTaskExecute treats as a request to open
        ' that category's task list.
        CategorySwitchLink.Links.Add(0, CategorySwitchLink.Text.Length, TempQuickTask.Category)
        AddHandler CategorySwitchLink.LinkClicked, AddressOf QuickTaskExecute
        QSForm.Controls.Add(CategorySwitchLink)
        QSForm.Controls.Add(CategoryPlayPic)
        I += 22
      End If
    Next
    ' The last group's label is placed only here, since no later subcategory change triggers it
    ' inside the loop.
    If CurrentView = QuickTaskViewConstants.TaskListView AndAlso Not LastCategorySwitch Is Nothing Then
      LastCategorySwitch.Top = I
      LastCategorySwitch.Left = 0
      LastCategorySwitch.Width = QSForm.Width

      ' Auto size height of link label to fit text
      Try
        LinkLabelMeasure = Drawing.Graphics.FromImage(New Bitmap(1, 1)).MeasureString(LastCategorySwitch.Text, LastCategorySwitch.Font, QSForm.Width + 3)
        LastCategorySwitch.Height = CInt(LinkLabelMeasure.Height)
      Catch ex As Exception
        LastCategorySwitch.Height = 16 ' Default height of links
      End Try

      I = I + LastCategorySwitch.Height + 8
      AddHandler LastCategorySwitch.LinkClicked, AddressOf QuickTaskExecute
      QSForm.Controls.Add(LastCategorySwitch)
    End If
    NewTextPosition += I
    ' Example: a container 100 high with content 140 gives +40, and the panel grows by 40. Content
    ' 60 gives -40, and the panel shrinks by 40, but only if its height stays positive.
    If NewTextPosition + QuickStartForm.QuickHelpPanel.Height > 0 Then
      HelpPanel = QuickStartForm.QuickHelpPanel
      HelpPanel.Height += NewTextPosition
    End If
  End Sub
  ''' <summary>
  ''' The link data decides the action: a QuickTask opens its target topic in the help window, and a
  ''' String switches to that category's task list.
  ''' </summary>
  Private Sub QuickTaskExecute(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
    If e.Link.LinkData Is Nothing Then Exit Sub
    If TypeOf e.Link.LinkData Is QuickTask Then
      CurrentQuickTask = DirectCast(e.Link.LinkData, QuickTask)
      ShowContent(CurrentQuickTask.Target)
    ElseIf TypeOf e.Link.LinkData Is String Then
      CurrentView = QuickTaskViewConstants.TaskListView
      CurrentCategory = e.Link.LinkData.ToString
      RefreshQuickTaskList()
    End If
  End Sub
#End Region

#Region "Main Window Thread"
  ''' <summary>
  ''' Shows the topic's first support file in the help window. The window runs on the thread that
  ''' shows the topic, beside the program's other windows (under Mono a second message loop takes
  ''' the X events that a scroll waits for): the first call opens it, later calls navigate it.
  ''' </summary>
  Private Sub ShowHelpInCentral(ByVal Content As HelpContent)
    Dim URL As String = Nothing
    If Content Is Nothing = False Then URL = DirectCast(Content.SupportFiles(0), SupportFile).Path
    ' An existing window whose handle still exists just navigates; otherwise a new one is made,
    ' and a closed window fails the handle test.
    If HelpWindow Is Nothing = False AndAlso HelpWindow.IsHandleCreated Then
      HelpWindow.SetLocation(URL)
    Else
      HelpWindow = New HelpTopic
      ' Centred on the screen, two thirds of its working area.
      Dim Area As Rectangle = Screen.PrimaryScreen.WorkingArea
      ' Example: a 1200 by 900 working area at the origin gives a window at (200, 150) sized 800
      ' by 600.
      HelpWindow.Bounds = New Rectangle(Area.Left + Area.Width \ 6, Area.Top + Area.Height \ 6, Area.Width * 2 \ 3, Area.Height * 2 \ 3)
      HelpWindow.SetLocation(URL)
      HelpWindow.Show()
    End If
  End Sub

  ''' <summary>
  ''' Leaves the reference set; OnBeforeRemove clears it after closing.
  ''' </summary>
  Public Sub CloseHelpWindow()
    If HelpWindow Is Nothing = False Then HelpWindow.Close()
  End Sub
  Private Sub WindowClosed()
  End Sub
  ''' <summary>
  ''' Links ending exactly in ".mpc" (case-sensitive) are cancelled in the browser, downloaded in
  ''' full and handed to the window's video player; every other link navigates normally.
  ''' </summary>
  Private Sub HelpWindow_BeforeNavigate(ByVal DestURL As String, ByRef Cancel As Boolean) Handles HelpWindow.BeforeNavigate
    Dim VideoData() As Byte
    If DestURL.EndsWith(".mpc") = False Then Exit Sub
    Cancel = True
    VideoData = GUIExtensions.Downloader.GetURL(DestURL, True)
    ' A failed download comes back as Nothing and only produces a message.
    If VideoData Is Nothing Then
      MsgBox("Die Datei konnte nicht downgeloadet werden.", MsgBoxStyle.Critical, "Datei konnte nicht downgeloadet werden.")
    Else
      Try
        HelpWindow.StartVideo(VideoData)
      Catch
        MsgBox("Die Datei konnte nicht auf die Festplatte geschrieben werden. Der Vorgang wird abgebrochen.", MsgBoxStyle.Critical, "Fehler beim Schreiben")
      End Try
    End If
  End Sub
#End Region

  ''' <summary>
  ''' Bound to the panel's GoBack event. It goes from the task list back to the category list, and
  ''' beeps when already there.
  ''' </summary>
  Private Sub Quick_GoBack()
    If CurrentView = QuickTaskViewConstants.TaskListView Then
      CurrentView = QuickTaskViewConstants.CategoryView
      CurrentQuickTask = Nothing
      CurrentCategory = Nothing
      RefreshQuickTaskList()
    Else
      Beep()
    End If
  End Sub
  ''' <summary>
  ''' Toggles the panel. The first show creates it, hooks GoBack and builds the help index, and
  ''' every show adds it to the documentation content and rebuilds the task list. Hiding removes it
  ''' from the content but keeps the form for the next show.
  ''' </summary>
  Private Sub ShowMenu2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowMenu2.Click
    ShowQuickTasks = Not ShowQuickTasks
    ShowMenu2.Checked = ShowQuickTasks
    If ShowQuickTasks = True Then
      If QuickStartForm Is Nothing Then
        QuickStartForm = New QuickStart(Me)
        AddHandler QuickStartForm.GoBack, AddressOf Quick_GoBack
        RefreshHelpIndex()
      End If
      SoftPlugin.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Documentation, QuickStartForm)
      RefreshQuickTaskList()
    Else
      SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.Documentation, QuickStartForm)
    End If
  End Sub
  ''' <summary>
  ''' Restores visibility at load: the flag is forced to False and the click handler flips it to
  ''' True. The panel therefore appears when the stored value is True or when nothing was stored,
  ''' and a stored False leaves it hidden.
  ''' </summary>
  Private Sub SoftPlugin_SoftwareLoaded() Handles SoftPlugin.SoftwareLoaded
    If SoftPlugin.IsAdminSoftware = False Then Exit Sub
    Dim Buffer As Byte()
    SoftPlugin.LoadFromConfig(Buffer, Me.Name, "ShowQuickTasks")
    If Buffer Is Nothing OrElse BitConverter.ToBoolean(Buffer, 0) Then
      ShowQuickTasks = False
      ShowMenu2.OnClick(EventArgs.Empty)
    End If
  End Sub
  Private Sub SoftPlugin_BeforeConfigSave() Handles SoftPlugin.BeforeConfigSave
    ' Stores the flag as the single byte produced by BitConverter, which SoftwareLoaded reads back
    ' with ToBoolean at offset 0.
    SoftPlugin.SaveIntoConfig(Me.Name, "ShowQuickTasks", BitConverter.GetBytes(ShowQuickTasks))
  End Sub

#Region "Helpindex Aktualisieren"
  ''' <summary>
  ''' Clears the tree and re-adds every topic in Contents order between BeginUpdate and EndUpdate,
  ''' so the tree repaints once. It then expands the top-level folders and scrolls the first one
  ''' into view.
  ''' </summary>
  Public Sub RefreshHelpIndex()
    Dim Section As HelpContent
    Dim TreeNode As TreeNode
    Dim LastNode As TreeNodeCollection

    If QuickStartForm Is Nothing = True Then Exit Sub
    QuickStartForm.tvContents.BeginUpdate()

    LastNode = QuickStartForm.tvContents.Nodes
    LastNode.Clear()

    For Each Section In Contents
      AddContentToNode(Section, LastNode)
    Next

    ' Only the top-level nodes are expanded; deeper folders stay collapsed.
    For Each TreeNode In LastNode
      TreeNode.Expand()
    Next

    QuickStartForm.tvContents.EndUpdate()

    If LastNode.Count > 0 Then
      LastNode(0).EnsureVisible()
    End If

    LastNode = Nothing
  End Sub
#End Region

  ''' <summary>
  ''' Keeps the flag and the check mark in step when the panel is hidden through its own UI, so the
  ''' next menu click shows it again instead of hiding it.
  ''' </summary>
  Private Sub QuickStartForm_Hidden() Handles QuickStartForm.Hidden
    ShowQuickTasks = False
    ShowMenu2.Checked = False
  End Sub

  ''' <summary>
  ''' Values used by CurrentView; 0 is the default, so a new plugin starts in the category view.
  ''' </summary>
  Public Enum QuickTaskViewConstants As Integer
    CategoryView = 0
    TaskListView = 1
  End Enum

End Class
End Namespace
