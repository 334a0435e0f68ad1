' Hosts an interactive fraction exercise as a lesson element. In the editor it supplies a create
' form and stores LessonInfo settings as bytes. At playback it swaps the player's main control for
' a panel that holds a FracTask. GetTag drives the playback path: it builds the panel, saves the
' previous main control, subscribes to the task's answer events and starts the first task through
' BeginNext. The answer handlers record statistics when enabled, then either advance the lesson or
' start another task. RestoreStuff runs on the player's LessonChanging event, puts the saved
' control back and disposes the panel. _CurrentSettings is shared by all of these and is filled
' from the create form, from Settings or from defaults in GetTag.
Option Strict On
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI
Namespace CommLearning.Editor.Elements

'======================================================================================================
''' <summary>
''' Enthält alle Funktionen und Eigenschaften zur Kontrolle des Bruch-Editor-Interfaces
''' </summary>
'======================================================================================================
Public Class FractionEditor
    Inherits ElementBase

    ''' <summary>
    ''' Create form, built lazily by GetCreateForm and released by ClosingCreateForm after its
    ''' values have been copied.
    ''' </summary>
    Private _Frm As GUI.FractionEditor

    ''' <summary>
    ''' Panel that replaces the player's main control during playback; Nothing when no exercise is
    ''' shown.
    ''' </summary>
    Private FT As Panel
    ''' <summary>
    ''' Task control placed inside the panel; it raises the answer and text events that are handled
    ''' here.
    ''' </summary>
    Private FTC As FracTask
    ''' <summary>
    ''' Main control saved in GetTag before the swap, so that RestoreStuff can put it back.
    ''' </summary>
    Private OldCT As Control
    Private _Name As String = "Aufgaben und Tests\Bruch- Aufgabe"
    ''' <summary>
    ''' Settings read by GetTag, BeginNext and both answer handlers; GetTag fills in defaults while
    ''' this is still Nothing.
    ''' </summary>
    Friend _CurrentSettings As LessonInfo
    Private _Visible As Boolean = True

    '==================================================================================================
    ''' <summary>
    ''' Schließt das Create- Form
    ''' </summary>
    '==================================================================================================
    Public Overrides Sub ClosingCreateForm()
        ' Values are copied before Dispose so the settings outlive the form; clearing _Frm makes
        ' GetCreateForm build a new form on its next call.
        If _Frm IsNot Nothing AndAlso Not _Frm.IsDisposed Then
            _CurrentSettings = _Frm.GetValues()
            _Frm.Dispose()
            _Frm = Nothing
        End If
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Erstellt eine neue Instanz dieses Elements
    ''' </summary>
    '==================================================================================================
    Public Overrides Function CreateInstance() As ElementBase
        Return New FractionEditor()
    End Function

    '==================================================================================================
    ''' <summary>
    ''' Beschreibung des Elements
    ''' </summary>
    '==================================================================================================
    Public Overrides ReadOnly Property Description As String
        Get
            Return "Fügt eine Bruch- Aufgabe oder -Übung ein."
        End Get
    End Property

    '==================================================================================================
    ''' <summary>
    ''' Erstellt ein neues Create- Form und gibt es zurück
    ''' </summary>
    '==================================================================================================
    Public Overrides Function GetCreateForm() As SolbeLio.CommTeaching.Docking.DockChild
        ' Reuses the open form, so repeated calls return the same instance until ClosingCreateForm
        ' clears it.
        If _Frm Is Nothing Then _Frm = New GUI.FractionEditor(Me)
        Return _Frm
    End Function

    '==================================================================================================
    ''' <summary>
    ''' Stellt Position und Layout des Konrollelements wieder her
    ''' </summary>
    '==================================================================================================
    Private Sub RestoreStuff()
        ' The handler unsubscribes itself first, so it runs once per GetTag call; the check on FT
        ' makes a second call harmless.
        RemoveHandler Player.LessonChanging, AddressOf RestoreStuff
        If FT IsNot Nothing Then
            ' The control saved in GetTag is restored before the panel is disposed, so the player
            ' is never left pointing at a disposed control.
            Player.MainControl = OldCT
            FT.Dispose()
            FT = Nothing
        End If
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Zeigt etwas Text an
    ''' </summary>
    '==================================================================================================
    Private Sub ShowText(ByVal Text As String)
        MsgBox(Text, MsgBoxStyle.Information, "Info")
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Reaktion auf falsche Antwort
    ''' </summary>
    '==================================================================================================
    Private Sub AnsweredInC()
        ' Unlike AnsweredC, no message is shown for a wrong answer; the player count is only
        ' updated when the element is a graded task.
        If _CurrentSettings.IncludeInToStats Then Player.TaskAnsweredIncorrectly()

        ' With the jump setting the lesson moves on after the first answer; otherwise another
        ' random task starts in the same panel.
        If _CurrentSettings.JumpToNextLessonAfterFirstTask Then
            Player.MoveNext()
        Else
            BeginNext()
        End If
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Reaktion auf richtige Antwort
    ''' </summary>
    '==================================================================================================
    Private Sub AnsweredC()
        ' Random.Next excludes the upper bound, so the draw is 1 to 5, and each value has its own
        ' message.
        Select Case New Random().Next(1, 6)
            Case 1 : MsgBox("Herzlichen Glückwunsch! Ihre Antwort ist richtig", MsgBoxStyle.Information, "Alles richtig")
            Case 2 : MsgBox("Ihre Antwort ist richtig! Gut gemacht", MsgBoxStyle.Information, "Alles richtig")
            Case 3 : MsgBox("Exakt!", MsgBoxStyle.Information, "Alles richtig")
            Case 4 : MsgBox("Genau, das ist richtig!", MsgBoxStyle.Information, "Alles richtig")
            Case 5 : MsgBox("Ihre Antwort war richtig! Herzlichen Glückwunsch", MsgBoxStyle.Information, "Alles richtig")
        End Select

        ' Statistics are recorded only for graded tasks; when CurrentUnit is Nothing, only the
        ' player count is updated.
        If _CurrentSettings.IncludeInToStats Then
            Player.TaskAnsweredCorrectly()
            If CurrentUnit IsNot Nothing Then CurrentUnit.StatForThisComputer.AddStatData(Me, "Bruchrechen- Aufgabe", New Byte() {&H1})
        End If

        If _CurrentSettings.JumpToNextLessonAfterFirstTask Then
            Player.MoveNext()
        Else
            BeginNext()
        End If
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Gibt den XHTML- Quellcode des Elements zurück
    ''' </summary>
    ''' <param name="IsPreview">Darstellung in der Vorschau?</param>
    ''' <param name="IsWBT">Darstellung für die WBT?</param>
    ''' <returns>XHTML- Quellcode des Elements.</returns>
    '==================================================================================================
    Public Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String
        ' There are three outcomes: preview returns a notice, WBT output returns an unavailability
        ' notice, and the normal player case builds the live exercise as a side effect and returns
        ' Nothing.
        If IsPreview Then
            Return "<p><FONT style=""FONT-SIZE: 13pt"" face=""Microsoft Sans Serif"" color=#00008b><b>Bruch- Aufgaben und Übungen lassen sich in der Vorschau nicht anzeigen. </b></font></p><p>Klicken Sie im Editor auf ""Test"", um die Aufgaben/Übungen zu testen.</p>"
        ElseIf Not IsWBT Then
            ' Without a player nothing is built, and the method falls through to return Nothing.
            If Player IsNot Nothing Then
                ' The panel and the task control are reused across calls unless they are missing
                ' or disposed, as happens after RestoreStuff.
                If FT Is Nothing OrElse FT.IsDisposed Then FT = New Panel
                If FTC Is Nothing OrElse FTC.IsDisposed Then FTC = New FracTask
                If _CurrentSettings Is Nothing Then
                    ' Defaults: 1023 has bits 0 to 9 set, so BeginNext accepts every drawn type.
                    ' Fractions are random, difficulty is 1, there is no jump and no statistics,
                    ' which also selects the practice title below.
                    _CurrentSettings = New LessonInfo With {.PossibleLessonTypes = CType(1023, FracTask.FracTaskConstants), .Difficulty = 1, .RandomizeFractions = True, .JumpToNextLessonAfterFirstTask = False, .IncludeInToStats = False}
                End If
                Dim TitleBox As AutoSizeTextBox
                Dim ContentPanel As Panel
                Dim TitlePanel As New Panel
                ContentPanel = New Panel
                ' The 48-pixel title strip is docked Top, and the content panel fills the rest.
                TitlePanel.Height = 48
                TitleBox = New AutoSizeTextBox With {.Dock = DockStyle.Fill, .UseWidth = False, .ForeColor = Color.White}
                If _CurrentSettings.IncludeInToStats Then
                    TitleBox.Text = "Bruchrechenaufgabe"
                    TitleBox.BackColor = Color.DodgerBlue
                Else
                    TitleBox.Text = "Bruchrechenübung"
                    TitleBox.BackColor = Color.LightSteelBlue
                End If
                TitlePanel.Controls.Add(TitleBox)
                TitlePanel.Dock = DockStyle.Top
                ContentPanel.Dock = DockStyle.Fill
                FT.Controls.Add(ContentPanel)
                ' ContentPanel is added before TitlePanel. WinForms docks in reverse order of the
                ' control collection, so the top-docked title claims its strip first and the fill
                ' panel takes the remaining space.
                FT.Controls.Add(TitlePanel)
                ' Removing before adding keeps a single subscription when GetTag runs more than
                ' once.
                RemoveHandler Player.LessonChanging, AddressOf RestoreStuff
                AddHandler Player.LessonChanging, AddressOf RestoreStuff
                ' OldCT must be read before the main control is replaced further down; otherwise
                ' RestoreStuff would restore the panel itself.
                OldCT = Player.MainControl
                FTC.Dock = DockStyle.Fill
                ContentPanel.Controls.Add(FTC)

                ' The font family comes from the control still shown at this point, the one saved
                ' in OldCT, at a size of 12 pixels.
                FTC.Font = New Font(Player.MainControl.Font.FontFamily, 12, FontStyle.Regular, GraphicsUnit.Pixel)
                FTC.Visible = True
                FTC.BackColor = Color.White
                AddHandler FTC.AnsweredCorrect, AddressOf AnsweredC
                AddHandler FTC.AnsweredInCorrect, AddressOf AnsweredInC
                AddHandler FTC.SetTextEvent, AddressOf ShowText
                Player.MainControl = FT
                ' The first task starts only after the panel is in place and the answer events are
                ' wired.
                BeginNext()
            End If
        Else
            Return "<b>Bruchaufgaben sind im WBT von " & SolbeLio.CommTeaching.Plugins.CommBase.Localization.CurrentSoftwareName & " momentan nicht verf&uuml;gbar. Bitte benutzen Sie " & SolbeLio.CommTeaching.Plugins.CommBase.Localization.CurrentSoftwareName & " zum Betrachten dieser Seite.</b>"
        End If
        Return Nothing
    End Function

    '==================================================================================================
    ''' <summary>
    ''' Startet die nächste Aufgabe/Übung
    ''' </summary>
    '==================================================================================================
    Private Sub BeginNext()
        ' Picks one task type as a single bit value, then starts it in FTC.
        Dim i As Integer
        With New Random()
            ' Every draw uses exponent 0 to 9 (upper bound excluded), giving 1 to 512. 2 ^ n yields
            ' a Double, which is exact for these powers.
            i = CInt(2 ^ .Next(0, 10))
            ' Redraws until the bit is allowed. PossibleLessonTypes must have at least one of bits
            ' 0 to 9 set, otherwise the loop never ends. Example: with value 5 only 1 and 4 are
            ' accepted.
            While (i And CInt(_CurrentSettings.PossibleLessonTypes)) = 0
                i = CInt(2 ^ .Next(0, 10))
            End While
            ' With random fractions both fractions are passed as Nothing; otherwise the four
            ' stored numerator and denominator values build the pair.
            If _CurrentSettings.RandomizeFractions Then
                FTC.BeginTask(CType(i, FracTask.FracTaskConstants), Nothing, Nothing, _CurrentSettings.Difficulty)
            Else
                FTC.BeginTask(CType(i, FracTask.FracTaskConstants), New Fraction(_CurrentSettings.FirstFractionNumerator, _CurrentSettings.FirstFractionDenominator), New Fraction(_CurrentSettings.SecondFractionNumerator, _CurrentSettings.SecondFractionDenominator), _CurrentSettings.Difficulty)
            End If
        End With
    End Sub

    '==================================================================================================
    ''' <summary>
    ''' Ist das Element verändert worden?
    ''' </summary>
    ''' <returns>Ist das Element verändert worden?</returns>
    '==================================================================================================
    Public Overrides ReadOnly Property HasChanged() As Boolean
        Get
            Return True
        End Get
    End Property

    '==================================================================================================
    ''' <summary>
    ''' Kann das Element mehrfach benutzt werden?
    ''' </summary>
    ''' <returns>Kann das Element mehrfach benutzt werden?</returns>
    '==================================================================================================
    Public Overrides ReadOnly Property Highlander() As Boolean
        Get
            Return True
        End Get
    End Property

    '==================================================================================================
    ''' <summary>
    ''' Muss das Element alleine auf der Seite stehen?
    ''' </summary>
    ''' <returns>Muss das Element alleine auf der Seite stehen?</returns>
    '==================================================================================================
    Public Overrides ReadOnly Property MustBeAloneOnPage() As Boolean
        Get
            Return False
        End Get
    End Property

    '==================================================================================================
    ''' <summary>
    ''' Muss das Element oben auf der Seite stehen?
    ''' </summary>
    ''' <returns>Muss das Element als Erstes auf der Seite stehen?</returns>
    '==================================================================================================
    Public Overrides ReadOnly Property MustBeFirstOnPage() As Boolean
        Get
            Return False
        End Get
    End Property

    '==================================================================================================
    ''' <summary>
    ''' Muss das Element unten auf der Seite stehen?
    ''' </summary>
    ''' <returns>Muss das Element als Letztes auf der Seite stehen?</returns>
    '==================================================================================================
    Public Overrides ReadOnly Property MustBeLastOnPage() As Boolean
        Get
            Return False
        End Get
    End Property

    '==================================================================================================
    ''' <summary>
    ''' Name des Elements
    ''' </summary>
    ''' <returns>Name des Elements</returns>
    '==================================================================================================
    Public Overrides Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    '==================================================================================================
    ''' <summary>
    ''' Speichert/lädt Einstellungen über das Element
    ''' </summary>
    '==================================================================================================
    Public Overrides Property Settings() As Byte()
        Get
            ' Returns Nothing while no settings exist yet, for example before the create form was
            ' used or GetTag ran.
            If _CurrentSettings IsNot Nothing Then
                Return _CurrentSettings.Save()
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Byte())
            ' A Nothing value is ignored and keeps the current settings; otherwise a fresh
            ' LessonInfo is restored, so no earlier values carry over.
            If Value IsNot Nothing Then
                _CurrentSettings = New LessonInfo()
                _CurrentSettings.Restore(Value)
            End If
        End Set
    End Property

    '==================================================================================================
    ''' <summary>
    ''' Gibt den XML- Tag des Elements zurück
    ''' </summary>
    ''' <returns>XML- Tag des Elements</returns>
    '==================================================================================================
    Public Overrides ReadOnly Property Tag() As String
        Get
            Return "FractionExpert"
        End Get
    End Property

    '==================================================================================================
    ''' <summary>
    ''' Ist das Element sichtbar?
    ''' </summary>
    ''' <returns>Ist das Element sichtbar?</returns>
    '==================================================================================================
    Public Overrides Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal Value As Boolean)
            _Visible = Value
        End Set
    End Property

End Class
End Namespace
