Option Strict On
Option Explicit On 

Imports Crownwood.Magic.Menus

Namespace Plugins.Logging
''' <include file='../Doc/commentdocu.xml' path='Commentdocumentation/Class[@name="frmEreignisanzeige"]/docu/*'/>
''' <include file='../Doc/examplecode.xml' path='Examplecodes/Class[@name="frmEreignisanzeige"]/example/*'/>
''' <include file='../Doc/linkdocu.xml' path='Linkdocumentation/Class[@name="frmEreignisanzeige"]/links/*'/>
Friend NotInheritable Class frmEreignisanzeige

    ''' <summary>
    ''' Attribute to the Mainhandle
    ''' </summary>
    ''' <remarks></remarks>
    Private Mainhandle As LoggingPlugin

    ''' <summary>
    ''' Constructor which gets the mainhandle as argument
    ''' </summary>
    ''' <param name="Mainhandle2">The Mainhandle</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Mainhandle2 As LoggingPlugin)
        MyBase.New()
        InitializeComponent()
        ' Every handler uses Mainhandle. Dispose sets it back to Nothing.
        Me.Mainhandle = Mainhandle2
    End Sub

    ''' <summary>
    ''' Event procedure for button to export list to file
    ''' </summary>
    ''' <param name="sender">Button pressed</param>
    ''' <param name="e">Event argument</param>
    ''' <remarks>Handles Button1.Click</remarks>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Mainhandle.WriteTXTLog(SaveFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Event procedure to remove Items from list
    ''' </summary>
    ''' <param name="sender">Button pressed</param>
    ''' <param name="e">Event argument</param>
    ''' <remarks>Handles Button3.Click</remarks>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim MyItem As ListViewItem
        If Me.ListView1.SelectedItems.Count > 0 Then
            For Each MyItem In Me.ListView1.SelectedItems
                Mainhandle.FehlerListe.Remove(MyItem.Tag)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Event procedure to delete Entries
    ''' </summary>
    ''' <param name="sender">Menuitem pressed</param>
    ''' <param name="e">event argument</param>
    ''' <remarks>Handles mnuDelEntries.Click</remarks>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelEntries.Click
        Dim tmp As New ArrayList
        Dim MyItem As ListViewItem
        Try
            ' With a selection only the selected rows are removed; with none, every row is removed
            ' after confirmation. This matches the menu text set in ShowPopupAtPoint.
            If Me.ListView1.SelectedItems.Count > 0 Then
                For Each MyItem In Me.ListView1.SelectedItems
                    Mainhandle.FehlerListe.Remove(MyItem.Tag)
                    Mainhandle.ItemsInList.Remove(MyItem.Tag)
                    ' Rows are collected here and removed only after the loop, so SelectedItems or
                    ' Items is not changed while it is being enumerated.
                    tmp.Add(MyItem)
                Next
            Else
                If MsgBox("Möchten Sie tatsächlich alle Einträge der Ereigniseanzeige entfernen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Alle Ereignisse entfernen?") = MsgBoxResult.Yes Then
                    Dim MyItem2 As ListViewItem
                    For Each MyItem2 In ListView1.Items
                        Mainhandle.FehlerListe.Remove(MyItem2.Tag)
                        Mainhandle.ItemsInList.Remove(MyItem2.Tag)
                        tmp.Add(MyItem2)
                    Next
                Else
                    ' Answering No leaves both plugin lists and the rows untouched.
                    Exit Sub
                End If
            End If
            ' Each row's Tag was already removed from FehlerListe and ItemsInList above, so only
            ' the visible row is left to drop.
            Dim tmp2 As ListViewItem
            For Each tmp2 In tmp
                tmp2.Remove()
            Next
        Catch ex As Exception
            ' Any failure is shown to the user instead of escaping the menu handler. Entries
            ' removed before the failure stay removed.
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Event procedure to export list to file
    ''' </summary>
    ''' <param name="sender">Menuitem pressed</param>
    ''' <param name="e">event argument</param>
    ''' <remarks>Handles mnuExportList.Click</remarks>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportList.Click
        SaveFileDialog1.Title = "Bitte wählen Sie eine Datei aus, in der die Ereignisliste gespeichert werden soll."
        ' Cleared so the dialog does not offer the previously chosen file.
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.CheckFileExists = False     'bei "FALSE" wird nicht nach existenz überprüft
        SaveFileDialog1.CheckPathExists = True      'Pfad wird überprüft
        SaveFileDialog1.Filter = "HTML files (*.html)|*.html|HTM Files (*.htm)|*.htm"     'Start-Filter
        If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Mainhandle.WriteTXTLog(Me.SaveFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Event procedure to show Popup-Menu
    ''' </summary>
    ''' <param name="sender">Button pressed</param>
    ''' <param name="e">Event argument</param>
    ''' <remarks>Handles Button4.Click</remarks>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Point(0, Height) in button coordinates is the button's lower-left corner, so the popup
        ' opens just below the button.
        ShowPopupAtPoint(Button4.PointToScreen(New Point(0, Button4.Height)))
    End Sub

    ''' <summary>
    ''' Creates a popupmenu and shows it at the location indicated by P.
    ''' </summary>
    ''' <param name="P"></param>
    ''' <remarks></remarks>
    Private Sub ShowPopupAtPoint(ByVal P As Point)
        Dim Popup As New Crownwood.Magic.Menus.PopupMenu
        ' The label is set before every popup so it states what MenuItem4_Click will do with the
        ' current selection.
        If Me.ListView1.SelectedItems.Count > 0 Then
            mnuDelEntries.Text = "Markierte Ereignisse entfernen"
        Else
            mnuDelEntries.Text = "Alle Ereignisse entfernen..."
        End If
        ' The designer's command objects are reused in a fresh popup each time, so
        ' ShowWhenErrorOccurs keeps its checked state between popups.
        Popup.MenuCommands.Add(mnuExportList)
        Popup.MenuCommands.Add(mnuDelEntries)
        ' Each "-" is a new command that serves as a separator.
        Popup.MenuCommands.Add(New MenuCommand("-"))
        Popup.MenuCommands.Add(mnuShowLegend)
        Popup.MenuCommands.Add(New MenuCommand("-"))
        Popup.MenuCommands.Add(mnuFilterList)
        Popup.MenuCommands.Add(New MenuCommand("-"))
        Popup.MenuCommands.Add(ShowWhenErrorOccurs)
        Popup.TrackPopup(P)
    End Sub

    ''' <summary>
    ''' Event procedure to sort ListView
    ''' </summary>
    ''' <param name="sender">Listview pressed</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks>Handles ListView1.ColumnClick</remarks>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Any column click flips the order. Sorting starts as None, so the first click sorts
        ' descending and the second ascending.
        If Me.ListView1.Sorting = SortOrder.Descending Then
            Me.ListView1.Sorting = SortOrder.Ascending
        Else
            Me.ListView1.Sorting = SortOrder.Descending
        End If
        Me.ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Shows an Settings dialog for filtering
    ''' </summary>
    ''' <param name="sender">The menuitem pressed</param>
    ''' <param name="e">Event argument</param>
    ''' <remarks>Handles mnuFilterList.Click</remarks>
    Private Sub MenuCommand1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilterList.Click
        ' The list is rebuilt only when the filter dialog is confirmed. Cancel keeps the current
        ' rows.
        If Mainhandle.MyFilter.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Mainhandle.RefreshFehlerListe()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the option to show the event window when an important event occurs
    ''' </summary>
    ''' <param name="sender">Menuitem</param>
    ''' <param name="e">Event argument</param>
    ''' <remarks>Handles ShowWhenErrorOccurs.Click</remarks>
    Private Sub ShowWhenErrorOccurs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowWhenErrorOccurs.Click
        ' This flag holds the setting. It starts True, as set in the designer.
        ShowWhenErrorOccurs.Checked = Not ShowWhenErrorOccurs.Checked
    End Sub

    ''' <summary>
    ''' Event procedure to show the legend
    ''' </summary>
    ''' <param name="sender">The menuitem pressed</param>
    ''' <param name="e">Event argument</param>
    ''' <remarks>Handles mnuShowLegend.Click</remarks>
    Private Sub mnuShowLegend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowLegend.Click
        Dim Legend As New Legend      'Legende anzeigen
        Legend.ShowDialog()
    End Sub

    ''' <summary>
    ''' Event procedure to draw the graphics
    ''' </summary>
    ''' <param name="sender">The main panel</param>
    ''' <param name="e">Event argument</param>
    ''' <remarks>Handles MainForm.Paint</remarks>
    Private Sub frmEreignisanzeige_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MainForm.Paint
        ' Fills the whole MainForm area with a lighter shade of the form's BackColor.
        e.Graphics.Clear(ControlPaint.Light(BackColor))
    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainForm.VisibleChanged
        ' Mono stacks the list's column header under its rows when it is shown in another window; a new layout of the rows lifts it again.
        If MainForm.Visible Then ListView1.BeginUpdate() : ListView1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Event procedure to show popup pressing right mouse button
    ''' </summary>
    ''' <param name="sender">The listview</param>
    ''' <param name="e">Event Argument</param>
    ''' <remarks>Handles ListView1.MouseUp</remarks>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        If e.Button = MouseButtons.Right Then
            ' e.X and e.Y are ListView client coordinates, so they are converted to screen
            ' coordinates for TrackPopup.
            ShowPopupAtPoint(ListView1.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub

#Region "Docking"
    Public Overrides ReadOnly Property DockingInfo() As SolbeLio.CommTeaching.Docking.DockChild.DockInfo
        Get
            Dim Info As SolbeLio.CommTeaching.Docking.DockChild.DockInfo
            ' Starting from the base info keeps every field except the three set below.
            Info = MyBase.DockingInfo
            Info.Dockposition = System.Windows.Forms.DockStyle.Bottom
            Info.InitiallyAutoHidden = False
            Info.DisableClose = False

            Return Info
        End Get
    End Property
#End Region
End Class
End Namespace
