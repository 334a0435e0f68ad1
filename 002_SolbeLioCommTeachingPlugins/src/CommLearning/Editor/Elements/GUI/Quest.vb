' Declares the editor form for one set of questions, a dockable child window that holds a rich
' text box, a formatting toolbar with popup menus and font and colour dialogs, and groups of
' answer controls. These are six check boxes with six text boxes, six radio buttons with six text
' boxes, and a single answer text box with case and multi-line check boxes. The constructor builds
' every control first and only then reads the passed Questions object, so anything it touches must
' already exist at that point. Editor state, such as per-type colours, selection tracking and
' mouse and cleanup flags, lives in instance fields. Dispose releases the designer container
' before handing off to the base window.
Imports System.Resources
Imports System.Drawing.Text
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.ContentManager.ContentStructure
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommLearning.Editor.Elements.GUI
Partial Friend Class Quest
    Inherits DockChild

#Region "Default GUI Objects"

    ''' <summary>
    ''' The Questions object passed to the constructor is stored here, and its IsEval flag is read
    ''' once during construction.
    ''' </summary>
    Private TheTag As Questions

#End Region

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control below is declared WithEvents, so handlers bound with Handles clauses attach
    ''' when the field is assigned, which happens inside InitializeComponent.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tlbFmtPan As System.Windows.Forms.Panel
    Friend WithEvents Sep4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_Check As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_Radio As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbFmt_Text As System.Windows.Forms.ToolBarButton
    Friend WithEvents rtfB As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlCheck As System.Windows.Forms.Panel
    Friend WithEvents tlbFmt As System.Windows.Forms.ToolBar
    Friend WithEvents cbChMix As System.Windows.Forms.CheckBox
    Friend WithEvents tlbFmt_Templates As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtChAns1 As System.Windows.Forms.TextBox
    Friend WithEvents tlbFmt_btnB As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tlbFmt_btnI As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtChAns2 As System.Windows.Forms.TextBox
    Friend WithEvents tlbFmt_btnU As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtChAns3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Sep1 is Private while the other controls are Friend, so only this class can reach it.
    ''' </summary>
    Private WithEvents Sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tlbFmt_btnFnt As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents tlbFmt_btnC As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtChAns4 As System.Windows.Forms.TextBox
    Friend WithEvents tlbFmt_btnAL As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents tlbFmt_btnAC As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtChAns6 As System.Windows.Forms.TextBox
    Friend WithEvents tlbFmt_btnAR As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtChAns5 As System.Windows.Forms.TextBox
    Friend WithEvents Sep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cbAns1 As System.Windows.Forms.CheckBox
    Friend WithEvents tlbFmt_cut As System.Windows.Forms.ToolBarButton
    Friend WithEvents cbAns2 As System.Windows.Forms.CheckBox
    Friend WithEvents tlbFmt_copy As System.Windows.Forms.ToolBarButton
    Friend WithEvents cbAns3 As System.Windows.Forms.CheckBox
    Friend WithEvents tlbFmt_paste As System.Windows.Forms.ToolBarButton
    Friend WithEvents cbAns4 As System.Windows.Forms.CheckBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents cbAns5 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' ContextMenu1 and the MenuCommand items come from the Crownwood Magic menus library rather
    ''' than Windows Forms, so they follow that library's popup and command model.
    ''' </summary>
    Friend WithEvents ContextMenu1 As Crownwood.Magic.Menus.PopupMenu
    Friend WithEvents cbAns6 As System.Windows.Forms.CheckBox
    Friend WithEvents mnH1 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents mnH2 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents mnH3 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents txtAns As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem1 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents pnlText As System.Windows.Forms.Panel
    Friend WithEvents mnText As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents lblNoSel As System.Windows.Forms.Label
    Friend WithEvents MenuItem3 As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents cbCase As System.Windows.Forms.CheckBox
    Friend WithEvents mnStrong As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents pnlRadio As System.Windows.Forms.Panel
    Friend WithEvents mnCode As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents cbMultiLine As System.Windows.Forms.CheckBox
    Friend WithEvents mnQuote As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents mnBullets As Crownwood.Magic.Menus.MenuCommand
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cbRbMix As System.Windows.Forms.CheckBox
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents rbRdAns1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtRdCh1 As System.Windows.Forms.TextBox
    Friend WithEvents txtRdCh2 As System.Windows.Forms.TextBox
    Friend WithEvents txtRdCh3 As System.Windows.Forms.TextBox
    Friend WithEvents txtRdCh6 As System.Windows.Forms.TextBox
    Friend WithEvents txtRdCh4 As System.Windows.Forms.TextBox
    Friend WithEvents txtRdCh5 As System.Windows.Forms.TextBox
    Friend WithEvents rbRdAns2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbRdAns3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbRdAns4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbRdAns5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbRdAns6 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents pnlProp As System.Windows.Forms.Panel

#End Region

#Region "Formatting"

    ''' <summary>
    ''' The three-argument FromArgb sets alpha to 255, so these colours are fully opaque; each one's
    ''' name pairs it with one answer type (check, radio, text), matching the tlbFmt_Check,
    ''' tlbFmt_Radio and tlbFmt_Text buttons. oldCol starts as Color.Empty until something assigns
    ''' it.
    ''' </summary>
    Dim c_Check As Color = Color.FromArgb(24, 14, 122)
    Dim c_Radio As Color = Color.FromArgb(122, 14, 14)
    Dim c_Text As Color = Color.FromArgb(19, 122, 14)
    Dim oldCol As Color

    ''' <summary>
    ''' IgnoreSelChange starts False, so selection changes are not suppressed until some code sets
    ''' it.
    ''' </summary>
    Dim IgnoreSelChange As Boolean = False
    Dim LastSel As SelObj

    ''' <summary>
    ''' ObjStart and ObjLen are plain Integer fields and start at 0.
    ''' </summary>
    Dim ObjStart As Integer
    Dim ObjLen As Integer

    ''' <summary>
    ''' DoCleanup and MouseIsDown both begin False, while CaseSens begins True.
    ''' </summary>
    Private DoCleanup As Boolean = False
    Dim MouseIsDown As Boolean = False
    Dim CaseSens As Boolean = True

#End Region

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="Tag">Tag that was passed from the learning plugin, containing data and types.</param>
    Public Sub New(ByVal Tag As Questions)

        'initialize the form
        InitializeComponent()
        ' The tag is stored before IsEval is read; passing Nothing makes that read throw a
        ' NullReferenceException, so callers must supply a real Questions object.
        Me.TheTag = Tag

        ' When IsEval is True, chkIncludeResults is both checked and disabled so the user cannot
        ' clear it; otherwise it keeps whatever state InitializeComponent gave it.
        If Me.TheTag.IsEval Then
            Me.chkIncludeResults.Enabled = False
            Me.chkIncludeResults.Checked = True
        End If
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        ' AndAlso short-circuits, so components is touched only when disposing is True and the
        ' container exists; with disposing False, managed objects are left alone.
        If disposing AndAlso Not components Is Nothing Then

            components.Dispose()

        End If

        ' The base Dispose runs last in every case, after the container has been released, so the
        ' window's own cleanup happens even when disposing is False.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
