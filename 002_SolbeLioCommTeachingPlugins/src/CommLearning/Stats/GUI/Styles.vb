' Provides shared fonts and colors for the text styles of a statistics GUI. One 12-point generic
' sans-serif font is created lazily and cached, and the three heading fonts borrow only its
' family. Every other font property builds a new Font object on each read, so two reads never
' return the same instance. Colors are fixed named system colors.
Imports System.Drawing

Namespace CommLearning.Stats.GUI
    Public Class Styles

        ' Heading Font
        Private Shared _Tahoma As Font

        Public Shared ReadOnly Property Tahoma() As Font
            Get
                ' Built on the first read and kept in the shared field, so every later read
                ' returns the same instance.
                If _Tahoma Is Nothing Then
                    _Tahoma = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular, GraphicsUnit.Point)
                End If
                Return _Tahoma
            End Get
        End Property

        ' Heading 1
        Public Shared ReadOnly Property Heading1() As Font
            Get
                ' Only the family is taken from the cached font; size and style are set here,
                ' giving 18-point bold against the cached 12-point regular.
                Return New Font(Tahoma.FontFamily, 18, FontStyle.Bold, GraphicsUnit.Point)
            End Get
        End Property

        ' Heading 1 Color
        Public Shared ReadOnly Property Heading1Color() As Color
            Get
                Return Color.DarkBlue
            End Get
        End Property

        ' Heading 2
        Public Shared ReadOnly Property Heading2() As Font
            Get
                Return New Font(Tahoma.FontFamily, 15, FontStyle.Regular, GraphicsUnit.Point)
            End Get
        End Property

        ' Heading 2 Color
        Public Shared ReadOnly Property Heading2Color() As Color
            Get
                Return Color.Black
            End Get
        End Property

        ' Heading 3
        Public Shared ReadOnly Property Heading3() As Font
            Get
                Return New Font(Tahoma.FontFamily, 13, FontStyle.Regular, GraphicsUnit.Point)
            End Get
        End Property

        ' Heading 3 Color
        Public Shared ReadOnly Property Heading3Color() As Color
            Get
                Return Color.DarkSlateBlue
            End Get
        End Property

        ' Text (small)
        Public Shared ReadOnly Property TextSmall() As Font
            Get
                ' Same family, size and style as the cached font, but a separate new object on
                ' each read.
                Return New Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular, GraphicsUnit.Point)
            End Get
        End Property

        ' Text
        Public Shared ReadOnly Property Text() As Font
            Get
                ' Same 12-point size as TextSmall; only the generic serif family differs.
                Return New Font(FontFamily.GenericSerif, 12, FontStyle.Regular, GraphicsUnit.Point)
            End Get
        End Property

        ' Text Color
        Public Shared ReadOnly Property TextColor() As Color
            Get
                Return Color.Black
            End Get
        End Property

    End Class
End Namespace
