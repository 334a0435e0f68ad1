Imports System.Globalization

Namespace PermissionManagement
    ''' <summary>
    ''' The programs part of a right set: whether programs are checked at all, whether programs
    ''' without a rule may run, and the rules. Fields are separated by "*", the fields of a rule by
    ''' "|" (frmAddProg keeps both out of the names).
    ''' </summary>
    Public NotInheritable Class ProgramAccessInfo
        Public Enabled As Boolean
        Public AllowExtra As Boolean
        Public ReadOnly Items As New ProcessRuleCollection

        Public Overrides Function ToString() As String
            Dim Result As String = CInt(Enabled).ToString(CultureInfo.InvariantCulture) & "*" & CInt(AllowExtra).ToString(CultureInfo.InvariantCulture)
            For Each Rule As ProcessRule In Items
                Result &= "*" & Rule.ToString
            Next
            Return Result
        End Function

        Public Shared Function FromString(ByVal Text As String) As ProgramAccessInfo
            Dim Result As New ProgramAccessInfo
            Dim Parts() As String = Split(Text, "*")
            If Parts.Length < 2 Then Return Result
            Result.Enabled = Integer.Parse(Parts(0), CultureInfo.InvariantCulture) <> 0
            Result.AllowExtra = Integer.Parse(Parts(1), CultureInfo.InvariantCulture) <> 0
            For i As Integer = 2 To Parts.Length - 1
                Result.Items.Add(ProcessRule.FromString(Parts(i)))
            Next
            Return Result
        End Function
    End Class

    ''' <summary>
    ''' Allows or forbids a program, found by the MD5 hash of its file, its full file name or its
    ''' process name (without extension, any case).
    ''' </summary>
    Public NotInheritable Class ProcessRule
        Public Enum ProcessRuleConstants
            Hash
            FileName
            ProcName
        End Enum

        Public ReadOnly Kind As ProcessRuleConstants
        Public ReadOnly Allowed As Boolean
        Public ReadOnly Value As String
        Public Name As String
        Public Enabled As Boolean = True

        Public Sub New(ByVal Kind As ProcessRuleConstants, ByVal Allowed As Boolean, ByVal Value As String, ByVal Name As String)
            Me.Kind = Kind
            Me.Allowed = Allowed
            Me.Value = Value
            Me.Name = Name
        End Sub

        ''' <summary>
        ''' Whether the program at File (its process named ProcessName) is the one this rule names.
        ''' Hash is the file's MD5 hash, asked for only when a hash rule needs it.
        ''' </summary>
        Public Function Matches(ByVal File As String, ByVal ProcessName As String, ByVal Hash As Func(Of String)) As Boolean
            Select Case Kind
                Case ProcessRuleConstants.Hash
                    Return File <> "" AndAlso String.Equals(Hash(), Value, StringComparison.OrdinalIgnoreCase)
                Case ProcessRuleConstants.FileName
                    Return String.Equals(File, Value, StringComparison.OrdinalIgnoreCase)
                Case Else
                    Return String.Equals(ProcessName, IO.Path.GetFileNameWithoutExtension(Value), StringComparison.OrdinalIgnoreCase)
            End Select
        End Function

        Public Overrides Function ToString() As String
            Return CInt(Kind).ToString(CultureInfo.InvariantCulture) & "|" & CInt(Allowed).ToString(CultureInfo.InvariantCulture) & "|" & _
                CInt(Enabled).ToString(CultureInfo.InvariantCulture) & "|" & Value & "|" & Name
        End Function

        Public Shared Function FromString(ByVal Text As String) As ProcessRule
            Dim Parts() As String = Split(Text, "|", 5)
            Dim Result As New ProcessRule(CType(Integer.Parse(Parts(0), CultureInfo.InvariantCulture), ProcessRuleConstants), Integer.Parse(Parts(1), CultureInfo.InvariantCulture) <> 0, Parts(3), Parts(4))
            Result.Enabled = Integer.Parse(Parts(2), CultureInfo.InvariantCulture) <> 0
            Return Result
        End Function
    End Class
End Namespace
