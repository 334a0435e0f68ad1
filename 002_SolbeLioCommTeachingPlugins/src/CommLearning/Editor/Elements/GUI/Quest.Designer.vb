Namespace CommLearning.Editor.Elements.GUI
    Partial Class Quest
        Inherits Docking.DockChild

        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents CommFrame1 As CommTeaching.GUIExtensions.CommFrame
        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents chkIncludeResults As System.Windows.Forms.CheckBox
        Friend WithEvents pnlRadioEvl As System.Windows.Forms.Panel
        Friend WithEvents Label8 As System.Windows.Forms.Label
        Friend WithEvents Label19 As System.Windows.Forms.Label
        Friend WithEvents Label20 As System.Windows.Forms.Label
        Friend WithEvents Label21 As System.Windows.Forms.Label
        Friend WithEvents Label22 As System.Windows.Forms.Label
        Friend WithEvents Label23 As System.Windows.Forms.Label
        Friend WithEvents txtRdChEvl1 As System.Windows.Forms.TextBox
        Friend WithEvents Label25 As System.Windows.Forms.Label
        Friend WithEvents txtRdChEvl2 As System.Windows.Forms.TextBox
        Friend WithEvents txtRdChEvl3 As System.Windows.Forms.TextBox
        Friend WithEvents txtRdChEvl6 As System.Windows.Forms.TextBox
        Friend WithEvents txtRdChEvl4 As System.Windows.Forms.TextBox
        Friend WithEvents txtRdChEvl5 As System.Windows.Forms.TextBox
        Friend WithEvents pnlCheckEvl As System.Windows.Forms.Panel
        Friend WithEvents txtChAnsEvl1 As System.Windows.Forms.TextBox
        Friend WithEvents Label26 As System.Windows.Forms.Label
        Friend WithEvents Label27 As System.Windows.Forms.Label
        Friend WithEvents Label28 As System.Windows.Forms.Label
        Friend WithEvents txtChAnsEvl2 As System.Windows.Forms.TextBox
        Friend WithEvents txtChAnsEvl3 As System.Windows.Forms.TextBox
        Friend WithEvents Label29 As System.Windows.Forms.Label
        Friend WithEvents txtChAnsEvl6 As System.Windows.Forms.TextBox
        Friend WithEvents Label30 As System.Windows.Forms.Label
        Friend WithEvents Label31 As System.Windows.Forms.Label
        Friend WithEvents txtChAnsEvl4 As System.Windows.Forms.TextBox
        Friend WithEvents txtChAnsEvl5 As System.Windows.Forms.TextBox
        Friend WithEvents Label32 As System.Windows.Forms.Label
        Friend WithEvents pnlTextEvl As System.Windows.Forms.Panel
        Friend WithEvents Label24 As System.Windows.Forms.Label
        Friend WithEvents cbMultiLineEvl As System.Windows.Forms.CheckBox
        Friend WithEvents Label33 As System.Windows.Forms.Label
        Friend WithEvents CommLine1 As CommTeaching.GUIExtensions.CommLine
    End Class
End Namespace
