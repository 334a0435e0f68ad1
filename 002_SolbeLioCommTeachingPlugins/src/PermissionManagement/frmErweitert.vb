' A dialog for editing a list of forbidden file extensions and a flag that blocks other ports. The
' constructor copies the caller's values into private fields and shows them in the list view and
' check box. The dialog's OK event is the only place that writes the edited values back into those
' fields. A caller therefore reads ForbiddenExtensions and BlockOtherPorts after the dialog
' closes. If OK is never raised, the properties still return the constructor's values.
Option Strict On
Option Explicit On 

Imports SolbeLio.CommTeaching.GUIExtensions
Imports System.ComponentModel
Imports SolbeLio.CommTeaching
Imports System.Windows.Forms

Namespace PermissionManagement
    Partial Friend NotInheritable Class frmErweitert

        Public Sub New(ByVal ForbiddenExtensions As String(), ByVal BlockOtherPorts As Boolean)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

            _ForbiddenExtensions = ForbiddenExtensions
            _BlockOtherPorts = BlockOtherPorts

            'Die jeweiligen Dateierweiterungen in die Liste eintragen
            For Each Extension As String In Me.ForbiddenExtensions
                Me.lvExtensions.Items.Add(Extension)
            Next Extension

            Me.chkOtherPorts.Checked = Me.BlockOtherPorts
        End Sub

        Private _ForbiddenExtensions As String()
        Public ReadOnly Property ForbiddenExtensions() As String()
            Get
                Return _ForbiddenExtensions
            End Get
        End Property

        Private _BlockOtherPorts As Boolean
        Public ReadOnly Property BlockOtherPorts() As Boolean
            Get
                Return _BlockOtherPorts
            End Get
        End Property

        Private Sub DialogControl2_OkClicked(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl2.OkClicked
            _BlockOtherPorts = Me.chkOtherPorts.Checked

            'Dateierweiterungen 
            Dim ExtensionList As New ArrayList
            For Each item As ListViewItem In Me.lvExtensions.Items
                ExtensionList.Add(item.Text)
            Next item
            ' ToArray with the String type returns a typed array, so the CType cast succeeds. An
            ' empty list yields a zero-length array, not Nothing.
            _ForbiddenExtensions = CType(ExtensionList.ToArray(GetType(String)), String())
        End Sub

        Private Sub txtExtension_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtExtension.KeyPress
            ' Enter in the text box acts like the Add button; marking the key handled stops the
            ' box from processing it further.
            If (e.KeyChar = ChrW(Keys.Enter)) Then
                e.Handled = True
                Me.cmdAdd_Click(Me.cmdAdd, System.EventArgs.Empty)
            End If
        End Sub

        Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
            If (Me.txtExtension.Text <> "") Then
                Dim Extension As String = Me.txtExtension.Text

                ' Leading wildcards and dots are stripped so only the bare extension is stored:
                ' "*.txt" becomes ".txt", then "txt".
                Do While (Extension.StartsWith("*") OrElse Extension.StartsWith("."))
                    Extension = Extension.Substring(1, Extension.Length - 1)
                Loop

                ' Input made only of these characters, such as "*.*", reduces to nothing. The
                ' method then leaves without clearing the text box.
                If (Extension.Length = 0) Then Exit Sub
                Me.lvExtensions.Items.Add(Extension)
            Else
                ' Empty input only beeps, but the box is still cleared and refocused below.
                Beep()
            End If

            Me.txtExtension.Clear()
            Me.txtExtension.Focus()
        End Sub

        Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
            'Ausgewählte Dateierweiterungen entfernen
            While (Me.lvExtensions.SelectedItems.Count > 0)
                Me.lvExtensions.SelectedItems(0).Remove()
            End While
        End Sub

        Private Sub lvExtensions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvExtensions.SelectedIndexChanged
            ' Delete is enabled only while something is selected.
            Me.cmdDelete.Enabled = (Me.lvExtensions.SelectedItems.Count > 0)
        End Sub
    End Class
End Namespace
