Imports System.ComponentModel
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI

Namespace CommLearning.Editor.Elements.GUI


    Partial Public Class WordListEditor

        ''' <summary>
        ''' Appends an example to the label showing one colon-separated word and clue pair per line.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'Dieser Aufruf ist fuer den Windows Form-Designer erforderlich.
            InitializeComponent()

            'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            Me.Label1.Text &= vbNewLine & "Beispiel: " & vbNewLine & "Wort1:Tipp1" & vbNewLine & "Wort2:Tipp2" & vbNewLine & "Wort3:Tipp3"
        End Sub

    End Class

End Namespace
