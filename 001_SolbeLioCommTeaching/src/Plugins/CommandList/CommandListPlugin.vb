' Keeps a registry of tasks (Command objects) grouped by category name, plus a separate list of
' related tasks, and tells a dockable CommandListForm about changes through the UpdateList and
' RefreshRelatedTasks events. Other code adds and removes commands: AddCommand creates a category
' the first time its name is used, and RemoveCommand drops a category once its last command is
' gone. Running a command either raises its Execute event or, when it carries an extra panel, asks
' its SelectionChanged handlers and then shows the panel in a modal balloon near the form.
' OnInsert must run first, because it fetches the base and software plugins and, in admin software
' only, adds the F7 menu entry that toggles the form. The toggle state is saved to the config and
' restored from it as a single boolean.
Option Strict On
Option Explicit On 
Imports Crownwood.Magic.Menus
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.CommBase

Namespace Plugins.CommandList


Public NotInheritable Class CommandListPlugin
    Inherits PluginPrototypes.CommPluginPrototype

    ''' <summary>
    ''' Carries an ErrCodes value so callers can tell which rule AddCommand broke; this class never
    ''' throws CategoryIsProtected.
    ''' </summary>
    Public NotInheritable Class CmdListExecption
        Inherits Exception

        Public Code As ErrCodes

        Public Enum ErrCodes
            CategoryIsEmpty = 0 'Die Category, in die das Command soll, ist NULL
            NameIsEmpty = 1 'Der Name darf nicht leer sein
            CategoryIsProtected = 2 'Die Kategorie hat eine bestimmte Funktion und darf so nicht benutzt werden
        End Enum

        Public Sub New(ByVal ErrCode As ErrCodes)
            Code = ErrCode
        End Sub

    End Class


    ''' <summary>
    ''' AddCommand and RemoveCommand match categories by their exact Name string; Commands returns
    ''' the live list, so any changes a caller makes to it change the category directly.
    ''' </summary>
    Public NotInheritable Class Category
        Private _Commands As IList
        Private _Name As String

        Sub New(ByVal Name As String)
            _Name = Name
            _Commands = New ArrayList()
        End Sub

        Public ReadOnly Property Commands() As IList
            Get
                Return _Commands
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
    End Class


    Public NotInheritable Class Command
        ''' <summary>
        ''' Several names share one value, for example standard and open both equal ActionIcon (1),
        ''' so a value read back from IconType cannot tell which of those names was used.
        ''' </summary>
        Public Enum IconTypeConstants
            DockIcon = 2
            ActionIcon = 1
            PanelIcon = 3
            MDIIcon = 4
            StopIcon = 5
            ' The names the plugins give their tasks.
            standard = ActionIcon : open = ActionIcon : ItemSpecific = PanelIcon : MemberLogon = PanelIcon
            AppIcon = MDIIcon : information = MDIIcon : GroupEdit = MDIIcon
            AppIconGray = StopIcon : danger = StopIcon : MemberLogoff = StopIcon
        End Enum

        Private _Category As String
        Private _Name As String
        Private _Description As String
        Private _IconType As IconTypeConstants
        Private _ExtPanel As Panel

        'definiert, in welche Kategorie man diese Aufgabe aufnehmen soll
        Public ReadOnly Property Category() As String
            Get
                Return _Category
            End Get
        End Property

        'Name der Aufgabe
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property

        'Beschreibung der Aufgabe
        Public ReadOnly Property Description() As String
            Get
                Return _Description
            End Get
        End Property

        Public ReadOnly Property IconType() As IconTypeConstants
            Get
                Return _IconType
            End Get
        End Property

        Public ReadOnly Property ExtPanel() As Panel
            Get
                Return _ExtPanel
            End Get
        End Property

        ''' <summary>
        ''' A Command holds no behaviour of its own; these events only pass the request on to
        ''' whichever handlers the owning code attached.
        ''' </summary>
        Public Event ShowHelp()
        Public Sub DoShowHelp()
            RaiseEvent ShowHelp()
        End Sub

        Public Event Execute()
        Public Sub RaiseExecEvent()
            RaiseEvent Execute()
        End Sub

        Public Event ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List)
        Public Sub RaiseExecuteAfterDragEvent(ByVal SelPCs As Extensions.Collections.List)
            RaiseEvent ExecuteAfterDrag(SelPCs)
        End Sub

        Public Event SelectionChanged(ByRef Cancel As Boolean)
        ''' <summary>
        ''' Every handler sees the same Cancel flag, which starts as False, so the result is True
        ''' unless some handler sets it to True; with no handlers attached it is True.
        ''' </summary>
        Public Function OnSelectionChanged() As Boolean
            Dim Cancel As Boolean = False
            RaiseEvent SelectionChanged(Cancel)

            Return Not Cancel
        End Function


        ''' <summary>
        ''' Passes on to the full constructor with ActionIcon and no panel, so a command built this
        ''' way is always run through its Execute event.
        ''' </summary>
        Sub New(ByVal Name As String, ByVal Category As String, ByVal Description As String)
            Me.New(Name, Category, Description, IconTypeConstants.ActionIcon, Nothing)
            _Category = Category
            _Name = Name
        End Sub

        Sub New(ByVal Name As String, ByVal Category As String, ByVal Description As String, ByVal IconType As IconTypeConstants, ByVal ExtPanel As Panel)
            _Category = Category
            _Name = Name
            _Description = Description
            _IconType = IconType
            _ExtPanel = ExtPanel
        End Sub
    End Class


    Public Overrides ReadOnly Property GUIName() As String
        Get
            Return "Aufgabenliste"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Bietet eine Aufgabenliste, die die Bedienung von " & Localization.CurrentSoftwareName & " stark vereinfacht"
        End Get
    End Property


    ''' <summary>
    ''' The balloon points at the horizontal centre of the form's cmdExec button, 3 pixels below its
    ''' top edge, converted to screen coordinates; ShowDialog blocks the caller until the balloon
    ''' closes.
    ''' </summary>
    Private Shared Sub ShowCommandPanel(ByVal Content As Panel, ByVal Title As String, ByVal DockFrm As CommandListForm)
        Dim Ballon As GUIExtensions.Balloon = New GUIExtensions.Balloon(Content, Title)
        'Das ganze fürs Dock-Fenster
        If DockFrm IsNot Nothing Then
            Ballon.SetPosition(DockFrm.cmdExec.PointToScreen(New Point(DockFrm.cmdExec.Width \ 2, 3)), 80)
            Ballon.ShowDialog()
        Else 'nur als Fallback, falls das Dock-Fenster nicht da ist
            ' Without a dock form the balloon is placed at the screen origin (0,0).
            Ballon.SetPosition(Point.Empty, 80)
            Ballon.ShowDialog()
        End If
    End Sub

    'Wird aufgerufen, um diese Aufgabe auszuführen. Ggf. öffnet diese Methode ein weiteres Panel (für zusätzliche Eingaben)
    Public Sub ExecuteCommand(ByVal Cmd As Command)
        ' On the panel path Execute is never raised here; the panel is shown only if no
        ' SelectionChanged handler cancelled.
        If Cmd.ExtPanel IsNot Nothing Then
            If Cmd.OnSelectionChanged() Then ShowCommandPanel(Cmd.ExtPanel, Cmd.Name, DockFrm)
        Else
            Cmd.RaiseExecEvent()
        End If
    End Sub


    Friend WithEvents OpenMnu As MenuCommand

    Friend Event RefreshRelatedTasks()
    Public Event UpdateList()
    ''' <summary>
    ''' RelatedTasks is kept apart from the categories; adding to it or removing from it does not
    ''' notify the form, which only learns of changes when RefreshRelatedTaskList raises
    ''' RefreshRelatedTasks.
    ''' </summary>
    Friend RelatedTasks As New ArrayList
    Private _Categories As New ArrayList
    Private BasePlug As BasePlugin

    Public ReadOnly Property Categories() As ArrayList
        Get
            Return _Categories
        End Get
    End Property

    Public Sub ClearRelatedTasks()
        RelatedTasks.Clear()
    End Sub

    Public Sub AddRelatedTask(ByVal Cmd As Command)
        If Cmd Is Nothing Then Exit Sub
        ' Command does not override Equals, so Contains compares by reference; the same object is
        ' stored once, but two equal-looking commands are both kept.
        If RelatedTasks.Contains(Cmd) Then Exit Sub
        RelatedTasks.Add(Cmd)
    End Sub

    Public Sub RemoveRelatedTask(ByVal Cmd As Command)
        If Cmd Is Nothing Then Exit Sub
        If Not RelatedTasks.Contains(Cmd) Then Exit Sub
        RelatedTasks.Remove(Cmd)
    End Sub

    Public Sub RefreshRelatedTaskList()
        RaiseEvent RefreshRelatedTasks()
    End Sub

    Public Sub AddCommand(ByVal Cmd As Command)
        'Einen CMD hinzufügen oder die Cmd-Category erzeugen
        If Cmd.Name = "" Then Throw New CmdListExecption(CmdListExecption.ErrCodes.NameIsEmpty)
        If Cmd.Category = "" Then Throw New CmdListExecption(CmdListExecption.ErrCodes.CategoryIsEmpty)

        Dim Ret As Boolean
        Dim SearchCat As Category, Item As Category
        ' Linear search in which the first matching name wins; when nothing matches, the new
        ' category is appended, so categories keep the order in which they first appeared.
        For Each Item In Categories
            If Item.Name = Cmd.Category Then
                SearchCat = Item
                Ret = True
                Exit For
            End If
        Next

        If Not Ret Then
            SearchCat = New Category(Cmd.Category)
            Categories.Add(SearchCat)
        End If

        ' Adding the same object a second time changes nothing and raises no UpdateList.
        If SearchCat.Commands.Contains(Cmd) Then
            Exit Sub
        Else
            SearchCat.Commands.Add(Cmd)
            RaiseEvent UpdateList()
        End If
    End Sub

    Public Sub RemoveCommand(ByVal Cmd As Command)
        Try
            Dim tmp As Category, itm As Category
            For Each itm In Categories

                ' The category is looked up by the command's current Category string; if no
                ' category has that name, only the related-task part and UpdateList still run.
                If itm.Name = Cmd.Category Then
                    tmp = itm
                    Exit For
                End If
            Next
            If tmp IsNot Nothing Then
                tmp.Commands.Remove(Cmd)
                ' A category that becomes empty is removed, so the next AddCommand for that name
                ' creates a fresh one at the end of the list.
                If tmp.Commands.Count = 0 Then Categories.Remove(tmp)
            End If

            If RelatedTasks.Contains(Cmd) Then
                RelatedTasks.Remove(Cmd)
                RefreshRelatedTaskList()
            End If

            RaiseEvent UpdateList()

        Catch
        End Try
    End Sub

    Public Overrides Sub OnInsert()
        BasePlug = CType(PluginInterface.GetPlugin(BasePlugin.DefaultName), BasePlugin)
        SoftPlug = CType(PluginInterface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin)
        ' Outside admin software OpenMnu stays Nothing, and SoftwareLoaded relies on that to skip
        ' restoring the form.
        If SoftPlug.IsAdminSoftware Then
            OpenMnu = New MenuCommand("Aufgaben anzeigen", Shortcut.F7)
            BasePlug.AddSubMenu(OpenMnu)
        End If
    End Sub

    Private WithEvents SoftPlug As SoftPlugin

    Private WithEvents DockFrm As CommandListForm

    Private Sub OpenMnu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenMnu.Click
        ' The check mark is flipped first and the code then acts on the new state, so every click
        ' alternates between showing and hiding the form.
        OpenMnu.Checked = Not OpenMnu.Checked

        If OpenMnu.Checked Then
            If DockFrm Is Nothing Then
                ' The form is created only once and reused afterwards; raising both events right
                ' after creating it lets the new form fill itself.
                DockFrm = New CommandListForm(Me)
                RaiseEvent UpdateList()
                RaiseEvent RefreshRelatedTasks()
            End If
            SoftPlug.AddContent(SoftPlugin.ContentTypeEnum.DockedForm, DockFrm)

        Else
            ' Hiding before the form has ever been created does nothing.
            If DockFrm Is Nothing Then Exit Sub

            SoftPlug.RemoveContent(SoftPlugin.ContentTypeEnum.DockedForm, DockFrm)
        End If
    End Sub

    Public Overrides ReadOnly Property ReloadOnNextStartup() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub OnBeforeRemove()
        If OpenMnu IsNot Nothing Then BasePlug.RemoveSubMenu(OpenMnu)
        ' The category and related-task lists are set to Nothing only when a dock form was
        ' created.
        If DockFrm IsNot Nothing Then
            SoftPlug.RemoveContent(SoftPlugin.ContentTypeEnum.DockedForm, DockFrm)

            RelatedTasks = Nothing
            _Categories = Nothing

            DockFrm.Dispose()
            DockFrm = Nothing
        End If
        OpenMnu = Nothing
        BasePlug = Nothing
        SoftPlug = Nothing
    End Sub

    ''' <summary>
    ''' These two handlers keep the menu check mark in step when the form is hidden or shown from
    ''' somewhere other than the menu.
    ''' </summary>
    Private Sub DockFrm_Hidden() Handles DockFrm.Hidden
        OpenMnu.Checked = False
    End Sub

    Private Sub DockFrm_Shown() Handles DockFrm.Shown
        OpenMnu.Checked = True
    End Sub

    Public Shared ReadOnly Property DefaultName() As String
        Get
            Return "SolbeLio.CommTeaching.Plugins.CommandList.CommandListPlugin"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return DefaultName
        End Get
    End Property

    Private Sub SoftPlug_BeforeConfigSave() Handles SoftPlug.BeforeConfigSave
        If SoftPlug.IsAdminSoftware Then
            ' Stores the single byte from BitConverter.GetBytes(Boolean), which is True when the
            ' task list was checked as visible at save time.
            Dim Data As Byte() = BitConverter.GetBytes(OpenMnu.Checked)
            SoftPlug.SaveIntoConfig(Name, "SaveData", Data)
        End If
    End Sub

    Public Overrides ReadOnly Property RequiredOnStudentPCs() As Boolean
        Get
            Return False
        End Get
    End Property

    Private Sub SoftPlug_SoftwareLoaded() Handles SoftPlug.SoftwareLoaded
        If OpenMnu Is Nothing Then Exit Sub
        Dim Data As Byte()
        SoftPlug.LoadFromConfig(Data, Name, "SaveData")
        If Data IsNot Nothing Then
            ' Checked is set to the opposite of the saved value because the OpenMnu_Click call
            ' below flips it back and then acts on it; for example, a saved True gives Checked
            ' False, the click makes it True, and the form is docked.
            OpenMnu.Checked = Not BitConverter.ToBoolean(Data, 0)
        Else
            ' With no saved data Checked starts False, so the click below opens the task list by
            ' default.
            OpenMnu.Checked = False
        End If
        ' The handler ignores its sender and arguments, so passing Nothing is enough to reuse its
        ' toggle logic.
        OpenMnu_Click(Nothing, Nothing)
    End Sub

End Class

End Namespace
