Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Plugins.CommLearning
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements

Namespace CommLearning.Editor.Elements.GUI
    ''' <summary>
    ''' The RTF is copied from the p tag once, on construction, and is written back only by
    ''' ClosingForm. Tag must be a p, or the DirectCast throws.
    ''' </summary>
    Friend Class frmP
        'Grenzenloser Editor
        'Fügt einen großen RTF-Editor ein, um Test-Elemente etc auszufüllen
        Private TheTag As p

        Public Sub New(ByVal Tag As ElementBase)
            MyBase.New()

            'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()
            TheTag = DirectCast(Tag, p)
            ' Mono gives the whole text the box's font and colour when the box's window is made, so it
            ' is made before the text is loaded (else bold, italic and underline are lost on placing).
            RichtextEditor.RTFControl.Handle.ToInt64()
            ' A new text has no RTF yet; Mono's RichTextBox takes no Nothing.
            ' Mono reads the \par that ends the last paragraph as one more, empty line (Windows does not).
            If TheTag._Text IsNot Nothing Then RichtextEditor.RTFControl.Rtf = System.Text.RegularExpressions.Regex.Replace(TheTag._Text, "\\par\s*}\s*$", "}")

        End Sub

        Public Sub ClosingForm()
            TheTag._Text = GUIExtensions.RTFEditor.GetRtf(RichtextEditor.RTFControl)
        End Sub
    End Class

    Friend Class VidEd
        'Video-Einbetter
        Private Connection As VideoConnection
        Private Connection2 As ICLConnection
        Private WithEvents VidEditor As Videoeditor
        ''' <summary>
        ''' MyRest holds the video settings bytes as loaded and is replaced on each DoSave. SaveData
        ''' hands out that same array.
        ''' </summary>
        Private Sub LoadFrom(ByVal Data() As Byte)
            MyRest = Data
        End Sub
        Public Sub New(ByVal _Connection2 As ICLConnection, ByVal VidEd As VideoConnection)
            MyBase.New()

            'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()
            Connection = VidEd
            Connection2 = _Connection2
            LoadFrom(Connection.Settings)

        End Sub
        Private MyRest() As Byte
        Friend HasChanged As Boolean
        Friend Sub CloseAndAskForSave()
            If VidEditor Is Nothing Then Exit Sub
            VidEditor.DontAskCancel = True
            If Connection2.GetCLPlugin.SoftPlugin Is Nothing Then
                VidEditor.Close()
            Else
                Connection2.GetCLPlugin.SoftPlugin.RemoveContent(SolbeLio.CommTeaching.Plugins.SoftWare.SoftPlugin.ContentTypeEnum.Normal, VidEditor)
            End If

        End Sub
        Friend Function SaveData() As Byte()
            Return MyRest
        End Function

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            ' A missing or disposed editor is recreated from MyRest. The last argument is True
            ' only when more than 4 bytes of settings exist.
            If VidEditor Is Nothing OrElse VidEditor.IsDisposed Then VidEditor = New Videoeditor(Connection2.GetCurrentUnits, Connection2, Connection, False, MyRest, (MyRest IsNot Nothing AndAlso MyRest.Length > 4))
            ' Without a SoftPlugin, the editor runs as a modal dialog. Otherwise it is added as
            ' plugin content with fullscreen disabled, and CloseAndAskForSave closes it the
            ' matching way.
            If Connection2.GetCLPlugin.SoftPlugin Is Nothing Then
                VidEditor.MainForm.Dock = DockStyle.Fill
                VidEditor.ShowDialog()
            Else
                VidEditor.FullscreenBut.Enabled = False
                Connection2.GetCLPlugin.SoftPlugin.AddContent(SolbeLio.CommTeaching.Plugins.SoftWare.SoftPlugin.ContentTypeEnum.Normal, VidEditor)
            End If
        End Sub

        Private Sub VidEditor_DoSave() Handles VidEditor.DoSave
            HasChanged = True
            MyRest = VidEditor.GetSaveData
        End Sub

        ''' <summary>
        ''' Clearing the reference lets the next button click build a fresh editor.
        ''' </summary>
        Private Sub VidEditor_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles VidEditor.Disposed
            VidEditor = Nothing
        End Sub
    End Class
End Namespace
