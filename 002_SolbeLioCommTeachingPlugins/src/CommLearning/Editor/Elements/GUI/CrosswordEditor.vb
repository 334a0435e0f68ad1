' Builds a crossword from "word:clue" lines on a background thread, then produces an interactive
' HTML/JavaScript fragment for it and packs both into a byte array. The button handlers and the
' worker share one CrosswordData object, and every read or write of it is wrapped in
' Monitor.Enter/Exit on that object. Button1 fills the words, clues and size and starts
' GenerateCrosswordAsync. Button2 sets ExitNext, which the worker checks after each placement
' pass. When the worker finishes, it stores HTML and Matrix, queues Ready on the UI thread and
' signals AutoReadyEvent, which StopCalculation waits on. GetHTML and Save only read the stored
' result.
Option Strict Off
Imports System.Web
Imports System.Web.HttpUtility
Imports SolbeLio.CommTeaching.Plugins.CommLearning
Imports SolbeLio.CommTeaching.GUIExtensions
Namespace CommLearning.Editor.Elements.GUI
    Partial Public Class CrosswordEditor

        ''' <summary>
        ''' Lines are the raw "word:clue" lines, and HTML and Matrix are a previously generated
        ''' result; all three may be Nothing for a new puzzle. Matrix is indexed column first, as
        ''' Matrix(x)(y).
        ''' </summary>
        Public Sub New(ByVal Lines() As String, ByVal HTML As String, ByVal Matrix()() As Char)

            ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            _Lines = Lines
            CrosswordData = New CrosswordData
            ' Starts unsignaled; the worker sets it only after it has stored a finished result.
            AutoReadyEvent = New Threading.AutoResetEvent(False)
            ' The initial result is written under the same lock the worker and Save use, so no
            ' reader sees HTML and Matrix half assigned.
            Threading.Monitor.Enter(CrosswordData)
            CrosswordData.HTML = HTML
            CrosswordData.Matrix = Matrix
            ' Passes the same 24 that the generated HTML uses as the pixel width and height of
            ' each cell.
            If Not Matrix Is Nothing Then MatrixDisplay.DisplayMatrix(Matrix, 24, 24)
            Threading.Monitor.Exit(CrosswordData)
        End Sub

        ''' <summary>
        ''' Holds the worker thread started by Button1_Click; GenerateCrosswordAsync runs on it.
        ''' </summary>
        Private T As System.Threading.Thread
        ''' <summary>
        ''' Shared between the UI thread and the worker; each member is read or written only while
        ''' the Monitor lock on this object is held.
        ''' </summary>
        Private CrosswordData As CrosswordData
        Private _Settings As Byte()
        ''' <summary>
        ''' One entry per editor line, expected in the form "word:clue"; replaced only by the word
        ''' list dialog, and saved as plain text by Save.
        ''' </summary>
        Private _Lines As String()
        ''' <summary>
        ''' Used to marshal the best-so-far count from the worker back to the UI thread through
        ''' Control.Invoke.
        ''' </summary>
        Private Delegate Sub PrintOutCurrentMinCountDel(ByVal MinCount As Integer)
        ''' <summary>
        ''' Lets StopCalculation block until the worker has published its result.
        ''' </summary>
        Private AutoReadyEvent As System.Threading.AutoResetEvent
        ''' <summary>
        ''' Validates the input, copies words, clues and grid size into CrosswordData, then starts
        ''' the worker with only the stop button enabled.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            '<----------------------------->
            ' Startet eine Berechnung des Kreuzworträtsels.
            ' Tritt auf, wenn ein neues Rätsel erstellt werden soll.
            '<----------------------------->
            If Me._Lines Is Nothing Then Button3_Click(Button3, System.EventArgs.Empty)
            ' Checked again because the word list dialog opened just before may have been
            ' cancelled, leaving _Lines still Nothing.
            If Me._Lines Is Nothing Then
                MsgBox("Sie haben keine Wörter definiert. Das Kreuzworträtsel kann nicht erstellt werden.", _
                MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Keine Wörter definiert")
                Exit Sub
            End If

            Dim Lines() As String
            Dim Line As String
            ' ExitNext is cleared here so a stop request left over from an earlier run does not
            ' end the new run after its first pass.
            Threading.Monitor.Enter(CrosswordData)
            With CrosswordData
                .ExitNext = False
                ' The numeric controls give Decimal values; they become the column count (xCount)
                ' and row count (yCount).
                .xCount = Decimal.ToInt32(Me.xWidth.Value)
                .yCount = Decimal.ToInt32(Me.yHeight.Value)


                ' Wörter einlesen: .lines in .words und .clues aufteilen
                .Words = New Specialized.StringCollection
                .Clues = New Specialized.StringCollection
                ' Only lines that contain a colon and are longer than two characters are used. The
                ' part before the first colon becomes the uppercased word and the part after it
                ' becomes the clue, so "Haus:Gebäude" yields word "HAUS" and clue "Gebäude". Any
                ' text after a second colon is dropped.
                For Each Line In _Lines
                    If Line.IndexOf(":") > -1 AndAlso Line.Length > 2 Then
                        Lines = Line.Split(":")
                        .Words.Add(Lines(0).ToUpper)
                        .Clues.Add(Lines(1))
                    End If
                Next

                If .Words.Count < 1 Then
                    MsgBox("Sie haben nicht genug Wörter eingegeben. Es kann kein Rätsel erstellt werden.", _
                    MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Zu wenig Wörter")
                    ' The lock has to be released before leaving, otherwise the worker, Save and
                    ' GetHTML would block on it.
                    Threading.Monitor.Exit(CrosswordData)
                    Exit Sub
                End If
            End With
            Threading.Monitor.Exit(CrosswordData)

            ' Nun können wir mit dem Generieren des Rätsels beginnen.
            Me.Button3.Enabled = False
            ' Disabling generation and the word list editor while the thread runs keeps Words,
            ' Clues and _Lines from being replaced mid-run; only stop stays available.
            Me.Button1.Enabled = False
            Me.Button2.Enabled = True

            ' Clears a signal left by a previous run, so that StopCalculation cannot return before
            ' this new run has finished.
            Me.AutoReadyEvent.Reset()
            Me.T = New System.Threading.Thread(AddressOf GenerateCrosswordAsync)
            Me.T.Start()
        End Sub

        ''' <summary>
        ''' Runs on the worker thread. Each pass randomly reorders the words and places them
        ''' greedily, and the order that leaves the fewest words unplaced is kept. Once no word is
        ''' missing or a stop is requested, the best order is replayed once to record clue
        ''' positions, and the result is turned into HTML.
        ''' </summary>
        Private Sub GenerateCrosswordAsync()
            '<----------------------------->
            ' Startet eine Berechnung des Kreuzworträtsels.
            '<----------------------------->

            ' Strukturen:
            ' Matrix(): Gesamtheit der Kreuzworträtselbuchstaben, Definition: x,y
            ' Wortliste(), Ursprungsliste(): Wörter und zugehörige Hinweise
            ' xCount,yCount: Breite und Höhe des Kreuzworträtsels in Buchstaben bzw. Feldern
            ' Es werden Kopien aller für die Berechungen notwendigen Daten angelegt. Diese dürfen nur
            ' im synchronisierten Block geändert werden.
            Dim Wortliste As New Specialized.StringCollection
            Dim Ursprungsliste As New Specialized.StringCollection
            Dim NewUrsprungsliste, NewWortliste As Specialized.StringCollection
            Dim LetzteHoriz, AbermalsWenigsterDaherKraehen As Boolean
            ' Words, clues and size are copied into local lists under the lock, so the UI thread
            ' may change CrosswordData while the passes run without lock traffic.
            Threading.Monitor.Enter(Me.CrosswordData)
            ' IsntReady stays True until the result is stored; StopCalculation uses it to decide
            ' whether to wait.
            Me.CrosswordData.IsntReady = True
            Dim xCount%, yCount%
            xCount = Me.CrosswordData.xCount
            yCount = Me.CrosswordData.yCount
            Dim Line As String
            For Each Line In Me.CrosswordData.Words
                Wortliste.Add(Line)
            Next
            For Each Line In Me.CrosswordData.Clues
                Ursprungsliste.Add(Line)
            Next
            Threading.Monitor.Exit(CrosswordData)


            Dim Matrix()() As Char
            ' The grid is column major: xCount arrays, one per column, each with yCount cells, and
            ' a NullChar cell means empty.
            ReDim Matrix(xCount - 1)
            Dim x%
            For x = 0 To Matrix.Length - 1
                ReDim Matrix(x)(yCount - 1)
            Next

            Dim x2%, y2%, x3%, y3%, Offset%
            Dim Positionen As New ArrayList
            ' Count starts at 1 only so the loop is entered; inside the loop it holds the number
            ' of words not yet placed in the current pass.
            Dim Count% = 1, Horizontal As Boolean = True
            Dim RR As New Random
            ' -1 marks that no pass has completed yet, so the first finished pass always becomes
            ' the best.
            Dim AmWenigsten% = -1
            ' The loop continues while words remain unplaced. The replay flag keeps it alive for
            ' one more pass even when the best result is already complete.
            While Count > 0 OrElse AbermalsWenigsterDaherKraehen
                ' Each placed word subtracts one, so after the pass Count is the number of words
                ' that could not be placed.
                Count = Wortliste.Count
                ' A replay pass must reuse the stored order unchanged, so shuffling is done only
                ' in normal passes.
                If Not AbermalsWenigsterDaherKraehen Then
                    ' Liste zufällig anordnen.
                    Dim i As Integer = -1
                    Dim NewWords As New Specialized.StringCollection
                    Dim NewClues As New Specialized.StringCollection
                    While Wortliste.Count > 0
                        ' Picks a random remaining index and moves word and clue together, which
                        ' keeps both lists aligned by index.
                        i = RR.Next(0, Wortliste.Count)
                        NewWords.Add(Wortliste.Item(i))
                        NewClues.Add(Ursprungsliste.Item(i))
                        Wortliste.RemoveAt(i)
                        Ursprungsliste.RemoveAt(i)
                        i = -1
                    End While
                    Wortliste = NewWords
                    Ursprungsliste = NewClues
                    NewWords = Nothing
                    NewClues = Nothing
                End If
                ' Vor jedem Positionierdurchlauf wird die Matrix geleert.
                ' (Jeder Wert ungleich 0 bedeutet, dass dort ein Wort ist)
                Erase Matrix
                ' The grid is rebuilt empty for every pass because each ordering is placed from
                ' scratch.
                ReDim Matrix(xCount - 1)
                For x = 0 To Matrix.Length - 1
                    ReDim Matrix(x)(yCount - 1)
                Next
                Dim Wort As String

                Dim ErstesWort As Boolean = True
                ' Remembers the orientation the first word of this pass starts with; a replay
                ' needs the same start to reproduce the same layout.
                Dim SollLoslauf As Boolean = Horizontal
                ' Horizontal alterniert zwischen den Wörtern.
                For x = 0 To Wortliste.Count - 1
                    ' Horizontal is kept only if it was already True and the word fits the width;
                    ' otherwise the word is tried vertically only. Because Finished flips the flag
                    ' after every word, orientations tend to alternate.
                    Wort = Wortliste(x)
                    ' Passt das Wort noch horizontal?
                    If Not Horizontal OrElse xCount < Wort.Length Then
                        Horizontal = False
                    Else
                        Horizontal = True
                    End If
                    If ErstesWort Then
                        ' 1. Wort wie folgt positionieren:
                        ErstesWort = False
                        ' The first word is centred. For example, with xCount 10 and "HAUS" it
                        ' starts at column 10\2-4\2 = 3 and fills columns 3 to 6 in row yCount\2.
                        If Horizontal Then
                            ' Schauen ob Wort in Feld passt!
                            x2 = xCount \ 2 - Wort.Length \ 2
                            y2 = yCount \ 2
                            If y2 < 0 Then y2 = 0
                            If x2 < 0 Then x2 = 0
                            ' If centring pushes the end past the right edge, the word restarts at
                            ' column 0; if it still does not fit, it stays unplaced and is not
                            ' counted.
                            If xCount < x2 + Wort.Length Then x2 = 0
                            If xCount < x2 + Wort.Length Then
                                ' Wort passt nicht ins Feld
                            Else
                                For x3 = x2 To x2 + Wort.Length - 1
                                    Matrix(x3)(y2) = Wort.Chars(x3 - x2)
                                Next
                                ' Clue positions are collected only during the replay pass, so
                                ' Positionen holds entries of the final layout alone.
                                If AbermalsWenigsterDaherKraehen Then _
                                    Positionen.Add(New CluePosition(x2, y2, Ursprungsliste(x), Wort, True))
                                Count -= 1 ' "positionns--"
                            End If
                        Else
                            ' Schauen ob Wort in Feld passt!
                            y2 = yCount \ 2 - Wort.Length \ 2
                            x2 = xCount \ 2
                            If y2 < 0 Then y2 = 0
                            If x2 < 0 Then x2 = 0
                            ' Vertical counterpart of the centring rule above, with rows and
                            ' columns swapped.
                            If yCount < y2 + Wort.Length Then y2 = 0
                            If yCount < y2 + Wort.Length Then
                                ' Wort passt nicht ins Feld
                            Else
                                For y3 = y2 To y2 + Wort.Length - 1
                                    Matrix(x2)(y3) = Wort.Chars(y3 - y2)
                                Next
                                If AbermalsWenigsterDaherKraehen Then _
                                    Positionen.Add(New CluePosition(x2, y2, Ursprungsliste(x), Wort, False))
                                Count -= 1 ' "positionns--"
                            End If
                        End If
                    Else
                        ' Restliche Wörter auf Schnittmöglichkeit hin prüfen:
                        ' Um eine Sicherheit des Schnittes einzubauen auch auf folgende Ursachen prüfen und
                        ' Ausschließen:
                        ' |##  oder  0 0  oder |### (# für Chars)
                        ' 0 #            #|0 0 #|     ####|
                        '   ##             ###|00          |
                        '     |              |###         |
                        ' Es wird zuerst geprüft, ob ein Zeichen dort vorhanden ist
                        ' und ob das Zeichen, das das Wort am Schnittpunkt haben muss, dem Schnitt entspricht.
                        ' Dann wird geprüft, ob direkt vor und hinter dem Wort ein Zeichen steht
                        ' und ob neben den übrigen Zeichen des Wortes schon Zeichen stehen.
                        ' Wenn all dies in Ordnung ist, wird das Wort eingesetzt.
                        ' Wenn das Wort positionniert werden konnte, wird die Positionszahl (Count) um eins
                        ' herabgesetzt.

                        If Horizontal Then
                            ' x2,y2 is a candidate crossing cell that already holds a letter, and
                            ' Offset is the index of that letter in the new word, so the word
                            ' would start at column x2-Offset.
                            For x2 = 0 To xCount - Wort.Length - 1
                                For y2 = 0 To yCount - 1
                                    For Offset = 0 To Wort.Length - 1
                                        ' Requires that the crossing cell holds the same letter,
                                        ' that the start column is not negative, and that a cell
                                        ' exists to the right of the word's end. For example,
                                        ' "RAT" with Offset 1 crossing an "A" at column 5 would
                                        ' occupy columns 4 to 6 and needs column 7 to exist.
                                        If Matrix(x2)(y2) = Wort.Chars(Offset) AndAlso x2 >= Offset AndAlso x2 + (Wort.Length - Offset) < xCount Then
                                            ' The cells directly before the start and after the
                                            ' end must be empty, otherwise the new word would run
                                            ' into another one. Exit For drops every remaining
                                            ' offset for this cell and moves on to the next row.
                                            If (x2 - Offset) <> 0 AndAlso Matrix(x2 - Offset - 1)(y2) <> ControlChars.NullChar Then
                                                Exit For
                                            ElseIf Not x2 + (Wort.Length - Offset) - 1 = xCount AndAlso Matrix(x2 + (Wort.Length - Offset))(y2) <> ControlChars.NullChar Then
                                                Exit For
                                            End If
                                            ' If the crossing cell already has a letter to its
                                            ' left or right, it belongs to a horizontal word, and
                                            ' crossing it horizontally would overlap that word.
                                            If x2 > 0 AndAlso Matrix(x2 - 1)(y2) <> ControlChars.NullChar Then
                                                Exit For
                                            ElseIf x2 < xCount AndAlso Matrix(x2 + 1)(y2) <> ControlChars.NullChar Then
                                                Exit For
                                            End If
                                            ' sonst Anfügen!
                                            For x3 = x2 - Offset To x2 + (Wort.Length - Offset) - 1
                                                ' Every cell of the word other than the crossing
                                                ' must have nothing above or below it, and must be
                                                ' empty or already hold the same letter. This keeps
                                                ' the word from touching parallel words.
                                                If Not x3 = x2 Then
                                                    If y2 <> 0 AndAlso Matrix(x3)(y2 - 1) <> ControlChars.NullChar Then
                                                        GoTo WeiterH
                                                    ElseIf (Not y2 = yCount - 1) AndAlso Matrix(x3)(y2 + 1) <> ControlChars.NullChar Then
                                                        GoTo WeiterH
                                                    ElseIf Not Matrix(x3)(y2) = ControlChars.NullChar AndAlso Matrix(x3)(y2) <> Wort.Chars(x3 - x2 + Offset) Then
                                                        GoTo WeiterH
                                                    End If
                                                End If
                                            Next
                                            ' All checks passed, so the word is written. Any
                                            ' existing letters it covers were checked to match.
                                            For x3 = x2 - Offset To x2 + (Wort.Length - Offset) - 1
                                                Matrix(x3)(y2) = Wort.Chars(x3 - x2 + Offset)
                                            Next
                                            If AbermalsWenigsterDaherKraehen Then _
                                                Positionen.Add(New CluePosition(x2 - Offset, y2, Ursprungsliste(x), Wortliste(x), True))
                                            Count -= 1 ' "positionns--"
                                            ' Jumps past the vertical attempt, so a word placed
                                            ' horizontally is not placed a second time.
                                            GoTo Finished
                                        End If
                                    Next
' Reached when a letter of the word would touch a neighbour; scanning continues with the next row
' of the same column.
WeiterH:
                                Next
                            Next

                            ' Falls es nicht horizontal ging, vertikal versuchen:
                            Horizontal = False
                        End If
                        ' Reached for words meant to be vertical and for horizontal words that
                        ' found no crossing, because the flag was set False just before.
                        If Not Horizontal Then
                            ' A word taller than the grid cannot be placed vertically, so it stays
                            ' unplaced.
                            If Wort.Length > yCount Then GoTo Finished
                            For x2 = 0 To xCount - 1
                                For y2 = 0 To yCount - Wort.Length - 1
                                    For Offset = 0 To Wort.Length - 1
                                        ' Mirror of the horizontal test: y2 is the crossing row,
                                        ' the word starts at row y2-Offset, and a row must exist
                                        ' below its end.
                                        If Matrix(x2)(y2) = Wort.Chars(Offset) AndAlso y2 >= Offset AndAlso y2 + (Wort.Length - Offset) < yCount Then
                                            If (y2 - Offset) <> 0 AndAlso Matrix(x2)(y2 - Offset - 1) <> ControlChars.NullChar Then
                                                Exit For
                                            ElseIf Not y2 + (Wort.Length - Offset) - 1 = yCount AndAlso Matrix(x2)(y2 + (Wort.Length - Offset)) <> ControlChars.NullChar Then
                                                Exit For
                                            End If
                                            If y2 > 0 AndAlso Matrix(x2)(y2 - 1) <> ControlChars.NullChar Then
                                                Exit For
                                            ElseIf y2 < yCount AndAlso Matrix(x2)(y2 + 1) <> ControlChars.NullChar Then
                                                Exit For
                                            End If
                                            ' sonst Anfügen!
                                            For y3 = y2 - Offset To y2 + (Wort.Length - Offset) - 1
                                                If Not y3 = y2 Then
                                                    If x2 <> 0 AndAlso Matrix(x2 - 1)(y3) <> ControlChars.NullChar Then
                                                        GoTo WeiterV
                                                    ElseIf (Not x2 = xCount - 1) AndAlso Matrix(x2 + 1)(y3) <> ControlChars.NullChar Then
                                                        GoTo WeiterV
                                                    ElseIf Not Matrix(x2)(y3) = ControlChars.NullChar AndAlso Matrix(x2)(y3) <> Wort.Chars(y3 - y2 + Offset) Then
                                                        GoTo WeiterV
                                                    End If
                                                End If
                                            Next
                                            For y3 = y2 - Offset To y2 + (Wort.Length - Offset) - 1
                                                Matrix(x2)(y3) = Wort.Chars(y3 - y2 + Offset)
                                            Next
                                            If AbermalsWenigsterDaherKraehen Then _
                                                Positionen.Add(New CluePosition(x2, y2 - Offset, Ursprungsliste(x), Wortliste(x), False))

                                            Count -= 1 ' "positionns--"
                                            GoTo Finished
                                        End If
                                    Next
WeiterV:
                                Next
                            Next
                        End If
                    End If
                    ' Wenn Wort nicht positionierbar...
Finished:
                    ' Flips the orientation after every word. A word placed horizontally makes the
                    ' next one vertical-only, while a word that ended on the vertical branch,
                    ' placed or not, lets the next one try horizontal. After the word loop, a
                    ' replay pass leaves the While loop here.
                    Horizontal = Not Horizontal
                Next
                ' Beste/Vollständigste Lösung weiterverfolgen!
                If AbermalsWenigsterDaherKraehen Then Exit While

                ' Keeps the best pass. For example, if 3 of 12 words were left out and the best so
                ' far was 5, this order becomes the new best and the label shows 3 missing.
                If Count < AmWenigsten OrElse AmWenigsten = -1 Then

                    AmWenigsten = Count
                    ' Beste/Kürzeste Lösung verwahren!
                    NewUrsprungsliste = New Specialized.StringCollection
                    For Each Line In Ursprungsliste
                        NewUrsprungsliste.Add(Line)
                    Next
                    NewWortliste = New Specialized.StringCollection
                    For Each Line In Wortliste
                        NewWortliste.Add(Line)
                    Next
                    ' Nun beinhalten die neuen Listen wieder alle Wörter.
                    Button1.Invoke(New PrintOutCurrentMinCountDel(AddressOf PrintOutCurrentMinCount), New Object() {AmWenigsten})
                    ' Copies of the order are stored because Wortliste is reshuffled in the next
                    ' pass; the starting orientation is stored with them.
                    LetzteHoriz = SollLoslauf
                    ' Once every word fits, the loop needs no more shuffles. Restoring the
                    ' starting orientation and setting the replay flag makes the next pass repeat
                    ' this layout exactly, because placement itself involves no randomness, and
                    ' this time clue positions are recorded.
                    If AmWenigsten = 0 Then
                        Horizontal = LetzteHoriz
                        AbermalsWenigsterDaherKraehen = True
                    End If
                End If
                Threading.Monitor.Enter(CrosswordData)
                ' Checked only between passes, so a stop takes effect after the current pass. The
                ' best lists are always set by then, because the first pass always becomes the
                ' best.
                If CrosswordData.ExitNext Then
                    ' CrosswordData.ExitNext muss auch eigentlich nicht synchronisiert
                    ' werden, da es nur von einem anderen Threat als von jenem, von dem
                    ' es abgefragt und gesetzt wird, benutzt wird.
                    ' Wichtig ist allinS, dass Nachher nicht, wenn es false ist und es von diesem
                    ' Threat auf True gesetzt wird Wortliste etc. verloren geht. Sicher darum synchro.
                    CrosswordData.ExitNext = False
                    ' Swaps back to the best order rather than the current one, so the replay
                    ' reproduces the layout with the fewest missing words.
                    Wortliste = NewWortliste
                    Ursprungsliste = NewUrsprungsliste
                    Horizontal = LetzteHoriz
                    AbermalsWenigsterDaherKraehen = True
                End If

                Threading.Monitor.Exit(CrosswordData)
            End While
            ' Nun wären alle Wörter positioniert und das Kreuzworträtsel bereit.
            ' Wir können jetzt also die Syntax generieren.
            Dim RuleText As String _
            = "<script language=""JavaScript""><!--" & vbCrLf _
            & "var CurClueCellX; var CurCell; var CurClueCellY; var CurClueMaxWidth;var CurClueMaxHeight;" _
            & "function editClue(cell,X,Y,mw,mh,clueH,clueV){ if (CurCell!=null) {CurCell.style.backgroundColor='';}" _
            & "CurCell=cell; CurClueCellX=X; CurClueCellY=Y; CurClueMaxWidth=mw;CurClueMaxHeight=mh;" _
            & "cell.style.backgroundColor='#AA0000';" _
            & "document.getElementById(""HoriClue"").firstChild.nodeValue=clueH;" _
            & "document.getElementById(""VertClue"").firstChild.nodeValue=clueV;" _
            & "document.getElementById(""solhori"").setAttribute(""maxLength"",mw,false);" _
            & "document.getElementById(""solverti"").setAttribute(""maxLength"",mh,false);" _
            & "document.getElementById(""solhori"").value='';" _
            & "document.getElementById(""solverti"").value='';" _
            & "if(mw>0){ document.getElementById(""HoriEnterCell"").style.display=""block"";}" _
            & "else{ document.getElementById(""HoriEnterCell"").style.display=""none"";}" _
            & "if(mh>0){ document.getElementById(""VertiEnterCell"").style.display=""block"";}" _
            & "else{ document.getElementById(""VertiEnterCell"").style.display=""none"";}" _
            & "document.getElementById(""entertable"").style.display=""block"";}" _
            & "function enterWords(){ var input=""""; var CurrentElement=null;" _
            & "if (CurClueMaxWidth>0)  { input=document.getElementById(""solhori"").value; " _
            & "for (var i=0;i<input.length;i++) { " _
            & "var CurElement=document.getElementById(""C""+(CurClueCellX+i)+""_""+CurClueCellY);" _
            & "if (CurElement.hasChildNodes())" & vbTab & "CurElement.firstChild.nodeValue=input.substring(i,i+1).toUpperCase(); " _
            & "else" & vbTab & "CurElement.appendChild(document.createTextNode(input.substring(i,i+1).toUpperCase())); } } " _
            & "if (CurClueMaxHeight>0)  { input=document.getElementById(""solverti"").value; " _
            & "for (var i=0;i<input.length;i++) { " _
            & "var CurElement=document.getElementById(""C""+CurClueCellX+""_""+(CurClueCellY+i));" _
            & "if (CurElement.hasChildNodes())" & vbTab & "CurElement.firstChild.nodeValue=input.substring(i,i+1).toUpperCase(); " _
            & "else" & vbTab & "CurElement.appendChild(document.createTextNode(input.substring(i,i+1).toUpperCase())); } } " _
            & "document.getElementById(""entertable"").style.display=""none""; CurCell.style.backgroundColor='';CurCell=null;} " _
            & "function checkForm() { var correct=0; var total=0; " _
            & "for(var i=0;i<document.getElementsByTagName(""td"").length-1;i++) { " _
            & "if (document.getElementsByTagName(""td"")[i].id.substring(0,1)==""C"" && document.getElementsByTagName(""td"")[i].getAttributeNode(""sol"").nodeValue!="""") { " _
            & "total++; " _
            & "if (document.getElementsByTagName(""td"")[i].hasChildNodes() && document.getElementsByTagName(""td"")[i].firstChild.nodeValue==document.getElementsByTagName(""td"")[i].getAttributeNode(""sol"").nodeValue) { " _
            & "correct++; } }  } " _
            & "var result; " _
            & "if (correct==total) { result=""Herzlichen Glückwunsch! Ihre Angaben sind richtig!""; } " _
            & "else { result=""Aktueller Stand: "" + Math.floor(correct/total*100) + ""% gelöst!""; } " _
            & "document.getElementById(""result"").firstChild.nodeValue=result;} " & vbCrLf _
            & "//--></script> " & vbCrLf _
            & "<style type=""text/css""><!--.mtd{font-size:10pt;} .sel {" & vbTab & "background-color: #99CC66;}" _
            & ".selClue {cursor:pointer;background-color: #99FF99;}.unsel {" & vbTab & "background-color: #F8F8F8;}--></style>" _
            & "<font face=""Tahoma, Verdana, Arial""><table bgcolor=""#DDDDDD"" class=""mtd"" id=""entertable"" " _
            & "width=""" & xCount * 24 & """ border=""0"" cellspacing=""0"" style=""display:none""><tr>" _
            & "<td colspan=""2""><b>Worteingabe</b></td></tr>" _
            & "  <tr id=""HoriEnterCell"">" _
            & "    <td>Horizontal: <i id=""HoriClue"">&nbsp;</i></td>" _
            & "    <td><input name=""solhori"" type=""text"" id=""solhori"">" _
            & "    </td>" _
            & "  </tr>" _
            & "  <tr id=""VertiEnterCell"">" _
            & "    <td>Vertikal: <i id=""VertClue"">&nbsp;</i></td>" _
            & "    <td><input name=""solverti"" type=""text"" id=""solverti"">" _
            & "    </td>" _
            & "  </tr>" _
            & "  <tr>" _
            & "    <td colspan=""2""><div align=""center"">" _
            & "        <input onClick=""enterWords()"" type=""button"" name=""Button"" value=""Eingeben"">" _
            & "      </div>" _
            & "    </td>" _
            & "  </tr>" _
            & "</table></font><font face=""Courier New, Courier, mono""><table class=""mtd"" width=""" _
            & xCount * 24 & """ height=""" & yCount * 24 & """>"
            ' RuleText now holds the client script (selecting a clue cell, writing typed letters
            ' into cells by id "C{x}_{y}", and scoring against each cell's sol attribute), the
            ' styles, and the hidden input table; the grid rows follow.
            Dim Position As Boolean
            Dim Pos As Integer, PosV As Integer
            Dim ClueH$, ClueV$
            ' Rows are emitted in the outer loop and columns in the inner one, because HTML tables
            ' are row major while the grid is column major.
            For y2 = 0 To yCount - 1
                RuleText += "<tr>"
                For x2 = 0 To xCount - 1
                    If Not Matrix(x2)(y2) = ControlChars.NullChar Then
                        Position = False
                        Pos = 0
                        PosV = 0
                        ClueH = ""
                        ClueV = ""
                        ' A cell may begin both a horizontal and a vertical word, so both lengths
                        ' and both clues are collected. A length of 0 tells editClue to hide that
                        ' input row.
                        For Each Position2 As CluePosition In Positionen
                            If Position2.X = x2 AndAlso Position2.Y = y2 Then
                                If Position2.Horizontal Then
                                    Pos = Position2.Word.Length
                                    ClueH = Position2.Clue
                                End If
                                If Not Position2.Horizontal Then
                                    PosV = Position2.Word.Length
                                    ClueV = Position2.Clue
                                End If
                                Position = True
                            End If
                        Next
                        ' The solution letter is HTML-encoded into the sol attribute, which
                        ' checkForm compares with the typed text.
                        RuleText += "<td sol=""" _
                        & HttpUtility.HtmlEncode(Matrix(x2)(y2)) & """"
                        ' Only cells where a word begins are clickable and highlighted; the other
                        ' letter cells just receive the id that enterWords writes into.
                        If Position Then
                            RuleText += " onClick=""editClue(this," & x2 & "," & y2 & "," & Pos & "," & PosV & ",'" _
                            & HttpUtility.HtmlEncode(ClueH) & "','" & _
                            HttpUtility.HtmlEncode(ClueV) & "')"" onMouseOut=""if (CurCell!=this){ this.style.backgroundColor=''}"" onMouseOver=""if(CurCell!=this) {this.style.backgroundColor='#FFFF00'}"" align=""center"" valign=""middle"" id=""C" _
                            & x2 & "_" & y2 & """ width=""" & 24 & """ height=""" & 24 _
                            & """ class=""selClue"">"
                        Else
                            RuleText += " align=""center"" valign=""middle"" id=""C" _
                            & x2 & "_" & y2 & """ width=""" & 24 & """ height=""" & 24 _
                            & """ class=""sel"">"
                        End If
                        RuleText += "</td>"
                    Else
                        ' Empty grid cells get no id and no sol attribute, so checkForm does not
                        ' count them.
                        RuleText += "<td width=""" & 24 & """ height=""" & 24 & """ class=""unsel"">&nbsp;</td>"
                    End If
                Next
                RuleText += "</tr>"
            Next
            RuleText += "</table></font>"

            ' Appends the result line and the check button that runs checkForm.
            RuleText += "<font size=""2"" face=""Tahoma, Verdana, Arial""><table bgcolor=""#DDDDDD"" class=""mtd"" width=""" _
            & xCount * 24 _
            & """ border=""0"" cellspacing=""0""> " & vbCrLf _
            & " <tr> " & vbCrLf _
            & " <td id=""result"">&nbsp;</td> " & vbCrLf _
            & " </tr> " & vbCrLf _
            & " <tr> " & vbCrLf _
            & " <td><div align=""center""> " & vbCrLf _
            & " <input onClick=""checkForm()"" type=""button"" name=""Button3"" value=""&Uuml;berpr&uuml;fen""> " & vbCrLf _
            & " </div> " & vbCrLf _
            & " </td> " & vbCrLf _
            & " </tr> " & vbCrLf _
            & "</table></font> "

            ' HTML, Matrix and the ready flag are published together under the lock, so GetHTML,
            ' Save and StopCalculation see either the old result or the complete new one.
            Threading.Monitor.Enter(CrosswordData)
            CrosswordData.HTML = RuleText
            CrosswordData.Matrix = Matrix
            CrosswordData.IsntReady = False
            Threading.Monitor.Exit(CrosswordData)
            ' BeginInvoke queues Ready on the UI thread without blocking the worker; the UI
            ' controls must not be touched from this thread.
            Me.Button1.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf Ready))
            ' Set last, after the result is stored, so a caller released from StopCalculation can
            ' read it at once.
            AutoReadyEvent.Set()
        End Sub
        ''' <summary>
        ''' Runs on the UI thread through Invoke and shows how many words the best ordering so far
        ''' leaves out.
        ''' </summary>
        Private Sub PrintOutCurrentMinCount(ByVal MinCount As Integer)
            Label3.Text = "Beste Kombination: " & MinCount & " Wörter fehlen."
        End Sub

        ''' <summary>
        ''' Requests a stop the same way the stop button does, then blocks while a run is still in
        ''' progress. The worker first replays the best ordering and builds the HTML, so the caller
        ''' returns only after that result is stored.
        ''' </summary>
        Public Sub StopCalculation()
            Button2_Click(Button2, System.EventArgs.Empty)
            Dim IsntReady As Boolean
            Threading.Monitor.Enter(CrosswordData)
            IsntReady = CrosswordData.IsntReady
            Threading.Monitor.Exit(CrosswordData)
            ' If no run is active, the wait is skipped, since the event would not be signalled
            ' until a later run finishes.
            If IsntReady Then AutoReadyEvent.WaitOne()
        End Sub

        ''' <summary>
        ''' Returns the last stored HTML, which can be the one passed to the constructor or the
        ''' newest generated one.
        ''' </summary>
        Public Function GetHTML() As String
            Threading.Monitor.Enter(CrosswordData)
            GetHTML = CrosswordData.HTML
            Threading.Monitor.Exit(CrosswordData)
        End Function
#Region " Save "

        ''' <summary>
        ''' Packs the word lines, the HTML and the grid into one byte array: four 32-bit integers
        ''' from BitConverter (plain-text byte length, HTML byte length, xCount, yCount), then the
        ''' UTF-16 text, the UTF-16 HTML, and 2 bytes per grid cell in column order.
        ''' </summary>
        Public Function Save() As Byte()
            Dim RuleText As String
            Dim Matrix()() As Char

            Threading.Monitor.Enter(CrosswordData)
            RuleText = CrosswordData.HTML
            Matrix = CrosswordData.Matrix
            Threading.Monitor.Exit(CrosswordData)
            ' Es dürfen um die Konsistenz vorher nicht gelöschte Einträge gespeichert
            ' werden!
            If _Lines Is Nothing OrElse RuleText Is Nothing OrElse Matrix Is Nothing OrElse Matrix.Length = 0 Then Return New Byte() {}
            Dim yCount%, xCount%
            xCount = Matrix.Length
            ' The row count is read from the first column; every column of a generated grid has
            ' the same length.
            yCount = Matrix(0).Length
            Dim ByteTable(), HTML(), _Plaintext() As Byte
            If Not _Lines Is Nothing AndAlso _Lines.Length > 0 Then
                ' The lines are joined with CRLF before encoding, so the line structure is kept in
                ' a single string.
                _Plaintext = System.Text.Encoding.Unicode.GetBytes(Join(_Lines, vbCrLf))
            Else
                _Plaintext = New Byte() {}
            End If

            HTML = System.Text.Encoding.Unicode.GetBytes(RuleText)
            ' For example, 20 text bytes, 1000 HTML bytes and a 10 by 8 grid give 16+20+1000+160 =
            ' 1196 bytes.
            ReDim ByteTable(16 + _Plaintext.Length + HTML.Length + xCount * yCount * 2 - 1)
            BitConverter.GetBytes(_Plaintext.Length).CopyTo(ByteTable, 0)
            BitConverter.GetBytes(HTML.Length).CopyTo(ByteTable, 4)
            BitConverter.GetBytes(xCount).CopyTo(ByteTable, 8)
            BitConverter.GetBytes(yCount).CopyTo(ByteTable, 12)
            _Plaintext.CopyTo(ByteTable, 16)
            HTML.CopyTo(ByteTable, 16 + _Plaintext.Length)
            Dim x%, y%
            For x = 0 To xCount - 1
                For y = 0 To yCount - 1
                    ' Cell (x,y) goes to 16 + text + HTML + 2*(x*yCount + y); for yCount 8, cell
                    ' (2,3) lands 38 bytes past the grid start. Empty cells are skipped and stay
                    ' as two zero bytes, which stand for NullChar.
                    If Not Matrix(x)(y) = ControlChars.NullChar Then System.Text.Encoding.Unicode.GetBytes(Matrix(x), y, 1).CopyTo(ByteTable, 16 + _Plaintext.Length + HTML.Length + 2 * x * yCount + 2 * y)

                Next
            Next
            Return ByteTable
        End Function

#End Region

#Region " Save und Verlasse "

        ''' <summary>
        ''' Queued from the worker; it re-enables generation and the word list editor, disables
        ''' stop, and shows the new grid.
        ''' </summary>
        Private Sub Ready()
            Label3.Text = "Bereit."
            Me.Button1.Enabled = True
            Me.Button2.Enabled = False
            Me.Button3.Enabled = True
            Dim Matrix()() As Char
            Threading.Monitor.Enter(CrosswordData)
            Matrix = CrosswordData.Matrix
            Threading.Monitor.Exit(CrosswordData)
            MatrixDisplay.DisplayMatrix(Matrix, 24, 24)
        End Sub


        ''' <summary>
        ''' Only sets a flag; the worker notices it after its current pass and then replays its best
        ''' ordering before finishing.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            '<----------------------------->
            ' Bricht eine Berechnung ab.
            ' Tritt auf, wenn die Erstellung des Rätsels abgebrochen werden soll.
            '<----------------------------->
            Threading.Monitor.Enter(CrosswordData)
            ' Set under the lock, so the worker cannot clear it between reading it and swapping in
            ' the best lists.
            CrosswordData.ExitNext = True
            Threading.Monitor.Exit(CrosswordData)
            Me.Button2.Enabled = False
        End Sub

        ''' <summary>
        ''' Opens the word list dialog pre-filled with the current lines; also called from
        ''' Button1_Click when no lines exist yet.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            '<----------------------------->
            ' Wortliste bearbeiten.
            '<----------------------------->
            Dim Editor As New WordListEditor
            If Not _Lines Is Nothing AndAlso Not _Lines.Length = 0 Then
                Editor.TextBox1.Lines = _Lines
            End If
            Editor.StartPosition = Windows.Forms.FormStartPosition.CenterScreen

            ' Only OK replaces the lines; cancelling keeps the previous list, including Nothing.
            If Editor.ShowDialog() = Windows.Forms.DialogResult.OK Then
                _Lines = Editor.TextBox1.Lines
            End If
        End Sub
#End Region
    End Class
End Namespace
