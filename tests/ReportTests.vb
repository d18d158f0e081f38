Imports Microsoft.Win32

''' <summary>GO, the report's grid, and reading and writing the files' custom properties.</summary>
Public Class ReportTests
    Inherits ReportTest

    ''' <summary>
    ''' plate.sldprt sits in a subfolder, so only a recursive search finds it. bracket's Internal
    ''' property is not a report column, which lets the save test check that properties outside the
    ''' grid are kept.
    ''' </summary>
    Private Sub makeParts()
        makePart(Path.Combine(dir, "bracket.sldprt"), "PartNo=P-100", "Description=Mounting bracket", "Internal=x", "CheckedBy=AK")
        makePart(Path.Combine(dir, "frame.sldasm"), "PartNo=A-001", "Description=Main frame assembly with a long description")
        makePart(Path.Combine(dir, "sub", "plate.sldprt"), "PartNo=P-300", "Material=Steel")
    End Sub

    ''' <summary>
    ''' Returns the first match anywhere under dir, and throws if nothing matches.
    ''' </summary>
    Private Function fileOf(ByVal name As String) As String
        Return Directory.GetFiles(dir, name, SearchOption.AllDirectories)(0)
    End Function

    <Fact>
    Public Sub GoShowsOneRowPerFileWithTheFrameColumnsAndSavesTheChoices()
        makeParts()
        Dim columns() As String = Nothing
        Dim rows As New List(Of String)
        Dim title As String = Nothing

        openReport(dir, True, Sub(report)
                                  columns = gridColumns(report.dg)
                                  title = report.Text
                                  ' main.dv is read inside the callback while the report window is
                                  ' up, before openReport hides it.
                                  For Each r As DataRowView In main.dv
                                      rows.Add(String.Join("|", r("serNum"), r("fileName"), r("PartNo"), r("Description"), r("Material"), r("CheckedBy")))
                                  Next
                              End Sub)

        Assert.Equal({"serNum", "fileName", "PartNo", "Description", "Revision", "Material", "Weight", "Finish", "DrawnBy", "CheckedBy", "ApprovedBy"}, columns)
        ' Rows are sorted by file name and their serial replaced by position, so the check does
        ' not depend on load order. Missing properties appear as empty fields because DBNull joins
        ' as "". For example, plate's row reads "3|plate.sldprt|P-300||Steel|".
        Assert.Equal({"1|bracket.sldprt|P-100|Mounting bracket||AK", "2|frame.sldasm|A-001|Main frame assembly with a long description||", "3|plate.sldprt|P-300||Steel|"}, rows.OrderBy(Function(r) r.Split("|"c)(1)).Select(Function(r, i) (i + 1) & r.Substring(r.IndexOf("|"c))).ToArray)
        ' Separately checks that the serial numbers themselves are exactly 1, 2 and 3 in some
        ' order.
        Assert.Equal({"1", "2", "3"}, rows.Select(Function(r) r.Split("|"c)(0)).OrderBy(Function(n) n).ToArray)
        ' The title carries the lower-cased, backslashed start folder followed by "\...".
        Assert.Equal("swCP3report 1.20 [" & LCase(backslashed(dir)) & "\...]", title)
        ' openReport saved these values before GO; reading them back after the report closes shows
        ' that they are still stored in the registry.
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(main.APP_REG_KEY)
        Assert.Equal(backslashed(dir), key.GetValue(main.START_DIR))
        Assert.Equal("True", key.GetValue(main.IS_RECURSE))
        Assert.Equal("0", key.GetValue(main.FRAME))
    End Sub

    <Fact>
    Public Sub AFileThatTwoPatternsMatchIsLoadedOnce()
        makeParts()
        saveSettings(backslashed(dir), 0, True)
        Using sel As New fDirSel
            main.selFrame = "Parts"
            main.createDS()
            main.alFiles = New ArrayList
            ' "*.sld*" matches all three files and "*.sldprt" matches two of them again, so 3
            ' rows, not 5, means no file is loaded twice.
            main.getFiles(dir, True, New ArrayList({"*.sldprt", "*.sld*"}))
            main.loadCP()
        End Using
        Assert.Equal(3, main.ds.Tables("swCP3report").Rows.Count)
    End Sub

    <Fact>
    Public Sub OnlyPropertyCellsCanBeEditedAndColumnsAreAsWideAsTheirLongestValue()
        makeParts()
        openReport(dir, False, Sub(report)
                                   Dim styles As GridColumnStylesCollection = report.dg.TableStyles("swCP3report").GridColumnStyles
                                   Assert.True(styles("fileName").ReadOnly)
                                   Assert.True(styles("serNum").ReadOnly)
                                   Assert.False(styles("Description").ReadOnly)
                                   ' The DataColumn itself rejects the write, not just the grid
                                   ' style, so fileName cannot change from code either.
                                   Assert.Throws(Of ReadOnlyException)(Sub() main.ds.Tables("swCP3report").Rows(0)("fileName") = "x")
                                   main.ds.Tables("swCP3report").Rows(0)("Description") = "edited"

                                   Dim g As Drawing.Graphics = report.CreateGraphics
                                   ' Each column must be at least as wide as its longest text in
                                   ' the grid's font. Revision's longest text is the short "Rev",
                                   ' so it must end up narrower than Description.
                                   Assert.True(styles("Description").Width >= g.MeasureString("Main frame assembly with a long description", report.dg.Font).Width)
                                   Assert.True(styles("Revision").Width >= g.MeasureString("Rev", report.dg.Font).Width)
                                   Assert.True(styles("Revision").Width < styles("Description").Width)
                               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAllWritesTheEditsAndReloadAllReadsTheFilesAgain()
        makeParts()
        ' The row is selected again on every call, so checks after Reload All read whatever row
        ' the table holds then.
        Dim bracket As Func(Of DataRow) = Function() main.ds.Tables("swCP3report").Select("fileName = 'bracket.sldprt'")(0)
        openReport(dir, True, Sub(report)
                                  bracket()("Material") = "Brass"
                                  ' Writing DBNull and saving must remove CheckedBy from the file,
                                  ' which readProp then returns as Nothing.
                                  bracket()("CheckedBy") = DBNull.Value
                                  report.mnuSaveAll.PerformClick()
                                  ' This change is never saved, so Reload All must bring back the
                                  ' saved "Brass".
                                  bracket()("Material") = "Lead"
                                  report.mnuReloadAll.PerformClick()
                                  Assert.Equal("Brass", bracket()("Material"))
                              End Sub)

        Assert.Equal("Brass", readProp(fileOf("bracket.sldprt"), "Material"))
        Assert.Null(readProp(fileOf("bracket.sldprt"), "CheckedBy"))
        ' Internal has no column in the grid, yet saving keeps it in the file.
        Assert.Equal("x", readProp(fileOf("bracket.sldprt"), "Internal"))
        Assert.Equal("P-300", readProp(fileOf("plate.sldprt"), "PartNo"))
    End Sub

    <Fact>
    Public Sub RowMenuSavesAndReloadsOneRow()
        makeParts()
        openReport(dir, False, Sub(report)
                                   Dim rows As DataRowCollection = main.ds.Tables("swCP3report").Rows
                                   rows(0)("Revision") = "Z"
                                   rows(1)("Revision") = "Y"
                                   ' Only row 0 is saved, and row 1's "Y" is never written. The
                                   ' test does not fix which file is row 0, so the checks below
                                   ' ask only that one of the two files holds "Z" and the other
                                   ' has no Revision.
                                   popMenu(report.dg, rowHeader(report.dg, 0), "Save Row Values to Document")
                                   rows(0)("Revision") = "W"
                                   ' popMenu compares the menu item's Text exactly, so the
                                   ' mnemonic "&" must be part of the name.
                                   popMenu(report.dg, rowHeader(report.dg, 0), "Re&load Row Values from Document")
                                   Assert.Equal("Z", rows(0)("Revision"))
                                   ' Reloading a row keeps its serial number.
                                   Assert.Equal(1, rows(0)("serNum"))
                               End Sub)

        Dim saved As List(Of String) = {"bracket.sldprt", "frame.sldasm"}.Select(Function(f) readProp(fileOf(f), "Revision")).ToList
        Assert.Single(saved.Where(Function(v) v = "Z"))
        Assert.Single(saved.Where(Function(v) v Is Nothing))
    End Sub

    <Fact>
    Public Sub AFileThatCannotBeReadIsReportedAndTheOthersLoad()
        makePart(Path.Combine(dir, "good.sldprt"), "PartNo=G-1")
        File.WriteAllText(Path.Combine(dir, "broken.sldprt"), "not a compound file")
        Dim message As String = Nothing
        ' The answer is registered before GO so that it is already waiting when the read error's
        ' message box appears; an unanswered box would be closed by the guard and would fail the
        ' test.
        whenDialog(Sub(box)
                       message = messageText(box)
                       box.Close()
                   End Sub)

        Dim parts As New Dictionary(Of String, Object)
        openReport(dir, False, Sub(report)
                                   For Each r As DataRowView In main.dv
                                       parts(CStr(r("fileName"))) = r("PartNo")
                                   Next
                               End Sub)

        Assert.NotNull(message)
        Assert.Equal("G-1", parts("good.sldprt"))
        ' The unreadable file still gets a row, with its property cells left as DBNull.
        Assert.Equal(DBNull.Value, parts("broken.sldprt"))
    End Sub

    <Fact>
    Public Sub SelectDirectoryAndGoBuildANewReportInTheSameWindowAndCancelShowsItAgain()
        makeParts()
        makePart(Path.Combine(dir, "other", "cover.sldprt"), "PartNo=C-1")
        Dim first As gForm = Nothing
        Dim second As gForm = Nothing
        Dim files() As String = Nothing
        Dim selShown As Boolean

        Dim sel As fDirSel = openReport(dir, False, Sub(report)
                                                        first = report
                                                        report.mnuSelDir.PerformClick()
                                                        ' Select Directory must hide the report and show the
                                                        ' selector window.
                                                        selShown = main.oDirSel.Visible And Not report.Visible
                                                    End Sub)
        Assert.True(selShown)
        ' The search is not recursive here, so only cover.sldprt in "other" should be listed.
        sel.dirSel.Path = backslashed(Path.Combine(dir, "other"))
        whenDialog(Sub(again)
                       second = CType(again, gForm)
                       files = shownRows("fileName")
                       again.Hide()
                   End Sub, GetType(gForm))
        sel.go.PerformClick()
        checkDialogs()
        ' GO a second time reuses the same report window rather than creating another.
        Assert.Same(first, second)
        Assert.Equal({"cover.sldprt"}, files)

        sel.Show()
        ' Cancel hides the selector and shows the existing report again, which is then hidden by
        ' hand to end the test.
        sel.cancel.PerformClick()
        Assert.True(main.dgForm.Visible)
        Assert.False(sel.Visible)
        main.dgForm.Hide()
    End Sub

    <Fact>
    Public Sub QuitOrClosingTheReportEndsTheProgram()
        makeParts()
        ' Two separate runs: alt+f, Up and Return pick from the File menu, and alt+F4 closes the
        ' window. Each run starts a new process, and assertEnds requires it to exit with code 0
        ' within 30 seconds.
        For Each keys As String() In {New String() {"alt+f", "Up", "Return"}, New String() {"alt+F4"}}
            saveSettings(backslashed(dir), 0, False)
            assertEnds(startProgram(), Sub()
                                           pressKeys("Select Directory", "Return")
                                           pressKeys("swCP3report 1.20", keys)
                                       End Sub)
        Next
    End Sub

End Class
