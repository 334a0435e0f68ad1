' Builds a docked child window that implements ICLConnection and holds the controls, menu commands
' and state for the learning view. The controls are declared WithEvents so that methods with
' Handles clauses receive their events. The constructor must run in a set order: store the plugin
' connection, build the controls, create the menu commands, reshape the tab group into one padded
' leaf, then create the editor plugin from that connection. Dispose closes the protocol window if
' it still exists, drops the connection and releases the designer container before the base class
' cleans up.
Imports SolbeLio.CommTeaching.Docking
Imports System.ComponentModel
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Stats
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Stats.GUI
Imports System.Drawing.Printing
Imports Crownwood.Magic.Menus

Namespace CommLearning.GUI
Partial Public NotInheritable Class CommLearningMain
    Inherits DockChild
    Implements ICLConnection

    ''' <summary>
    ''' Declaring these WithEvents means that assigning a new object to a field moves any
    ''' Handles-bound handlers to that object.
    ''' </summary>
    Friend WithEvents ExchangeCmd As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents ExportCmd As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents ImportCmd As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents CommFrame3 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    ''' <summary>
    ''' Subscribers receive one Boolean that tells them whether to show or hide.
    ''' </summary>
    Public Delegate Sub OnChangeSoftwareVisibilityEventHandler(ByVal Show As Boolean)
    Public Event OnChangeSoftwareVisibility As OnChangeSoftwareVisibilityEventHandler
    Friend WithEvents helpControl2 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents NewPageMenu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents NewUnitMenu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents commFrame5 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents NewBookMenu As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents Splitter1 As SolbeLio.CommTeaching.GUIExtensions.CoolSplitter
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdEditorShiftDown As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As Crownwood.Magic.Controls.TabPage
    Friend WithEvents cmdEditorShiftUp As System.Windows.Forms.Button
    ''' <summary>
    ''' The delegate type comes from ICLConnection, so this event meets the interface contract
    ''' through Implements.
    ''' </summary>
    Public Event LessonChanging As ICLConnection.LessonChangingEventHandler Implements ICLConnection.LessonChanging
    Friend WithEvents chkEnableFAQCenter As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ColumnHeader32 As System.Windows.Forms.ColumnHeader
    Friend WithEvents helpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    Friend WithEvents StatList As SolbeLio.CommTeaching.GUIExtensions.SortedListView
    Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents TabbedGroups1 As Crownwood.Magic.Controls.TabbedGroups
    Friend WithEvents UnitsToStart As SolbeLio.CommTeaching.GUIExtensions.ShiftTreeView
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents ComputerListView As System.Windows.Forms.ListView
    Friend WithEvents UnitEditorTreeview As SolbeLio.CommTeaching.GUIExtensions.ShiftTreeView
    Friend WithEvents cmdUnitstats As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As Crownwood.Magic.Controls.TabPage
    Friend WithEvents cmdLog As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As Crownwood.Magic.Controls.TabPage
    Friend WithEvents ColumnHeader26 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents ColumnHeader25 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader23 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader29 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader30 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader31 As System.Windows.Forms.ColumnHeader
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CommFrame2 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents ColumnHeader20 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdDeleteUnit As System.Windows.Forms.Button
    Friend WithEvents UploadToCLServer As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents cmdExtraFunc As System.Windows.Forms.Button
    Friend WithEvents cmdEditUnit As System.Windows.Forms.Button
    Friend WithEvents cmdAddUnit As System.Windows.Forms.Button
    Friend WithEvents chkUnitsChosable As System.Windows.Forms.CheckBox
    Friend WithEvents chkForbidExit As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkForbidLeave As System.Windows.Forms.CheckBox
    Friend WithEvents cmdStartUnit As System.Windows.Forms.Button
    Friend WithEvents helpControl3 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader

    Private ed As EditorPlugin
    Private Connection As CommLearningPlugin
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' The list is created at declaration, so it is never Nothing, even before the constructor body
    ''' runs. A SortedList keeps its keys in sorted order.
    ''' </summary>
    Private UnitsInEditor As New SortedList

    ''' <summary>
    ''' The constructor sets this to -1, a value outside any zero-based index.
    ''' </summary>
    Private LastIndex As Integer

    Private ProtocolForm As ProtocolForm

    Private UnitStatsForm As Unitstats

    Private CurPage As Integer
    Private NeedSomeOnNextPage As Boolean
    Private NextPage As String()
    Private LastItem As Integer

    ''' <summary>
    ''' At class level, Dim declares a private field, and its default value is False.
    ''' </summary>
    Dim _CloseUnitsOnExit As Boolean

    Public Sub New(ByVal Con As CommLearningPlugin)
        MyBase.New()
        Connection = Con
        InitializeComponent()
        CreateMenuCommands()
        ' The resize bar takes its colour from the splitter so that the two dividers look the
        ' same.
        TabbedGroups1.ResizeBarColor = Splitter1.BackColor
        ' Turning off AtLeastOneLeaf lets the root sequence be cleared to zero leaves. The next
        ' two lines then add exactly one fresh leaf, so LastLeaf returns that new leaf.
        TabbedGroups1.AtLeastOneLeaf = False
        TabbedGroups1.RootSequence.Clear()
        TabbedGroups1.RootSequence.AddNewLeaf()
        Dim leaf As Crownwood.Magic.Controls.TabGroupLeaf = TabbedGroups1.LastLeaf()
        ' CType throws InvalidCastException if the leaf's GroupControl is not a Magic TabControl.
        ' The four offsets give the tab content a 4-pixel margin on every side.
        CType(leaf.GroupControl, Crownwood.Magic.Controls.TabControl).ControlLeftOffset = 4
        CType(leaf.GroupControl, Crownwood.Magic.Controls.TabControl).ControlRightOffset = 4
        CType(leaf.GroupControl, Crownwood.Magic.Controls.TabControl).ControlBottomOffset = 4
        CType(leaf.GroupControl, Crownwood.Magic.Controls.TabControl).ControlTopOffset = 4
        ' The editor plugin gets the connection and Nothing as its second argument, and it is then
        ' filled by AddAllElements.
        ed = New EditorPlugin(Connection, Nothing)
        ed.AddAllElements()
        LastIndex = -1
        ' With HideSelection off, the selected node stays highlighted after the tree loses focus.
        UnitEditorTreeview.HideSelection = False
    End Sub

    ''' <summary>
    ''' When disposing is True, the call came through Dispose() and managed objects are released.
    ''' When it is False, only the base cleanup runs.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not ProtocolForm Is Nothing Then
                ' A form that was closed after a modeless Show is already disposed, so IsDisposed
                ' prevents disposing it a second time.
                If Not ProtocolForm.IsDisposed Then
                    ProtocolForm.Dispose()
                End If
                ProtocolForm = Nothing
            End If
            ' Clearing the reference means this window no longer keeps the plugin reachable.
            Connection = Nothing
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs in both cases so that the DockChild can release its own resources.
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
