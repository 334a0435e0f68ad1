' Defines a named task whose two events let subscribers react when the task is clicked for
' selected groups or for selected members. Other code in the assembly raises them through the
' Friend Fire methods and holds the task's menu items in the two Friend fields.
Imports Crownwood.Magic.Menus

Namespace CommGroup
    Public NotInheritable Class CommGroupTask
        Public Event GroupTaskClicked(ByVal SelectedGroups() As CommGroupPlugin.Group)
        Public Event MemberTaskClicked(ByVal SelectedMembers() As CommGroupPlugin.Group.Member)

        Private _TaskName As String
        Public ReadOnly Property TaskName() As String
            Get
                Return _TaskName
            End Get
        End Property

        ''' <summary>
        ''' Nothing assigns these here, so both stay Nothing until code elsewhere in the assembly
        ''' sets them.
        ''' </summary>
        Friend MemberMenuItem As MenuCommand
        Friend GroupMenuItem As MenuCommand

        ''' <summary>
        ''' If no handler is attached, RaiseEvent does nothing and the array is simply dropped.
        ''' </summary>
        Friend Overloads Sub FireGroupTaskClicked(ByVal SelectedGroups() As CommGroupPlugin.Group)
            RaiseEvent GroupTaskClicked(SelectedGroups)
        End Sub

        Friend Overloads Sub FireMemberTaskClicked(ByVal SelectedMembers() As CommGroupPlugin.Group.Member)
            RaiseEvent MemberTaskClicked(SelectedMembers)
        End Sub

        Public Sub New(ByVal TaskName As String)
            _TaskName = TaskName
        End Sub
    End Class
End Namespace
