Imports SolbeLio.CommTeaching.GUIExtensions

Namespace RemoteControl
''' <summary>
''' "Erweitert...": the options of a demonstration. LoadValues shows the fields; OK takes the
''' boxes back into them.
''' </summary>
Friend Class StartDemoEx
    Inherits IconDialog

    Friend DemoimVollbildmodusstarten As Boolean
    Friend DieDemonehmerDürfenAusDerDemoAussteigen As Boolean
    Friend DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub LoadValues()
        chkVollbild.Checked = DemoimVollbildmodusstarten
        chkAussteigen.Checked = DieDemonehmerDürfenAusDerDemoAussteigen
        chkWechseln.Checked = DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln
    End Sub

    Private Sub DialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl1.OkClicked
        DemoimVollbildmodusstarten = chkVollbild.Checked
        DieDemonehmerDürfenAusDerDemoAussteigen = chkAussteigen.Checked
        DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln = chkWechseln.Checked
    End Sub
End Class
End Namespace
