''' <summary>File > Print Setup, Print Preview and Print (gForm, dgPrintHandler), on the PDF printer.</summary>
Public Class PrintTests
    Inherits ReportTest

    Private Shared Sub clickButton(ByVal window As Control, ByVal text As String)
        Dim found As Button = window.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = text)
        If found IsNot Nothing Then
            found.PerformClick()
        Else
            For Each child As Control In window.Controls
                clickButton(child, text)
            Next
        End If
    End Sub

    <Fact>
    Public Sub TheReportIsPrintedAcrossNumberedPagesAndSections()
        For i As Integer = 1 To 41
            makePart(Path.Combine(dir, "part" & i.ToString("00") & ".sldprt"), "PartNo=P-" & i.ToString("00"), "Description=" & New String("x"c, 120) & i, "Finish=Painted", "ApprovedBy=RT")
        Next
        Dim pdfDir As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Directory.CreateDirectory(pdfDir)
        Dim printedBefore As Integer = Directory.GetFiles(pdfDir).Length
        Dim setupTitle As String = Nothing
        Dim preview As PrintPreviewDialog = Nothing

        openReport(dir, False, Sub(report)
                                   whenDialog(Sub(setup)
                                                  setupTitle = setup.Text
                                                  clickButton(setup, "Cancel")
                                              End Sub)
                                   report.MenuItem9.PerformClick()
                                   checkDialogs()

                                   whenDialog(Sub(setup)
                                                  whenDialog(Sub(shown)
                                                                 preview = CType(shown, PrintPreviewDialog)
                                                                 shown.Close()
                                                             End Sub)
                                                  clickButton(setup, "OK")
                                              End Sub)
                                   report.MenuItem6.PerformClick()
                                   checkDialogs()
                                   ' 41 rows, of which 40 fit a printed page, and three sections of columns.
                                   Assert.Equal(2, privateField(privateField(report, "aPrintObj"), "pageNum"))
                                   Assert.Equal(3, privateField(privateField(report, "aPrintObj"), "pageSec"))
                                   report.MenuItem7.PerformClick()
                               End Sub)

        Assert.Equal("Page Setup", setupTitle)
        Assert.NotNull(preview.Document)
        Dim waited As Integer = 0
        While Directory.GetFiles(pdfDir).Length = printedBefore And waited < 60
            Threading.Thread.Sleep(1000)
            waited += 1
        End While
        Assert.True(Directory.GetFiles(pdfDir).Length > printedBefore)
        Dim pdf As String = Directory.GetFiles(pdfDir).OrderBy(Function(f) File.GetLastWriteTime(f)).Last
        Dim pdfinfo As Process = Process.Start(New ProcessStartInfo("pdfinfo", """" & pdf & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.Matches("Pages: +6\n", pdfinfo.StandardOutput.ReadToEnd())
        Dim pdftotext As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim text As String = pdftotext.StandardOutput.ReadToEnd()
        Assert.Contains("Parts List", text)
        Assert.DoesNotContain("Painted", text)
    End Sub

End Class
