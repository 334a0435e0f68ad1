' Lets the user pick a page from a three-level tree of units built from a ListItem, and stores the
' choice in an action's UnitToGoTo as a backslash-separated name path. ShowAndReturn preselects
' the node that matches the current path. It then shows the dialog modally and writes the path
' back only when the user confirms with OK and a Page-type node is selected. AfterSelect only
' warns about non-page nodes; the final check happens after OK.
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.CommLibrary
Imports SolbeLio.CommTeaching.CommLibrary.ComponentInterfaces

Namespace CommLearning.Editor.Elements.GUI
Friend NotInheritable Class evnMoveOn
    Inherits IconDialog

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    Public Shared Sub ShowAndReturn(ByVal Struct As ListItem, ByVal Ac As VideoController.BrakePoint.GraphicItem.Action)
        If Struct Is Nothing Then Exit Sub
        Using e As New evnMoveOn
        e.TreeView1.SetRoot(Struct)
        ' The path is expected as "top\middle\page", so "A\B\C" splits into three parts, and the
        ' code assumes at least three segments.
        If Ac.UnitToGoTo <> "" Then
            Dim Parts() As String = Split(Ac.UnitToGoTo, "\")
            ' Names are matched case-insensitively on exactly three tree levels; if several leaves
            ' match, the last one visited stays selected.
            For Each n As TreeNode In e.TreeView1.Nodes
                For Each ln As TreeNode In n.Nodes
                    For Each lp As TreeNode In ln.Nodes
                        If DirectCast(lp.Tag, Unit).Name.ToLower = Parts(2).ToLower _
                          AndAlso DirectCast(ln.Tag, Unit).Name.ToLower = Parts(1).ToLower _
                          AndAlso DirectCast(n.Tag, Unit).Name.ToLower = Parts(0).ToLower Then
                            e.TreeView1.SelectedNode = lp
                        End If
                    Next
                Next
            Next
        End If
        Dim DR As System.Windows.Forms.DialogResult = e.ShowDialog()
        If DR <> DialogResult.OK Then
            Exit Sub
        Else
            If e.TreeView1.SelectedNode Is Nothing Then
                MsgBox("Sie haben kein Element ausgewählt. Der Vorgang wird abgebrochen.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Kein Objekt ausgewählt.")
                ' Turns Nothing into an empty string so the action keeps a string value after
                ' cancelling.
                If Ac.UnitToGoTo Is Nothing Then
                    Ac.UnitToGoTo = ""
                End If
                Exit Sub
            Else
                If DirectCast(e.TreeView1.SelectedNode.Tag, Unit).UnitType <> Unit.UnitTypeEnum.Page Then
                    MsgBox("Sie haben ein ungültiges Element ausgewählt, bitte wählen Sie nur Seiten aus, aber keine Bücher oder Lektionen. Der Vorgang wird abgebrochen.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Kein Objekt ausgewählt.")
                    Exit Sub
                Else
                    With Ac
                        ' Assumes the page sits two levels below a root, so nodes named A, B and C
                        ' produce "A\B\C", the same format parsed when preselecting.
                        .UnitToGoTo = DirectCast(e.TreeView1.SelectedNode.Parent.Parent.Tag, Unit).Name & "\" & DirectCast(e.TreeView1.SelectedNode.Parent.Tag, Unit).Name & "\" & DirectCast(e.TreeView1.SelectedNode.Tag, Unit).Name
                    End With
                End If
            End If
        End If
        End Using

    End Sub


    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Only warns here; the selection stays, and ShowAndReturn rejects it after OK.
        If DirectCast(e.Node.Tag, Unit).UnitType <> Unit.UnitTypeEnum.Page Then
            MsgBox("Bitte wählen Sie nur Seiten aus!", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Nur Seiten auswählen.")
        End If

    End Sub
End Class
End Namespace
