' Provides the modal editor for an action's list of conditional checks against form objects on a
' video breakpoint. ShowAndReturn fills the object picker from the breakpoint's check box, radio
' button and text box items, copies the action's existing control items into MyItems and shows the
' dialog. Only an OK result writes MyItems back and turns the action into a control action. While
' the dialog is open, the add, edit, delete and move buttons change MyItems and then call
' RebuildList, so list row N always describes MyItems(N). CurTrueAction and CurFalseAction hold
' the outcomes picked in ComboBox5 and ComboBox6 until the next item is added.
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.VideoController.BrakePoint
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.VideoController.BrakePoint.GraphicItem

Namespace CommLearning.Editor.Elements.GUI
Partial Friend NotInheritable Class evnCheckForm

    ''' <summary>
    ''' Keeps the lesson tree root so it can be passed on to evnMoveOn.ShowAndReturn whenever an
    ''' outcome switches lessons.
    ''' </summary>
    Public Sub New(ByVal Root As ListItem)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.TRoot = Root
    End Sub

    ''' <summary>
    ''' Outcomes for the true and false branch of the next item to add. Each is Nothing until a
    ''' choice is made in ComboBox5 or ComboBox6 or an item is loaded for editing, and Button3
    ''' refuses to add while either is Nothing.
    ''' </summary>
    Dim CurTrueAction As Action
    Dim CurFalseAction As Action
    Private TRoot As ListItem
    ''' <summary>
    ''' Working copy of the control items in list order. It starts with upper bound -1, so Length is
    ''' 0 when the action has none.
    ''' </summary>
    Dim MyItems(-1) As Action.ControlItem
    Public Shared Sub ShowAndReturn(ByVal troot As ListItem, ByVal Ac As Action, ByVal Bp As VideoController.BrakePoint)
        Dim DDT As New evnCheckForm(troot)
        ' Only check box, radio button and text box items are offered, each as "index (type,
        ' text)", which ComboBox1_SelectedIndexChanged later splits apart. The Contains check
        ' skips a string that is already listed.
        For Each Yo As GraphicItem In Bp.GraphicItems.Values
            If Yo.GraphType = GraphicItem.DrawType.CheckBox OrElse _
                Yo.GraphType = GraphicItem.DrawType.RadioButton OrElse _
                Yo.GraphType = GraphicItem.DrawType.TextBox Then
                Dim str As String = Bp.GraphicItems.IndexOfValue(Yo) & " (" & Yo.GraphType.ToString & ", " & Yo.Text & ")"
                If Not DDT.ComboBox1.Items.Contains(str) Then
                    DDT.ComboBox1.Items.Add(str)
                End If
            End If
        Next
        If Not Ac.ControlStructures Is Nothing Then
            ' Clone gives the form its own array, so reordering items before a Cancel leaves the
            ' action's array order unchanged.
            DDT.MyItems = CType(Ac.ControlStructures.Clone(), Action.ControlItem())
            DDT.RebuildList()
        End If
        Dim res As DialogResult = DDT.ShowDialog()
        ' Any result other than OK discards the edits. On OK the action becomes a control action
        ' carrying the edited array, which may be empty.
        If res = DialogResult.OK Then
            Ac.ActionType = Action.ActionTypeEnum.Control
            With DDT
                Ac.ControlStructures = .MyItems
            End With
        End If
        ' A form shown with ShowDialog is only hidden when it closes, so it is disposed explicitly
        ' here.
        DDT.Dispose()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Checks run in a fixed order: both outcomes first, then the object, the operator and the
        ' comparison value. The first missing piece shows its message and nothing is added.
        If Me.CurTrueAction Is Nothing OrElse Me.CurFalseAction Is Nothing Then
            MsgBox("Sie haben keine Aktion festgelegt.", , "Keine Aktion festgelegt")
            Exit Sub
        ElseIf Me.ComboBox1.Text = "" Then
            MsgBox("Sie haben kein zu überprüfendes Formular- Objekt ausgewählt.", , "Kein Formular- Objekt ausgewählt")
            Exit Sub
        ElseIf Me.ComboBox3.Text = "" Then
            MsgBox("Sie haben keinen Vergleichsoperator ausgewählt.", , "Kein Vergleichsoperator")
            Exit Sub
        ElseIf Me.ComboBox4.Text = "" Then
            MsgBox("Sie haben keinen Vergleichswert eingegeben.", , "Kein Vergleichswert gewählt")
            Exit Sub
        End If
        Dim RI As New Action.ControlItem
        RI.ObjectToCheck = Me.ComboBox1.Text

        ' Maps the operator's display text to the enum. Text that matches none of the three cases
        ' leaves Operator at its default.
        Select Case Me.ComboBox3.SelectedItem.ToString
            Case "= (gleich)"
                RI.Operator = Action.ControlItem.OperatorConstants.Equals
            Case "!= (ungleich)"
                RI.Operator = Action.ControlItem.OperatorConstants.InEqual
            Case "~ (ungefähr gleich)"
                RI.Operator = Action.ControlItem.OperatorConstants.EqualsMoreless
        End Select
        RI.ValueToCheck = Me.ComboBox4.Text
        RI.TrueAction = CurTrueAction
        RI.FalseAction = CurFalseAction
        ' Prepends the new item: the array grows by one, existing items shift right and the new
        ' item takes index 0. With 2 items, ReDim makes Length 3, the loop copies slot 1 to 2 and
        ' slot 0 to 1, and RI goes into slot 0. With 0 items the loop is skipped.
        ReDim Preserve MyItems(MyItems.Length)
        If MyItems.Length > 1 Then
            For A As Integer = MyItems.Length - 1 To 1 Step -1
                MyItems(A) = MyItems(A - 1)
            Next A
        End If
        MyItems(0) = RI
        RebuildList()
    End Sub

    Private Sub RebuildList()
        ' Rows are rebuilt in MyItems order so that SelectedIndex can be used directly as an array
        ' index by the move, delete and edit buttons.
        Me.CheckedListBox1.Items.Clear()
        Me.CheckedListBox1.BeginUpdate()
        For Each C As Action.ControlItem In Me.MyItems
            Dim myTrue As String
            Dim myFalse As String
            Dim MyOper As String
            If C.Operator = Action.ControlItem.OperatorConstants.Equals Then
                MyOper = " ist gleich "
            ElseIf C.Operator = Action.ControlItem.OperatorConstants.EqualsMoreless Then
                MyOper = " ist ungefähr gleich "
            ElseIf C.Operator = Action.ControlItem.OperatorConstants.InEqual Then
                MyOper = " ist ungleich "
            End If
            ' Turns each outcome's action type into its German phrase for the row text.
            If C.TrueAction.ActionType = Action.ActionTypeEnum.CancelControl Then
                myTrue = " keine Aktion, Überprüfung abbrechen "
            ElseIf C.TrueAction.ActionType = Action.ActionTypeEnum.ContinueControl Then
                myTrue = " keine Aktion, Überprüfung fortsetzen "
            ElseIf C.TrueAction.ActionType = Action.ActionTypeEnum.SetUnit Then
                myTrue = " gehe zu anderer Lektion "
            ElseIf C.TrueAction.ActionType = Action.ActionTypeEnum.ShowMessage Then
                myTrue = " zeige Meldung "
            ElseIf C.TrueAction.ActionType = Action.ActionTypeEnum.SetWizardText Then
                myTrue = " setze Assistententext "
            ElseIf C.TrueAction.ActionType = Action.ActionTypeEnum.ContinueVideo Then
                myTrue = " Video fortsetzen "
            End If
            If C.FalseAction.ActionType = Action.ActionTypeEnum.CancelControl Then
                myFalse = " keine Aktion, Überprüfung abbrechen "
            ElseIf C.FalseAction.ActionType = Action.ActionTypeEnum.ContinueControl Then
                myFalse = " keine Aktion, Überprüfung fortsetzen "
            ElseIf C.FalseAction.ActionType = Action.ActionTypeEnum.SetUnit Then
                myFalse = " gehe zu anderer Lektion "
            ElseIf C.FalseAction.ActionType = Action.ActionTypeEnum.ShowMessage Then
                myFalse = " zeige Meldung "
            ElseIf C.FalseAction.ActionType = Action.ActionTypeEnum.SetWizardText Then
                myFalse = " setze Assistententext "
            ElseIf C.FalseAction.ActionType = Action.ActionTypeEnum.ContinueVideo Then
                myFalse = " Video fortsetzen "
            End If
            ' Each row reads as a sentence: "Wenn <object> ist gleich <value> dann <true phrase>,
            ' wenn nicht, dann <false phrase>".
            Me.CheckedListBox1.Items.Add("Wenn " & C.ObjectToCheck & MyOper & C.ValueToCheck & " dann " & myTrue & ", wenn nicht, dann " & myFalse)
        Next C
        Me.CheckedListBox1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Set by Button7_Click while it selects the outcome combo boxes in code. This stops the two
    ''' handlers below from replacing the loaded actions with new ones or opening detail dialogs.
    ''' </summary>
    Dim IsInternal As Boolean
    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        If IsInternal Then Exit Sub
        If ComboBox5.SelectedItem Is Nothing Then Exit Sub
        ' Each selection starts a fresh Action, so details entered for an earlier choice are
        ' dropped. The message, lesson and assistant-text choices open their detail dialog at
        ' once, passing the new action to it.
        CurTrueAction = New Action
        Select Case Me.ComboBox5.SelectedItem.ToString
            Case "(keine Aktion, Überprüfung fortsetzen)"
                CurTrueAction.ActionType = Action.ActionTypeEnum.ContinueControl
            Case "(keine Aktion, Überprüfung abbrechen)"
                CurTrueAction.ActionType = Action.ActionTypeEnum.CancelControl
            Case "Meldung anzeigen"
                CurTrueAction.ActionType = Action.ActionTypeEnum.ShowMessage
                CurTrueAction.WizardOrBalloonOrMessageText = ""
                evnShowMessage.ShowAndReturn(CurTrueAction)
            Case "Lektion wechseln"
                CurTrueAction.ActionType = Action.ActionTypeEnum.SetUnit
                CurTrueAction.UnitToGoTo = ""
                evnMoveOn.ShowAndReturn(TRoot, CurTrueAction)
            Case "Assistententext setzen"
                CurTrueAction.ActionType = Action.ActionTypeEnum.SetWizardText
                CurTrueAction.WizardOrBalloonOrMessageText = ""
                evnSetAssistant.ShowAndReturn(CurTrueAction)
            Case "Video fortsetzen"
                CurTrueAction.ActionType = Action.ActionTypeEnum.ContinueVideo
        End Select
    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        If IsInternal Then Exit Sub
        If ComboBox6.SelectedItem Is Nothing Then Exit Sub
        ' Same mapping as ComboBox5, but for the branch taken when the check does not hold.
        CurFalseAction = New Action
        Select Case Me.ComboBox6.SelectedItem.ToString
            Case "(keine Aktion, Überprüfung fortsetzen)"
                CurFalseAction.ActionType = Action.ActionTypeEnum.ContinueControl
            Case "(keine Aktion, Überprüfung abbrechen)"
                CurFalseAction.ActionType = Action.ActionTypeEnum.CancelControl
            Case "Meldung anzeigen"
                CurFalseAction.ActionType = Action.ActionTypeEnum.ShowMessage
                CurFalseAction.WizardOrBalloonOrMessageText = ""
                evnShowMessage.ShowAndReturn(CurFalseAction)
            Case "Lektion wechseln"
                CurFalseAction.ActionType = Action.ActionTypeEnum.SetUnit
                CurFalseAction.UnitToGoTo = ""
                evnMoveOn.ShowAndReturn(TRoot, CurFalseAction)
            Case "Assistententext setzen"
                CurFalseAction.ActionType = Action.ActionTypeEnum.SetWizardText
                CurFalseAction.WizardOrBalloonOrMessageText = ""
                evnSetAssistant.ShowAndReturn(CurFalseAction)
            Case "Video fortsetzen"
                CurFalseAction.ActionType = Action.ActionTypeEnum.ContinueVideo
        End Select
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim SI As Integer = Me.CheckedListBox1.SelectedIndex
        ' Nothing is moved when no row is selected or the row is already first.
        If SI = -1 Then Exit Sub
        If SI = 0 Then Exit Sub
        ' Swaps the item with the previous one, rebuilds the list and reselects the moved row, so
        ' repeated clicks keep moving it up.
        Dim DDT As Action.ControlItem = Me.MyItems(SI)
        Me.MyItems(SI) = Me.MyItems(SI - 1)
        Me.MyItems(SI - 1) = DDT
        RebuildList()
        Me.CheckedListBox1.SelectedIndex = SI - 1
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim SI As Integer = Me.CheckedListBox1.SelectedIndex
        If SI = -1 Then Exit Sub
        ' The last item cannot move down.
        If SI = Me.MyItems.Length - 1 Then Exit Sub
        Dim DDT As Action.ControlItem = Me.MyItems(SI)
        Me.MyItems(SI) = Me.MyItems(SI + 1)
        Me.MyItems(SI + 1) = DDT
        RebuildList()
        Me.CheckedListBox1.SelectedIndex = SI + 1
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim si As Integer = Me.CheckedListBox1.SelectedIndex
        If si = -1 Then Exit Sub
        ' Removes the selected item by shifting later items one slot left and then dropping the
        ' last slot. With 3 items and si 0, slots 0 and 1 take items 1 and 2, and ReDim to upper
        ' bound 1 leaves Length 2. With one item, ReDim to -1 empties the array.
        If Me.MyItems.Length > 1 Then
            For i As Integer = si To MyItems.Length - 2
                Me.MyItems(i) = Me.MyItems(i + 1)
            Next
        End If
        ReDim Preserve Me.MyItems(MyItems.Length - 2)
        RebuildList()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim si As Integer = Me.CheckedListBox1.SelectedIndex
        If si = -1 Then Exit Sub
        ' Editing copies the selected item into the input controls and then removes it from the
        ' list. Button3 must be clicked to put the edited item back, which places it at the top.
        Dim DDT As Action.ControlItem = Me.MyItems(si)

        Me.ComboBox1.Text = DDT.ObjectToCheck
        ' Uses the operator's numeric value as the ComboBox3 index.
        Me.ComboBox3.SelectedIndex = DDT.Operator
        Me.ComboBox4.Text = DDT.ValueToCheck
        Me.IsInternal = True
        Me.ComboBox5.SelectedIndex = GetCorrectValue(DDT.TrueAction.ActionType)
        Me.ComboBox6.SelectedIndex = GetCorrectValue(DDT.FalseAction.ActionType)
        Me.IsInternal = False
        ' Restores the item's own outcome actions, since the flagged selections above skipped
        ' creating new ones.
        Me.CurTrueAction = DDT.TrueAction
        Me.CurFalseAction = DDT.FalseAction

        ' Removal runs last, after all fields have been read, and relies on the selection still
        ' pointing at this item.
        Button4_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Returns the ComboBox5 or ComboBox6 index for an outcome type: 0 continue, 1 cancel, 2
    ''' message, 3 lesson, 4 assistant text, 5 video. These numbers must match the item order of
    ''' both combo boxes. A type not listed falls through and returns 0.
    ''' </summary>
    Function GetCorrectValue(ByVal G As Action.ActionTypeEnum) As Integer
        Select Case G
            Case Action.ActionTypeEnum.CancelControl
                Return 1
            Case Action.ActionTypeEnum.ContinueControl
                Return 0
            Case Action.ActionTypeEnum.ShowMessage
                Return 2
            Case Action.ActionTypeEnum.SetUnit
                Return 3
            Case Action.ActionTypeEnum.SetWizardText
                Return 4
            Case Action.ActionTypeEnum.ContinueVideo
                Return 5
        End Select
    End Function

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If Me.ComboBox1.SelectedItem Is Nothing Then Exit Sub
        ' Parses the "index (type, text)" string built in ShowAndReturn. For "3 (CheckBox,
        ' Agree)", the part before the first space gives 3, the text between "(" and the first
        ' comma gives CheckBox, and the part after ", " minus its closing ")" gives Agree.
        Dim DR As String = CStr(Me.ComboBox1.SelectedItem)
        Dim DDT As Integer = Integer.Parse(Split(DR, " ")(0))
        Dim DG As GraphicItem.DrawType = System.Enum.Parse(GetType(GraphicItem.DrawType), Split(Split(DR, ",")(0), "(")(1))
        Dim T As String = Split(DR, ", ")(1)
        T = T.Substring(0, T.Length - 1)


        ' Check boxes and radio buttons allow only their two fixed state values, so ComboBox4
        ' becomes a pick list. A text box accepts any typed value, so its suggestion list is just
        ' cleared.
        If DG = GraphicItem.DrawType.CheckBox Then
            Me.ComboBox4.DropDownStyle = ComboBoxStyle.DropDownList
            Me.ComboBox4.Items.Clear()
            Me.ComboBox4.Items.Add("Angehakt")
            Me.ComboBox4.Items.Add("Nicht angehakt")
        End If
        If DG = GraphicItem.DrawType.RadioButton Then
            Me.ComboBox4.DropDownStyle = ComboBoxStyle.DropDownList
            Me.ComboBox4.Items.Clear()
            Me.ComboBox4.Items.Add("Aktiviert")
            Me.ComboBox4.Items.Add("Nicht aktiviert")
        End If
        If DG = GraphicItem.DrawType.TextBox Then
            Me.ComboBox4.DropDownStyle = ComboBoxStyle.DropDown
            Me.ComboBox4.Items.Clear()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Reopens the detail dialog for the current true outcome. Continue-video and the two
        ' no-action types have no details, so nothing happens for them, nor while no outcome has
        ' been chosen.
        If Not Me.CurTrueAction Is Nothing Then
            With Me.CurTrueAction
                Select Case .ActionType
                    Case Action.ActionTypeEnum.ShowMessage
                        evnShowMessage.ShowAndReturn(Me.CurTrueAction)
                    Case Action.ActionTypeEnum.ContinueVideo
                    Case Action.ActionTypeEnum.CancelControl
                    Case Action.ActionTypeEnum.ContinueControl
                    Case Action.ActionTypeEnum.SetWizardText
                        evnSetAssistant.ShowAndReturn(Me.CurTrueAction)
                    Case Action.ActionTypeEnum.SetUnit
                        evnMoveOn.ShowAndReturn(TRoot, Me.CurTrueAction)
                End Select
            End With
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Works like Button5_Click, but for the false outcome.
        If Not Me.CurFalseAction Is Nothing Then
            With Me.CurFalseAction
                Select Case .ActionType
                    Case Action.ActionTypeEnum.ShowMessage
                        evnShowMessage.ShowAndReturn(Me.CurFalseAction)
                    Case Action.ActionTypeEnum.ContinueVideo
                    Case Action.ActionTypeEnum.CancelControl
                    Case Action.ActionTypeEnum.ContinueControl
                    Case Action.ActionTypeEnum.SetWizardText
                        evnSetAssistant.ShowAndReturn(Me.CurFalseAction)
                    Case Action.ActionTypeEnum.SetUnit
                        evnMoveOn.ShowAndReturn(TRoot, Me.CurFalseAction)
                End Select
            End With
        End If
    End Sub

End Class
End Namespace
