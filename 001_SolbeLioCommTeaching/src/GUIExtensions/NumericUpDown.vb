Namespace GUIExtensions
    ''' <summary>
    ''' The framework's up-down box with an optional unit shown after the number, e.g. "30 s".
    ''' </summary>
    Public Class NumericUpDown
        Inherits System.Windows.Forms.NumericUpDown

        Private _TextAfter As String

        ''' <summary>
        ''' Text shown after the value; Nothing or "" shows the bare number.
        ''' </summary>
        <System.ComponentModel.DefaultValue(CStr(Nothing))> _
        Public Property TextAfter() As String
            Get
                Return _TextAfter
            End Get
            Set(ByVal Value As String)
                _TextAfter = Value
                UpdateEditText()
            End Set
        End Property

        Private Updating As Boolean

        Protected Overrides Sub UpdateEditText()
            ' Setting Text can lead back here; the inner call is skipped.
            If Updating Then Exit Sub
            Updating = True
            Try
                MyBase.UpdateEditText()
                If _TextAfter <> "" Then
                    ChangingText = True
                    Text &= " " & _TextAfter
                End If
            Finally
                Updating = False
            End Try
        End Sub

        ''' <summary>
        ''' Typed text is read without the unit.
        ''' </summary>
        Protected Overrides Sub ValidateEditText()
            If _TextAfter <> "" AndAlso Text.EndsWith(" " & _TextAfter) Then Text = Text.Substring(0, Text.Length - _TextAfter.Length - 1)
            MyBase.ValidateEditText()
        End Sub
    End Class
End Namespace
