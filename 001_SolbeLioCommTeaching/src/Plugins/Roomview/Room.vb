Namespace Plugins.Roomview
    ''' <summary>
    ''' Ein Raum der Raumansicht: ein Rahmen mit dem Namen als Titel, innen der ControlContainer
    ''' (links 8, oben 24), der die Computer und Unterräume aufnimmt.
    ''' </summary>
    Public Class Room
        Inherits Container

        Public Sub New(ByVal Roomview As RoomviewPlugin)
            MyBase.New(Roomview)
            Size = New Size(160, 160)
            ControlContainer.Bounds = New Rectangle(8, 24, Width - 16, Height - 32)
            ControlContainer.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            ControlContainer.BackColor = ControlPaint.Light(SystemColors.Control)
            ControlContainer.AllowDrop = True
            AllowDrop = True
        End Sub

        Private Sub Room_Changed() Handles Me.OnSelect, Me.OnUnSelect, Me.OnNameChanged
            Invalidate()
        End Sub

        Private Sub Room_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp, ControlContainer.MouseUp
            If (e.Button And MouseButtons.Right) <> 0 Then Computer.ShowMenu(Me, Roomview.ctxRoom, CType(sender, Control), e.Location)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim Back As Color = If(IsSelected, SystemColors.Highlight, SystemColors.ControlDark)
            Dim Fore As Color = If(IsSelected, SystemColors.HighlightText, SystemColors.ControlLightLight)
            Using B As New SolidBrush(Back)
                e.Graphics.FillRectangle(B, ClientRectangle)
            End Using
            TextRenderer.DrawText(e.Graphics, Name, New Font(Font, FontStyle.Bold), New Rectangle(8, 0, Width - 16, 24), Fore, _
                                  TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Sub

    End Class
End Namespace
