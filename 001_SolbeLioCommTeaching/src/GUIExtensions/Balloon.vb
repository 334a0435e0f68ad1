' Hosts a label, a docked child's form or a panel inside a speech-balloon shaped window whose tail
' points at a spot on screen. Each constructor fills InnerControl and sets Origin, the tail's x
' position. OnResize then cuts the window to the balloon outline, and the Paint handler draws the
' same outline and the bold title, so the two must change together. SetPosition moves the window
' so the tail tip lands on a given point. Mouse moves share the drag fields to move or resize the
' window by hand, and Closing blocks closing while CloseBut is hidden.
Namespace GUIExtensions

    Partial Public NotInheritable Class Balloon
        Inherits IconForm

        Public Sub New(ByVal text As String, ByVal Title As String)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' The form paints itself without double buffering, so the Paint handler below draws
            ' the outline and title.
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.DoubleBuffer, False)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

            Me.Text = Title
            Dim lab As New Label
            lab.Text = text

            lab.Font = New System.Drawing.Font(Font.FontFamily, 10, FontStyle.Regular, GraphicsUnit.Point)
            ' MinWidth is the lower bound for the mouse resize. Only this constructor sets it, so
            ' the other two keep 0.
            MinWidth = 128
            ' Puts the tail tip 36 pixels from the left edge, which leaves room for the 12-pixel
            ' half-width of its base.
            Origin = 36

            InnerControl.Controls.Add(lab)
            lab.Dock = DockStyle.Fill
        End Sub

        Public Sub New(ByVal InnerCont As SolbeLio.CommTeaching.Docking.DockChild, ByVal Title As String)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            Me.Text = Title
            Origin = 25
            ' Grows the balloon by the gap between the hosted form and the inner area, so the
            ' inner area ends up the form's size. For example, InnerControl 200 wide and MainForm
            ' 300 wide add 100 to Width.
            Width += (InnerCont.MainForm.Width - InnerControl.Width)
            Height += (InnerCont.MainForm.Height - InnerControl.Height)
            InnerControl.Controls.Add(InnerCont.MainForm)
            InnerCont.MainForm.Dock = DockStyle.Fill
        End Sub
        Public Sub New(ByVal InnerCont As System.Windows.Forms.Panel, ByVal Title As String)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.DoubleBuffer, False)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

            Me.Text = Title
            Origin = 25
            ' The panel is hosted again at the next use, so the balloon does not scale it (and its
            ' controls) to its font at every load.
            Me.AutoScale = False
            ' Same sizing as for a docked child: the balloon grows until InnerControl matches the
            ' panel, and only then is the panel docked to fill it.
            Width += (InnerCont.Width - InnerControl.Width)
            Height += (InnerCont.Height - InnerControl.Height)
            InnerControl.Controls.Add(InnerCont)
            InnerCont.Dock = DockStyle.Fill
        End Sub

        Private _CloseOnDeactivate As Boolean
        Public Property CloseOnDeactivate() As Boolean
            Get
                Return _CloseOnDeactivate
            End Get
            Set(ByVal Value As Boolean)
                _CloseOnDeactivate = Value
            End Set
        End Property
#Region "Drawing"
        ''' <summary>
        ''' EdgeSize is half the width of the tail's base. BalloonOffset is the tail's height, so
        ''' the body ends that many pixels above the bottom edge.
        ''' </summary>
        Const EdgeSize As Integer = 12
        Const BalloonOffset As Integer = 24
        Public Origin As Integer
        ''' <summary>
        ''' Where the tail sits; a negative Origin counts from the right edge.
        ''' </summary>
        Public Enum eAnchorPoint
            LeftBottom = 25
            RightBottom = -25
        End Enum
        Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
            Dim pth As New System.Drawing.Drawing2D.GraphicsPath
            ' This local copy resolves a negative Origin against the right edge; for example,
            ' Width 200 and Origin -25 put the tip at x 175.
            Dim Origin As Integer = If(Me.Origin < 0, Width + Me.Origin, Me.Origin)

            ' The outline runs clockwise: the top edge, a rounded top-right corner of radius 16,
            ' and the right side down to the body's bottom. Then comes the tail as a triangle with
            ' its tip on the bottom edge and a base 24 pixels wide.
            pth.StartFigure()
            pth.AddLine(0, 0, Me.Width - 17, 0)
            pth.AddArc(New Rectangle(Me.Width - 33, 0, 32, 32), 270, 90)
            pth.AddLine(Me.Width - 1, 14, Me.Width - 1, Me.Height - BalloonOffset)
            pth.AddLine(Origin + EdgeSize, Me.Height - BalloonOffset, Origin, Me.Height)
            pth.AddLine(Origin, Me.Height, Origin - EdgeSize, Me.Height - BalloonOffset)
            pth.AddLine(Origin - EdgeSize, Me.Height - BalloonOffset, EdgeSize, Me.Height - BalloonOffset)
            pth.AddLine(0, Me.Height - BalloonOffset, 0, 0)
            pth.CloseFigure()

            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias


            Using outlinePen As New System.Drawing.Pen(ControlPaint.Dark(Me.BackColor))
                e.Graphics.DrawPath(outlinePen, pth)
            End Using

            Using titleFont As New System.Drawing.Font(Me.Font, FontStyle.Bold), titleBrush As New SolidBrush(Me.ForeColor)
                e.Graphics.DrawString(Me.Text, titleFont, titleBrush, 8, 6)
            End Using
            pth.Dispose()

        End Sub

#End Region

        Public Sub SetPosition(ByVal PointOnScreen As System.Drawing.Point)
            SetPosition(PointOnScreen, 48)
        End Sub


        ''' <summary>
        ''' Places the window so the tail tip sits on PointOnScreen, with the left edge Origin
        ''' pixels left of it and the bottom edge on it. For example, point (500, 300), Origin 48
        ''' and Height 150 give Location (452, 150). Origin ends up positive, so a tail counted from
        ''' the right is replaced.
        ''' </summary>
        Public Sub SetPosition(ByVal PointOnScreen As System.Drawing.Point, ByVal BalloonOrigin As Integer)
            Origin = BalloonOrigin
            ' An Origin below 24 or past the width falls back to 24; for example, 10 becomes 24,
            ' and so does 300 on a 200-wide balloon.
            If Origin < BalloonOffset Then Origin = BalloonOffset
            If Origin > Me.Width Then Origin = BalloonOffset

            Dim Target As System.Drawing.Point
            Target = New System.Drawing.Point(PointOnScreen.X - Origin, PointOnScreen.Y - Me.Height)

            ' Subtracting a negative coordinate from itself clamps it to 0, so the window stays
            ' off the left and top screen edges. The tip then no longer sits on the point.
            If Target.X < 0 Then Target.X -= Target.X
            If Target.Y < 0 Then Target.Y -= Target.Y
            Me.Location = Target
        End Sub
        ''' <summary>
        ''' Corners combine these flags with Or. All (0) means no edge, which is a plain move.
        ''' </summary>
        Private Enum MoveEnum
            All = 0
            Up = 1
            Down = 2
            Left = 4
            Right = 8
        End Enum
#Region "Mouse move"
        ''' <summary>
        ''' Handles both hover and drag. It sorts the pointer into a zone, sets the matching cursor
        ''' and, while the left button is held, moves or resizes the window from the grab point.
        ''' </summary>
        Private Sub Balloon_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
            'getDirection
            Direction = MoveEnum.All
            ' The top 8 pixels are Up, and the band from Height-32 to Height-24, just above the
            ' tail, is Down. The 8 pixels at each side are Left or Right, and the corner checks
            ' below override these using the top and bottom 32 pixels. Everything else, the tail
            ' included, is All.
            If e.Y < 8 Then
                Direction = MoveEnum.Up
            ElseIf e.Y > Me.Height - 32 AndAlso e.Y < Me.Height - BalloonOffset Then
                Direction = MoveEnum.Down
            End If
            If e.X < 8 Then
                Direction = MoveEnum.Left
            ElseIf e.X > Me.Width - 8 Then
                Direction = MoveEnum.Right
            End If
            If e.X < 8 AndAlso e.Y < 32 Then
                Direction = MoveEnum.Up Or MoveEnum.Left
            End If
            If e.X > Me.Width - 8 AndAlso e.Y < 32 Then
                Direction = MoveEnum.Up Or MoveEnum.Right
            End If
            If e.X < 8 AndAlso e.Y > Me.Height - 32 Then
                Direction = MoveEnum.Down Or MoveEnum.Left
            End If
            If e.X > Me.Width - 8 AndAlso e.Y > Me.Height - 32 Then
                Direction = MoveEnum.Down Or MoveEnum.Right
            End If

            ' Until a drag starts, the cursor follows the zone under the pointer. During a drag it
            ' keeps the zone where the drag began.
            If Not Started Then
                ThisDirection = Direction
            End If

            Select Case ThisDirection
                Case MoveEnum.All
                    Me.Cursor = Cursors.SizeAll
                Case MoveEnum.Left, MoveEnum.Right
                    Me.Cursor = Cursors.SizeWE
                Case MoveEnum.Up Or MoveEnum.Left, MoveEnum.Down Or MoveEnum.Right
                    Me.Cursor = Cursors.SizeNWSE
                Case MoveEnum.Up, MoveEnum.Down
                    Me.Cursor = Cursors.SizeNS
                Case MoveEnum.Down Or MoveEnum.Left, MoveEnum.Up Or MoveEnum.Right
                    Me.Cursor = Cursors.SizeNESW
                Case Else
                    Me.Cursor = Cursors.Default
            End Select

            ' Startpoint is in client coordinates. When the left or top edge moves, the window
            ' moves under the pointer, so each event adds the step since Startpoint to the current
            ' bounds. When only the right or bottom edge moves, size is Orgsize plus the total
            ' offset; for example, Orgsize.Width 200, Startpoint.X 195 and e.X 215 give W 220.
            If e.Button = Windows.Forms.MouseButtons.Left And Started Then
                Dim T, H, W, L As Integer
                T = Me.Top
                W = Me.Width
                H = Me.Height
                L = Me.Left
                Select Case ThisDirection
                    Case MoveEnum.All
                        L -= (Startpoint.X - e.X)
                        T -= (Startpoint.Y - e.Y)
                    Case MoveEnum.Left
                        ' A change is applied only while the result stays above MinWidth, and
                        ' heights are checked against MinWidth too.
                        If W + Startpoint.X - e.X > MinWidth Then
                            L -= (Startpoint.X - e.X)
                            W += (Startpoint.X - e.X)
                        End If
                    Case MoveEnum.Right
                        If Orgsize.Width + e.X - Startpoint.X > MinWidth Then W = Orgsize.Width + e.X - Startpoint.X
                    Case MoveEnum.Down
                        If Orgsize.Height + e.Y - Startpoint.Y > MinWidth Then H = Orgsize.Height + e.Y - Startpoint.Y
                    Case MoveEnum.Up
                        If H + Startpoint.Y - e.Y > MinWidth Then
                            T -= (Startpoint.Y - e.Y)
                            H += (Startpoint.Y - e.Y)
                        End If
                    Case MoveEnum.Up Or MoveEnum.Left
                        If W + Startpoint.X - e.X > MinWidth Then
                            L -= (Startpoint.X - e.X)
                            W += (Startpoint.X - e.X)
                        End If
                        If H + Startpoint.Y - e.Y > MinWidth Then
                            T -= (Startpoint.Y - e.Y)
                            H += (Startpoint.Y - e.Y)
                        End If
                    Case MoveEnum.Down Or MoveEnum.Right
                        If Orgsize.Height + e.Y - Startpoint.Y > MinWidth Then H = Orgsize.Height + e.Y - Startpoint.Y
                        If Orgsize.Width + e.X - Startpoint.X > MinWidth Then W = Orgsize.Width + e.X - Startpoint.X
                    Case MoveEnum.Up Or MoveEnum.Right
                        If H + Startpoint.Y - e.Y > MinWidth Then
                            T -= (Startpoint.Y - e.Y)
                            H += (Startpoint.Y - e.Y)
                        End If
                        If Orgsize.Width + e.X - Startpoint.X > MinWidth Then W = Orgsize.Width + e.X - Startpoint.X
                    Case MoveEnum.Down Or MoveEnum.Left
                        If W + Startpoint.X - e.X > MinWidth Then
                            L -= (Startpoint.X - e.X)
                            W += (Startpoint.X - e.X)
                        End If
                        If Orgsize.Height + e.Y - Startpoint.Y > MinWidth Then H = Orgsize.Height + e.Y - Startpoint.Y
                End Select

                Me.Bounds = New Rectangle(L, T, W, H)
            Else
                ' The first move with the left button held while no drag is running starts one,
                ' recording the grab point, the client size and the zone.
                If e.Button = Windows.Forms.MouseButtons.Left AndAlso Not Started Then
                    Started = True
                    Startpoint.X = e.X
                    Startpoint.Y = e.Y
                    Orgsize = Me.ClientSize
                    ThisDirection = Direction
                End If

                ' Started clears only on a move without the left button, not on the release
                ' itself.
                If e.Button <> Windows.Forms.MouseButtons.Left Then
                    Started = False
                End If
            End If


        End Sub
        Private Started As Boolean
        Private Startpoint As System.Drawing.Point
        Private Orgsize As System.Drawing.Size
        Private ThisDirection As MoveEnum
        Private Direction As MoveEnum
#End Region
        Private MinWidth As Integer
        Private Sub InertButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseBut.Click
            Me.Close()
        End Sub

        Private WaitOne, WaitOne2 As Boolean
        ''' <summary>
        ''' When another window takes focus, the balloon closes and hands focus back to its owner.
        ''' </summary>
        Private Sub Balloon_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
            If CloseOnDeactivate Then
                Me.Close()
                If Not Owner Is Nothing Then Owner.Focus()
            End If
        End Sub


        ''' <summary>
        ''' While CloseBut is hidden, every Close is cancelled, including the one in
        ''' Balloon_Deactivate.
        ''' </summary>
        Private Sub Balloon_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            e.Cancel = Not CloseBut.Visible
        End Sub
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            ' Base handling runs first, so the result set below replaces whatever it returned for
            ' message 17.
            MyBase.WndProc(m)
            If m.Msg = 17 Then
                m.Result = New IntPtr(1) 'I handled the WM_QUERYENDSESSION message by returning true. 
            End If
        End Sub

        Public Shared ReadOnly Property FixedOuterSize() As System.Drawing.Size
            Get
                Return New System.Drawing.Size(64, 20)
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the window region on each resize from the Paint handler's outline, except that
        ''' here the tail's base line runs to x 0.
        ''' </summary>
        Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
            Dim pth As New System.Drawing.Drawing2D.GraphicsPath
            Dim Origin As Integer = If(Me.Origin < 0, Width + Me.Origin, Me.Origin)
            Dim dd As Region
            pth.StartFigure()
            pth.AddLine(0, 0, Me.Width - 17, 0)
            pth.AddArc(New Rectangle(Me.Width - 33, 0, 32, 32), 270, 90)
            pth.AddLine(Me.Width - 1, 14, Me.Width - 1, Me.Height - BalloonOffset)
            pth.AddLine(Origin + EdgeSize, Me.Height - BalloonOffset, Origin, Me.Height)
            pth.AddLine(Origin, Me.Height, Origin - EdgeSize, Me.Height - BalloonOffset)
            pth.AddLine(Origin - EdgeSize, Me.Height - BalloonOffset, 0, Me.Height - BalloonOffset)
            pth.AddLine(0, Me.Height - BalloonOffset, 0, 0)
            pth.CloseFigure()


            dd = New Region(pth)

            ' Widening the path with a 1-pixel pen and uniting it with the fill region extends the
            ' window shape over the outline stroke, so the outline Paint draws lies inside it.
            Using widenPen As New Drawing.Pen(System.Drawing.Color.Black)
                pth.Widen(widenPen)
            End Using

            dd.Union(pth)
            pth.Dispose()
            ' The old region is disposed only after the new one is set, and only if it is a
            ' different object.
            Dim oldRegion As Region = Me.Region
            Me.Region = dd
            If oldRegion IsNot Nothing AndAlso oldRegion IsNot dd Then oldRegion.Dispose()
            MyBase.OnResize(e)
            Me.Invalidate()
            Me.Update()
        End Sub


    End Class
End Namespace
