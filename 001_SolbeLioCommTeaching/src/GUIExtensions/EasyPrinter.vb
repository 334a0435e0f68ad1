' Shows a print preview and prints a document whose pages are drawn by whoever handles
' RenderPrint. Each PrintPage of the internal PrintDocument is passed on with the preview control.
' The constructors set the preview's row count and the paper orientation. The printer and
' page-setup dialogs edit that shared PrintDocument and then redraw the preview. Confirming the
' window's dialog prints all pages.
Imports System.drawing.printing
Imports system.componentmodel
Namespace GUIExtensions
Public NotInheritable Class EasyPrinter
#Region " Vom Windows Form Designer generierter Code "

    Public Sub New(ByVal Pages As Integer)
        MyBase.New()
        ' A missing or invalid printer is only reported, and construction goes on.
        Try
            InitializeComponent()
        Catch ex As Drawing.Printing.InvalidPrinterException
            MsgBox("Fehler beim Vorbereiten des Ausdrucks: " & ex.Message)
        End Try
        Label1.Text = "Das Dokument wird gedruckt mit: " & PrintDocument1.PrinterSettings.PrinterName
        ' Sets how many page rows the preview stacks; for example, Pages = 3 shows three rows.
        PrintPreviewControl1.Rows = Pages
    End Sub

    ''' <summary>
    ''' The window always shows the preview; PrintPreview names that mode for the callers.
    ''' </summary>
    Public Enum PrintOptions
        PrintPreview
    End Enum

    ''' <summary>
    ''' Works exactly like New(1); the option value is not read.
    ''' </summary>
    Public Sub New(ByVal Options As PrintOptions)
        Me.New(1)
    End Sub

    Public Sub New(ByVal Orientation As PaperOrientation)
        Me.New(1)
        ' Landscape is true only for PaperOrientation.Landscape, so Portrait leaves it false.
        PrintDocument1.DefaultPageSettings.Landscape = (Orientation = PaperOrientation.Landscape)
    End Sub

#End Region
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Handlers draw the page into e.Graphics and set e.HasMorePages to ask for another page.
        RaiseEvent RenderPrint(e, PrintPreviewControl1)
    End Sub
    Public Event RenderPrint(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal PreviewControl As PrintPreviewControl)

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDialog1.Document = PrintDocument1
        Try
            ' The label and the preview are refreshed only when the user confirms, so they match
            ' the newly chosen printer.
            If (PrintDialog1.ShowDialog() = DialogResult.OK) Then
                Label1.Text = "Das Dokument wird gedruckt mit: " & PrintDocument1.PrinterSettings.PrinterName
                PrintPreviewControl1.InvalidatePreview()
            End If
        Catch ex As Drawing.Printing.InvalidPrinterException
            MsgBox("Fehler beim Ausdruck: " & ex.Message, MsgBoxStyle.Critical, "Fehler beim Druck")
        End Try
    End Sub

    Private Sub DialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl1.OkClicked
        Try
            With PrintDocument1.PrinterSettings
                ' Resets to all pages, so a range picked earlier in the print dialog does not cut
                ' the printout short.
                .PrintRange = Printing.PrintRange.AllPages
            End With

            PrintDocument1.Print()

        Catch ex As System.Drawing.Printing.InvalidPrinterException
            MsgBox("Fehler beim Ausdruck: " & ex.Message, MsgBoxStyle.Critical, "Fehler beim Druck")
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            PageSetupDialog1.Document = PrintDocument1
            If (PageSetupDialog1.ShowDialog() = DialogResult.OK) Then
                PrintPreviewControl1.InvalidatePreview()
            End If
        Catch ex As Drawing.Printing.InvalidPrinterException
            MsgBox("Fehler beim Ausdruck: " & ex.Message, MsgBoxStyle.Critical, "Fehler beim Druck")
        End Try
    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        ' The spinner holds a percentage, and Zoom expects a factor: 150 becomes 1.5.
        PrintPreviewControl1.Zoom = CDbl(NumericUpDown1.Value / 100)
    End Sub
End Class

Public Enum PaperOrientation
    Portrait
    Landscape
End Enum
End Namespace
