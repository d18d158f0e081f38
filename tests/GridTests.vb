''' <summary>The grid's mouse work and its row menu (myDataGrid).</summary>
Public Class GridTests
    Inherits ReportTest

    <Fact>
    Public Sub DraggingARowHeaderMovesTheRowUnlessASortIsOn()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim before() As String = shownRows("fileName")
                                   mouse(report.dg, "OnMouseDown", MouseButtons.Left, rowHeader(report.dg, 1))
                                   mouse(report.dg, "OnMouseUp", MouseButtons.Left, rowHeader(report.dg, 3))
                                   Dim moved() As String = {before(0), before(2), before(3), before(1), before(4)}
                                   Assert.Equal(moved, shownRows("fileName"))
                                   Assert.Equal(moved, myDataGrid.myDataGrid._dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("fileName"))))

                                   popMenu(report.dg, columnHeader(report.dg, 1), "S&ort Ascending")
                                   Dim sorted() As String = shownRows("fileName")
                                   mouse(report.dg, "OnMouseDown", MouseButtons.Left, rowHeader(report.dg, 0))
                                   mouse(report.dg, "OnMouseUp", MouseButtons.Left, rowHeader(report.dg, 4))
                                   Assert.Equal(sorted, shownRows("fileName"))
                                   Assert.Equal(moved, myDataGrid.myDataGrid._dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("fileName"))))
                               End Sub)
    End Sub

    <Fact>
    Public Sub DraggingAColumnHeaderMovesTheColumn()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   mouse(report.dg, "OnMouseDown", MouseButtons.Left, columnHeader(report.dg, 0))
                                   mouse(report.dg, "OnMouseUp", MouseButtons.Left, columnHeader(report.dg, 2))
                                   Assert.Equal({"fileName", "PartNo", "serNum", "Description"}, gridColumns(report.dg).Take(4))
                               End Sub)
    End Sub

    <Fact>
    Public Sub HoveringACellShowsTheRowsFileName()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim cell As Drawing.Rectangle = report.dg.GetCellBounds(2, 3)
                                   Dim inCell As New Drawing.Point(cell.X + 2, cell.Y + 2)
                                   ' A click first ends any earlier right-click, whose release went to its menu.
                                   mouse(report.dg, "OnMouseDown", MouseButtons.Left, inCell)
                                   mouse(report.dg, "OnMouseUp", MouseButtons.Left, inCell)
                                   mouse(report.dg, "OnMouseMove", MouseButtons.None, inCell)
                                   Dim tip As ToolTip = CType(privateField(report.dg, "toolTip1"), ToolTip)
                                   Assert.Equal(shownRows("fileName")(2), tip.GetToolTip(report.dg))
                               End Sub)
    End Sub

    <Fact>
    Public Sub RemovedRowsAreListedByFileNameAndAddedBackAtTheEnd()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim before() As String = shownRows("fileName")
                                   popMenu(report.dg, rowHeader(report.dg, 1), "&Remove Row")
                                   popMenu(report.dg, rowHeader(report.dg, 2), "&Remove Row")
                                   Assert.Equal({before(0), before(2), before(4)}, shownRows("fileName"))

                                   Dim listed As New List(Of String)
                                   pickFromList(1, listed)
                                   popMenu(report.dg, rowHeader(report.dg, 0), "A&dd Removed Rows...")
                                   checkDialogs()
                                   Assert.Equal({before(1), before(3)}, listed)
                                   Assert.Equal({before(0), before(2), before(4), before(3)}, shownRows("fileName"))

                                   popMenu(report.dg, rowHeader(report.dg, 0), "&Remove Row")
                                   popMenu(report.dg, rowHeader(report.dg, 0), "Add &All Removed Rows")
                                   Assert.Equal({before(2), before(4), before(3), before(1), before(0)}, shownRows("fileName"))
                                   Assert.Equal(0, main.dtErasedRows.Rows.Count)
                               End Sub)
    End Sub

    <Fact>
    Public Sub OpenInTheCadProgramLocksTheRowUntilTheCadProgramClosesTheDocument()
        makePart(Path.Combine(dir, "part.sldprt"), "PartNo=P-1")
        makePart(Path.Combine(dir, "frame.sldasm"), "PartNo=A-1")
        openReport(dir, False, Sub(report)
                                   Dim dg As myDataGrid.myDataGrid = report.dg
                                   Dim style As DataGridTextBoxColumn = CType(dg.TableStyles("swCP3report").GridColumnStyles("PartNo"), DataGridTextBoxColumn)
                                   For row As Integer = 0 To 1
                                       Dim filePath As String = CStr(myDataGrid.myDataGrid._dt.Rows(row)("dirPath"))
                                       popMenu(dg, rowHeader(dg, row), "Open in SolidWorks")
                                       Assert.True(CBool(main.dgRowsReadOnly(filePath)))
                                       Assert.Equal(1, dg.swOpenDocs.Count)
                                       Dim items As Menu.MenuItemCollection = popMenu(dg, rowHeader(dg, row))
                                       Assert.False(items.Cast(Of MenuItem).Single(Function(m) m.Text = "Save Row Values to Document").Enabled)
                                       Dim open As MenuItem = items.Cast(Of MenuItem).Single(Function(m) m.Text = "Open in SolidWorks")
                                       Assert.True(open.Checked And Not open.Enabled)
                                       dg.BeginEdit(style, row)
                                       Assert.False(style.TextBox.Visible)

                                       Dim cad As New LanroLio.LanroLioClass
                                       cad.CloseDoc(filePath)
                                       Assert.Equal(0, dg.swOpenDocs.Count)
                                       Assert.False(CBool(main.dgRowsReadOnly(filePath)))
                                       Assert.True(popMenu(dg, rowHeader(dg, row)).Cast(Of MenuItem).Single(Function(m) m.Text = "Save Row Values to Document").Enabled)
                                       dg.BeginEdit(style, row)
                                       Assert.True(style.TextBox.Visible)
                                       dg.EndEdit(style, row, True)
                                   Next
                               End Sub)
    End Sub

    <Fact>
    Public Sub OpeningAFileOfUnknownTypeIsRefused()
        makePart(Path.Combine(dir, "part.sldprt"), "PartNo=P-1")
        openReport(dir, False, Sub(report)
                                   main.unlockSpecialColumns()
                                   myDataGrid.myDataGrid._dt.Rows(0)("dirPath") = Path.Combine(dir, "part.txt")
                                   Dim message As String = Nothing
                                   whenDialog(Sub(box)
                                                  message = messageText(box)
                                                  box.Close()
                                              End Sub)
                                   popMenu(report.dg, rowHeader(report.dg, 0), "Open in SolidWorks")
                                   Assert.Contains("Unknown File Type", message)
                                   Assert.Equal(0, report.dg.swOpenDocs.Count)
                               End Sub)
    End Sub

End Class
