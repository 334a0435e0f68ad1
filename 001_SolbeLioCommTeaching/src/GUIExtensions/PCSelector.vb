' Shows a modal checklist of socket keys and returns the sockets the user ticked, or Nothing on
' Cancel. In single-selection mode the check handler refuses a second tick. The OK handler also
' stops after the first match.
Imports SolbeLio.CommTeaching.Plugins.CommBase, SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace GUIExtensions
Friend Class PCSelector
    Inherits IconForm

    Private Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen unter dem Aufruf von InitializeComponent() hinzu.
        MyCollection = New CommSocketList()

    End Sub

    ''' <summary>
    ''' Result collection, filled only by the OK handler. It stays empty if nothing is checked.
    ''' </summary>
    Private MyCollection As CommSocketList
    Private MyInitList As CommSocketList
    Private SingleSelection As Boolean

    ''' <summary>
    ''' Each list entry is the socket's OwnKey, so the OK handler matches checked entries back to
    ''' sockets by that key.
    ''' </summary>
    Public Shared Function ShowAndReturnList( _
        ByVal TheList As CommSocketList, _
        ByVal AllChecked As Boolean, _
        ByVal SingleSelection As Boolean, _
        ByVal Text As String) As CommSocketList
        Using plist As New PCSelector()

        plist.MyInitList = TheList
        plist.SingleSelection = SingleSelection

        Dim Socket As CommSocket
        For Each Socket In TheList.Values
            plist.CheckedListBox1.Items.Add(Socket.OwnKey, AllChecked)
        Next

        If (plist.ShowDialog() = DialogResult.Cancel) Then
            Return Nothing
        Else
            Return plist.MyCollection
        End If
        End Using
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CtDialogControl1.OkClicked
        Dim Socket As CommSocket
            ' Walks the initial collection rather than the list box, so results keep the input
            ' order.
            For Each Socket In Me.MyInitList.Values
                If Me.CheckedListBox1.CheckedItems.Contains(Socket.OwnKey) Then
                    Me.MyCollection.Add(Socket.OwnKey, Socket)
                    If SingleSelection Then Exit For
                End If
            Next
    End Sub

    Private Sub CheckedListBox1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        If SingleSelection Then
            ' ItemCheck fires before the new state is applied, so CheckedItems still holds the
            ' earlier ticks. A count above zero means another item is already checked.
            If e.NewValue = CheckState.Checked AndAlso CheckedListBox1.CheckedItems.Count > 0 Then
                ' Hack!
                CheckedListBox1.ClearSelected()
                e.NewValue = CheckState.Unchecked
                MsgBox("Bitte wählen Sie nur 1 Element aus.", MsgBoxStyle.Critical, _
                    "Zuviele Elemente gewählt.")
            End If
        End If
    End Sub


End Class
End Namespace
