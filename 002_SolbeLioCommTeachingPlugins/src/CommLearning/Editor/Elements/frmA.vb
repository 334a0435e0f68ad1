' Edits one link element. Choosing a kind in cboType sets which inputs apply and a default
' caption, Button1_Click fills the address from a unit picker or a file dialog, and ClosingForm
' writes caption, address and kind into the passed object. Attached file data in c.BinData is kept
' only while index 9 is selected.
Namespace CommLearning.Editor.Elements


Friend Class frmA
    Inherits SolbeLio.CommTeaching.Docking.DockChild
    Private c As a


    Public Sub New(ByVal Connection As a)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        c = Connection

    End Sub
    ''' <summary>
    ''' Combo indices 0 to 3 pass through unchanged, 4 becomes CustomLesson, 5 to 8 shift down by
    ''' one (index 6 stores value 5), and any other index becomes File.
    ''' </summary>
    Friend Sub ClosingForm(ByVal Tag As a)
        Tag._Cap = txtCap.Text
        Tag._URL = txtAdd.Text
        If cboType.SelectedIndex < 4 Then
            Tag._Type = CType(cboType.SelectedIndex, a.LinkType)
        ElseIf cboType.SelectedIndex > 4 AndAlso cboType.SelectedIndex < 9 Then
            Tag._Type = CType(cboType.SelectedIndex - 1, a.LinkType)
        ElseIf cboType.SelectedIndex = 4 Then
            Tag._Type = a.LinkType.CustomLesson
        Else
            Tag._Type = a.LinkType.File
        End If

    End Sub
    Private Sub cboType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        ' Only indices 5 to 8 take a typed address; for 4 and 9 the address is filled through
        ' Button1.
        txtAdd.ReadOnly = cboType.SelectedIndex < 5 OrElse cboType.SelectedIndex = 9
        Button1.Enabled = cboType.SelectedIndex = 4 OrElse cboType.SelectedIndex = 9
        If cboType.SelectedIndex <> 9 Then c.BinData.Clear()
        ' Only an empty caption gets a default, so text the user typed survives a change of kind.
        If cboType.SelectedIndex >= 0 AndAlso txtCap.Text = "" Then
            Dim AutoText() As String = New String() {"Nächste Seite", "Vorherige Seite", "Nächste Lektion", _
                        "Vorherige Lektion", "Gehe zu Seite ", "Internetadresse", _
                        "Dateidownload", "E- Mail schreiben", "", "Datei"}
            txtCap.Text = AutoText(cboType.SelectedIndex)
        End If


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If cboType.SelectedIndex = 4 Then
            ' The wait cursor covers only the unit lookup and is reset before the modal picker
            ' opens.
            Button1.FindForm().Cursor = Cursors.WaitCursor
            Dim Content As New GUI.evnMoveOn
            Dim CallTag As New VideoController.BrakePoint.GraphicItem.Action
            CallTag.ActionType = VideoController.BrakePoint.GraphicItem.Action.ActionTypeEnum.SetUnit
            Dim l As GUIExtensions.ListItem = c.Connection.GetCurrentUnits
            Button1.FindForm().Cursor = Cursors.Default
            GUI.evnMoveOn.ShowAndReturn(l, CallTag)
            If Not CallTag.UnitToGoTo Is Nothing Then
                txtAdd.Text = CallTag.UnitToGoTo
            End If
        ElseIf OpenFileDialog1.ShowDialog = DialogResult.OK Then
            Dim _File As String = OpenFileDialog1.FileName
            If System.IO.File.Exists(_File) Then
                c.BinData.Clear()
                ' BinData then holds only this file, keyed by its name and mapped to its full
                ' path.
                c.BinData.Add(New System.IO.FileInfo(_File).Name, New System.IO.FileInfo(_File).FullName)
                txtAdd.Text = _File
            End If
        End If
    End Sub
End Class
End Namespace
