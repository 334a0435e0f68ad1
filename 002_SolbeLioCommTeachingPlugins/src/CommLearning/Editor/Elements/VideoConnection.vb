' Defines a page element that stores a recorded interactive screen sequence as an opaque byte
' array and plays it back inside the lesson player. In the editor, GetCreateForm lazily builds one
' editing form, and ClosingCreateForm pulls the edited bytes and the auto-show choice back out of
' it. Rendering emits HTML that navigates to a command URL. _SiteNavigation intercepts that URL,
' swaps the player's main control for the video player, and starts playback. Restore undoes the
' hook when the lesson changes, and RestoreForm undoes the swap once the video player reports it
' stopped. The auto-show flag lives both in _DoAutoShow and in the last byte of the settings.
Imports SolbeLio.CommTeaching.Extensions.Collections
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI
Imports SolbeLio.CommTeaching.Docking

Namespace CommLearning.Editor.Elements
    Class VideoConnection : Inherits ElementBase

        ''' <summary>
        ''' WithEvents is needed so that RestoreForm can handle PlayerStopped; while no video is
        ''' playing this field is Nothing.
        ''' </summary>
        Private WithEvents _MyPlayer As GUI.Videoeditor
        Private _Name As String = "Interaktive Inhalte\Bildschirmsequenz"
        Private _Vis As Boolean
        Private _DoAutoShow As Boolean = True
        Private _MyForm As VidEd
        ''' <summary>
        ''' Raw settings bytes; when longer than 9 bytes their final byte doubles as the auto-show
        ''' flag.
        ''' </summary>
        Private _LastSets As Byte()
        ''' <summary>
        ''' Holds the player's main control while the video player occupies its place, so
        ''' RestoreForm can put it back.
        ''' </summary>
        Private OldCT As Control

        ''' <summary>
        ''' The order matters: SaveData runs the Settings setter, which derives _DoAutoShow from the
        ''' bytes, and the check box read afterwards then overrides that value.
        ''' </summary>
        Public Overrides Sub ClosingCreateForm()
            _MyForm.CloseAndAskForSave()
            Settings = _MyForm.SaveData()
            _DoAutoShow = _MyForm.CheckBox1.Checked
        End Sub

        Public Overrides ReadOnly Property Highlander() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Ermöglicht das Aufnehmen und Bearbeiten einer interaktiven Bildschirmsequenz."
            End Get
        End Property


        Public Overrides Function GetCreateForm() As DockChild
            ' One form is reused until it is disposed, and a new one starts with the remembered
            ' auto-show choice.
            If _MyForm Is Nothing OrElse _MyForm.IsDisposed Then
                _MyForm = New VidEd(Connection, Me)
                _MyForm.CheckBox1.Checked = _DoAutoShow
            End If
            Return _MyForm
        End Function


        Public Overrides ReadOnly Property MustBeAloneOnPage() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property MustBeFirstOnPage() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property MustBeLastOnPage() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property

        Public Overrides Property Settings() As Byte()
            Get
                ' Arrays of 9 bytes or fewer are returned untouched. For longer arrays the stored
                ' array itself is changed in place: with 12 bytes and auto-show on, index 11
                ' becomes 1.
                If Not _LastSets Is Nothing AndAlso
                    _LastSets.Length > 9 Then
                    If _DoAutoShow Then
                        _LastSets(_LastSets.Length - 1) = 1
                    Else
                        _LastSets(_LastSets.Length - 1) = 0
                    End If
                End If
                Return _LastSets
            End Get
            Set(ByVal Value As Byte())
                ' Only a final byte of exactly 1 means auto-show; any other value turns it off. A
                ' null array or one of 9 bytes or fewer resets auto-show to True.
                If Not Value Is Nothing AndAlso
                    Value.Length > 9 Then
                    _DoAutoShow = (Value(Value.Length - 1) = 1)
                Else
                    _DoAutoShow = True
                End If
                _LastSets = Value
            End Set
        End Property

        Public Overrides ReadOnly Property Tag() As String
            Get
                Return "video_cmd"
            End Get
        End Property

        Public Overrides Function CreateInstance() As ElementBase
            Return New VideoConnection()
        End Function

        Public Overrides Property Visible() As Boolean
            Get
                Return _Vis
            End Get
            Set(ByVal Value As Boolean)
                _Vis = Value
            End Set
        End Property

        Public Overrides Function GetTag(ByVal IsPreview As Boolean,
                ByVal IsWBT As Boolean) As String
            ' Preview mode cannot play video, so a fixed notice is shown instead.
            If IsPreview Then
                Return "<p><FONT style=""FONT-SIZE: 13pt"" face=""Microsoft Sans " &
                    "Serif"" color=#00008b><b>Das Video kann nicht in der Seiten- Vorsch" &
                    "au angezeigt werden</b></font></p><p>Um das Video anzugucken, müss" &
                    "en Sie den Videoeditor öffnen und dort die Vorschau starten oder di" &
                    "e Lerneinheit auf einem Schüler- Computer testen.</p>"
            Else
                If Not IsWBT Then
                    If Not Settings() Is Nothing AndAlso Settings.Length > 0 Then
                        ' With auto-show on, a script makes the parent navigate to the command at
                        ' once, and the noscript link is the fallback. With auto-show off, only
                        ' the link is emitted. Either way _SiteNavigation catches the URL.
                        If _DoAutoShow Then
                            Return "<script language=javascript>parent.navigate(""cmd_video_cmd_start"")</script><noscript><a href=""cmd_video_cmd_start"" target=""_parent"">Klicken Sie hier, um das Video abzuspielen.</a></noscript>" 'cmd_video_cmd_start
                        Else
                            Return "<a href=""cmd_video_cmd_start"" target=""_parent"">Klicken Sie hier, um das Video abzuspielen.</a>" 'cmd_video_cmd_start
                        End If
                    Else
                        ' With no recorded data the element renders nothing.
                        Return ""
                    End If
                Else
                    Return "<b>Interaktive Videos sind im WBT von " & Localization.CurrentSoftwareName & " momentan nicht verf&uuml;gbar. Bitte benutzen Sie " & Localization.CurrentSoftwareName & " zum Betrachten dieser Seite.</b>"
                End If
            End If
        End Function

        Friend Sub ChangeUnit(ByVal UnitString As String)
            Dim NewUnit As Unit
            ' Expects a three-level path such as "A\B\C", matched case-insensitively against the
            ' top, middle and leaf levels of the unit tree.
            Dim CurUnit As String() = Split(UnitString, "\")
            For Each x As ListItem In CType(Connection.GetCurrentUnits().SubEntries, SolbeLio.CommTeaching.Extensions.Collections.List).Values
                For Each y As ListItem In x.SubEntries
                    For Each z As ListItem In y.SubEntries
                        ' Only checked leaves are taken. If several match, the last one found
                        ' wins, because the loops keep running after a match.
                        If z.Checked AndAlso CType(z.ConnectedValue, Unit).Name.ToLower = CurUnit(2).ToLower AndAlso
                           CType(y.ConnectedValue, Unit).Name.ToLower = CurUnit(1).ToLower AndAlso
                           CType(x.ConnectedValue, Unit).Name.ToLower = CurUnit(0).ToLower Then
                            NewUnit = CType(z.ConnectedValue, Unit)
                        End If
                    Next z
                Next y
            Next x
            ' If the path matches nothing, or there is no player, nothing happens.
            If Not Me.Player Is Nothing AndAlso Not NewUnit Is Nothing Then
                Me.Player.StartLesson(NewUnit)
            End If
        End Sub

        Public Overrides ReadOnly Property HasChanged() As Boolean
            Get
                ' Before any editing form exists there is nothing to compare, so the element
                ' reports no change.
                If _MyForm Is Nothing Then
                    Return False
                Else
                    Return _MyForm.HasChanged
                End If
            End Get
        End Property
        Public Sub _SiteNavigation(ByVal URL As String, ByVal PostData As Object, ByRef Cancel As Boolean) Handles MyBase.SiteNavigation
            ' Setting Cancel stops the host from actually navigating to the command URL.
            If URL.ToLower.IndexOf("cmd_video_cmd_start") > -1 Then
                Cancel = True
                ' An existing player is reused unless its form was disposed; RestoreForm sets the
                ' field to Nothing, so a fresh one is built after each stop.
                If _MyPlayer Is Nothing OrElse _MyPlayer.MainForm.IsDisposed Then
                    _MyPlayer = New GUI.Videoeditor(Connection.GetCurrentUnits,
                        Connection, Me, True, Me.Settings, True)
                End If
                AddHandler Me.Player.LessonChanging, AddressOf Restore
                Me.OldCT = Me.Player.MainControl
                _MyPlayer.MainForm.Dock = DockStyle.None
                ' The player's form is undocked so that its size stays fixed inside the host.
                Me.Player.MainControl = _MyPlayer.MainForm
                ' This caps the window at its frame plus the video area. For example, a 1000x800
                ' form with a 900x700 main control and a 640x480 player client gives a maximum of
                ' 740x580.
                Me.Player.MainControl.FindForm.MaximumSize =
                    Me.Player.MainControl.FindForm.Size - Me.Player.MainControl.Size _
                    + _MyPlayer.ClientSize
                _MyPlayer.DoPlay()
            End If
        End Sub

        ''' <summary>
        ''' Runs when the lesson changes during playback. It unhooks itself so it fires only once,
        ''' stops the player, and lifts the size cap to the full screen.
        ''' </summary>
        Private Sub Restore()
            RemoveHandler Me.Player.LessonChanging, AddressOf Restore
            If Not _MyPlayer Is Nothing Then
                _MyPlayer.StopNow(Nothing, Nothing)
            End If
            Me.Player.MainControl.FindForm.MaximumSize =
                    System.Windows.Forms.Screen.FromControl(Me.Player.MainControl.FindForm).Bounds.Size
        End Sub
        ''' <summary>
        ''' Reverses _SiteNavigation once playback stops: it unhooks Restore, lifts the size cap,
        ''' and restores the saved control. It then disposes the player form so the next start
        ''' builds a new one.
        ''' </summary>
        Private Sub RestoreForm() Handles _MyPlayer.PlayerStopped
            RemoveHandler Me.Player.LessonChanging, AddressOf Restore
            Me.Player.MainControl.FindForm.MaximumSize =
                    System.Windows.Forms.Screen.FromControl(Me.Player.MainControl.FindForm).Bounds.Size
            Me.Player.MainControl = OldCT
            _MyPlayer.MainForm.Dispose()
            _MyPlayer = Nothing
        End Sub
    End Class
End Namespace
