Namespace CommLearning.Editor.Elements.GUI
    ''' <summary>
    ''' Settings of a Flash element: the movie file, its width and height and whether it loops.
    ''' </summary>
    Public Class frmFlash
        Inherits SolbeLio.CommTeaching.Docking.DockChild

        Friend WithEvents txtPath As New TextBox
        Friend WithEvents cmdBrowse As New Button
        Friend txtWidth As New System.Windows.Forms.NumericUpDown
        Friend txtHeight As New System.Windows.Forms.NumericUpDown
        Friend cbLoop As New CheckBox
        Private ofd As New OpenFileDialog

        Public Sub New()
            MyBase.New()
            Text = "Flash"
            ofd.Filter = "Flash- Animationen (*.swf)|*.swf|Alle Dateien (*.*)|*.*"
            Dim Y As Integer = 8
            For Each Caption As String In New String() {"Datei:", "Breite:", "Höhe:"}
                MainForm.Controls.Add(New Label With {.Text = Caption, .Location = New Point(8, Y + 3), .AutoSize = True})
                Y += 28
            Next
            txtPath.SetBounds(72, 8, 232, 20)
            cmdBrowse.SetBounds(312, 7, 32, 22)
            cmdBrowse.Text = "..."
            txtWidth.SetBounds(72, 36, 80, 20)
            txtHeight.SetBounds(72, 64, 80, 20)
            txtWidth.Maximum = 4000
            txtHeight.Maximum = 4000
            cbLoop.SetBounds(72, 92, 232, 20)
            cbLoop.Text = "Animation wiederholen"
            MainForm.Controls.AddRange(New Control() {txtPath, cmdBrowse, txtWidth, txtHeight, cbLoop})
        End Sub

        Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
            If ofd.ShowDialog = DialogResult.OK Then txtPath.Text = ofd.FileName
        End Sub

        ''' <summary>
        ''' Writes the settings back into the element; the movie becomes its only file.
        ''' </summary>
        Friend Sub ClosingForm(ByVal Tag As Flash)
            Tag._Loop = cbLoop.Checked
            Tag._Width = Decimal.ToInt32(txtWidth.Value)
            Tag._Height = Decimal.ToInt32(txtHeight.Value)
            Tag.BinData.Clear()
            If IO.File.Exists(txtPath.Text) Then Tag.BinData.Add(IO.Path.GetFileName(txtPath.Text), txtPath.Text)
        End Sub
    End Class

    ''' <summary>
    ''' Settings of a fraction task: hosts the FracTaskEditor.
    ''' </summary>
    Public Class FractionEditor
        Inherits SolbeLio.CommTeaching.Docking.DockChild

        Private TaskEditor As New FracTaskEditor

        Public Sub New(ByVal Element As Elements.FractionEditor)
            MyBase.New()
            Text = "Bruch- Aufgabe"
            TaskEditor.Dock = DockStyle.Fill
            MainForm.Controls.Add(TaskEditor)
            TaskEditor.SetValues(Element._CurrentSettings)
        End Sub

        Public Function GetValues() As LessonInfo
            Return TaskEditor.GetValues()
        End Function
    End Class
End Namespace
