' Stand-in for the Crownwood.Magic library (Common namespace): the style enumerations the designers set.
Namespace Crownwood.Magic.Common
    ''' <summary>Drawing style of a control. Kept for the designers; every style draws the same.</summary>
    Public Enum VisualStyle
        IDE
        Plain
    End Enum

    ''' <summary>Orientation of a menu bar.</summary>
    Public Enum Direction
        Horizontal
        Vertical
    End Enum
End Namespace
