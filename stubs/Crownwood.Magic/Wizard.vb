' Stand-in for the Crownwood.Magic library (Controls namespace): a wizard that steps through its pages
' with a header and a row of buttons.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Crownwood.Magic.Controls
    ''' <summary>A page of a WizardControl. The header shows its Title and SubTitle unless it is a FullPage.</summary>
    Public Class WizardPage
        Inherits TabPage

        Public CaptionTitle As String = ""
        Public SubTitle As String = ""
        Public FullPage As Boolean

        ''' <summary>The page lays out its Control only once the wizard is created, so the designer's sizes do not move its anchors.</summary>
        Public Sub New()
            SuspendLayout()
        End Sub
    End Class

    ''' <summary>
    ''' Shows one page at a time between a header and a row of buttons. Back and Next step through the pages;
    ''' the other buttons only raise their events. The Profile chooses the buttons shown.
    ''' </summary>
    Public Class WizardControl
        Inherits UserControl

        ''' <summary>Install: Back, Next (Finish on the last page), Cancel. Configure: Back, Next, Finish, Cancel. Controller: Back, Next, Update, Close.</summary>
        Public Enum Profiles
            Install
            Configure
            Controller
        End Enum

        Public Enum Status
            [Default]
            Yes
            No
        End Enum

        Private ReadOnly Pages As New TabControl
        Private ReadOnly Header As New Panel
        Private _Profile As Profiles = Profiles.Configure
        Private _ShowHelpButton As Status = Status.Default
        Private _Title As String = ""
        Private _Picture As Image
        Public ReadOnly TrailerPanel As New Panel
        Public ReadOnly BackButton As New Button
        Public ReadOnly NextButton As New Button
        Public ReadOnly FinishButton As New Button
        Public ReadOnly CancelButton As New Button
        Public ReadOnly UpdateButton As New Button
        Public ReadOnly CloseButton As New Button
        Public ReadOnly HelpButton As New Button

        Public Event BackClick As EventHandler
        Public Event NextClick As EventHandler
        Public Event FinishClick As EventHandler
        Public Event CancelClick As EventHandler
        Public Event UpdateClick As EventHandler
        Public Event CloseClick As EventHandler
        Public Event HelpClick As EventHandler
        Public Event SelectionChanged As EventHandler

        Public Sub New()
            Pages.HideTabsMode = TabControl.HideTabsModes.HideAlways
            Pages.Dock = DockStyle.Fill
            Header.Dock = DockStyle.Top
            ' Header and buttons take 128 pixels: a dialog 513 high leaves its pages the 385 the designer gave them.
            Header.Height = 84
            Header.BackColor = SystemColors.Window
            AddHandler Header.Paint, AddressOf Header_Paint
            TrailerPanel.Dock = DockStyle.Bottom
            TrailerPanel.Height = 44
            AddHandler TrailerPanel.Paint, Sub(s As Object, e As PaintEventArgs) e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, TrailerPanel.Width, 0)
            AddHandler TrailerPanel.Layout, Sub(s As Object, e As LayoutEventArgs) ArrangeButtons()
            SetButton(BackButton, "< Back", Sub()
                                                RaiseEvent BackClick(Me, EventArgs.Empty)
                                                MoveBy(-1)
                                            End Sub)
            SetButton(NextButton, "Next >", Sub()
                                                RaiseEvent NextClick(Me, EventArgs.Empty)
                                                MoveBy(1)
                                            End Sub)
            SetButton(FinishButton, "Finish", Sub() RaiseEvent FinishClick(Me, EventArgs.Empty))
            SetButton(CancelButton, "Cancel", Sub() RaiseEvent CancelClick(Me, EventArgs.Empty))
            SetButton(UpdateButton, "Update", Sub() RaiseEvent UpdateClick(Me, EventArgs.Empty))
            SetButton(CloseButton, "Close", Sub() RaiseEvent CloseClick(Me, EventArgs.Empty))
            SetButton(HelpButton, "Help", Sub() RaiseEvent HelpClick(Me, EventArgs.Empty))
            Controls.Add(Pages)
            Controls.Add(Header)
            Controls.Add(TrailerPanel)
            AddHandler Pages.SelectionChanged, AddressOf Pages_SelectionChanged
            ArrangeButtons()
        End Sub

        Protected Overrides Sub OnCreateControl()
            For Each p As TabPage In Pages.TabPages
                p.ResumeLayout()
            Next
            MyBase.OnCreateControl()
        End Sub

        Private Sub SetButton(ByVal b As Button, ByVal text As String, ByVal onClick As Action)
            b.Text = text
            b.Size = New Size(88, 24)
            AddHandler b.Click, Sub(s As Object, e As EventArgs) onClick()
            TrailerPanel.Controls.Add(b)
        End Sub

        Private Sub MoveBy(ByVal delta As Integer)
            Dim i As Integer = Pages.SelectedIndex + delta
            If i >= 0 AndAlso i < Pages.TabPages.Count Then Pages.SelectedIndex = i
        End Sub

        ''' <summary>Shows the buttons of the profile, right-aligned, and enables Back and Next by position.</summary>
        Private Sub ArrangeButtons()
            Dim last As Boolean = Pages.SelectedIndex >= Pages.TabPages.Count - 1
            BackButton.Enabled = Pages.SelectedIndex > 0
            NextButton.Enabled = Not last
            Dim install As Boolean = _Profile = Profiles.Install
            Dim controller As Boolean = _Profile = Profiles.Controller
            ' Right to left; the wanted visibility is kept apart, since Visible reads False until the form shows.
            Dim order As Button() = {HelpButton, CloseButton, CancelButton, UpdateButton, FinishButton, NextButton, BackButton}
            Dim wanted As Boolean() = {_ShowHelpButton = Status.Yes, controller, Not controller, controller, _Profile = Profiles.Configure OrElse (install AndAlso last), Not (install AndAlso last), True}
            Dim x As Integer = TrailerPanel.Width - 8
            For i As Integer = 0 To order.Length - 1
                order(i).Visible = wanted(i)
                If Not wanted(i) Then Continue For
                x -= order(i).Width
                order(i).Location = New Point(x, (TrailerPanel.Height - order(i).Height) \ 2)
                x -= 6
            Next
        End Sub

        Private Sub Pages_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim p As WizardPage = TryCast(Pages.SelectedTab, WizardPage)
            Header.Visible = p Is Nothing OrElse Not p.FullPage
            Header.Invalidate()
            ArrangeButtons()
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub Header_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim p As WizardPage = TryCast(Pages.SelectedTab, WizardPage)
            Dim title As String = _Title
            Dim subTitle As String = ""
            If p IsNot Nothing Then
                If p.Title <> "" Then title = p.Title
                subTitle = p.SubTitle
            End If
            Dim right As Integer = Header.Width
            If _Picture IsNot Nothing Then
                Dim h As Integer = Header.Height - 8
                Dim w As Integer = CInt(_Picture.Width * h / Math.Max(1, _Picture.Height))
                right = Header.Width - w - 4
                e.Graphics.DrawImage(_Picture, right, 4, w, h)
            End If
            Using bold As New Font(Font, FontStyle.Bold)
                TextRenderer.DrawText(e.Graphics, title, bold, New Rectangle(12, 10, right - 16, bold.Height + 2), SystemColors.WindowText, TextFormatFlags.Left)
            End Using
            TextRenderer.DrawText(e.Graphics, subTitle, Font, New Rectangle(24, 32, right - 28, Header.Height - 34), SystemColors.WindowText, TextFormatFlags.Left Or TextFormatFlags.WordBreak)
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, Header.Height - 1, Header.Width, Header.Height - 1)
        End Sub

        Public ReadOnly Property WizardPages() As TabPageCollection
            Get
                Return Pages.TabPages
            End Get
        End Property

        Public Property SelectedIndex() As Integer
            Get
                Return Pages.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                Pages.SelectedIndex = value
            End Set
        End Property

        Public Property Profile() As Profiles
            Get
                Return _Profile
            End Get
            Set(ByVal value As Profiles)
                _Profile = value
                ArrangeButtons()
            End Set
        End Property

        Public Property ShowHelpButton() As Status
            Get
                Return _ShowHelpButton
            End Get
            Set(ByVal value As Status)
                _ShowHelpButton = value
                ArrangeButtons()
            End Set
        End Property

        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
                Header.Invalidate()
            End Set
        End Property

        Public Property Picture() As Image
            Get
                Return _Picture
            End Get
            Set(ByVal value As Image)
                _Picture = value
                Header.Invalidate()
            End Set
        End Property

        Public Property ButtonBackText() As String
            Get
                Return BackButton.Text
            End Get
            Set(ByVal value As String)
                BackButton.Text = value
            End Set
        End Property
        Public Property ButtonNextText() As String
            Get
                Return NextButton.Text
            End Get
            Set(ByVal value As String)
                NextButton.Text = value
            End Set
        End Property
        Public Property ButtonFinishText() As String
            Get
                Return FinishButton.Text
            End Get
            Set(ByVal value As String)
                FinishButton.Text = value
            End Set
        End Property
        Public Property ButtonCancelText() As String
            Get
                Return CancelButton.Text
            End Get
            Set(ByVal value As String)
                CancelButton.Text = value
            End Set
        End Property
        Public Property ButtonUpdateText() As String
            Get
                Return UpdateButton.Text
            End Get
            Set(ByVal value As String)
                UpdateButton.Text = value
            End Set
        End Property
        Public Property ButtonCloseText() As String
            Get
                Return CloseButton.Text
            End Get
            Set(ByVal value As String)
                CloseButton.Text = value
            End Set
        End Property
    End Class
End Namespace
