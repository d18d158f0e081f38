''' <summary>File > Print Setup, Print Preview and Print (gForm, dgPrintHandler), on the PDF printer.</summary>
Public Class PrintTests
    Inherits ReportTest

    ''' <summary>
    ''' Gathers every Button under window breadth-first, through all nested containers, then clicks
    ''' the first whose text equals text. First throws if none matches; inside a whenDialog answer
    ''' that error is kept and raised later by checkDialogs.
    ''' </summary>
    Private Shared Sub clickButton(ByVal window As Control, ByVal text As String)
        Dim buttons As New List(Of Button)
        Dim controls As New Queue(Of Control)({window})
        While controls.Count > 0
            Dim c As Control = controls.Dequeue()
            If TypeOf c Is Button Then buttons.Add(CType(c, Button))
            For Each child As Control In c.Controls
                controls.Enqueue(child)
            Next
        End While
        buttons.First(Function(b) b.Text = text).PerformClick()
    End Sub

    <Fact>
    Public Sub TheReportIsPrintedAcrossNumberedPagesAndSections()
        ' Each part gets a 120-character description, and the comment on the page count says 40
        ' rows fit a printed page, so 41 parts spill onto a second page. Every part has
        ' Finish=Painted, yet the final check expects that word to be absent from the printed
        ' text.
        For i As Integer = 1 To 41
            makePart(Path.Combine(dir, "part" & i.ToString("00") & ".sldprt"), "PartNo=P-" & i.ToString("00"), "Description=" & New String("x"c, 120) & i, "Finish=Painted", "ApprovedBy=RT")
        Next
        ' The printed file is taken to be whichever file appears in HOME/PDF that was not listed
        ' before printing.
        Dim pdfDir As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Directory.CreateDirectory(pdfDir)
        Dim printedBefore() As String = Directory.GetFiles(pdfDir)
        Dim setupTitle As String = Nothing
        Dim preview As PrintPreviewDialog = Nothing

        openReport(dir, False, Sub(report)
                                   ' The answer is registered before the click because the setup
                                   ' dialog is modal, so PerformClick returns only after the
                                   ' dialog closes. The answer records the dialog's title and
                                   ' cancels it.
                                   whenDialog(Sub(setup)
                                                  setupTitle = setup.Text
                                                  clickButton(setup, "Cancel")
                                              End Sub)
                                   report.mnuPrintSetup.PerformClick()
                                   ' Raises any failure caught inside the answer, such as a
                                   ' missing Cancel button, here rather than at Dispose.
                                   checkDialogs()

                                   ' The preview draws, and so counts, its pages when it is first painted.
                                   Dim drawn As Boolean = False
                                   ' The document is reached through private fields so that
                                   ' EndPrint can mark when the preview has finished drawing, and
                                   ' therefore counting, its pages.
                                   Dim printer As Object = privateField(report, "aPrintObj")
                                   Dim document As Drawing.Printing.PrintDocument = CType(privateField(printer, "_myDocumentToPrint"), Drawing.Printing.PrintDocument)
                                   AddHandler document.EndPrint, Sub() drawn = True
                                   ' Print Preview shows a setup dialog first, then the preview.
                                   ' The inner answer is registered while setup is visible, so
                                   ' setup is in its before list. It also takes only a
                                   ' PrintPreviewDialog, and waits through ready until EndPrint
                                   ' has fired.
                                   whenDialog(Sub(setup)
                                                  whenDialog(Sub(shown)
                                                                 preview = CType(shown, PrintPreviewDialog)
                                                                 shown.Close()
                                                             End Sub, GetType(PrintPreviewDialog), Function() drawn)
                                                  clickButton(setup, "OK")
                                              End Sub)
                                   report.mnuPrintPreview.PerformClick()
                                   checkDialogs()
                                   ' 41 rows, of which 40 fit a printed page, and two sections of columns.
                                   Assert.Equal(2, privateField(printer, "pageNum"))
                                   Assert.Equal(2, privateField(printer, "pageSec"))
                                   ' The preview window's print button prints the document again, from page 1-1.
                                   Dim controller As Drawing.Printing.PrintController = document.PrintController
                                   ' A PreviewPrintController renders into memory, so 2 pages × 2
                                   ' sections gives 4 page images without using the printer. The
                                   ' saved controller is put back afterwards so that mnuPrint
                                   ' still sends its job to the real printer.
                                   document.PrintController = New Drawing.Printing.PreviewPrintController
                                   document.Print()
                                   Assert.Equal(4, CType(document.PrintController, Drawing.Printing.PreviewPrintController).GetPreviewPageInfo.Length)
                                   document.PrintController = controller
                                   ' Nothing answers a window here, so a message box from this
                                   ' print would be closed by the guard timer and reported as a
                                   ' failure.
                                   report.mnuPrint.PerformClick()
                               End Sub)

        Assert.Equal("Page Setup", setupTitle)
        Assert.NotNull(preview.Document)
        ' The PDF is whole once the printer has no job left.
        Dim pdf As String = Nothing
        Dim waited As Stopwatch = Stopwatch.StartNew
        ' Loops until a new file exists and lpstat lists no job left on PDF, or until 60 seconds
        ' pass. A file seen while the job is still queued may be incomplete.
        While (pdf Is Nothing OrElse output("lpstat", "-o PDF") <> "") And waited.Elapsed.TotalSeconds < 60
            Threading.Thread.Sleep(200)
            pdf = Directory.GetFiles(pdfDir).Except(printedBefore).FirstOrDefault
        End While
        Assert.NotNull(pdf)
        ' The PDF must have the same 4 pages as the in-memory run.
        Assert.Matches("Pages: +4\n", output("pdfinfo", """" & pdf & """"))
        Dim text As String = output("pdftotext", """" & pdf & """ -")
        Assert.Contains("Parts List", text)
        Assert.DoesNotContain("Painted", text)
    End Sub

End Class
