Namespace CommLearning.ExamWriter
    Partial Class ExamWriter

        Friend WithEvents TextBoxCommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents Button3 As System.Windows.Forms.Button
        Friend WithEvents HelpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Friend WithEvents CommFrame2 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Friend WithEvents ComputerListView As System.Windows.Forms.ListView
        Friend WithEvents ColumnHeader29 As System.Windows.Forms.ColumnHeader
        Friend WithEvents ColumnHeader30 As System.Windows.Forms.ColumnHeader
        Friend WithEvents ColumnHeader31 As System.Windows.Forms.ColumnHeader
        Friend WithEvents SessionTimeOut As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Friend WithEvents AutoCloseSession As System.Windows.Forms.CheckBox
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents FileLocation As System.Windows.Forms.TextBox
        Friend WithEvents Question As SolbeLio.CommTeaching.GUIExtensions.RTFEditor
        Friend WithEvents LimitSize As System.Windows.Forms.CheckBox
        Friend WithEvents SizeLimit As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown

        Private components As System.ComponentModel.IContainer

        'Die Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                Connection = Nothing
                Roomview = Nothing
                CommGroup = Nothing

                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ExamWriter))
            Me.TextBoxCommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
            Me.Question = New SolbeLio.CommTeaching.GUIExtensions.RTFEditor
            Me.Label1 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.Button1 = New System.Windows.Forms.Button
            Me.Button3 = New System.Windows.Forms.Button
            Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
            Me.SessionTimeOut = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
            Me.AutoCloseSession = New System.Windows.Forms.CheckBox
            Me.CommFrame2 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
            Me.ComputerListView = New System.Windows.Forms.ListView
            Me.ColumnHeader29 = New System.Windows.Forms.ColumnHeader
            Me.ColumnHeader30 = New System.Windows.Forms.ColumnHeader
            Me.ColumnHeader31 = New System.Windows.Forms.ColumnHeader
            Me.Label3 = New System.Windows.Forms.Label
            Me.FileLocation = New System.Windows.Forms.TextBox
            Me.LimitSize = New System.Windows.Forms.CheckBox
            Me.SizeLimit = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
            Me.MainForm.SuspendLayout()
            Me.TextBoxCommFrame1.SuspendLayout()
            CType(Me.SessionTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.CommFrame2.SuspendLayout()
            CType(Me.SizeLimit, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.LimitSize)
            Me.MainForm.Controls.Add(Me.FileLocation)
            Me.MainForm.Controls.Add(Me.HelpControl1)
            Me.MainForm.Controls.Add(Me.CommFrame2)
            Me.MainForm.Controls.Add(Me.Label3)
            Me.MainForm.Controls.Add(Me.Label2)
            Me.MainForm.Controls.Add(Me.Button1)
            Me.MainForm.Controls.Add(Me.TextBoxCommFrame1)
            Me.MainForm.Controls.Add(Me.AutoCloseSession)
            Me.MainForm.Controls.Add(Me.Label1)
            Me.MainForm.Controls.Add(Me.Button3)
            Me.MainForm.Controls.Add(Me.SessionTimeOut)
            Me.MainForm.Controls.Add(Me.SizeLimit)
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(536, 344)
            '
            'TextBoxCommFrame1
            '
            Me.TextBoxCommFrame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.TextBoxCommFrame1.Controls.Add(Me.Question)
            Me.TextBoxCommFrame1.DockPadding.All = 1
            Me.TextBoxCommFrame1.Location = New System.Drawing.Point(0, 144)
            Me.TextBoxCommFrame1.Name = "TextBoxCommFrame1"
            Me.TextBoxCommFrame1.Size = New System.Drawing.Size(536, 88)
            Me.TextBoxCommFrame1.TabIndex = 1
            '
            'Question
            '
            Me.Question.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Question.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Question.Location = New System.Drawing.Point(1, 1)
            Me.Question.Name = "Question"
            Me.Question.Size = New System.Drawing.Size(534, 86)
            Me.Question.TabIndex = 0
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(0, 128)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(112, 16)
            Me.Label1.TabIndex = 2
            Me.Label1.Text = "Aufgabe:"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label2
            '
            Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label2.Location = New System.Drawing.Point(0, 240)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(112, 20)
            Me.Label2.TabIndex = 3
            Me.Label2.Text = "Ergebnis- Speicherort:"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Button1
            '
            Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.Button1.Location = New System.Drawing.Point(512, 240)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(24, 20)
            Me.Button1.TabIndex = 5
            Me.Button1.Text = "..."
            '
            'Button3
            '
            Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.Button3.Location = New System.Drawing.Point(440, 320)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(96, 24)
            Me.Button3.TabIndex = 7
            Me.Button3.Text = "Test starten"
            '
            'HelpControl1
            '
            Me.HelpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.HelpControl1.Location = New System.Drawing.Point(0, 320)
            Me.HelpControl1.Name = "HelpControl1"
            Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
            Me.HelpControl1.TabIndex = 9
            Me.HelpControl1.Text = "HelpControl1"
            '
            'SessionTimeOut
            '
            Me.SessionTimeOut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.SessionTimeOut.DecimalPlaces = 2
            Me.SessionTimeOut.Enabled = False
            Me.SessionTimeOut.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
            Me.SessionTimeOut.Location = New System.Drawing.Point(200, 266)
            Me.SessionTimeOut.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
            Me.SessionTimeOut.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
            Me.SessionTimeOut.Name = "SessionTimeOut"
            Me.SessionTimeOut.Size = New System.Drawing.Size(336, 20)
            Me.SessionTimeOut.TabIndex = 10
            Me.SessionTimeOut.TextAfter = "Minuten"
            Me.SessionTimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            Me.SessionTimeOut.Value = New Decimal(New Integer() {4500, 0, 0, 131072})
            '
            'AutoCloseSession
            '
            Me.AutoCloseSession.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.AutoCloseSession.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.AutoCloseSession.Location = New System.Drawing.Point(5, 268)
            Me.AutoCloseSession.Name = "AutoCloseSession"
            Me.AutoCloseSession.Size = New System.Drawing.Size(195, 20)
            Me.AutoCloseSession.TabIndex = 11
            Me.AutoCloseSession.Text = "Test automatisch abschließen nach:"
            '
            'CommFrame2
            '
            Me.CommFrame2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommFrame2.Controls.Add(Me.ComputerListView)
            Me.CommFrame2.DockPadding.All = 1
            Me.CommFrame2.Location = New System.Drawing.Point(0, 16)
            Me.CommFrame2.Name = "CommFrame2"
            Me.CommFrame2.Size = New System.Drawing.Size(536, 104)
            Me.CommFrame2.TabIndex = 22
            '
            'ComputerListView
            '
            Me.ComputerListView.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.ComputerListView.CheckBoxes = True
            Me.ComputerListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader29, Me.ColumnHeader30, Me.ColumnHeader31})
            Me.ComputerListView.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ComputerListView.Location = New System.Drawing.Point(1, 1)
            Me.ComputerListView.Name = "ComputerListView"
            Me.ComputerListView.Size = New System.Drawing.Size(534, 102)
            Me.ComputerListView.TabIndex = 0
            Me.ComputerListView.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader29
            '
            Me.ColumnHeader29.Text = "Computer"
            Me.ColumnHeader29.Width = 180
            '
            'ColumnHeader30
            '
            Me.ColumnHeader30.Text = "Benutzer"
            Me.ColumnHeader30.Width = 150
            '
            'ColumnHeader31
            '
            Me.ColumnHeader31.Text = "Status"
            Me.ColumnHeader31.Width = 230
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(0, 0)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(136, 16)
            Me.Label3.TabIndex = 23
            Me.Label3.Text = "Auswahl in Raumansicht:"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'FileLocation
            '
            Me.FileLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                        Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
            Me.FileLocation.Location = New System.Drawing.Point(120, 240)
            Me.FileLocation.Name = "FileLocation"
            Me.FileLocation.ReadOnly = True
            Me.FileLocation.Size = New System.Drawing.Size(384, 20)
            Me.FileLocation.TabIndex = 26
            Me.FileLocation.Text = ""
            '
            'LimitSize
            '
            Me.LimitSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.LimitSize.Checked = True
            Me.LimitSize.CheckState = System.Windows.Forms.CheckState.Checked
            Me.LimitSize.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.LimitSize.Location = New System.Drawing.Point(36, 293)
            Me.LimitSize.Name = "LimitSize"
            Me.LimitSize.Size = New System.Drawing.Size(161, 20)
            Me.LimitSize.TabIndex = 27
            Me.LimitSize.Text = "Dateigröße beschränken auf:"
            '
            'SizeLimit
            '
            Me.SizeLimit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.SizeLimit.Increment = New Decimal(New Integer() {1, 0, 0, 0})
            Me.SizeLimit.Location = New System.Drawing.Point(200, 293)
            Me.SizeLimit.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
            Me.SizeLimit.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
            Me.SizeLimit.Name = "SizeLimit"
            Me.SizeLimit.Size = New System.Drawing.Size(336, 20)
            Me.SizeLimit.TabIndex = 10
            Me.SizeLimit.TextAfter = "Megabytes"
            Me.SizeLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            Me.SizeLimit.Value = New Decimal(New Integer() {50, 0, 0, 0})
            '
            'ExamWriter
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(536, 344)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "ExamWriter"
            Me.Text = "Test schreiben"
            Me.MainForm.ResumeLayout(False)
            Me.TextBoxCommFrame1.ResumeLayout(False)
            CType(Me.SessionTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
            Me.CommFrame2.ResumeLayout(False)
            CType(Me.SizeLimit, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
