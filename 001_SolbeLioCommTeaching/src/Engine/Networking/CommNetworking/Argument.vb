' Holds one code/value pair for a remote command and turns it into one ';'-separated text field
' and back. ToString escapes semicolons inside either part so that the split in FromString finds
' only the separator that ToString wrote.
Namespace Engine.Networking.CommNetworking
    ''' <summary>
    ''' An argument for a remote command
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Argument


        Public ArgCode, Value As String

        Public Sub New(ByVal ArgCode As String, ByVal Value As String)
            ' A null value is stored as an empty string, so a newly built argument writes its
            ' value as an empty field.
            If Value Is Nothing Then
                Me.Value = ""
            Else
                MyClass.Value = Value
            End If
            MyClass.ArgCode = ArgCode
        End Sub

        Public Shared Function FromData(ByVal ArgCode As String, ByVal Value As String) As Argument
            Dim retVal As New Argument(ArgCode, Value)
            Return retVal
        End Function

        ''' <summary>
        ''' Serializes the Argument to a string
        ''' </summary>
        ''' <returns>The serialized Argument as a string</returns>
        ''' <remarks></remarks>
        Public Function ToString() As String
            ' Example: ArgCode "a;b" and Value "x;y" give "a\!cb;x\!ky". Each side uses its own
            ' escape, and FromString undoes each one separately.
            Dim t1 As String = Replace(ArgCode, ";", "\!c")
            Dim sep As String = ";"
            Dim t2 As String = Replace(Value, ";", "\!k")
            Return t1 & sep & t2
        End Function

        Public Shared Function FromString(ByVal TheString As String) As Argument
            Dim RetVal As String() = Split(TheString, ";")
            ' Fewer than two fields throws, and any field after the second is ignored.
            If RetVal Is Nothing OrElse RetVal.Length < 2 Then
                Throw New System.FormatException("The argument string does not have the expected format.")
            End If
            Return New Argument(Replace(RetVal(0), "\!c", ";"), Replace(RetVal(1), "\!k", ";"))
        End Function

    End Class
End Namespace
