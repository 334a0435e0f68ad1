' Holds one internet-access policy: allowed and forbidden hosts, forbidden words and extensions,
' whether extra sites and all ports are allowed, and the remote host it belongs to. The
' constructor normalises the input arrays and expands a youth-protection marker word into a
' built-in uppercase word list. ToString and FromString turn the policy into a pipe-separated
' string with comma-joined list fields and back.
Imports SolbeLio.CommTeaching.Plugins.CommBase
Namespace PermissionManagement
Public Class InternetAccessInfo

    Private _CanAccessAllPorts As Boolean
    Private _AllowedHosts As String()
    Private _ForbiddenHosts As String()
    Private _AllowExtra As Boolean
    ''' <summary>
    ''' _ForbiddenWordsSafe keeps the words as given, marker included, and is what ToString writes.
    ''' _ForbiddenWords is the uppercased, expanded form returned by ForbiddenWords.
    ''' </summary>
    Private _ForbiddenWordsSafe As String()
    Private _ForbiddenWords As String()
    Private _ForbiddenExtensions As String()
    Private _RemoteHost As String

    ''' <summary>
    ''' Put in place of the marker as is, without uppercasing.
    ''' </summary>
    Private Const NotYouthFreeWordsFirst As String = "\Warian\W"

    ''' <summary>
    ''' Alternatives joined by |. They are split on | and uppercased, then appended after the
    ''' caller's words.
    ''' </summary>
    Private Const NotYouthFreeWords As String = _
        "\Warier|\Warisch|\Waryan|\Weroti|\Wonan|\Wporn\W|" & _
        "\Wsex\W|\Wtitte|\Wwichse|adult\W|\Warier|" & _
        "\Warsch|bisexual|blowjob|bumsen|callgirl|" & _
        "celebriti|cockring|cum\W|cumshot|dessous|" & _
        "dildo|fetish|fick|fotze|fuck|gangbang|gay|" & _
        "hardcore|horny|hure|inzest|kamasutra|lesbi|" & _
        "lesbian|lesbo|lolita|manga|masturb|möse|" & _
        "muschi|nigger|nude\W|nudist|oral|orgasm|" & _
        "pisse|porn|pussy|" & _
        "sexy|" & _
        "softcore|sperma|" & _
        "sieg\Wheil|swastika|tits|topless|" & _
        "vagina|vibrator|votze|voyeur|wixe"


    Public ReadOnly Property CanAccessAllPorts() As Boolean
        Get
            Return _CanAccessAllPorts
        End Get
    End Property

    Public ReadOnly Property AllowedHosts() As String()
        Get
            Return _AllowedHosts
        End Get
    End Property

    Public ReadOnly Property ForbiddenHosts() As String()
        Get
            Return _ForbiddenHosts
        End Get
    End Property

    Public ReadOnly Property AllowExtra() As Boolean
        Get
            Return _AllowExtra
        End Get
    End Property

    Public ReadOnly Property ForbiddenWords() As String()
        Get
            Return _ForbiddenWords
        End Get
    End Property

    Public ReadOnly Property ForbiddenWordsSafe() As String()
        Get
            Return _ForbiddenWordsSafe
        End Get
    End Property

    Public ReadOnly Property ForbiddenExtensions() As String()
        Get
            Return _ForbiddenExtensions
        End Get
    End Property

    Public ReadOnly Property RemoteHost() As String
        Get
            Return _RemoteHost
        End Get
    End Property

    ''' <summary>
    ''' For each array, a single empty-string element is treated as an empty list; that is what
    ''' splitting an empty field yields in FromString. The arrays must not be Nothing, since their
    ''' Length is read.
    ''' </summary>
    Public Sub New(ByVal ForbiddenHosts As String(), ByVal ForbiddenWords As String(), _
                   ByVal ForbiddenExtensions As String(), ByVal AllowExtra As Boolean, _
                   ByVal AllowedHosts As String(), ByVal CanAccessAllPorts As Boolean, _
                   ByVal RemoteHost As String)

        MyBase.New()

        If ForbiddenHosts.Length = 1 AndAlso ForbiddenHosts(0) = "" Then
            _ForbiddenHosts = New String() {}
        Else
            _ForbiddenHosts = ForbiddenHosts
        End If

        If ForbiddenExtensions.Length = 1 AndAlso ForbiddenExtensions(0) = "" Then
            _ForbiddenExtensions = New String() {}
        Else
            _ForbiddenExtensions = ForbiddenExtensions
        End If

        If ForbiddenWords.Length = 1 AndAlso ForbiddenWords(0) = "" Then
            _ForbiddenWordsSafe = New String() {}
        Else
            _ForbiddenWordsSafe = ForbiddenWords
        End If

        ' _ForbiddenWords starts at the same length as the given words. Each word is uppercased,
        ' except the marker (jugendschutz), matched case-insensitively, which becomes
        ' NotYouthFreeWordsFirst.
        ReDim Me._ForbiddenWords(Me._ForbiddenWordsSafe.Length - 1)

        Dim i As Integer
        Dim FoundTempWord As Boolean
        For i = 0 To Me._ForbiddenWordsSafe.Length - 1
            If Me._ForbiddenWordsSafe(i).ToLower() = "(jugendschutz)" Then
                FoundTempWord = True
                Me._ForbiddenWords(i) = NotYouthFreeWordsFirst
            Else
                Me._ForbiddenWords(i) = Me._ForbiddenWordsSafe(i).ToUpper()
            End If
        Next i

        ' The list is appended once, however many markers occur. Example: {"foo",
        ' "(Jugendschutz)"} gives FOO, then NotYouthFreeWordsFirst, then the uppercased list.
        If FoundTempWord Then
            Dim TempArray As String() = Split(NotYouthFreeWords.ToUpper(), "|")
            ' ReDim Preserve grows the array by the list length, and the loop fills the new slots
            ' starting at the old length.
            ReDim Preserve Me._ForbiddenWords(Me._ForbiddenWords.Length + TempArray.Length - 1)
            For i = 0 To TempArray.Length - 1
                Me._ForbiddenWords(Me._ForbiddenWords.Length - TempArray.Length + i) = TempArray(i)
            Next i
        End If

        Me._AllowExtra = AllowExtra

        If AllowedHosts.Length = 1 AndAlso AllowedHosts(0) = "" Then
            Me._AllowedHosts = New String() {}
        Else
            Me._AllowedHosts = AllowedHosts
        End If

        Me._CanAccessAllPorts = CanAccessAllPorts
        Me._RemoteHost = RemoteHost

    End Sub

    ''' <summary>
    ''' Fields: 0 is CInt(Not AllowExtra), 1 a constant 0, 2 CInt(CanAccessAllPorts), then allowed
    ''' hosts, forbidden hosts, forbidden words and extensions, each comma-joined, ending with |.
    ''' Words come from _ForbiddenWordsSafe, so the marker is stored and not its expansion.
    ''' RemoteHost is not written. Example: AllowExtra True, CanAccessAllPorts False and empty lists
    ''' give 0|0|0|||||.
    ''' </summary>
    Public Shadows Function ToString() As String
        Dim TempStr As String
        TempStr = CInt(Not _AllowExtra).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + "|0|" + CInt(_CanAccessAllPorts).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + "|" + String.Join(",", _AllowedHosts) + "|" + String.Join(",", _ForbiddenHosts) + "|" + String.Join(",", _ForbiddenWordsSafe) + "|" + String.Join(",", _ForbiddenExtensions) + "|"

        Return TempStr
    End Function

    ''' <summary>
    ''' Empty or Nothing input gives the fully permissive policy. Otherwise the fields are read by
    ''' the indexes ToString uses, and field 1 is ignored. Each list field is split on commas, so an
    ''' empty field becomes one empty string, which the constructor turns into an empty array. Field
    ''' 0 is inverted back: -1 gives AllowExtra False, and 0 gives True.
    ''' </summary>
    Public Shared Function FromString(ByVal Str As String, ByVal RemoteHost As String) As InternetAccessInfo
        Dim StrArray As String()

        If Str Is Nothing OrElse Str = "" Then 'no restriction installed wild west settings with all web sites allowed
            Return New InternetAccessInfo(New String() {}, New String() {}, New String() {}, True, New String() {}, True, RemoteHost)
        Else
            StrArray = System.Text.RegularExpressions.Regex.Split(Str, "\|")

            Return New InternetAccessInfo(System.Text.RegularExpressions.Regex.Split(StrArray(4), ","), System.Text.RegularExpressions.Regex.Split(StrArray(5), ","), System.Text.RegularExpressions.Regex.Split(StrArray(6), ","), Not CBool(Integer.Parse(StrArray(0), System.Globalization.NumberFormatInfo.InvariantInfo)), System.Text.RegularExpressions.Regex.Split(StrArray(3), ","), CBool(Integer.Parse(StrArray(2), System.Globalization.NumberFormatInfo.InvariantInfo)), RemoteHost)
        End If
    End Function
End Class

End Namespace
