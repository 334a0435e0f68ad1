' Edits a CHTML element's HTML text and its list of attached files. LoadFileList copies the
' element's BinData paths into MyList, keyed by file name, and fills the list box. The buttons add
' files, remove selected files, or import HTML text from a file. ClosingForm then writes the
' surviving paths and the text back. LoadFileList must run before ClosingForm, or the element's
' existing entries are lost when BinData is cleared.
Namespace CommLearning.Editor.Elements
Public Class frmCHTML

	''' <summary>
	''' Maps file name to full path. Keys are unique, so two files with the same name in different
	''' folders cannot both be kept.
	''' </summary>
	Private MyList As SortedList = New SortedList

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Public Sub LoadFileList(ByVal ht As CHTML)
		Dim s As String
		For Each s In ht.BinData.Values
			' SortedList.Add throws ArgumentException when a file name is already a key.
			Me.MyList.Add(New System.IO.FileInfo(s).Name, s)
		Next
		Me.ListBox1.Items.Clear()
		For Each s In Me.MyList.Keys
			Me.ListBox1.Items.Add(s)
		Next
	End Sub

	Public Sub ClosingForm(ByVal ht As CHTML)
		ht.BinData.Clear()
		Dim s2 As String
		For Each s2 In Me.MyList.Values
			' Paths whose files no longer exist on disk are dropped from the element.
			If System.IO.File.Exists(s2) Then
				ht.BinData.Add(New System.IO.FileInfo(s2).Name, s2)
			End If
		Next
		ht._HTML = Me.txtHTML.Text
	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		Me.OpenFileDialog1.Multiselect = True
		If Me.OpenFileDialog1.ShowDialog() = DialogResult.OK AndAlso Me.OpenFileDialog1.FileNames.Length > 0 Then
			Dim s As String
			Dim sf As String
			For Each s In Me.OpenFileDialog1.FileNames
				sf = New System.IO.FileInfo(s).Name
				' A file whose name is already listed is skipped, even if it comes from another
				' folder.
				If Not Me.MyList.Contains(sf) Then
					Me.MyList.Add(sf, s)
					Me.ListBox1.Items.Add(sf)
				End If
			Next
		End If
	End Sub

	Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
		Me.Button2.Enabled = ListBox1.SelectedItems.Count > 0
	End Sub

	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		Dim s As String
		If ListBox1.SelectedItems.Count = 0 Then
		Else
			For Each s In ListBox1.SelectedItems
				If MyList.Contains(s) Then
					MyList.Remove(s)
				End If
			Next
			' The list box is rebuilt from MyList, so it stays in sorted key order.
			ListBox1.Items.Clear()
			For Each s In MyList.Keys
				ListBox1.Items.Add(s)
			Next
		End If
	End Sub

	Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
		Me.OpenFileDialog1.Multiselect = False
		If Me.OpenFileDialog1.ShowDialog() = DialogResult.OK AndAlso Me.OpenFileDialog1.FileNames.Length > 0 Then
			Dim s As String
			Dim b() As Byte
			Dim sf As String
			Dim f As System.IO.FileStream
			For Each s In Me.OpenFileDialog1.FileNames
				sf = New System.IO.FileInfo(s).Name
				f = New System.IO.FileStream(s, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
				' The buffer holds the whole file, and CInt overflows for lengths beyond the
				' Integer range.
				ReDim b(CInt(f.Length) - 1)
				f.Position = 0
				f.Read(b, 0, b.Length)
				f.Close()
				' A byte order mark selects the encoding; otherwise the system ANSI code page is used.
				txtHTML.Text = New System.IO.StreamReader(New System.IO.MemoryStream(b), System.Text.Encoding.Default, True).ReadToEnd()
				' Only the first chosen file is loaded.
				Exit For
			Next
		End If
	End Sub
End Class
End Namespace
