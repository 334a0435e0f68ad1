Namespace CommLearning
    ''' <summary>
    ''' What an element talks to: the teacher's e-learning window (GUI.CommLearningMain) or the
    ''' pupil's player (Student.Player).
    ''' </summary>
    Public Interface ICLConnection
        Event LessonChanging()
        Sub HideProceedAndStatsView()
        Function GetCurrentUnits() As GUIExtensions.ListItem
        Function GetCLPlugin() As CommLearningPlugin
        WriteOnly Property SoftwareVisible() As Boolean
        Function GetRoot() As GUIExtensions.ListItem
        Sub LoadBinaryRoot(ByVal B() As Byte)
        Sub FillInRoot(ByVal U As GUIExtensions.ListItem)
        Sub MoveBack()
        Sub MoveNext()
        Sub StartLesson(ByVal Unit As Unit)
        Sub TaskAnsweredCorrectly()
        Sub TaskAnsweredIncorrectly()
        Property MainControl() As System.Windows.Forms.Control
    End Interface
End Namespace
