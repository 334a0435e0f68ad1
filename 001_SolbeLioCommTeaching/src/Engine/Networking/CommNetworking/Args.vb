Namespace Engine.Networking.CommNetworking
    ''' <summary>
    ''' A list of arguments send to a remote command
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Args
        Inherits SolbeLio.CommTeaching.Extensions.Collections.List

        ''' <summary>
        ''' Add a new argument
        ''' </summary>
        ''' <param name="Value">The value for the argument as a string</param>
        ''' <param name="ArgCode">The argument code</param>
        ''' <returns>True, both when an existing argument has been overwritten and when a new argument has been added</returns>
        ''' <remarks></remarks>
        Public Function AddArg(ByVal Value As String, ByVal ArgCode As String) As Boolean
            ' The parameters are (Value, ArgCode), the reverse order of the Argument constructor.
            ' An existing code is replaced, so the last value wins. The result is True in both
            ' cases, so it cannot show which case happened.
            Dim tArg As New Argument(ArgCode, Value)
            If ContainsKey(ArgCode) Then
                Me.Item(ArgCode) = tArg
                Return True
            Else
                Me.Add(ArgCode, tArg)
                Return True
            End If
        End Function

        ''' <summary>
        ''' Create a new argument list
        ''' </summary>
        ''' <param name="Arguments">The arguments to place in the object (or leave empty for an empty object)</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal ParamArray Arguments() As Argument)
            ' A Nothing array throws from LBound, which is outside the Try. Each element is added
            ' separately: if reading it or Add throws, only that element is skipped.
            For i As Integer = LBound(Arguments) To UBound(Arguments)
                Try
                    Add(Arguments(i).ArgCode, Arguments(i))
                Catch ex As System.Exception

                End Try
            Next
        End Sub

        ''' <summary>
        ''' Create a new argument list
        ''' </summary>
        ''' <param name="Arguments">The arguments to place in the object (or leave empty for an empty object)</param>
        ''' <returns>The argument list</returns>
        ''' <remarks></remarks>
        Public Shared Function FromData(ByVal ParamArray Arguments() As Argument) As Args
            Dim retVal As New Args(Arguments)
            Return retVal
        End Function


        Default Public Overloads Property Item(ByVal key As String) As Argument
            Get
                ' CType throws InvalidCastException if the stored item is not an Argument.
                Return CType(MyBase.Item(key), Argument)
            End Get
            Set(ByVal value As Argument)
                MyBase.Item(key) = value
            End Set
        End Property

    End Class
End Namespace
