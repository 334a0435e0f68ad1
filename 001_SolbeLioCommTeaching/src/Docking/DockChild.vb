' A form base class for windows hosted by the docking engine. The engine reads DockingInfo to
' decide where the form goes and how large it is, then writes the created content, tab page,
' manager and key back into the public fields. The engine calls OnHiding, OnHidden and OnShown,
' which re-raise them as this form's Hiding, Hidden and Shown events. The form icon comes from an
' embedded resource chosen by the localization flag, and the engine reuses it for the content or
' tab page.
Namespace Docking
    Public Class DockChild

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            Dim T As System.Type = GetType(DockChild)
            ' Both branches load an embedded icon from the assembly that holds DockChild; only the
            ' resource name differs, chosen by IsCommTeaching.
            If Plugins.CommBase.Localization.IsCommTeaching Then
                Using S As System.IO.Stream = T.Assembly.GetManifestResourceStream("SolbeLio.CommTeaching.CTLogo.ico")
                    Icon = New System.Drawing.Icon(S)
                End Using
            Else
                Using S As System.IO.Stream = T.Assembly.GetManifestResourceStream("SolbeLio.CommTeaching.CNALogo.ico")
                    Icon = New System.Drawing.Icon(S)
                End Using
            End If

        End Sub

        Public Structure DockInfo
            Public Sub New(ByVal _Dockposition As DockStyle, ByVal _AttachInRowOrColumn As Boolean, ByVal _PlaceinNextColumnOrRow As Boolean, ByVal _DisableClose As Boolean, ByVal _DisableHide As Boolean, ByVal _DisplaySize As System.Drawing.Size, ByVal _FloatingSize As System.Drawing.Size, ByVal _AutoHideSize As System.Drawing.Size)
                AttachInRowOrColumn = _AttachInRowOrColumn
                AutoHideSize = _AutoHideSize
                ' Each of the three heights gets the system caption height added, so callers pass
                ' a height without the caption; e.g. DisplaySize 300x200 with a 23-pixel caption
                ' is stored as 300x223.
                AutoHideSize.Height += SystemInformation.CaptionHeight
                DisableClose = _DisableClose
                DisableHide = _DisableHide
                DisplaySize = _DisplaySize
                DisplaySize.Height += SystemInformation.CaptionHeight
                Dockposition = _Dockposition
                FloatingSize = _FloatingSize
                FloatingSize.Height += SystemInformation.CaptionHeight
                PlaceinNextColumnOrRow = _PlaceinNextColumnOrRow
            End Sub
            Public Dockposition As DockStyle
            Public AttachInRowOrColumn, PlaceinNextColumnOrRow, DisableClose, DisableHide As Boolean
            Public DisplaySize, FloatingSize, AutoHideSize As System.Drawing.Size
            ''' <summary>
            ''' The constructor never sets this, so it stays False unless assigned afterwards;
            ''' AddForm toggles auto-hide for the new content when it is True.
            ''' </summary>
            Public InitiallyAutoHidden As Boolean
        End Structure
        Public Event Hiding(ByRef CancelHide As Boolean)
        Public Event Hidden()
        Public Event Shown()
        Public DockKey As Integer
        Public DockSize As Size
        Public DockContent As Crownwood.Magic.Docking.Content
        Public DockPage As Crownwood.Magic.Controls.TabPage
        Public DockManager As Crownwood.Magic.Docking.DockingManager
        Public Overridable ReadOnly Property DockingInfo() As DockInfo
            Get
                ' Default placement is docked left, in its own window, with hide and close
                ' allowed; all three sizes come from MainForm's size plus caption height.
                ' Subclasses override this to place themselves differently.
                Return New DockInfo(DockStyle.Left, False, True, False, False, MainForm.Size, MainForm.Size, MainForm.Size)
            End Get
        End Property
        Public Function OnHiding() As Boolean
            ' Ret starts False and a Hiding handler sets CancelHide to True to veto; the engine
            ' treats a True result as "cancel the hide or close".
            Dim Ret As Boolean
            RaiseEvent Hiding(Ret)
            Return Ret
        End Function
        Public Sub OnHidden()
            RaiseEvent Hidden()
        End Sub
        Public Sub OnShown()
            RaiseEvent Shown()
        End Sub
        Public Overridable Sub SetupOptions()

        End Sub
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            MyBase.WndProc(m)
            ' After the base handling, message 17 always has its result replaced with 1, whatever
            ' the base set.
            If m.Msg = 17 Then m.Result = New IntPtr(1)
        End Sub
    End Class
End Namespace
