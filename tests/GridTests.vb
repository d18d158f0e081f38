''' <summary>The grid's mouse work and its row menu (myDataGrid).</summary>
Public Class GridTests
    Inherits ReportTest

    <Fact>
    Public Sub DraggingARowHeaderMovesTheRowUnlessASortIsOn()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim before() As String = shownRows("fileName")
                                   ' Dragging row 1's header to row 3's header takes out row b of
                                   ' a,b,c,d,e and puts it at position 3, giving a,c,d,b,e.
                                   mouse(report.dg, "OnMouseDown", MouseButtons.Left, rowHeader(report.dg, 1))
                                   mouse(report.dg, "OnMouseUp", MouseButtons.Left, rowHeader(report.dg, 3))
                                   Dim moved() As String = {before(0), before(2), before(3), before(1), before(4)}
                                   Assert.Equal(moved, shownRows("fileName"))
                                   ' The move is made in _dt itself, not only in the view.
                                   Assert.Equal(moved, myDataGrid.myDataGrid._dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("fileName"))))

                                   ' Once a sort is on, a drag changes neither the shown order nor
                                   ' _dt's order.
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
                                   ' Dragging header 0 onto header 2 moves serNum from first to
                                   ' third. fileName and PartNo each shift left by one.
                                   mouse(report.dg, "OnMouseDown", MouseButtons.Left, columnHeader(report.dg, 0))
                                   mouse(report.dg, "OnMouseUp", MouseButtons.Left, columnHeader(report.dg, 2))
                                   Assert.Equal({"fileName", "PartNo", "serNum", "Description"}, gridColumns(report.dg).Take(4))

                                   ' A press on a cell, released over a header, moves nothing.
                                   Dim inCell As Drawing.Point = report.dg.GetCellBounds(1, 3).Location + New Drawing.Size(2, 2)
                                   ' The pointer is first moved onto the cell, so the press starts
                                   ' inside a cell rather than on a header.
                                   mouse(report.dg, "OnMouseMove", MouseButtons.None, inCell)
                                   mouse(report.dg, "OnMouseDown", MouseButtons.Left, inCell)
                                   mouse(report.dg, "OnMouseUp", MouseButtons.Left, columnHeader(report.dg, 0))
                                   Assert.Equal({"fileName", "PartNo", "serNum", "Description"}, gridColumns(report.dg).Take(4))
                               End Sub)
    End Sub

    ''' <summary>Sorts by file name so that the first row shown is not the table's first row.</summary>
    Private Shared Sub sortOutOfTableOrder(ByVal dg As myDataGrid.myDataGrid)
        ' The five file names differ, so ascending and descending put different rows first. At
        ' least one of the two sorts therefore shows a first row other than _dt's first row.
        popMenu(dg, columnHeader(dg, 1), "Sort Des&cending")
        If shownRows("fileName")(0) = CStr(myDataGrid.myDataGrid._dt.Rows(0)("fileName")) Then popMenu(dg, columnHeader(dg, 1), "S&ort Ascending")
    End Sub

    <Fact>
    Public Sub HoveringACellShowsTheRowsFileName()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   ' The ToolTip is a private field of the grid, reached by
                                   ' reflection.
                                   Dim tip As ToolTip = CType(privateField(report.dg, "toolTip1"), ToolTip)
                                   ' Row 5 is the empty new-record row.
                                   For Each row As Integer In {2, 5, 0}
                                       ' Last, the rows are sorted.
                                       If row = 0 Then sortOutOfTableOrder(report.dg)
                                       ' The point is 2 pixels inside the cell, away from its
                                       ' border lines.
                                       Dim inCell As Drawing.Point = report.dg.GetCellBounds(row, 3).Location + New Drawing.Size(2, 2)
                                       ' A click first ends any earlier right-click, whose release went to its menu.
                                       mouse(report.dg, "OnMouseDown", MouseButtons.Left, inCell)
                                       mouse(report.dg, "OnMouseUp", MouseButtons.Left, inCell)
                                       ' The tip is set by the move over the cell.
                                       mouse(report.dg, "OnMouseMove", MouseButtons.None, inCell)
                                       ' The empty new-record row has no file name.
                                       Assert.Equal(If(row = 5, "", shownRows("fileName")(row)), tip.GetToolTip(report.dg))
                                   Next
                               End Sub)
    End Sub

    <Fact>
    Public Sub TheEmptyNewRecordRowHasNoRowMenuAndIsNotMoved()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim before() As String = shownRows("fileName")
                                   ' The menu is emptied first, so an item appearing after the
                                   ' right-click would mean the row menu was built.
                                   Dim menu As ContextMenu = CType(privateField(report.dg, "mnuMyDG"), ContextMenu)
                                   menu.MenuItems.Clear()
                                   ' Row 5 is the empty new-record row.
                                   mouse(report.dg, "OnMouseDown", MouseButtons.Right, rowHeader(report.dg, 5))
                                   Assert.Equal(0, menu.MenuItems.Count)
                                   ' A drag that starts on the new-record row moves no row.
                                   mouse(report.dg, "OnMouseDown", MouseButtons.Left, rowHeader(report.dg, 5))
                                   mouse(report.dg, "OnMouseUp", MouseButtons.Left, rowHeader(report.dg, 1))
                                   Assert.Equal(before, shownRows("fileName"))
                               End Sub)
    End Sub

    <Fact>
    Public Sub ALockedRowIsDrawnAndKeptLockedWhereASortShowsIt()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim dg As myDataGrid.myDataGrid = report.dg
                                   Dim style As DataGridTextBoxColumn = CType(dg.TableStyles("swCP3report").GridColumnStyles("PartNo"), DataGridTextBoxColumn)
                                   ' The first shown row is the one opened. Its dirPath is kept so
                                   ' the document can be closed at the end.
                                   Dim locked As String = shownRows("fileName")(0)
                                   Dim lockedPath As String = shownRows("dirPath")(0)
                                   popMenu(dg, rowHeader(dg, 0), "Open in SolidWorks")
                                   ' The sort moves the locked row away from its position in the
                                   ' table, so the lock must follow the row, not a position.
                                   sortOutOfTableOrder(dg)
                                   ' Paint is protected, so this overload is taken by reflection.
                                   ' Its arguments are Graphics, Rectangle, CurrencyManager, row
                                   ' number, background brush, foreground brush and right-to-left
                                   ' alignment.
                                   Dim paint As Reflection.MethodInfo = GetType(DataGridTextBoxColumn).GetMethod("Paint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {GetType(Drawing.Graphics), GetType(Drawing.Rectangle), GetType(CurrencyManager), GetType(Integer), GetType(Drawing.Brush), GetType(Drawing.Brush), GetType(Boolean)}, Nothing)
                                   For row As Integer = 0 To 4
                                       Dim isLocked As Boolean = shownRows("fileName")(row) = locked
                                       Using cell As New Drawing.Bitmap(20, 10), g As Drawing.Graphics = Drawing.Graphics.FromImage(cell)
                                           ' Every row is painted with a white background brush.
                                           ' Only the locked row should come out LightGray.
                                           paint.Invoke(style, New Object() {g, New Drawing.Rectangle(0, 0, 20, 10), dg.BindingContext(dg.DataSource, dg.DataMember), row, Drawing.Brushes.White, Drawing.Brushes.Black, False})
                                           ' A locked row is drawn on grey.
                                           Assert.Equal(If(isLocked, Drawing.Color.LightGray, Drawing.Color.White).ToArgb, cell.GetPixel(1, 1).ToArgb)
                                       End Using
                                       ' BeginEdit shows the text box for every row except the
                                       ' locked one. EndEdit with True cancels the edit, so no
                                       ' value changes.
                                       dg.BeginEdit(style, row)
                                       Assert.Equal(Not isLocked, style.TextBox.Visible)
                                       dg.EndEdit(style, row, True)
                                   Next
                                   ' openDocs is Shared, so a new LanroLioClass reaches the
                                   ' document opened above. CloseDoc raises DestroyNotify, which
                                   ' releases the lock before the next test.
                                   Call New LanroLio.LanroLioClass().CloseDoc(lockedPath)
                               End Sub)
    End Sub

    <Fact>
    Public Sub RemovedRowsAreListedByFileNameAndAddedBackAtTheEnd()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim before() As String = shownRows("fileName")
                                   ' After row 1 (b) is removed, row 2 is d. So b and d are
                                   ' removed, leaving a, c, e.
                                   popMenu(report.dg, rowHeader(report.dg, 1), "&Remove Row")
                                   popMenu(report.dg, rowHeader(report.dg, 2), "&Remove Row")
                                   Assert.Equal({before(0), before(2), before(4)}, shownRows("fileName"))

                                   Dim listed As New List(Of String)
                                   ' The list shows the removed rows by file name, in the order
                                   ' they were removed. Picking index 1 adds d, which goes to the
                                   ' end: a, c, e, d.
                                   pickFromList(1, listed)
                                   popMenu(report.dg, rowHeader(report.dg, 0), "A&dd Removed Rows...")
                                   checkDialogs()
                                   Assert.Equal({before(1), before(3)}, listed)
                                   Assert.Equal({before(0), before(2), before(4), before(3)}, shownRows("fileName"))

                                   ' a is removed too. Add All then appends b (still waiting from
                                   ' before) and then a, in order of removal, giving c, e, d, b,
                                   ' a.
                                   popMenu(report.dg, rowHeader(report.dg, 0), "&Remove Row")
                                   popMenu(report.dg, rowHeader(report.dg, 0), "Add &All Removed Rows")
                                   Assert.Equal({before(2), before(4), before(3), before(1), before(0)}, shownRows("fileName"))
                                   ' After Add All, no removed row is left in dtErasedRows.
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
                                   ' One .sldprt and one .sldasm are opened in turn, so both
                                   ' document kinds go through the open and close path.
                                   For row As Integer = 0 To 1
                                       Dim filePath As String = CStr(myDataGrid.myDataGrid._dt.Rows(row)("dirPath"))
                                       popMenu(dg, rowHeader(dg, row), "Open in SolidWorks")
                                       ' dgRowsReadOnly is keyed by the row's full dirPath, which
                                       ' attachEventHandlers keeps as dirPathKey.
                                       Assert.True(CBool(main.dgRowsReadOnly(filePath)))
                                       ' Each document is closed before the next is opened, so
                                       ' only one is ever in swOpenDocs.
                                       Assert.Equal(1, dg.swOpenDocs.Count)
                                       Dim items As Menu.MenuItemCollection = popMenu(dg, rowHeader(dg, row))
                                       ' While the document is open, saving the row is disabled,
                                       ' and the open item is checked and disabled.
                                       Assert.False(items.Cast(Of MenuItem).Single(Function(m) m.Text = "Save Row Values to Document").Enabled)
                                       Dim open As MenuItem = items.Cast(Of MenuItem).Single(Function(m) m.Text = "Open in SolidWorks")
                                       Assert.True(open.Checked And Not open.Enabled)
                                       dg.BeginEdit(style, row)
                                       Assert.False(style.TextBox.Visible)

                                       Dim cad As New LanroLio.LanroLioClass
                                       ' Closing it as the user would raises DestroyNotify. That
                                       ' leaves swOpenDocs empty, the path no longer read-only,
                                       ' saving enabled, and the row editable again.
                                       cad.CloseDoc(filePath)
                                       Assert.Equal(0, dg.swOpenDocs.Count)
                                       Assert.False(CBool(main.dgRowsReadOnly(filePath)))
                                       Assert.True(popMenu(dg, rowHeader(dg, row)).Cast(Of MenuItem).Single(Function(m) m.Text = "Save Row Values to Document").Enabled)
                                       dg.BeginEdit(style, row)
                                       Assert.True(style.TextBox.Visible)
                                       ' True cancels the edit, so the next row starts from
                                       ' unchanged values.
                                       dg.EndEdit(style, row, True)
                                   Next
                               End Sub)
    End Sub

    <Fact>
    Public Sub OpeningAFileOfUnknownTypeIsRefused()
        makePart(Path.Combine(dir, "part.sldprt"), "PartNo=P-1")
        openReport(dir, False, Sub(report)
                                   ' The special columns are unlocked, then dirPath is pointed at
                                   ' a .txt file that the open command must refuse.
                                   main.unlockSpecialColumns()
                                   myDataGrid.myDataGrid._dt.Rows(0)("dirPath") = Path.Combine(dir, "part.txt")
                                   Dim message As String = Nothing
                                   whenDialog(Sub(box)
                                                  message = messageText(box)
                                                  box.Close()
                                              End Sub)
                                   popMenu(report.dg, rowHeader(report.dg, 0), "Open in SolidWorks")
                                   ' The refusal is shown as a message, and no document is added
                                   ' to swOpenDocs.
                                   Assert.Contains("Unknown File Type", message)
                                   Assert.Equal(0, report.dg.swOpenDocs.Count)
                               End Sub)
    End Sub

End Class
