Namespace Plugins.SoftWare.GUI
    ''' <summary>
    ''' The picture of a tip balloon: an index into TipForm.ImageList1 (0 blank, 1 info, 2 warning).
    ''' The aliases are the names different callers use for the same picture.
    ''' </summary>
    Public Enum IconConstants
        None = 0
        Info = 1
        InfoIcon = 1
        Information = 1
        Warning = 2
        Exclamation = 2
    End Enum
End Namespace
