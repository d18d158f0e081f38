''' <summary>The grid's column menu (myDataGrid).</summary>
Public Class ColumnMenuTests
    Inherits ReportTest

    ''' <summary>
    ''' Single throws when no item, or more than one, has this text, so a renamed or duplicated menu
    ''' item fails here.
    ''' </summary>
    Private Shared Function item(ByVal items As Menu.MenuItemCollection, ByVal text As String) As MenuItem
        Return items.Cast(Of MenuItem).Single(Function(m) m.Text = text)
    End Function

    ''' <summary>Answers Select Rows... with the value, NOT when asked, and Add with OR or AND.</summary>
    Private Sub selectRows(ByVal dg As myDataGrid.myDataGrid, ByVal column As Integer, ByVal value As String, Optional ByVal withNOT As Boolean = False, Optional ByVal combine As String = Nothing)
        ' The answer is registered before the menu item that opens the selRows window is clicked.
        whenDialog(Sub(dlg)
                       Dim sr As selRows = CType(dlg, selRows)
                       ' NOT is clicked before the value is typed and before the window is
                       ' confirmed.
                       If withNOT Then sr.selNOT.PerformClick()
                       sr.value.Text = value
                       ' Without combine, Select replaces the current selection. With combine, the
                       ' named radio button decides whether Add joins the new condition by OR or
                       ' by AND.
                       If combine Is Nothing Then
                           sr.sel.PerformClick()
                       Else
                           sr.gbSelType.Controls.Cast(Of RadioButton).Single(Function(rb) rb.Text = combine).Checked = True
                           sr.bAdd.PerformClick()
                       End If
                   End Sub)
        popMenu(dg, columnHeader(dg, column), "Se&lect Rows...")
        checkDialogs()
    End Sub

    <Fact>
    Public Sub HiddenColumnsAreListedAndShownAgain()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim dg As myDataGrid.myDataGrid = report.dg
                                   Dim all() As String = gridColumns(dg)
                                   ' With no column hidden yet, Show Columns is disabled.
                                   Assert.False(item(popMenu(dg, columnHeader(dg, 0)), "&Show Columns...").Enabled)
                                   popMenu(dg, columnHeader(dg, 2), "&Hide Column")
                                   ' The same position is hidden twice. After PartNo goes,
                                   ' Description moves into column 2, so the second click hides
                                   ' Description, as the next assertion checks.
                                   popMenu(dg, columnHeader(dg, 2), "&Hide Column")
                                   Assert.Equal(all.Except({"PartNo", "Description"}), gridColumns(dg))

                                   Dim listed As New List(Of String)
                                   ' The list records its entries and picks index 0. The entries
                                   ' are captions, so "Part No" is listed rather than PartNo, and
                                   ' picking it shows PartNo while Description stays hidden.
                                   pickFromList(0, listed)
                                   popMenu(dg, columnHeader(dg, 0), "&Show Columns...")
                                   checkDialogs()
                                   Assert.Equal({"Part No", "Description"}, listed)
                                   Assert.Equal(all.Except({"Description"}), gridColumns(dg))
                                   ' A column shown again is bound and exported again.
                                   Dim mapping As Func(Of String, MappingType) = Function(c) main.ds.Tables("swCP3report").Columns(c).ColumnMapping
                                   ' Showing a column again restores its Element mapping, while
                                   ' the still-hidden Description keeps Hidden.
                                   Assert.Equal({MappingType.Element, MappingType.Hidden}, {mapping("PartNo"), mapping("Description")})

                                   popMenu(dg, columnHeader(dg, 0), "Show &All Columns")
                                   Assert.Equal(all, gridColumns(dg))
                                   ' Show All Columns also sets Description's mapping back and
                                   ' empties dtErasedColumns.
                                   Assert.Equal(MappingType.Element, mapping("Description"))
                                   Assert.Equal(0, main.dtErasedColumns.Rows.Count)
                               End Sub)
    End Sub

    <Fact>
    Public Sub AlignChangesTheColumnsAlignmentAndTheMenuChecksIt()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim dg As myDataGrid.myDataGrid = report.dg
                                   ' After each choice, reopening the menu shows that choice
                                   ' checked and disabled. The loop ends on Align Left, which the
                                   ' assertion after it relies on.
                                   For Each choice As String In {"Align Right", "Align Center", "Align Left"}
                                       popMenu(dg, columnHeader(dg, 3), choice)
                                       Dim shown As MenuItem = item(popMenu(dg, columnHeader(dg, 3)), choice)
                                       Assert.True(shown.Checked And Not shown.Enabled)
                                   Next
                                   Assert.Equal(HorizontalAlignment.Left, dg.TableStyles("swCP3report").GridColumnStyles(3).Alignment)
                                   ' The style's Alignment follows the last choice, here changing
                                   ' from Left to Right.
                                   popMenu(dg, columnHeader(dg, 3), "Align Right")
                                   Assert.Equal(HorizontalAlignment.Right, dg.TableStyles("swCP3report").GridColumnStyles(3).Alignment)
                               End Sub)
    End Sub

    <Fact>
    Public Sub SortAscendingDescendingAndReset()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim dg As myDataGrid.myDataGrid = report.dg
                                   ' The unsorted order is kept so Reset Sort can be checked
                                   ' against it.
                                   Dim before() As String = shownRows("PartNo")
                                   popMenu(dg, columnHeader(dg, 2), "S&ort Ascending")
                                   Assert.Equal({"P-1", "P-2", "P-3", "P-4", "P-5"}, shownRows("PartNo"))
                                   Assert.True(item(popMenu(dg, columnHeader(dg, 2)), "S&ort Ascending").Checked)
                                   popMenu(dg, columnHeader(dg, 2), "Sort Des&cending")
                                   Assert.Equal({"P-5", "P-4", "P-3", "P-2", "P-1"}, shownRows("PartNo"))
                                   popMenu(dg, columnHeader(dg, 2), "R&eset Sort")
                                   ' Reset Sort brings back the order in which the rows were shown
                                   ' before any sort, not merely some other order.
                                   Assert.Equal(before, shownRows("PartNo"))
                               End Sub)
    End Sub

    <Fact>
    Public Sub SelectRowsByValueWithNotThenOrAndAnd()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim dg As myDataGrid.myDataGrid = report.dg
                                   ' The Material column is found by its name, so the test does
                                   ' not rely on its position.
                                   Dim material As Integer = Array.IndexOf(gridColumns(dg), "Material")
                                   selectRows(dg, material, "Steel")
                                   ' Only P-3 and P-5 match "Steel". P-2's "bolt's steel" does
                                   ' not, so the match is on the whole value. The result is sorted
                                   ' so the assertion does not depend on the shown order.
                                   Assert.Equal({"P-3", "P-5"}, shownRows("PartNo").OrderBy(Function(p) p))
                                   Assert.True(item(popMenu(dg, columnHeader(dg, material)), "Se&lect Rows...").Checked)

                                   popMenu(dg, columnHeader(dg, material), "Rese&t Selection")
                                   ' After Reset Selection, NOT Steel gives the other three: P-1,
                                   ' P-2 and P-4.
                                   selectRows(dg, material, "Steel", withNOT:=True)
                                   Assert.Equal({"P-1", "P-2", "P-4"}, shownRows("PartNo").OrderBy(Function(p) p))

                                   ' OR with PartNo = P-5 adds P-5 back, even though it is Steel.
                                   selectRows(dg, 2, "P-5", combine:="OR")
                                   Assert.Equal({"P-1", "P-2", "P-4", "P-5"}, shownRows("PartNo").OrderBy(Function(p) p))
                                   ' AND with "bolt's steel" narrows the four rows to P-2. The
                                   ' value holds an apostrophe, the character that quotes strings
                                   ' in a DataView row filter.
                                   selectRows(dg, material, "bolt's steel", combine:="AND")
                                   Assert.Equal({"P-2"}, shownRows("PartNo"))

                                   popMenu(dg, columnHeader(dg, material), "Rese&t Selection")
                                   ' Reset Selection clears every condition, so all five rows are
                                   ' shown again.
                                   Assert.Equal(5, shownRows("PartNo").Length)
                               End Sub)
    End Sub

    <Fact>
    Public Sub DontExportOrPrintAndEnableAgain()
        makeFiveParts()
        openReport(dir, False, Sub(report)
                                   Dim dg As myDataGrid.myDataGrid = report.dg
                                   Dim column As DataColumn = main.ds.Tables("swCP3report").Columns("PartNo")
                                   popMenu(dg, columnHeader(dg, 2), "&Don't Export or Print This Column")
                                   ' The flag is stored as 0 when off. Checking it on the
                                   ' DataColumn shows that the menu changes the bound table, not
                                   ' just the grid.
                                   Assert.Equal(0, CInt(column.ExtendedProperties("isPrintColumn")))
                                   Assert.Equal(MappingType.Hidden, column.ColumnMapping)
                                   Dim items As Menu.MenuItemCollection = popMenu(dg, columnHeader(dg, 2))
                                   Assert.True(item(items, "&Don't Export or Print This Column").Checked)
                                   Assert.True(item(items, "Enable Exporting and &Printing of This Column").Enabled)

                                   popMenu(dg, columnHeader(dg, 2), "Enable Exporting and &Printing of This Column")
                                   ' -1 is CInt(True) in Visual Basic, so the flag is back on. The
                                   ' mapping returns to Element, so exports include the column
                                   ' again.
                                   Assert.Equal(-1, CInt(column.ExtendedProperties("isPrintColumn")))
                                   Assert.Equal(MappingType.Element, column.ColumnMapping)
                               End Sub)
    End Sub

End Class
