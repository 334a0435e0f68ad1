' Implements a dockable window that records the screen into a VideoController, plays recordings
' back, and lets the author pause at breakpoints to draw shapes and interactive elements over the
' frozen frame. The controller's state events (Playing, Paused, Recording, Stopped) set which
' toolbar buttons are enabled and whether the playback PictureBox or the drawing overlay is in
' front. Mouse drags on the overlay build items through InsertCurrent, and SelectionChanged loads
' a selected item back into the property editors, with the Internal flag muting the combo handlers
' meanwhile. Built with Player set to True, the same class acts as a playback-only window. Saved
' data is a 4-byte length, the restorable block, then the raw data.
Imports SolbeLio.CommTeaching.Util
Imports SolbeLio.CommTeaching.GUIExtensions
Imports System.Threading
Namespace CommLearning.Editor.Elements.GUI
Friend NotInheritable Class Videoeditor
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    ''' <summary>
    ''' True when this instance is a playback-only window; it hides the editing panel, closes the
    ''' window when playback stops and skips the save prompt on closing.
    ''' </summary>
    Private IsPlayer As Boolean
    ''' <summary>
    ''' Host connection used to toggle the host software's visibility during hidden recording and to
    ''' reach the plugin for the help content.
    ''' </summary>
    Private Connection2 As ICLConnection

    ''' <summary>
    ''' Receives unit changes requested by the video; it is also handed unchanged to any preview
    ''' player this editor opens.
    ''' </summary>
    Private Connection As VideoConnection
    ''' <summary>
    ''' Root of the unit list, passed to the check and go-to-unit action dialogs so they can offer
    ''' units to pick from.
    ''' </summary>
    Private Troot As SolbeLio.CommTeaching.GUIExtensions.ListItem

    ''' <summary>
    ''' True while a left-button drag is in progress on the overlay; the drag is started and ended
    ''' entirely inside the MouseMove handler.
    ''' </summary>
    Private WasDown As Boolean

    ''' <summary>
    ''' Corners of the rubber-band rectangle in overlay coordinates; while they are equal, no
    ''' rectangle is drawn and no item is inserted.
    ''' </summary>
    Private StartPoint As System.Drawing.Point
    Private EndPoint As System.Drawing.Point

    ''' <summary>
    ''' Set only by a real toolbar click, and only when the controller is paused at a breakpoint
    ''' with a drawing tool chosen; MouseMove ignores drags while it is False.
    ''' </summary>
    Private CanPaint As Boolean
    ''' <summary>
    ''' Declared WithEvents, so assigning a new controller (in the constructor or when opening a
    ''' file) detaches the handlers below from the old instance and attaches them to the new one.
    ''' </summary>
    Private WithEvents IC As New VideoController
    ''' <summary>
    ''' One-shot delay before recording starts; StartNow stops it on its first tick.
    ''' </summary>
    Private WithEvents Timerstart As New System.Windows.Forms.Timer
    ''' <summary>
    ''' One-shot timer that ends a recording automatically; its interval counts from the moment
    ''' recording was requested, including the start delay.
    ''' </summary>
    Private WithEvents Timerstop As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Raised so the host can persist the video; the host is expected to call GetSaveData.
    ''' </summary>
    Friend Event DoSave()
    ''' <summary>
    ''' Raised from IC_Stopped each time the controller reports that it stopped.
    ''' </summary>
    Public Event PlayerStopped()

    ''' <summary>
    ''' The item whose properties the editors showed last; IC_SelectionChanged writes the text box
    ''' back into it before it switches to the new selection.
    ''' </summary>
    Private CurrentGraphicItem As VideoController.BrakePoint.GraphicItem
    ''' <summary>
    ''' True while IC_SelectionChanged fills the three event combos, so their SelectedIndexChanged
    ''' handlers neither replace the item's actions nor open dialogs.
    ''' </summary>
    Dim Internal As Boolean
    ''' <summary>
    ''' The preview player opened from this editor; only one can be open at a time, checked through
    ''' IsDisposed.
    ''' </summary>
    Private MyPlayer As Videoeditor
    ''' <summary>
    ''' True while a hidden recording is running; the Closing handler cancels any close or hide
    ''' until the tray icon or Timerstop clears it.
    ''' </summary>
    Private DontExit As Boolean
    ''' <summary>
    ''' Set by the Closing handler of a player so IC_Stopped, fired by the Stop call there, does not
    ''' call Close again from inside the closing sequence.
    ''' </summary>
    Private IsClosing As Boolean

    ''' <summary>
    ''' Runs on the first tick of the start delay; the timer is stopped right after, so recording is
    ''' started once per request.
    ''' </summary>
    Public Sub StartNow(ByVal sender As Object, ByVal e As EventArgs) Handles Timerstart.Tick
        IC.Record()
        Timerstart.Stop()
    End Sub
    ''' <summary>
    ''' Parameterless form constructor; no connections or controller data are set here, so the
    ''' drawing and save paths that use them need the full constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        PictureBox1.BringToFront()
    End Sub
    ''' <summary>
    ''' When True the save prompt on closing offers only Yes and No; it is reset whenever the user
    ''' cancels a close.
    ''' </summary>
    Friend DontAskCancel As Boolean
    ''' <summary>
    ''' Data must hold the saved layout when LoadData or Player is True: a 4-byte length n, then n
    ''' bytes of restorable state, then the raw video data from offset 4 + n.
    ''' </summary>
    Public Sub New(ByVal UnitsRoot As SolbeLio.CommTeaching.GUIExtensions.ListItem, ByVal _Connection2 As ICLConnection, ByVal _Connection As VideoConnection, ByVal Player As Boolean, ByVal Data() As Byte, ByVal LoadData As Boolean)
        MyBase.New()
        InitializeComponent()

        Connection = _Connection
        Connection2 = _Connection2
        Troot = UnitsRoot

        PictureBox1.BringToFront()

        ' A player always loads Data, even if LoadData is False; otherwise a new recorder starts
        ' with a screen-sized canvas.
        If LoadData OrElse Player Then
            IsPlayer = Player
            If Player Then
                Text = "Videoplayer"
                Me.Splitter1.Hide()
                Me.Panel3.Hide()
            End If
            ' Reads the restorable block that starts after the 4-byte prefix, using the prefix as
            ' its length; with n = 120 the block spans bytes 4 to 123.
            IC = VideoController.FromRestorable(Data, 4, BitConverter.ToInt32(Data, 0))
            IC.IsRunning = IsPlayer
            ' Loads the raw data on the new controller from offset n + 4 and takes the returned
            ' frame size for the window and both drawing surfaces.
            Dim Size As Size = IC.SetData(Data, BitConverter.ToInt32(Data, 0) + 4)
            Me.ClientSize = Size
            If Player Then
                ' Fixes a player at its video size so it cannot be enlarged beyond the recorded
                ' frame.
                Me.MaximumSize = Me.Size
            End If
            PictureBox1.Size = Size
            SelfPaintedControl1.Size = Size
        Else
            ' Fresh recorders get surfaces as large as the screen the window is on, matching the
            ' size check the record button uses to decide whether to append.
            PictureBox1.Size = Screen.FromControl(Me).Bounds.Size
            SelfPaintedControl1.Size = Screen.FromControl(Me).Bounds.Size
        End If

    End Sub

    ''' <summary>
    ''' Packs the controller into the same layout the constructor and the open button read; the
    ''' preview player is built from this snapshot.
    ''' </summary>
    Friend Function GetSaveData() As Byte()
        Dim RestData() As Byte = Me.IC.GetRestorable
        Dim RawData() As Byte = Me.IC.GetData
        ' VB arrays take an upper bound, so this gives 4 + restorable + raw bytes; with 10 and 100
        ' bytes the upper bound is 113, the length is 114 and raw data begins at 14.
        Dim Result(3 + RestData.Length + RawData.Length) As Byte
        BitConverter.GetBytes(RestData.Length).CopyTo(Result, 0)
        RestData.CopyTo(Result, 4)
        RawData.CopyTo(Result, 4 + RestData.Length)
        RestData = Nothing
        RawData = Nothing
        Return Result
    End Function

    Public Sub DoPlay()
        IC.Play(Me.PictureBox1)
    End Sub
    ''' <summary>
    ''' Ends a timed recording: stops the controller and the timer, removes the tray icon and clears
    ''' DontExit so the window may close again.
    ''' </summary>
    Public Sub StopNow(ByVal sender As Object, ByVal e As EventArgs) Handles Timerstop.Tick
        IC.Stop()
        Timerstop.Stop()
        Me.NotifyIcon1.Visible = False
        Me.DontExit = False
        ' A player never hid the main form, so only an editor shows it again.
        If Not IsPlayer Then
            Me.MainForm.FindForm.Show()
        End If
        ' Undoes the hiding done by the record button when the user chose to hide during
        ' recording.
        Me.Connection2.SoftwareVisible = True
    End Sub
    ''' <summary>
    ''' While playing, only stop, insert breakpoint and remove breakpoint are usable, and the video
    ''' picture is shown in front.
    ''' </summary>
    Private Sub IC_Playing() Handles IC.Playing
        Me.StopBut.Enabled = True
        Me.PlayBut.Enabled = False
        Me.RecBut.Enabled = False
        Me.InsertBut.Enabled = True
        Me.RemoveBut.Enabled = True
        Me.PictureBox1.BringToFront()
    End Sub
    ''' <summary>
    ''' At a breakpoint the overlay is brought in front so the frozen frame can be drawn on; its
    ''' child controls are removed first, which IC_GetControl searches.
    ''' </summary>
    Private Sub IC_Paused() Handles IC.Paused
        Me.StopBut.Enabled = True
        Me.PlayBut.Enabled = True
        Me.RecBut.Enabled = False
        Me.InsertBut.Enabled = False
        Me.RemoveBut.Enabled = True
        Me.SelfPaintedControl1.Controls.Clear()
        Me.SelfPaintedControl1.BringToFront()
    End Sub
    ''' <summary>
    ''' During recording everything but stop is disabled, so no playback or breakpoint edits can
    ''' start.
    ''' </summary>
    Private Sub IC_Recording() Handles IC.Recording
        Me.StopBut.Enabled = True
        Me.PlayBut.Enabled = False
        Me.RecBut.Enabled = False
        Me.InsertBut.Enabled = False
        Me.RemoveBut.Enabled = False
    End Sub
    ''' <summary>
    ''' Resets the buttons, brings the picture box forward and repaints it at once so its
    ''' placeholder text replaces the last frame.
    ''' </summary>
    Private Sub IC_Stopped() Handles IC.Stopped
        Me.StopBut.Enabled = False
        Me.PlayBut.Enabled = True
        Me.RecBut.Enabled = True
        Me.InsertBut.Enabled = False
        Me.RemoveBut.Enabled = False
        Me.PictureBox1.BringToFront()
        Me.PictureBox1.Invalidate()
        Me.PictureBox1.Update()
        RaiseEvent PlayerStopped()
        ' A player closes itself when playback finishes, unless the stop came from its own Closing
        ' handler.
        If IsPlayer AndAlso Not IsClosing Then
            Me.Close()
        End If
    End Sub


#Region "Form1Initializing"

    ''' <summary>
    ''' Foreground colour: the dialog starts at the controller's current colour; the choice becomes
    ''' the default for new items and is also applied to the selected item, if any.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles foreBut.Click
        Me.ColorDialog1.Color = IC.ForeColor
        If Me.ColorDialog1.ShowDialog = DialogResult.OK Then
            IC.ForeColor = Me.ColorDialog1.Color
            foregroundCol.BackColor = IC.ForeColor
            ' Both the breakpoint and its selection may be Nothing, such as outside a breakpoint,
            ' in which case only the default changes.
            If Not IC.CurrentBrakePoint Is Nothing AndAlso Not IC.CurrentBrakePoint.CurrentSelection Is Nothing Then
                IC.CurrentBrakePoint.CurrentSelection.ForeColor = foregroundCol.BackColor
                Me.SelfPaintedControl1.Invalidate()
                Me.SelfPaintedControl1.Update()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Background colour, following the same rule as the foreground button: new default plus the
    ''' selected item if there is one.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles backBut.Click
        Me.ColorDialog1.Color = IC.BackColor
        If Me.ColorDialog1.ShowDialog = DialogResult.OK Then
            IC.BackColor = Me.ColorDialog1.Color
            backgroundCol.BackColor = IC.BackColor
            If Not IC.CurrentBrakePoint Is Nothing AndAlso Not IC.CurrentBrakePoint.CurrentSelection Is Nothing Then
                IC.CurrentBrakePoint.CurrentSelection.BackColor = backgroundCol.BackColor
                Me.SelfPaintedControl1.Invalidate()
                Me.SelfPaintedControl1.Update()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes the drawing tools behave as a single choice and enables only the property editors that
    ''' suit the chosen tool; IC_SelectionChanged also calls it with a Nothing sender to mirror a
    ''' selected item's type.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' These two are cleared first because the later branches do not reset them, so a
        ' programmatic call also leaves delete mode.
        Me.areaBut.Pushed = False
        Me.delBut.Pushed = False

        ' Select and delete tools turn off every property editor and event combo.
        If e.Button Is Me.mousebut Then
            Me.mousebut.Pushed = True
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = False
            Me.backBut.Enabled = False
            Me.fontBut.Enabled = False
            Me.linewidth.Enabled = False
            Me.lblText.Enabled = False
            Me.selBut.Enabled = False
            Me.deselBut.Enabled = False
            Me.clickBut.Enabled = False
            Me.selCombo.Enabled = False
            Me.deselCombo.Enabled = False
            Me.clickCbo.Enabled = False
        ElseIf e.Button Is Me.delBut Then
            Me.mousebut.Pushed = False
            Me.delBut.Pushed = True
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = False
            Me.backBut.Enabled = False
            Me.fontBut.Enabled = False
            Me.linewidth.Enabled = False
            Me.lblText.Enabled = False
            Me.selBut.Enabled = False
            Me.deselBut.Enabled = False
            Me.clickBut.Enabled = False
            Me.selCombo.Enabled = False
            Me.deselCombo.Enabled = False
            Me.clickCbo.Enabled = False
        ElseIf e.Button Is Me.areaBut Then
            Me.mousebut.Pushed = False
            Me.areaBut.Pushed = True
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = False
            Me.backBut.Enabled = False
            Me.fontBut.Enabled = False
            Me.linewidth.Enabled = False
            Me.lblText.Enabled = False
            Me.selBut.Enabled = False
            Me.deselBut.Enabled = False
            Me.clickBut.Enabled = True
            Me.selCombo.Enabled = False
            Me.deselCombo.Enabled = False
            Me.clickCbo.Enabled = True
        ElseIf e.Button Is Me.buttonBut Then
            Me.mousebut.Pushed = False
            Me.buttonBut.Pushed = True
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = False
            Me.backBut.Enabled = False
            Me.fontBut.Enabled = True
            Me.linewidth.Enabled = False
            Me.lblText.Enabled = True
            Me.selBut.Enabled = True
            Me.deselBut.Enabled = True
            Me.clickBut.Enabled = True
            Me.selCombo.Enabled = True
            Me.deselCombo.Enabled = True
            Me.clickCbo.Enabled = True
        ElseIf e.Button Is Me.checkBut Then
            Me.mousebut.Pushed = False
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = True
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = False
            Me.backBut.Enabled = False
            Me.fontBut.Enabled = True
            Me.linewidth.Enabled = False
            Me.lblText.Enabled = True
            Me.selBut.Enabled = True
            Me.deselBut.Enabled = True
            Me.clickBut.Enabled = True
            Me.selCombo.Enabled = True
            Me.deselCombo.Enabled = True
            Me.clickCbo.Enabled = True

        ElseIf e.Button Is Me.optionBut Then
            Me.mousebut.Pushed = False
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = True
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = False
            Me.backBut.Enabled = False
            Me.fontBut.Enabled = True
            Me.linewidth.Enabled = False
            Me.lblText.Enabled = True
            Me.selBut.Enabled = True
            Me.deselBut.Enabled = True
            Me.clickBut.Enabled = True
            Me.selCombo.Enabled = True
            Me.deselCombo.Enabled = True
            Me.clickCbo.Enabled = True

        ElseIf e.Button Is Me.textboxBut Then
            Me.mousebut.Pushed = False
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = True
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = False
            Me.backBut.Enabled = False
            Me.fontBut.Enabled = True
            Me.linewidth.Enabled = False
            Me.lblText.Enabled = True
            Me.selBut.Enabled = True
            Me.deselBut.Enabled = True
            Me.clickBut.Enabled = True
            Me.selCombo.Enabled = True
            Me.deselCombo.Enabled = True
            Me.clickCbo.Enabled = True

        ElseIf e.Button Is Me.rectBut Then
            Me.mousebut.Pushed = False
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = True
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = True
            Me.backBut.Enabled = True
            Me.fontBut.Enabled = True
            Me.linewidth.Enabled = True
            Me.lblText.Enabled = False
            Me.selBut.Enabled = False
            Me.deselBut.Enabled = False
            Me.clickBut.Enabled = False
            Me.selCombo.Enabled = False
            Me.deselCombo.Enabled = False
            Me.clickCbo.Enabled = False

        ElseIf e.Button Is Me.circleBut Then
            Me.mousebut.Pushed = False
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = True
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = True
            Me.backBut.Enabled = True
            Me.fontBut.Enabled = False
            Me.linewidth.Enabled = True
            Me.lblText.Enabled = False
            Me.selBut.Enabled = False
            Me.deselBut.Enabled = False
            Me.clickBut.Enabled = False
            Me.selCombo.Enabled = False
            Me.deselCombo.Enabled = False
            Me.clickCbo.Enabled = False

        ElseIf e.Button Is Me.lineBut Then
            Me.mousebut.Pushed = False
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = True
            Me.textBut.Pushed = False
            Me.foreBut.Enabled = True
            Me.backBut.Enabled = False
            Me.fontBut.Enabled = False
            Me.linewidth.Enabled = True
            Me.lblText.Enabled = False
            Me.selBut.Enabled = False
            Me.deselBut.Enabled = False
            Me.clickBut.Enabled = False
            Me.selCombo.Enabled = False
            Me.deselCombo.Enabled = False
            Me.clickCbo.Enabled = False
        ElseIf e.Button Is Me.textBut Then
            Me.mousebut.Pushed = False
            Me.buttonBut.Pushed = False
            Me.checkBut.Pushed = False
            Me.optionBut.Pushed = False
            Me.textboxBut.Pushed = False
            Me.rectBut.Pushed = False
            Me.circleBut.Pushed = False
            Me.lineBut.Pushed = False
            Me.textBut.Pushed = True
            Me.foreBut.Enabled = True
            Me.backBut.Enabled = False
            Me.fontBut.Enabled = True
            Me.linewidth.Enabled = False
            Me.lblText.Enabled = True
            Me.selBut.Enabled = False
            Me.deselBut.Enabled = False
            Me.clickBut.Enabled = False
            Me.selCombo.Enabled = False
            Me.deselCombo.Enabled = False
            Me.clickCbo.Enabled = False
        End If

        ' Only a real click changes the cursor and drawing permission; programmatic calls from
        ' IC_SelectionChanged pass Nothing and leave both as they are.
        If Not sender Is Nothing Then
            If e.Button Is Me.mousebut OrElse e.Button Is Me.delBut Then
                Me.SelfPaintedControl1.Cursor = Cursors.Default
                CanPaint = False
            ElseIf Not IC.IsPlaying AndAlso Not IC.IsRecording AndAlso IC.IsBrakePoint Then
                Me.SelfPaintedControl1.Cursor = Cursors.Cross
                CanPaint = True
            Else
                Me.SelfPaintedControl1.Cursor = Cursors.Default
                CanPaint = False
            End If
        End If
    End Sub

#End Region

#Region "DrawKram"

    ''' <summary>
    ''' Clicking the tray icon ends a hidden recording at once, cancels any pending start or stop
    ''' timer and shows the software again.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDown
        IC.Stop()
        Timerstart.Stop()
        Timerstop.Stop()
        Me.NotifyIcon1.Visible = False
        Me.DontExit = False
        Me.Connection2.SoftwareVisible = True
        Me.MainForm.FindForm.Show()
    End Sub

    ''' <summary>
    ''' Runs the whole drag cycle from mouse moves: the first move with the left button down starts
    ''' it, later moves stretch it, and the first move after release commits it.
    ''' </summary>
    Private Sub SelfpaintedControl1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SelfPaintedControl1.MouseMove
        If CanPaint Then
            If Not WasDown AndAlso e.Button = MouseButtons.Left Then
                WasDown = True
                ' With alignment on, each coordinate is rounded to the nearest multiple of 8 by
                ' adding 4 and clearing the low three bits: 13 gives 17, then 16; 11 gives 15,
                ' then 8.
                If alignBut.Pushed Then
                    StartPoint = New System.Drawing.Point((e.X + 4) And &HFFF8, (e.Y + 4) And &HFFF8)
                Else
                    StartPoint = New System.Drawing.Point(e.X, e.Y)
                End If
            End If
            If WasDown AndAlso e.Button = MouseButtons.Left Then
                Dim actPoint As System.Drawing.Point
                If alignBut.Pushed Then
                    actPoint = New System.Drawing.Point((e.X + 4) And &HFFF8, (e.Y + 4) And &HFFF8)
                Else
                    actPoint = New System.Drawing.Point(e.X, e.Y)
                End If
                ' Repaints only when the snapped point actually moved, which avoids redraws for
                ' every pixel when alignment is on.
                If Not EndPoint.Equals(actPoint) Then
                    EndPoint = actPoint
                    Me.SelfPaintedControl1.Invalidate()
                    Me.SelfPaintedControl1.Update()
                End If
            End If
            ' The release is seen on the next move without the left button; a drag whose end
            ' equals its start inserts nothing, yet the drag state is still ended.
            If WasDown AndAlso Not e.Button = MouseButtons.Left Then
                If Not EndPoint.Equals(Me.StartPoint) Then
                    Me.InsertCurrent(Me.StartPoint, Me.EndPoint)
                    Me.StartPoint = New System.Drawing.Point
                    Me.EndPoint = New System.Drawing.Point
                    Me.SelfPaintedControl1.Invalidate()
                    Me.SelfPaintedControl1.Update()
                End If
                WasDown = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a white placeholder with a message whenever the controller is not playing, which
    ''' covers stopped, recording and no controller at all.
    ''' </summary>
    Private Sub PictureBox1_doblit(ByVal E As Object, ByVal pevent As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If IC Is Nothing OrElse IC.IsRecording OrElse (Not IC.IsPlaying AndAlso Not IC.IsRecording) Then
            pevent.Graphics.FillRectangle(Brushes.White, pevent.ClipRectangle)
            pevent.Graphics.DrawString("Video gestoppt. Aufnahme kann beginnen.", Me.Font, Brushes.Black, 0.0!, 0.0!)
        End If
    End Sub

    ''' <summary>
    ''' Builds an item from the drag corners and the current tool settings and adds it to the
    ''' current breakpoint; this is reached only while drawing is allowed, which requires a
    ''' breakpoint.
    ''' </summary>
    Private Sub InsertCurrent(ByVal StartP As System.Drawing.Point, ByVal EndP As System.Drawing.Point)
        Dim NewCl As New VideoController.BrakePoint.GraphicItem
        ' Width and height keep their sign, so a drag up or left yields a negative size; a drag
        ' from (50,40) to (10,90) gives width -40 and height 50.
        NewCl.Rect = New System.Drawing.Rectangle(StartP.X, StartP.Y, EndP.X - StartP.X, EndP.Y - StartP.Y)
        NewCl.BackColor = IC.BackColor
        NewCl.ForeColor = IC.ForeColor
        NewCl.LineWidth = Me.linewidth.Value
        ' Colours and line width are set for every type; the text-bearing types also take the font
        ' from the font label and the caption from the text box.
        If Me.rectBut.Pushed Then
            NewCl.GraphType = VideoController.BrakePoint.GraphicItem.DrawType.Rectangle
        ElseIf Me.lineBut.Pushed Then
            NewCl.GraphType = VideoController.BrakePoint.GraphicItem.DrawType.Line
        ElseIf Me.circleBut.Pushed Then
            NewCl.GraphType = VideoController.BrakePoint.GraphicItem.DrawType.Ellipse
        ElseIf Me.textBut.Pushed Then
            NewCl.GraphType = VideoController.BrakePoint.GraphicItem.DrawType.Text
            NewCl.Font = Me.fontlabel.Font
            NewCl.Text = Me.lblText.Text
        ElseIf Me.optionBut.Pushed Then
            NewCl.GraphType = VideoController.BrakePoint.GraphicItem.DrawType.RadioButton
            NewCl.Font = Me.fontlabel.Font
            NewCl.Text = Me.lblText.Text
        ElseIf Me.textboxBut.Pushed Then
            NewCl.GraphType = VideoController.BrakePoint.GraphicItem.DrawType.TextBox
            NewCl.Font = Me.fontlabel.Font
            NewCl.Text = Me.lblText.Text
        ElseIf Me.buttonBut.Pushed Then
            NewCl.GraphType = VideoController.BrakePoint.GraphicItem.DrawType.Button
            NewCl.Font = Me.fontlabel.Font
            NewCl.Text = Me.lblText.Text
        ElseIf Me.areaBut.Pushed Then
            NewCl.GraphType = VideoController.BrakePoint.GraphicItem.DrawType.ClickArea
        ElseIf Me.checkBut.Pushed Then
            NewCl.GraphType = VideoController.BrakePoint.GraphicItem.DrawType.CheckBox
            NewCl.Font = Me.fontlabel.Font
            NewCl.Text = Me.lblText.Text
        End If
        ' The item is then repainted at once so it shows without waiting for the next message loop
        ' pass.
        IC.CurrentBrakePoint.AddGraphicItem(NewCl)
        Me.SelfPaintedControl1.Invalidate()
        Me.SelfPaintedControl1.Update()
    End Sub

    ''' <summary>
    ''' Draws the overlay in three layers: the paused frame, the breakpoint's items, then the dashed
    ''' rubber band of a drag in progress.
    ''' </summary>
    Private Sub SelfPaintedControl1_PaintBack(ByVal s As Object, ByVal pevent As System.Windows.Forms.PaintEventArgs) Handles SelfPaintedControl1.Paint

        If IC Is Nothing Then Exit Sub
        If Not IC.IsBrakePoint Then Exit Sub
        If Not IC.PausedPic Is Nothing Then
            ' Copies only the invalidated part of the paused frame at 1:1 scale, since the source
            ' rectangle and destination position are both taken from the clip.
            pevent.Graphics.DrawImage(IC.PausedPic, pevent.ClipRectangle.Left, pevent.ClipRectangle.Top, pevent.ClipRectangle, GraphicsUnit.Pixel)
        End If
        If Not IC.CurrentBrakePoint Is Nothing Then
            IC.CurrentBrakePoint.DoPaint(pevent.Graphics, Me.SelfPaintedControl1)
        End If

        ' The corners are swapped per axis so B2 is top-left and B1 bottom-right; start (50,40)
        ' and end (10,90) swap only X and draw at (10,40) with size 40 by 50.
        If Not Me.StartPoint.Equals(EndPoint) Then
            Dim B1 As System.Drawing.Point = Me.EndPoint
            Dim B2 As System.Drawing.Point = Me.StartPoint
            If Me.EndPoint.X < Me.StartPoint.X Then
                Dim Temp As Integer = B2.X
                B2.X = B1.X
                B1.X = Temp
            End If
            If Me.EndPoint.Y < Me.StartPoint.Y Then
                Dim Temp As Integer = B2.Y
                B2.Y = B1.Y
                B1.Y = Temp
            End If
            Using SelPen As New Pen(SystemColors.Highlight)
                SelPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                pevent.Graphics.DrawRectangle(SelPen, B2.X, B2.Y, B1.X - B2.X, B1.Y - B2.Y)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Re-opens the dialog for the focus action already chosen, editing the existing action object
    ''' in place so earlier values are kept; it expects FocusEvent to be set by the combo handler.
    ''' </summary>
    Private Sub selBut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles selBut.Click
        If Me.selCombo.SelectedItem Is Nothing Then Exit Sub
        If Me.CurrentGraphicItem Is Nothing Then
            MsgBox("Sie müssen ein Element auswählen, um seine Eregnisse zu bearbeiten.", MsgBoxStyle.OKOnly, "Kein Element ausgewählt")
            Exit Sub
        End If
        ' Continuing the video needs no settings, so that entry has no case here and the button
        ' does nothing for it.
        Select Case Me.selCombo.SelectedItem.ToString
            Case "(Keine Aktion)"
                CurrentGraphicItem.FocusEvent = Nothing
            Case "Ballon zeigen"
                CurrentGraphicItem.FocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ShowBalloon
                evnShowMessage.ShowAndReturn(CurrentGraphicItem.FocusEvent)
            Case "Überprüfung"
                CurrentGraphicItem.FocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.Control
                evnCheckForm.ShowAndReturn(Troot, CurrentGraphicItem.FocusEvent, Me.IC.CurrentBrakePoint)
            Case "Gehe zu Lektion"
                CurrentGraphicItem.FocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetUnit
                evnMoveOn.ShowAndReturn(Troot, CurrentGraphicItem.FocusEvent)
            Case "Assistententext setzen"
                CurrentGraphicItem.FocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetWizardText
                evnSetAssistant.ShowAndReturn(CurrentGraphicItem.FocusEvent)
        End Select
    End Sub

    ''' <summary>
    ''' Picking an entry replaces the item's focus action with a new one of that type, clears its
    ''' text fields and opens the matching settings dialog.
    ''' </summary>
    Private Sub selCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles selCombo.SelectedIndexChanged
        ' Ignored while IC_SelectionChanged is filling the combo, otherwise loading a selection
        ' would wipe its actions and open dialogs.
        If Me.Internal Then Exit Sub
        ' A disabled event button marks a tool without events, so changes are ignored then.
        If Not Me.selBut.Enabled Then Exit Sub
        If Me.CurrentGraphicItem Is Nothing Then
            MsgBox("Sie müssen ein Element auswählen, um seine Ereignisse zu bearbeiten.", MsgBoxStyle.OKOnly, "Kein Element ausgewählt")
            Exit Sub
        End If

        If Me.selCombo.SelectedItem Is Nothing Then
            CurrentGraphicItem.FocusEvent = Nothing
            Exit Sub
        End If

        Select Case Me.selCombo.SelectedItem.ToString
            Case "(Keine Aktion)"
                CurrentGraphicItem.FocusEvent = Nothing
            Case "Ballon zeigen"
                ' A new Action is created for every pick, so switching types discards the settings
                ' entered for the previous type.
                CurrentGraphicItem.FocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.FocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ShowBalloon
                CurrentGraphicItem.FocusEvent.WizardOrBalloonOrMessageText = ""
                evnShowMessage.ShowAndReturn(CurrentGraphicItem.FocusEvent)
            Case "Überprüfung"
                CurrentGraphicItem.FocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.FocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.Control
                evnCheckForm.ShowAndReturn(Troot, CurrentGraphicItem.FocusEvent, Me.IC.CurrentBrakePoint)
            Case "Gehe zu Lektion"
                CurrentGraphicItem.FocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.FocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetUnit
                CurrentGraphicItem.FocusEvent.UnitToGoTo = ""
                evnMoveOn.ShowAndReturn(Troot, CurrentGraphicItem.FocusEvent)
            Case "Assistententext setzen"
                CurrentGraphicItem.FocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.FocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetWizardText
                CurrentGraphicItem.FocusEvent.WizardOrBalloonOrMessageText = ""
                evnSetAssistant.ShowAndReturn(CurrentGraphicItem.FocusEvent)
            ' Continuing the video needs no parameters, so no dialog is shown.
            Case "Video fortsetzen"
                CurrentGraphicItem.FocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.FocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ContinueVideo
        End Select
    End Sub

    ''' <summary>
    ''' The font label holds the font for new items; a chosen font is also applied to the selected
    ''' item and redrawn.
    ''' </summary>
    Private Sub fontBut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles fontBut.Click
        Me.FontDialog1.Font = Me.fontlabel.Font
        If Me.FontDialog1.ShowDialog = DialogResult.OK Then
            Me.fontlabel.Font = Me.FontDialog1.Font
            Me.fontlabel.Text = Me.FontDialog1.Font.Name
            If Not IC.CurrentBrakePoint Is Nothing AndAlso Not IC.CurrentBrakePoint.CurrentSelection Is Nothing Then
                IC.CurrentBrakePoint.CurrentSelection.Font = Me.fontlabel.Font
                Me.SelfPaintedControl1.Invalidate()
                Me.SelfPaintedControl1.Update()
            End If
        End If
    End Sub

    ''' <summary>
    ''' In delete mode the item under the click is removed; in select mode, or whenever the overlay
    ''' shows the default cursor, the item under the click is selected.
    ''' </summary>
    Private Sub SelfPaintedControl1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SelfPaintedControl1.MouseDown
        If IC.IsBrakePoint AndAlso Me.delBut.Pushed Then
            IC.CurrentBrakePoint.DeletePoint(e.X, e.Y)
        ElseIf (IC.IsBrakePoint AndAlso mousebut.Pushed) _
            OrElse Me.SelfPaintedControl1.Cursor Is Cursors.Default Then
            IC.CurrentBrakePoint.SelectPoint(e.X, e.Y)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Syncs the editors with the controller's new selection and switches the toolbar to the
    ''' matching tool, or deletes the item when delete mode is on and it is an interactive type.
    ''' </summary>
    Private Sub IC_SelectionChanged() Handles IC.SelectionChanged
        ' The caption box may still hold unvalidated text for the previous item, so it is saved
        ' into that item before the box is overwritten.
        If Not CurrentGraphicItem Is Nothing Then
            CurrentGraphicItem.Text = Me.lblText.Text
        End If
        If Not IC.CurrentBrakePoint.CurrentSelection Is Nothing Then
            With IC.CurrentBrakePoint.CurrentSelection
                Select Case .GraphType
                    Case VideoController.BrakePoint.GraphicItem.DrawType.Button
                        If Me.delBut.Pushed Then
                            ' Deletion reuses the point-based delete at the item's centre; Rect
                            ' (20,30,100,40) gives (70,50). Exiting here leaves CurrentGraphicItem
                            ' unchanged.
                            IC.CurrentBrakePoint.DeletePoint(.Rect.Left + .Rect.Width \ 2, .Rect.Top + .Rect.Height \ 2)
                            Me.SelfPaintedControl1.Invalidate()
                            Me.SelfPaintedControl1.Update()
                            Exit Sub
                        End If
                        ' Passing Nothing as sender updates only the pushed tool and enabled
                        ' editors, keeping cursor and drawing permission as they are.
                        ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.buttonBut))
                    Case VideoController.BrakePoint.GraphicItem.DrawType.CheckBox
                        If Me.delBut.Pushed Then
                            IC.CurrentBrakePoint.DeletePoint(.Rect.Left + .Rect.Width \ 2, .Rect.Top + .Rect.Height \ 2)
                            Me.SelfPaintedControl1.Invalidate()
                            Me.SelfPaintedControl1.Update()
                            Exit Sub
                        End If
                        ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.checkBut))

                    Case VideoController.BrakePoint.GraphicItem.DrawType.ClickArea
                        ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.areaBut))

                    Case VideoController.BrakePoint.GraphicItem.DrawType.Ellipse
                        ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.circleBut))

                    Case VideoController.BrakePoint.GraphicItem.DrawType.Line
                        ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.lineBut))
                    Case VideoController.BrakePoint.GraphicItem.DrawType.RadioButton
                        If Me.delBut.Pushed Then
                            IC.CurrentBrakePoint.DeletePoint(.Rect.Left + .Rect.Width \ 2, .Rect.Top + .Rect.Height \ 2)
                            Me.SelfPaintedControl1.Invalidate()
                            Me.SelfPaintedControl1.Update()
                            Exit Sub
                        End If
                        ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.optionBut))
                    Case VideoController.BrakePoint.GraphicItem.DrawType.Rectangle
                        ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.rectBut))
                    Case VideoController.BrakePoint.GraphicItem.DrawType.Text
                        ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.textBut))
                    Case VideoController.BrakePoint.GraphicItem.DrawType.TextBox
                        If Me.delBut.Pushed Then
                            IC.CurrentBrakePoint.DeletePoint(.Rect.Left + .Rect.Width \ 2, .Rect.Top + .Rect.Height \ 2)
                            Me.SelfPaintedControl1.Invalidate()
                            Me.SelfPaintedControl1.Update()
                            Exit Sub
                        End If
                        ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.textboxBut))
                End Select

                ' Only a set font replaces the font label, so items without a font keep the last
                ' one shown.
                If Not .Font Is Nothing Then
                    Me.fontlabel.Font = .Font
                End If
                Me.backgroundCol.BackColor = .BackColor
                foregroundCol.BackColor = .ForeColor
                lblText.Text = .Text
                ' Setting the value raises linewidth_ValueChanged, which writes the same width
                ' back to the selection.
                Me.linewidth.Value = .LineWidth


                ' Index 0 means no action; other indices come from GetRightNumber, and the guard
                ' flag keeps the combo handlers from acting on these assignments.
                Internal = True
                If Not .ClickEvent Is Nothing Then
                    clickCbo.SelectedIndex = GetRightNumber(.ClickEvent.ActionType)
                Else
                    clickCbo.SelectedIndex = 0
                End If

                If Not .UnFocusEvent Is Nothing Then
                    deselCombo.SelectedIndex = GetRightNumber(.UnFocusEvent.ActionType)
                Else
                    deselCombo.SelectedIndex = 0
                End If
                If Not .FocusEvent Is Nothing Then
                    selCombo.SelectedIndex = GetRightNumber(.FocusEvent.ActionType)
                Else
                    selCombo.SelectedIndex = 0
                End If
                Internal = False
            End With
        Else
            ' With nothing selected the caption shows a dash and the tool returns to select mode
            ' unless delete mode is on.
            lblText.Text = "-"
            If Not Me.delBut.Pushed Then
                ToolBar1_ButtonClick(Nothing, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.mousebut))
            End If
        End If
        Me.SelfPaintedControl1.Invalidate()
        Me.SelfPaintedControl1.Update()
        ' Stored last so the next call writes the caption back into this item.
        CurrentGraphicItem = IC.CurrentBrakePoint.CurrentSelection
    End Sub
    ''' <summary>
    ''' Maps an action type to its combo index; the numbers must match the order of the combo
    ''' entries. Types not listed fall through and return 0, which selects the no-action entry.
    ''' </summary>
    Public Function GetRightNumber(ByVal u As VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum) As Integer
        Select Case u
            Case VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ContinueVideo
                Return 5
            Case VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ShowBalloon
                Return 1
            Case VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.Control
                Return 2
            Case VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetUnit
                Return 3
            Case VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetWizardText
                Return 4
        End Select

    End Function

    ''' <summary>
    ''' Same rules as the focus combo, applied to the action run when the item loses focus.
    ''' </summary>
    Private Sub deselCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles deselCombo.SelectedIndexChanged
        If Me.Internal Then Exit Sub
        If Not Me.deselBut.Enabled Then Exit Sub
        If Me.CurrentGraphicItem Is Nothing Then
            MsgBox("Sie müssen ein Element auswählen, um seine Ereignisse zu bearbeiten.", MsgBoxStyle.OKOnly, "Kein Element ausgewählt")
            Exit Sub
        End If

        If Me.deselCombo.SelectedItem Is Nothing Then
            CurrentGraphicItem.UnFocusEvent = Nothing
            Exit Sub
        End If

        Select Case Me.deselCombo.SelectedItem.ToString
            Case "(Keine Aktion)"
                CurrentGraphicItem.UnFocusEvent = Nothing
            Case "Ballon zeigen"
                CurrentGraphicItem.UnFocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.UnFocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ShowBalloon
                CurrentGraphicItem.UnFocusEvent.WizardOrBalloonOrMessageText = ""
                evnShowMessage.ShowAndReturn(CurrentGraphicItem.UnFocusEvent)
            Case "Überprüfung"
                CurrentGraphicItem.UnFocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.UnFocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.Control
                evnCheckForm.ShowAndReturn(Troot, CurrentGraphicItem.UnFocusEvent, Me.IC.CurrentBrakePoint)
            Case "Gehe zu Lektion"
                CurrentGraphicItem.UnFocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.UnFocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetUnit
                CurrentGraphicItem.UnFocusEvent.UnitToGoTo = ""
                evnMoveOn.ShowAndReturn(Troot, CurrentGraphicItem.UnFocusEvent)
            Case "Assistententext setzen"
                CurrentGraphicItem.UnFocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.UnFocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetWizardText
                CurrentGraphicItem.UnFocusEvent.WizardOrBalloonOrMessageText = ""
                evnSetAssistant.ShowAndReturn(CurrentGraphicItem.UnFocusEvent)
            Case "Video fortsetzen"
                CurrentGraphicItem.UnFocusEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.UnFocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ContinueVideo
        End Select
    End Sub

    ''' <summary>
    ''' Same rules as the focus combo, applied to the action run when the item is clicked.
    ''' </summary>
    Private Sub clickCbo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles clickCbo.SelectedIndexChanged
        If Me.Internal Then Exit Sub
        If Not Me.clickBut.Enabled Then Exit Sub
        If Me.CurrentGraphicItem Is Nothing Then
            MsgBox("Sie müssen ein Element auswählen, um seine Ereignisse zu bearbeiten.", MsgBoxStyle.OKOnly, "Kein Element ausgewählt")
            Exit Sub
        End If

        If Me.clickCbo.SelectedItem Is Nothing Then
            CurrentGraphicItem.ClickEvent = Nothing
            Exit Sub
        End If

        Select Case Me.clickCbo.SelectedItem.ToString
            Case "(Keine Aktion)"
                CurrentGraphicItem.ClickEvent = Nothing
            Case "Ballon zeigen"
                CurrentGraphicItem.ClickEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.ClickEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ShowBalloon
                CurrentGraphicItem.ClickEvent.WizardOrBalloonOrMessageText = ""
                evnShowMessage.ShowAndReturn(CurrentGraphicItem.ClickEvent)
            Case "Überprüfung"
                CurrentGraphicItem.ClickEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.ClickEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.Control
                evnCheckForm.ShowAndReturn(Troot, CurrentGraphicItem.ClickEvent, Me.IC.CurrentBrakePoint)
            Case "Gehe zu Lektion"
                CurrentGraphicItem.ClickEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.ClickEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetUnit
                CurrentGraphicItem.ClickEvent.UnitToGoTo = ""
                evnMoveOn.ShowAndReturn(Troot, CurrentGraphicItem.ClickEvent)
            Case "Assistententext setzen"
                CurrentGraphicItem.ClickEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.ClickEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetWizardText
                CurrentGraphicItem.ClickEvent.WizardOrBalloonOrMessageText = ""
                evnSetAssistant.ShowAndReturn(CurrentGraphicItem.ClickEvent)
            Case "Video fortsetzen"
                CurrentGraphicItem.ClickEvent = New VideoController.BrakePoint.GraphicItem.Action
                CurrentGraphicItem.ClickEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ContinueVideo

        End Select
    End Sub

    ''' <summary>
    ''' Re-opens the settings dialog for the existing unfocus action, editing it in place; it
    ''' expects UnFocusEvent to be set by the combo handler.
    ''' </summary>
    Private Sub deselBut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles deselBut.Click
        If Me.deselCombo.SelectedItem Is Nothing Then Exit Sub
        If Me.CurrentGraphicItem Is Nothing Then
            MsgBox("Sie müssen ein Element auswählen, um seine Eregnisse zu bearbeiten.", MsgBoxStyle.OKOnly, "Kein Element ausgewählt")
            Exit Sub
        End If
        Select Case Me.deselCombo.SelectedItem.ToString
            Case "(Keine Aktion)"
                CurrentGraphicItem.UnFocusEvent = Nothing
            Case "Ballon zeigen"
                CurrentGraphicItem.UnFocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ShowBalloon
                evnShowMessage.ShowAndReturn(CurrentGraphicItem.UnFocusEvent)
            Case "Überprüfung"
                CurrentGraphicItem.UnFocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.Control
                evnCheckForm.ShowAndReturn(Troot, CurrentGraphicItem.UnFocusEvent, Me.IC.CurrentBrakePoint)
            Case "Gehe zu Lektion"
                CurrentGraphicItem.UnFocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetUnit
                evnMoveOn.ShowAndReturn(Troot, CurrentGraphicItem.UnFocusEvent)
            Case "Assistententext setzen"
                CurrentGraphicItem.UnFocusEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetWizardText
                evnSetAssistant.ShowAndReturn(CurrentGraphicItem.UnFocusEvent)
        End Select
    End Sub

    ''' <summary>
    ''' Re-opens the settings dialog for the existing click action, editing it in place; it expects
    ''' ClickEvent to be set by the combo handler.
    ''' </summary>
    Private Sub clickBut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles clickBut.Click
        If Me.clickCbo.SelectedItem Is Nothing Then Exit Sub
        If Me.CurrentGraphicItem Is Nothing Then
            MsgBox("Sie müssen ein Element auswählen, um seine Eregnisse zu bearbeiten.", MsgBoxStyle.OKOnly, "Kein Element ausgewählt")
            Exit Sub
        End If
        Select Case Me.clickCbo.SelectedItem.ToString
            Case "(Keine Aktion)"
                CurrentGraphicItem.ClickEvent = Nothing
            Case "Ballon zeigen"
                CurrentGraphicItem.ClickEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.ShowBalloon
                evnShowMessage.ShowAndReturn(CurrentGraphicItem.ClickEvent)
            Case "Überprüfung"
                CurrentGraphicItem.ClickEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.Control
                evnCheckForm.ShowAndReturn(Troot, CurrentGraphicItem.ClickEvent, Me.IC.CurrentBrakePoint)
            Case "Gehe zu Lektion"
                CurrentGraphicItem.ClickEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetUnit
                evnMoveOn.ShowAndReturn(Troot, CurrentGraphicItem.ClickEvent)
            Case "Assistententext setzen"
                CurrentGraphicItem.ClickEvent.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetWizardText
                evnSetAssistant.ShowAndReturn(CurrentGraphicItem.ClickEvent)
        End Select
    End Sub


    ''' <summary>
    ''' Applies the spinner value to the selected item; with no breakpoint or selection the value
    ''' only serves new items.
    ''' </summary>
    Private Sub linewidth_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles linewidth.ValueChanged
        If IC.CurrentBrakePoint Is Nothing OrElse IC.CurrentBrakePoint.CurrentSelection Is Nothing Then Exit Sub
        IC.CurrentBrakePoint.CurrentSelection.LineWidth = Me.linewidth.Value
        Me.SelfPaintedControl1.Invalidate()
        Me.SelfPaintedControl1.Update()
    End Sub

    ''' <summary>
    ''' Handles the recording, playback, file and view buttons of the second toolbar.
    ''' </summary>
    Private Sub ToolBar2_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar2.ButtonClick
        If e.Button Is Me.RecBut Then
            ' The start dialog supplies the hide option, overwrite flag and the start and stop
            ' delays in seconds.
            Dim R As New frmStartRecorder
            If R.ShowDialog = DialogResult.OK Then
                If R.HideBeforeRecord Then
                    NotifyIcon1.Visible = True
                    MsgBox("Sie haben gewählt, dass die Software während der Aufnahme verborgen bleiben soll. In der Taskbar ist neben der Uhr ein Symbol (roter Punkt). " & _
                    "Wenn Sie auf dieses Symbol raufklicken wird die Aufnahme beendet und die Software wieder angezeigt.", MsgBoxStyle.Information, "Software wird verborgen")
                    DontExit = True
                    Me.Connection2.SoftwareVisible = False
                    Me.MainForm.FindForm.Hide()
                End If
                ' A new recording is appended only when overwrite was not chosen and the canvas is
                ' already screen-sized, which holds for a fresh recorder or one recorded on this
                ' screen size; otherwise the recording is cleared.
                If Not R.OverWriteRecord AndAlso Me.PictureBox1.Size.Equals(Screen.FromControl(Me).Bounds.Size) Then
                    Me.IC.SetLast()
                Else
                    Me.IC.ClearRecording()
                End If

                ' The canvas is then made screen-sized for the new capture.
                Me.PictureBox1.Size = New Size(Screen.FromControl(Me).Bounds.Width, Screen.FromControl(Me).Bounds.Height)
                Me.SelfPaintedControl1.Size = Me.PictureBox1.Size

                If R.TimerStop Then
                    ' The stop delay counts from the same moment as the start delay; start 5 and
                    ' stop 30 seconds give 35000 ms.
                    Timerstop.Interval = R.TimerStartTimeOut * 1000 + R.TimerStopTimeOut * 1000
                    Timerstop.Start()
                End If

                ' With a start delay the buttons are set by hand, because the Recording event
                ' fires only once StartNow calls Record.
                If R.TimerStart Then
                    Me.RecBut.Enabled = False
                    Me.StopBut.Enabled = True

                    Timerstart.Interval = R.TimerStartTimeOut * 1000
                    Timerstart.Start()
                Else
                    Me.IC.Record()
                End If
            End If


        ElseIf e.Button Is Me.StopBut Then
            If Not IC Is Nothing Then
                Me.IC.Stop()
            End If
            ' Pending start and stop timers are cancelled too, so a delayed recording cannot begin
            ' after stop was pressed.
            Timerstart.Stop()
            Timerstop.Stop()

        ElseIf e.Button Is Me.PlayBut Then

            If Not IC Is Nothing Then

                Me.IC.Play(Me.PictureBox1)

            End If

        ElseIf e.Button Is Me.InsertBut Then
            If Not IC Is Nothing Then
                ' Inserts a breakpoint at the current playback position; the button is only
                ' enabled while playing.
                IC.InsertBrakePoint()
            End If

        ElseIf e.Button Is Me.RemoveBut Then
            If Not IC Is Nothing Then
                ' Playback resumes right after removal, since removing is offered while playing or
                ' paused.
                IC.RemoveBrakePoint()
                IC.Play(Me.PictureBox1)
            End If

        ElseIf e.Button Is Me.PreviewBut Then
            ' A preview needs a consistent snapshot, so it is allowed only at a breakpoint or
            ' while fully stopped.
            If Me.IC.IsBrakePoint OrElse (Not Me.IC.IsPlaying AndAlso Not Me.IC.IsRecording) Then
                If MyPlayer Is Nothing OrElse MyPlayer.IsDisposed Then
                    ' The preview is a separate player built from GetSaveData, so it shows the
                    ' state at this moment; later edits need the preview reopened.
                    MyPlayer = New Videoeditor(Me.Troot, Me.Connection2, Me.Connection, True, Me.GetSaveData, True)
                    MyPlayer.StartPosition = FormStartPosition.CenterScreen
                    MyPlayer.MainForm.Dock = DockStyle.Fill
                    MyPlayer.Show()
                    MyPlayer.DoPlay()
                Else
                    MsgBox("Die Vorschau ist bereits geöffnet. Um sie zu aktualisieren müssen Sie die Vorschau schließen und erneut öffnen.", MsgBoxStyle.Exclamation, "Vorschau aktiv")
                End If
            Else
                MsgBox("Sie können die Vorschau nur bei einem Haltepunkt starten oder wenn die Wiedergabe/Aufnahme gestoppt ist.", MsgBoxStyle.Information, "Hinweis")
            End If
        ElseIf e.Button Is Me.PlaySlow Then
            ' Slow and fast are exclusive: turning slow on turns fast off.
            If e.Button.Pushed Then
                Me.FastPlayBut.Pushed = False
                Me.IC.PlayFast = False
            End If
            Me.IC.PlaySlow = e.Button.Pushed
        ElseIf e.Button Is Me.FastPlayBut Then
            If e.Button.Pushed Then
                PlaySlow.Pushed = False
                IC.PlaySlow = False
            End If
            ' Slow is always set to the opposite of fast: fast on turns slow off, and fast off
            ' turns slow on.
            PlaySlow.Pushed = Not e.Button.Pushed
            IC.PlaySlow = PlaySlow.Pushed
            Me.IC.PlayFast = e.Button.Pushed


        ElseIf e.Button Is Me.FullscreenBut Then

            ' Full screen removes the border and maximises; leaving it restores a fixed tool
            ' window at normal size.
            If Me.FullscreenBut.Pushed Then
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
                Me.WindowState = FormWindowState.Normal
            End If

        ElseIf e.Button Is Me.OpenBut Then
            Me.OpenFileDialog1.CheckFileExists = True
            Me.OpenFileDialog1.CheckPathExists = True
            Me.OpenFileDialog1.DefaultExt = "*.mpc"
            Me.OpenFileDialog1.Filter = "CommLearning Videos (*.mpc)|*.mpc"
            If Me.OpenFileDialog1.ShowDialog = DialogResult.OK Then
                Dim TheData() As Byte
                Try
                    ' The whole file is read into one buffer; any read error, including a file too
                    ' large for an Integer length, shows an error and aborts.
                    Using FS As New System.IO.FileStream(Me.OpenFileDialog1.FileName, IO.FileMode.Open, IO.FileAccess.Read)
                    With FS
                        ReDim TheData(CInt(.Length - 1))
                        .Read(TheData, 0, TheData.Length)
                        .Flush()
                        .Close()
                    End With
                    End Using
                Catch
                    MsgBox("Fehler beim Einlesen der Datei.", MsgBoxStyle.Exclamation, "Fehler beim Einlesen")
                    Exit Sub
                End Try

                Dim UsedLen As Integer
                Dim RestData() As Byte
                Try
                    ' Parses the saved layout: the prefix gives the restorable length n, bytes 4
                    ' to n + 3 hold that block and raw data starts at n + 4.
                    UsedLen = BitConverter.ToInt32(TheData, 0)
                    ReDim RestData(UsedLen - 1)
                    Array.Copy(TheData, 4, RestData, 0, UsedLen)
                    IC.Stop()

                    ' The old controller was stopped first; assigning the new one moves all event
                    ' handlers to it, and the window and surfaces are resized to its frame size.
                    IC = VideoController.FromRestorable(RestData)
                    IC.SetData(TheData, 4 + UsedLen)
                    Dim MyRectSize As Size = IC.RectSize

                    Me.ClientSize = MyRectSize
                    If IsPlayer Then
                        Me.MaximumSize = Me.Size
                    End If
                    Me.PictureBox1.Size = MyRectSize
                    Me.SelfPaintedControl1.Size = MyRectSize
                Catch
                    ' Any failure in parsing, such as a short file or a bad prefix, is reported as
                    ' an invalid file.
                    MsgBox("Sie haben eine ungültige Datei ausgewählt.", MsgBoxStyle.Exclamation, "Ungültige Datei")
                End Try
            End If

        ElseIf e.Button Is Me.SaveBut Then
            ' Saving is refused during playback or recording, for the same consistency reason as
            ' the preview.
            If Me.IC.IsBrakePoint OrElse (Not Me.IC.IsPlaying AndAlso Not Me.IC.IsRecording) Then
                Me.SaveFileDialog1.AddExtension = True
                Me.SaveFileDialog1.DefaultExt = "*.mpc"
                Me.SaveFileDialog1.Filter = "CommLearning Videos (*.mpc)|*.mpc"
                Me.SaveFileDialog1.CheckPathExists = True
                Me.SaveFileDialog1.FileName = "Unbenannt.mpc"
                If Me.SaveFileDialog1.ShowDialog = DialogResult.OK Then
                    Try
                    Using FS As New System.IO.FileStream(Me.SaveFileDialog1.FileName, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                    With FS
                        Dim RestData() As Byte = Me.IC.GetRestorable
                        Dim RawData() As Byte = Me.IC.GetData
                        ' OpenOrCreate does not truncate, so the length is set explicitly;
                        ' otherwise bytes from an older, longer file would remain after the new
                        ' data.
                        .SetLength(4 + RestData.Length + RawData.Length)
                        .Seek(0, IO.SeekOrigin.Begin)
                        ' Writes the same prefix layout as GetSaveData, so files open through the
                        ' open button and data can feed the constructor.
                        .Write(BitConverter.GetBytes(RestData.Length), 0, 4)
                        .Write(RestData, 0, RestData.Length)
                        .Write(RawData, 0, RawData.Length)
                        .Flush()
                        .Close()
                    End With
                    End Using
                    Catch
                        MsgBox("Fehler beim Speichern der Datei.", MsgBoxStyle.Exclamation, "Fehler beim Speichern")
                    End Try
                End If
            Else
                MsgBox("Bitte stoppen Sie die Wiedergabe, bevor Sie das Video speichern.", MsgBoxStyle.Exclamation, "Speichern während Wiedergabe oder Aufnahme unmöglich ")
            End If

        ElseIf e.Button Is Me.RealSaveBut Then
            ' A player has no host to save to, so the save event is raised only by an editor.
            If Me.IsPlayer Then Exit Sub
            RaiseEvent DoSave()
        End If
    End Sub


    ''' <summary>
    ''' Keeps the splitter from being dragged left of 324 pixels before the right edge; at a width
    ''' of 1024 the smallest position is 700.
    ''' </summary>
    Private Sub Splitter1_SplitterMoving(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles Splitter1.SplitterMoving
        If e.SplitX < (Me.ClientSize.Width - 324) Then e.SplitX = Me.ClientSize.Width - 324
    End Sub

    ''' <summary>
    ''' A go-to-unit action hands the unit name to the connection and then disposes this window.
    ''' </summary>
    Private Sub IC_ChangeUnit(ByVal UnitString As String) Handles IC.ChangeUnit
        Me.Connection.ChangeUnit(UnitString)
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' A continue action resumes playback into the picture box.
    ''' </summary>
    Private Sub IC_ContinueVideo() Handles IC.ContinueVideo
        IC.Play(Me.PictureBox1)
    End Sub

    ''' <summary>
    ''' Shows the balloon text in a modal balloon next to the item and disposes the balloon and its
    ''' temporary host once it is closed.
    ''' </summary>
    Private Sub IC_ShowBalloon(ByVal G As VideoController.BrakePoint.GraphicItem, ByVal Text As String) Handles IC.ShowBalloon
        ' The balloon is placed 10 pixels left of and 67 pixels above the item's top-left corner;
        ' Left 100 and Top 200 give (90,133) before conversion to screen coordinates.
        Dim Ptn As Point = New Point(G.Rect.Left - 10, G.Rect.Top - 67)
        Dim PR As Point = Me.SelfPaintedControl1.PointToScreen(Ptn)
        Dim LB As New Label
        LB.Text = Text

        Dim DC As New Docking.DockChild
        DC.MainForm.Controls.Add(LB)
        LB.Dock = DockStyle.Fill
        Dim NewBalloon As New GUIExtensions.Balloon(DC, "Info")
        NewBalloon.SetPosition(PR)
        NewBalloon.ShowDialog()
        NewBalloon.Dispose()
        DC.Dispose()
    End Sub

    ''' <summary>
    ''' Looks up the overlay child control for an item name: the index is the text before the first
    ''' space, and the type is the text between the first "(" and the first comma, so "3 (CheckBox,
    ''' x)" yields 3 and CheckBox.
    ''' </summary>
    Private Sub IC_GetControl(ByRef Cont As System.Windows.Forms.Control, ByVal Name As String) Handles IC.GetControl
        Dim Index As Integer = Integer.Parse(Split(Name, " ")(0))
        Dim Type As VideoController.BrakePoint.GraphicItem.DrawType = _
            [Enum].Parse(GetType(VideoController.BrakePoint.GraphicItem.DrawType), Split(Split(Name, ",")(0), "(")(1))
        Dim C As Control
        For Each C In Me.SelfPaintedControl1.Controls
            Select Case Type
                Case VideoController.BrakePoint.GraphicItem.DrawType.CheckBox
                    ' Only check boxes, radio buttons and text boxes are matched, by a child
                    ' control name that must parse as an integer equal to the index.
                    If Integer.Parse(C.Name, System.Globalization.NumberFormatInfo.InvariantInfo) = Index Then Cont = C : Exit Sub
                Case VideoController.BrakePoint.GraphicItem.DrawType.RadioButton
                    If Integer.Parse(C.Name, System.Globalization.NumberFormatInfo.InvariantInfo) = Index Then Cont = C : Exit Sub
                Case VideoController.BrakePoint.GraphicItem.DrawType.TextBox
                    If Integer.Parse(C.Name, System.Globalization.NumberFormatInfo.InvariantInfo) = Index Then Cont = C : Exit Sub
            End Select
        Next
        ' No matching control, or another item type, returns Nothing through the ByRef argument.
        Cont = Nothing

    End Sub

    ''' <summary>
    ''' Hiding runs the same checks and save prompt as closing, and cancelling there also cancels
    ''' the hide.
    ''' </summary>
    Private Sub Videoeditor_Hiding(ByRef CancelHide As Boolean) Handles MyBase.Hiding
        Dim MyArgs As New System.ComponentModel.CancelEventArgs
        Videoeditor_Closing(Me, MyArgs)
        CancelHide = MyArgs.Cancel
    End Sub

    ''' <summary>
    ''' Decides whether the window may close: a player always closes, an editor stays open during
    ''' recording and otherwise asks whether to save.
    ''' </summary>
    Private Sub Videoeditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' IsClosing is set before Stop so the Stopped handler does not call Close again.
        If Me.IsPlayer Then Me.IsClosing = True : Me.IC.Stop() : Exit Sub
        ' A hidden or running recording must end first, otherwise the window would disappear with
        ' recording still in progress.
        If Me.DontExit OrElse ((Not Me.IC Is Nothing) AndAlso Me.IC.IsRecording) Then
            e.Cancel = True
            Exit Sub
        End If

        ' IIf returns Object, hence the conversion before the Question flag is combined in;
        ' DontAskCancel removes the Cancel choice.
        Dim Result As MsgBoxResult = MsgBox("Möchten Sie die Änderungen an der Bildschirmsequenz speichern?", CType(IIf(Me.DontAskCancel, MsgBoxStyle.YesNo, MsgBoxStyle.YesNoCancel), MsgBoxStyle) Or MsgBoxStyle.Question, "Video speichern vor dem Schließen?")
        e.Cancel = Result = MsgBoxResult.Cancel
        ' On cancel the window stays open and the next prompt offers Cancel again.
        If e.Cancel Then Me.DontAskCancel = False : Exit Sub
        If Result = MsgBoxResult.Yes Then
            RaiseEvent DoSave()
        End If

        ' The controller is stopped on every close that goes ahead, whether the user saved or not.
        Me.IC.Stop()

    End Sub

    ''' <summary>
    ''' The base handler runs first; for message number &amp;H11 the result is then always
    ''' overwritten with 1.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Msg = &H11 Then m.Result = New IntPtr(1)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.ShowTutorial()
    End Sub

    Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpControl2.Click
        Me.ShowTutorial()
    End Sub

    ''' <summary>
    ''' Opens the video help through the help plugin when the connection returns a plugin with help
    ''' loaded; otherwise it explains how to add it.
    ''' </summary>
    Private Sub ShowTutorial()

        Dim ThePlugin As CommLearningPlugin = Connection2.GetCLPlugin
        If Not ThePlugin Is Nothing AndAlso Not ThePlugin.HelpPlug Is Nothing Then
            ThePlugin.HelpPlug.ShowContent(ThePlugin.VideoEL)
        Else
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        End If
    End Sub

    ''' <summary>
    ''' Once hidden, the window is disposed, so a hidden editor cannot be shown again.
    ''' </summary>
    Private Sub Videoeditor_Hidden() Handles MyBase.Hidden
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Applies the caption to the selected item when the text box loses focus; IC_SelectionChanged
    ''' covers a selection change that comes before validation.
    ''' </summary>
    Private Sub lblText_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles lblText.Validated
        If IC.CurrentBrakePoint Is Nothing OrElse IC.CurrentBrakePoint.CurrentSelection Is Nothing Then Exit Sub
        IC.CurrentBrakePoint.CurrentSelection.Text = Me.lblText.Text
        Me.SelfPaintedControl1.Invalidate()
        Me.SelfPaintedControl1.Update()
    End Sub
End Class
End Namespace
