Option Explicit On
Option Strict On

Imports System.Collections
Imports System.Data
Imports System.Windows.Forms


Namespace myDataGrid

    Partial Public Class myDataGrid : Inherits DataGrid

        Public WithEvents sw As LanroLio.LanroLio
        ''' <summary>
        ''' This table is Shared, so every myDataGrid instance reads and edits the same table.
        ''' </summary>
        Public Shared WithEvents _dt As DataTable
        Private Const HIDE_COL As String = "&Hide Column"
        Private Const SHOW_COLS As String = "&Show Columns..."
        Private Const SHOW_ALL_COLS As String = "Show &All Columns"
        Private Const TXT_ALIGN_LEFT As String = "Align Left"
        Private Const TXT_ALIGN_CENTER As String = "Align Center"
        Private Const TXT_ALIGN_RIGHT As String = "Align Right"
        Private Const SORT_ASC As String = "S&ort Ascending"
        Private Const SORT_DESC As String = "Sort Des&cending"
        Private Const SORT_RESET As String = "R&eset Sort"
        Private Const SELECT_ROWS As String = "Se&lect Rows..."
        Private Const SELECT_RESET As String = "Rese&t Selection"
        Private Const PRINT_COL As String = "Enable Exporting and &Printing of This Column"
        Private Const DONT_PRINT_COL As String = "&Don't Export or Print This Column"
        Private Const HIDE_ROW As String = "&Remove Row"
        Private Const SHOW_ROWS As String = "A&dd Removed Rows..."
        Private Const SHOW_ALL_ROWS As String = "Add &All Removed Rows"
        Private Const RELOAD_ROW As String = "Re&load Row Values from Document"
        Private Const SAVE_ROW As String = "Save Row Values to Document"
        Private Const OPEN_IN_SW As String = "Open in SolidWorks"

        ''' <summary>
        ''' -1 means no row or column has been captured.
        ''' </summary>
        Private fromRow As Int32 = -1
        Private toRow As Int32 = -1
        Private isDrag As Boolean = False
        ''' <summary>
        ''' Set in OnMouseDown and cleared in OnMouseUp. It decides whether OnMouseMove shows the
        ''' file-name tooltip or the drag markers.
        ''' </summary>
        Private isButtonDownEventOccured As Boolean = False
        Private fromCol As Int32 = -1
        Private toCol As Int32 = -1
        Private fromColHeader As String
        Private fgCol As Brush = Brushes.Black
        Private bgCol As Brush = Brushes.Orange
        Private origYLoc As Int32
        Private origXLoc As Int32
        Private mnuMyDG As ContextMenu = New ContextMenu()
        Private menuItem As MenuItem = New MenuItem()
        Private toolTip1 As System.Windows.Forms.ToolTip
        ''' <summary>
        ''' SHOW_COLS and SHOW_ALL_COLS rebuild from this style, so it must hold the full column
        ''' list before those menus are used.
        ''' </summary>
        Public originalTableStyle As New DataGridTableStyle

        ' swEvent handlers
        Private swModelDoc As LanroLio.ModelDoc2
        ''' <summary>
        ''' Maps each opened ModelDoc2 to the swEventHandler attached to it.
        ''' </summary>
        Public swOpenDocs As New Hashtable()

        Public Sub New()
            MyBase.New()
            toolTip1 = New ToolTip()
            toolTip1.InitialDelay = 100
        End Sub

        ' Overrides the OnMouseDown method of the base class
        ' Here we use OnMouseDown primarily to define the start-point locations
        ' And to show pop-up menu items
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            isButtonDownEventOccured = True
            ' Only a header pressed now captures a row or column, not the last hovered cell.
            fromRow = -1
            fromCol = -1
            Dim hti As HitTestInfo = MyBase.HitTest(e.X, e.Y) 'find out what's being clicked on

            isDrag = False
            Select Case hti.Type
                Case HitTestType.RowHeader
                    ' Row numbers from the hit test are used directly as positions in _dt.Rows, so
                    ' row dragging is refused while the view has a sort or a row filter.
                    If main.dv.Sort <> Nothing Or main.dv.RowFilter <> Nothing Then
                        Me.Refresh()
                        drawTip("NOT AVAILABLE!" & vbCrLf & _
                                "[Row Sort/ Selection Filters are On]", e.X, e.Y, fgCol, bgCol) ' draw tootip
                        Exit Sub
                    End If

                    Select Case e.Button
                        Case MouseButtons.Left
                            fromRow = hti.Row
                            isDrag = True
                            origYLoc = e.Y ' keep track of current y position for cleaning
                            ' From and to are the same row at the start. Numbers are shown
                            ' 1-based, so grid row 0 shows "1 -> 1".
                            drwMoveLocations(e.X, e.Y, True, fromRow + 1 & " -> " & hti.Row + 1, fgCol, bgCol)
                        Case MouseButtons.Right
                            fromRow = hti.Row
                            ' The empty new-record row below the rows has no file and no menu.
                            If fromRow < main.dv.Count Then menuShow(e.X, e.Y, "row")
                        Case Else
                    End Select

                Case HitTestType.RowResize

                Case HitTestType.ColumnHeader
                    Select Case e.Button
                        Case MouseButtons.Left
                            ' fromCol is the display index in the table style. After moves or
                            ' hides it differs from the DataTable column index, so names are
                            ' looked up through the style.
                            fromCol = hti.Column
                            fromColHeader = TableStyles.Item("swCP3report").GridColumnStyles(hti.Column).HeaderText
                            ' Set from drag location (x,y) flags to true to start dragging proc
                            isDrag = True
                            origXLoc = e.X ' keep track of current x position for cleaning
                            drwMoveLocations(e.X, e.Y, False, fromColHeader & " -> " & fromColHeader, fgCol, bgCol)
                        Case MouseButtons.Right
                            fromCol = hti.Column
                            menuShow(e.X, e.Y, "column")
                        Case Else
                    End Select

                Case Else
                    ' Only header clicks are kept from the base grid. Cell clicks still reach it,
                    ' so selection and editing keep working.
                    MyBase.OnMouseDown(e)

            End Select
        End Sub

        ' Overrides the OnMouseMove method of the base class
        ' We use OnMouseMove primarily to highlight an active drop-location. 
        ' This gives the user the visual feedback of where to drop the item being moved.
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            Dim hti As HitTestInfo = MyBase.HitTest(e.X, e.Y)


            ' With no button held, this is a hover. It overwrites fromRow and fromCol, so those
            ' fields only describe the clicked item right after a mouse-down.
            If isButtonDownEventOccured = False Then
                Select Case hti.Type
                    Case HitTestType.Cell
                        fromRow = hti.Row
                        fromCol = hti.Column

                        ' The grid shows main.dv, sorted and filtered; its empty new-record row has no file.
                        If fromRow < main.dv.Count Then
                            toolTip1.SetToolTip(Me, CStr(main.dv(fromRow)("fileName")))
                        Else
                            toolTip1.RemoveAll()
                        End If
                    Case Else

                        toolTip1.RemoveAll()
                        MyBase.OnMouseMove(e)
                End Select
                Exit Sub
            End If

            Select Case hti.Type
                Case HitTestType.RowHeader
                    If main.dv.Sort <> Nothing Or main.dv.RowFilter <> Nothing Then
                        Me.Refresh()
                        drawTip("NOT AVAILABLE!" & vbCrLf & _
                                "[Row Sort/ Selection Filters are On]", e.X, e.Y, fgCol, bgCol)
                        Exit Sub
                    End If
                    ' Refresh clears the markers from the previous move before they are redrawn at
                    ' the new position.
                    Me.Refresh()
                    drwMoveLocations(e.X, e.Y, True, fromRow + 1 & " -> " & hti.Row + 1, fgCol, bgCol)
                Case HitTestType.RowResize

                Case HitTestType.ColumnHeader
                    Me.Refresh()
                    drwMoveLocations(e.X, e.Y, False, fromColHeader & " -> " & TableStyles.Item("swCP3report").GridColumnStyles(hti.Column).HeaderText, fgCol, bgCol)

                Case Else
                    MyBase.OnMouseMove(e)

            End Select
        End Sub

        ' Overrides the OnMouseUp method of the base class
        ' At this point we have a to-location to move the item to (from MouseMove).
        ' Here we simply swap the from and to locations.  By calling MyBase.OnMouseUp,
        ' the grid automatically handles click events like changing the current cell.
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            ' The flag is cleared first, so later moves are treated as hover.
            isButtonDownEventOccured = False
            Dim hti As HitTestInfo = MyBase.HitTest(e.X, e.Y) 'find out what's being clicked on

            isDrag = False

            Me.Refresh()
            Select Case hti.Type
                Case HitTestType.RowHeader
                    ' The drop is ignored under a sort or filter, matching the refusal in
                    ' OnMouseDown.
                    If main.dv.Sort = Nothing And main.dv.RowFilter = Nothing Then
                        Select Case e.Button
                            Case MouseButtons.Left
                                isDrag = False
                                toRow = hti.Row
                                moveRow(fromRow, toRow)
                            Case Else
                        End Select
                    End If

                Case HitTestType.RowResize

                Case HitTestType.ColumnHeader

                    Select Case e.Button
                        Case MouseButtons.Left
                            isDrag = False
                            toCol = hti.Column
                            moveCol(fromCol, toCol)
                        Case Else
                    End Select
                Case Else
                    MyBase.OnMouseUp(e)

            End Select
        End Sub

        ' displayString is drawn relative to [x,y] in a specified quadrant
        Private Sub drawTip(ByVal str As String, ByVal x As Int32, ByVal y As Int32, ByVal fg As Brush, ByVal bg As Brush, Optional ByVal quadrant As Int32 = 1)
            ' Drawing goes straight onto the window handle and is not part of Paint, so the next
            ' Refresh or repaint erases it.
            Dim g As Graphics = Graphics.FromHwnd(Handle)

            Dim tipSize As SizeF = g.MeasureString(str, Font)

            Dim act_x As Int32
            Dim act_y As Int32
            ' Quadrant 1 (the default) places the tip above-right of the point, 2 below-right, 3
            ' below-left and 4 above-left, each 3 pixels off. For x=100, y=50 and a 40x14 text,
            ' quadrant 3 gives act_x=57 and act_y=53.
            Select Case quadrant
                Case 2
                    act_x = x + 3
                    act_y = y + 3
                Case 3
                    act_x = CInt(x - tipSize.Width - 3)
                    act_y = y + 3
                Case 4
                    act_x = CInt(x - tipSize.Width - 3)
                    act_y = CInt(y - tipSize.Height - 3)
                Case Else
                    act_x = x + 3
                    act_y = CInt(y - tipSize.Height - 3)
            End Select

            g.FillRectangle(bg, act_x, act_y, tipSize.Width, tipSize.Height)
            g.DrawString(str, Font, fg, act_x, act_y)

            g.Dispose()
        End Sub

        ' Draws the move-from and hover-to locations
        Private Sub drwMoveLocations(ByVal x As Int32, ByVal y As Int32, ByVal isHorizontal As Boolean, ByVal displayString As String, ByVal fg As Brush, ByVal bg As Brush)
            If isDrag Then
                Dim g As Graphics = Graphics.FromHwnd(Handle)

                Dim pn As New Pen(bg, 2)
                ' One line marks the start position and one marks the current position, each
                ' spanning the full width.
                If isHorizontal Then
                    g.DrawLine(pn, 0, origYLoc, Size.Width, origYLoc)
                    g.DrawLine(pn, 0, y, Size.Width, y)
                    drawTip(displayString, x, y, fg, bg)
                Else
                    g.DrawLine(pn, origXLoc, 0, origXLoc, Size.Height)
                    g.DrawLine(pn, x, 0, x, Size.Height)
                    ' The column tip is drawn below-left of the cursor.
                    drawTip(displayString, x, y, fg, bg, 3)
                End If
                pn.Dispose()
                g.Dispose()
            Else
                Me.Refresh()
            End If
        End Sub

        ' moves the DataRow
        Private Sub moveRow(ByVal fromRow As Int32, ByVal toRow As Int32)
            ' Any active error handler is disabled, so a failure here propagates to the caller.
            On Error GoTo 0 ' turn off error handling
            ' -1 means no row or column was captured. A drop on the same position does nothing.
            ' So does the empty new-record row, which has no data row to move.
            If fromRow < 0 Or toRow < 0 Or fromRow = toRow Or fromRow >= _dt.Rows.Count Then
                Exit Sub
            End If

            ' The values are copied into a new detached row first, because the original row is
            ' removed before the insert.
            Dim drow As DataRow = _dt.NewRow ' make a temp row
            drow.ItemArray = _dt.Rows(fromRow).ItemArray ' copy data to be moved to temp row
            _dt.Rows.RemoveAt(fromRow) ' remove this data from the original location
            updateDS()

            ' The insert index is applied to the list after the removal. For rows A B C D E,
            ' moving 1 to 3 removes B to get A C D E, then inserts at 3 to get A C D B E. An index
            ' past the end appends the row.
            _dt.Rows.InsertAt(drow, toRow) ' insert the temp row data to desired location
            updateDS()
        End Sub

        ' moves the DataColumn
        Private Sub moveCol(ByVal fromCol As Int32, ByVal toCol As Int32)
            If fromCol < 0 Or toCol < 0 Or fromCol = toCol Then
                Exit Sub
            End If

            ' grid doesn't seem to recognize column moves - update settings for columns
            Dim ts1 As DataGridTableStyle = TableStyles.Item("swCP3report")
            Dim ts2 As DataGridTableStyle = New DataGridTableStyle
            With ts2 ' sets up some basic properties for the table
                .AlternatingBackColor = ts1.AlternatingBackColor
                .MappingName = ts1.MappingName
            End With

            ' move all DataColumns
            Dim i As Int32
            ' Columns rebuild in display order with the dragged column placed at toCol. For A B C
            ' D, moving 0 to 2 gives B C A D, because a rightward move adds the column after index
            ' toCol. Moving 3 to 1 gives A D B C, because a leftward move adds it before index
            ' toCol.
            For i = 0 To ts1.GridColumnStyles.Count - 1
                If i <> fromCol And fromCol < toCol Then
                    ts2.GridColumnStyles.Add(ts1.GridColumnStyles.Item(i))
                End If

                If i = toCol Then
                    ts2.GridColumnStyles.Add(ts1.GridColumnStyles.Item(fromCol))
                End If

                If i <> fromCol And fromCol > toCol Then
                    ts2.GridColumnStyles.Add(ts1.GridColumnStyles.Item(i))
                End If
            Next i

            ' The old style is removed before the new one is added because the collection will not
            ' hold two table styles with the same MappingName.
            TableStyles.Remove(ts1)
            TableStyles.Add(ts2)
        End Sub

        ' displays appropriate pop-up menu when user right-clicks
        Private Sub menuShow(ByVal x As Int32, ByVal y As Int32, ByVal type As String)
            ' The menu is rebuilt on every right-click. Clearing it first stops items from piling
            ' up, and each new item gets its own handler.
            mnuMyDG.MenuItems.Clear() ' remove dynamic menu items

            Select Case LCase(type)
                Case "column"
                    menuItem = mnuMyDG.MenuItems.Add(HIDE_COL)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler

                    mnuMyDG.MenuItems.Add("-")

                    menuItem = mnuMyDG.MenuItems.Add(SHOW_COLS)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    If main.dtErasedColumns.Rows.Count = 0 Then
                        menuItem.Enabled = False
                    End If

                    menuItem = mnuMyDG.MenuItems.Add(SHOW_ALL_COLS)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    If main.dtErasedColumns.Rows.Count = 0 Then
                        menuItem.Enabled = False
                    End If

                    mnuMyDG.MenuItems.Add("-")

                    Dim ts As DataGridTableStyle = TableStyles.Item("swCP3report")
                    menuItem = mnuMyDG.MenuItems.Add(TXT_ALIGN_LEFT)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    ' The current alignment is shown checked and disabled, so only the other two
                    ' alignments can be chosen.
                    menuItem.Checked = ts.GridColumnStyles(fromCol).Alignment = HorizontalAlignment.Left
                    menuItem.Enabled = Not menuItem.Checked

                    menuItem = mnuMyDG.MenuItems.Add(TXT_ALIGN_CENTER)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    menuItem.Checked = ts.GridColumnStyles(fromCol).Alignment = HorizontalAlignment.Center
                    menuItem.Enabled = Not menuItem.Checked

                    menuItem = mnuMyDG.MenuItems.Add(TXT_ALIGN_RIGHT)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    menuItem.Checked = ts.GridColumnStyles(fromCol).Alignment = HorizontalAlignment.Right
                    menuItem.Enabled = Not menuItem.Checked

                    mnuMyDG.MenuItems.Add("-")

                    Dim mn As String = ts.GridColumnStyles(fromCol).MappingName

                    menuItem = mnuMyDG.MenuItems.Add(SORT_ASC)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    ' This is checked only when the sort string is exactly the one SORT_ASC writes
                    ' for this column.
                    menuItem.Checked = main.dv.Sort = mn & " ASC"

                    menuItem = mnuMyDG.MenuItems.Add(SORT_DESC)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    menuItem.Checked = main.dv.Sort = mn & " DESC"

                    menuItem = mnuMyDG.MenuItems.Add(SORT_RESET)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    menuItem.Enabled = main.dv.Sort <> Nothing

                    mnuMyDG.MenuItems.Add("-")

                    menuItem = mnuMyDG.MenuItems.Add(SELECT_ROWS)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    ' The filters built below always start with "(", so a column named in the
                    ' filter is found at position 2 or later. That is why the test is > 1.
                    menuItem.Checked = InStr(1, main.dv.RowFilter, mn) > 1

                    menuItem = mnuMyDG.MenuItems.Add(SELECT_RESET)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    menuItem.Enabled = main.dv.RowFilter <> Nothing

                    mnuMyDG.MenuItems.Add("-")

                    menuItem = mnuMyDG.MenuItems.Add(DONT_PRINT_COL)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    ' The isPrintColumn extended property holds -1 or 0. Exactly one of the two
                    ' print items is enabled.
                    menuItem.Enabled = CInt(main.ds.Tables("swCP3report").Columns(getColNameFromGrid(fromCol)).ExtendedProperties("isPrintColumn")) = -1
                    menuItem.Checked = Not menuItem.Enabled

                    menuItem = mnuMyDG.MenuItems.Add(PRINT_COL)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    menuItem.Enabled = CInt(main.ds.Tables("swCP3report").Columns(getColNameFromGrid(fromCol)).ExtendedProperties("isPrintColumn")) = 0
                    menuItem.Checked = Not menuItem.Enabled

                Case "row"
                    menuItem = mnuMyDG.MenuItems.Add(HIDE_ROW)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    ' Hiding and restoring rows also index _dt.Rows by grid row, so these items
                    ' are disabled under a sort or filter.
                    menuItem.Enabled = main.dv.Sort = Nothing And main.dv.RowFilter = Nothing

                    mnuMyDG.MenuItems.Add("-")

                    menuItem = mnuMyDG.MenuItems.Add(SHOW_ROWS)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    menuItem.Enabled = main.dv.Sort = Nothing And main.dv.RowFilter = Nothing And main.dtErasedRows.Rows.Count <> 0

                    menuItem = mnuMyDG.MenuItems.Add(SHOW_ALL_ROWS)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    menuItem.Enabled = main.dv.Sort = Nothing And main.dv.RowFilter = Nothing And main.dtErasedRows.Rows.Count <> 0

                    mnuMyDG.MenuItems.Add("-")

                    ' dirPath is the key for dgRowsReadOnly and is the file path read and written
                    ' by rwCustomProperties.
                    Dim dirPath As String = CStr(_dt.Rows(fromRow).Item("dirPath"))

                    menuItem = mnuMyDG.MenuItems.Add(RELOAD_ROW)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler

                    menuItem = mnuMyDG.MenuItems.Add(SAVE_ROW)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    ' dgRowsReadOnly is set when the document is opened in SolidWorks. While it is
                    ' set, saving and reopening are disabled, and Open is shown checked.
                    menuItem.Enabled = Not CBool(main.dgRowsReadOnly(dirPath))

                    mnuMyDG.MenuItems.Add("-")

                    menuItem = mnuMyDG.MenuItems.Add(OPEN_IN_SW)
                    AddHandler menuItem.Click, AddressOf mnuMyDGHandler
                    menuItem.Enabled = Not CBool(main.dgRowsReadOnly(dirPath))
                    menuItem.Checked = Not menuItem.Enabled

            End Select

            ' Display Pop-up Menu
            mnuMyDG.Show(Me, New Point(x, y))
        End Sub

        ' handles the clicking of Pop-up Menu items
        Private Sub mnuMyDGHandler(ByVal sender As Object, ByVal e As EventArgs)
            Dim menuItem As MenuItem = CType(sender, MenuItem)

            ' Dispatch is by the item's Text, so each menu constant must stay distinct and must
            ' match, including its & accelerator, the string passed to MenuItems.Add.
            Select Case menuItem.Text
                Case HIDE_COL
                    ' hiding column
                    Dim newRow As DataRow
                    Dim ts1 As DataGridTableStyle = TableStyles.Item("swCP3report") ' get current column style
                    Dim ts2 As DataGridTableStyle = New DataGridTableStyle() ' create new column style
                    With ts2
                        .AlternatingBackColor = ts1.AlternatingBackColor
                        .MappingName = ts1.MappingName
                    End With

                    ' make copy of column removed and copy of colum removed to track
                    newRow = main.dtErasedColumns.NewRow
                    ' MappingName and HeaderText are both recorded so that Show Columns can list
                    ' the header and restore it by name.
                    newRow("colName") = ts1.GridColumnStyles(fromCol).MappingName
                    newRow("colDisplayName") = ts1.GridColumnStyles(fromCol).HeaderText
                    main.dtErasedColumns.Rows.Add(newRow)

                    ' set mapping to Hidden
                    _dt.Columns(ts1.GridColumnStyles(fromCol).MappingName).ColumnMapping = MappingType.Hidden
                    updateDS()

                    ' cycle though current column style colms and add each one other than column to be deleted
                    Dim i As Int32
                    For i = 0 To ts1.GridColumnStyles.Count - 1
                        If i <> fromCol Then
                            ts2.GridColumnStyles.Add(ts1.GridColumnStyles.Item(i))
                        End If
                    Next i

                    'remove current column style and add new column style
                    TableStyles.Remove(ts1)
                    TableStyles.Add(ts2)

                Case SHOW_COLS

                    ' Columns are rebuilt in the order held by originalTableStyle. Any column
                    ' still listed in dtErasedColumns after the dialog is then removed again.
                    Dim ts1 As DataGridTableStyle = originalTableStyle
                    Dim ts2 As New DataGridTableStyle()
                    With ts2
                        .AlternatingBackColor = ts1.AlternatingBackColor
                        .MappingName = ts1.MappingName
                    End With

                    If main.dtErasedColumns.Rows.Count > -1 Then
                        'create show column set box
                        displaySelBox(main.dtErasedColumns, "colDisplayName", "colName", main.arSelected)

                        Dim newRow As DataRow
                        Try
                            ' cycle though original column style colms and add each one, then remove the erased ones
                            Dim i As Int32
                            For i = 0 To ts1.GridColumnStyles.Count - 1
                                ts2.GridColumnStyles.Add(ts1.GridColumnStyles.Item(i))
                            Next
                            For Each newRow In main.dtErasedColumns.Rows
                                ts2.GridColumnStyles.Remove(ts2.GridColumnStyles(CStr(newRow.Item("colName"))))
                            Next

                            'remove current column style and add new column style
                            TableStyles.Remove(TableStyles.Item("swCP3report"))
                            TableStyles.Add(ts2)
                        Catch ex As System.Exception
                            MessageBox.Show(ex.Message)
                        End Try
                    End If

                Case SHOW_ALL_COLS
                    Dim ts2 As DataGridTableStyle
                    Dim ts1 As DataGridTableStyle = originalTableStyle

                    ts2 = New DataGridTableStyle()

                    With ts2
                        .AlternatingBackColor = ts1.AlternatingBackColor
                        .MappingName = ts1.MappingName
                    End With

                    Dim i As Int32
                    Try
                        'show erased columns
                        For i = 0 To ts1.GridColumnStyles.Count - 1
                            ts2.GridColumnStyles.Add(ts1.GridColumnStyles.Item(i))
                        Next

                        'replace table style
                        TableStyles.Remove(TableStyles.Item("swCP3report"))
                        TableStyles.Add(ts2)

                        'clear erased columns
                        ' Their data columns take part in binding and XML export again.
                        For Each erased As DataRow In main.dtErasedColumns.Rows
                            _dt.Columns(CStr(erased("colName"))).ColumnMapping = MappingType.Element
                        Next
                        main.dtErasedColumns.Clear()
                    Catch ex As System.Exception
                        MsgBox(ex.Message)
                    End Try

                Case HIDE_ROW
                    ' remove row from grid view
                    Dim dataArray() As Object
                    ' Rows.Add(Object()) maps values by position, so dtErasedRows must have the
                    ' same column order as _dt.
                    dataArray = _dt.Rows(fromRow).ItemArray
                    main.dtErasedRows.Rows.Add(dataArray)
                    _dt.Rows.RemoveAt(fromRow)
                    updateDS()

                Case SHOW_ROWS
                    ' show erased rows
                    If main.dtErasedRows.Rows.Count > -1 Then
                        displaySelBox(main.dtErasedRows, "fileName", "dirPath", main.arSelected)
                    End If

                Case SHOW_ALL_ROWS
                    For Each drow As DataRow In main.dtErasedRows.Rows
                        ' Restored rows are appended at the end, not at their former positions.
                        _dt.Rows.Add(drow.ItemArray)
                    Next
                    updateDS()

                    ' The list is cleared only after every row has been copied back.
                    main.dtErasedRows.Clear()

                Case RELOAD_ROW
                    ' Update Row From Document
                    Dim drowOld As DataRow = _dt.Rows.Item(fromRow) ' get current row
                    ' The row is rebuilt from the file into a new row. Only serNum is carried over
                    ' from the current values.
                    Dim drowNew As DataRow = _dt.NewRow ' make temp row

                    ' update current row from document
                    Dim dirPath As String = drowOld.Item("dirPath").ToString ' get dirPath
                    ' The special columns are unlocked so the read can fill every cell, and they
                    ' are locked again after the copy.
                    main.unlockSpecialColumns() ' allo cell modifications
                    main.rwCustomProperties(dirPath, drowNew, main.RW_mode.read) ' read row definitions from file
                    drowNew.Item("serNum") = drowOld.Item("serNum") ' ensure serial number is current

                    ' Assigning ItemArray replaces every value in the existing row, so the row
                    ' keeps its position.
                    _dt.Rows.Item(fromRow).ItemArray = drowNew.ItemArray ' copy values to row
                    GC.Collect()
                    updateDS()

                    main.lockSpecialColumns() ' update mapping info and lock special columns

                Case SAVE_ROW
                    ' The pending cell edit is committed first, so a value still being typed is
                    ' part of what gets written.
                    Me.EndEdit(TableStyles.Item("swCP3report").GridColumnStyles(CurrentCell.ColumnNumber), fromRow, False)

                    ' save current row values to document
                    Dim drow As DataRow = _dt.Rows.Item(fromRow) ' get current row

                    Dim dirPath As String = drow.Item("dirPath").ToString ' get dirPath
                    main.rwCustomProperties(dirPath, drow, main.RW_mode.write) ' write row definitions to file

                    System.GC.Collect()
                    updateDS()

                Case SORT_ASC
                    Dim ts1 As DataGridTableStyle = TableStyles.Item("swCP3report")

                    ' The sort key is the column's MappingName, not its header text.
                    main.dv.Sort = ts1.GridColumnStyles(fromCol).MappingName & " ASC"

                Case SORT_DESC
                    Dim ts1 As DataGridTableStyle = TableStyles.Item("swCP3report")

                    main.dv.Sort = ts1.GridColumnStyles(fromCol).MappingName & " DESC"

                Case SORT_RESET         ' resets sorting to the original sort
                    main.dv.Sort = Nothing

                Case SELECT_ROWS

                    ' create datatab;e to hold selected items
                    Dim colName As String

                    Dim ts1 As DataGridTableStyle = TableStyles.Item("swCP3report")
                    colName = ts1.GridColumnStyles(fromCol).MappingName

                    Dim dt As DataTable
                    ' adds a table to the Dataset
                    Try
                        ' Tables.Add throws DuplicateNameException if a table with this column's
                        ' name already exists in ds. In that case the existing table is reused.
                        dt = main.ds.Tables.Add(colName)
                    Catch ex As System.Exception
                        If ex.GetType.ToString = "System.Data.DuplicateNameException" Then
                            dt = main.ds.Tables.Item(colName)
                        End If
                    End Try

                    ' add column can set it to Unique
                    Dim col As DataColumn
                    Try
                        ' The column is unique, so the list holds each value once. Adding a
                        ' duplicate value throws, and the inner Catch skips that row. On a reused
                        ' table, Columns.Add throws DuplicateNameException, and the list built
                        ' earlier is shown unchanged.
                        col = dt.Columns.Add(colName)
                        col.Unique = True

                        ' add a list if items to the data column in the new table
                        Dim drow As DataRow
                        Dim i As Int32
                        For i = 0 To main.ds.Tables("swCP3report").Rows.Count - 1
                            Try
                                If IsDBNull(main.ds.Tables("swCP3report").Rows(i).Item(colName)) = False Or _
                                    CStr(main.ds.Tables("swCP3report").Rows(i).Item(colName)) = "" Then
                                    drow = dt.NewRow()
                                    drow.Item(colName) = main.ds.Tables("swCP3report").Rows(i).Item(colName)
                                    dt.Rows.Add(drow)
                                End If
                            Catch ex As System.Exception
                                ' Sorry! did you expect somthing to be done here?!
                            End Try
                        Next
                    Catch ex As System.Exception
                        If ex.GetType.ToString = "System.Data.DuplicateNameException" Then
                            col = dt.Columns.Item(colName)
                        End If
                    End Try

                    ' Set up DataTable data views for the combobox controls, 
                    Dim rwvSelRows As New selRows
                    With rwvSelRows.value
                        .DataSource = dt
                        .ValueMember = colName
                        .DisplayMember = colName

                    End With

                    ' customize form layout
                    rwvSelRows.Text = "swCP3report [Select Rows]"
                    rwvSelRows.keyDisplay.Text = ts1.GridColumnStyles(fromCol).HeaderText & " = "
                    ' isAdd is set when a filter already exists, so the dialog can offer to
                    ' combine the new term with it.
                    rwvSelRows.isAdd = main.dv.RowFilter <> Nothing

                    ' modal form showns on screen so form can only be held active
                    rwvSelRows.ShowDialog(Me)

                    ' set new filter
                    Dim term As String
                    Dim temp As String
                    temp = rwvSelRows.value.Text ' get value(s) selected in combobox
                    ' isNOT switches the comparison from = to <>.
                    term = CStr(IIf(rwvSelRows.isNOT = True, " <> ", " = "))
                    ' verify value in row filter valid and create new row filter from it
                    If rwvSelRows.isValid = True Then
                        If temp <> Nothing Then
                            ' Single quotes are doubled to form a filter literal. For example,
                            ' bolt's becomes 'bolt''s'.
                            temp = Replace(temp, "'", "''")
                            If rwvSelRows.rbOR.Checked = True Then
                                main.dv.RowFilter = main.dv.RowFilter & " OR (" & colName & term & "'" & _
                                            temp & "')"
                            ElseIf rwvSelRows.rbAND.Checked = True Then
                                ' The selection so far is grouped, so that AND narrows all of it.
                                main.dv.RowFilter = "(" & main.dv.RowFilter & ") AND (" & colName & term & "'" & _
                                            temp & "')"
                            Else
                                ' With neither option checked, the filter is replaced. For
                                ' example, with isNOT set on column Material and value steel, the
                                ' filter becomes (Material <> 'steel').
                                main.dv.RowFilter = "(" & colName & term & "'" & _
                                            temp & "')"
                            End If
                        End If
                    End If

                    ' clean-up temp form
                    rwvSelRows.Dispose()

                Case SELECT_RESET       ' resets selecting to the original selection

                    main.dv.RowFilter = Nothing

                Case PRINT_COL ' enables writing of current column
                    ' set isPrintColumn to True to indicate enabling the printing of this column
                    main.ds.Tables("swCP3report").Columns(getColNameFromGrid(fromCol)).ExtendedProperties("isPrintColumn") = -1
                    _dt.Columns(getColNameFromGrid(fromCol)).ColumnMapping = System.Data.MappingType.Element

                Case DONT_PRINT_COL ' don't write this column
                    ' set isPrintColumn to False to indicate not printing of this column
                    main.ds.Tables("swCP3report").Columns(getColNameFromGrid(fromCol)).ExtendedProperties("isPrintColumn") = 0
                    ' A Hidden mapping keeps the column out of WriteXml output. Element puts it
                    ' back.
                    _dt.Columns(getColNameFromGrid(fromCol)).ColumnMapping = System.Data.MappingType.Hidden

                Case TXT_ALIGN_LEFT
                    ' change text alignment to left
                    Dim ts1 As DataGridTableStyle = TableStyles.Item("swCP3report")
                    ts1.GridColumnStyles(fromCol).Alignment = HorizontalAlignment.Left

                Case TXT_ALIGN_CENTER
                    ' change text alignment to center
                    Dim ts1 As DataGridTableStyle = TableStyles.Item("swCP3report")
                    ts1.GridColumnStyles(fromCol).Alignment = HorizontalAlignment.Center

                Case TXT_ALIGN_RIGHT
                    ' change text alignment to right
                    Dim ts1 As DataGridTableStyle = TableStyles.Item("swCP3report")
                    ts1.GridColumnStyles(fromCol).Alignment = HorizontalAlignment.Right

                Case OPEN_IN_SW ' attempts to open the document in SolidWorks
                    Dim openMode As Int32 = 0
                    Dim openView As Int32 = 0
                    Dim warnings As Int32
                    Dim dirPath As String = CStr(_dt.Rows(fromRow).Item("dirPath"))
                    Dim docType As Int32 = -1

                    sw = New LanroLio.LanroLioClass
                    sw.Visible = True
                    ' The extension after the last dot is compared in lowercase, so C:\a\b.SLDPRT
                    ' gives sldprt. A path with no dot is compared whole and falls to Unknown File
                    ' Type.
                    Select Case LCase(Microsoft.VisualBasic.Right(dirPath, Len(dirPath) - InStrRev(dirPath, ".")))
                        Case Is = "sldprt", "prt"
                            ' 1 is used for part extensions and 2 for assembly extensions. Any
                            ' other extension leaves -1, and nothing is opened.
                            docType = 1
                        Case Is = "sldasm", "asm"
                            docType = 2
                        Case Else
                            MessageBox.Show("Unknown File Type", "swCP3report [Error]", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Select

                    If docType <> -1 Then
                        swModelDoc = sw.OpenDoc6(dirPath, docType, openMode, "", warnings, openView)
                        attachHandler(swModelDoc, dirPath)
                        main.dgRowsReadOnly(dirPath) = True
                    End If
            End Select

            Me.Refresh()
        End Sub

        ' attaches custom events handeler to the current model 
        Private Function attachHandler(ByVal model As LanroLio.ModelDoc2, ByVal dirPath As String) As Boolean
            If model Is Nothing Then
                Exit Function
            End If

            Dim swEvt As New swEvents.swEventHandler
            swEvt.init(model) ' sets the attached model
            swEvt.attachEventHandlers(dirPath)
            ' The ModelDoc2 object is the key. Adding the same model twice throws
            ' ArgumentException.
            swOpenDocs.Add(model, swEvt) ' add document to opened documents because there is an event handler attached to it.
            main.dgRowsReadOnly(dirPath) = True ' tells that the dirpath is attached to model and set to readonly!

        End Function

        ' dettaches custom events handeler from the current model 
        Public Function detachHandler(ByVal model As LanroLio.ModelDoc2, ByVal dirPath As String) As Boolean
            If model Is Nothing Then
                Exit Function
            End If

            ' This looks up the same object reference that attachHandler used as the key. Removing
            ' a key that is absent does nothing.
            swOpenDocs.Remove(model)

            Me.Refresh()
        End Function

        Public Sub removeHandlers()
            ' Each handler's events are detached, but the entries stay in swOpenDocs.
            For Each data As Object In swOpenDocs.Keys
                Dim swEvt As swEvents.swEventHandler = CType(swOpenDocs.Item(data), swEvents.swEventHandler)
                swEvt.detachEventHandlers()
            Next data
        End Sub

        ' displays dialog box with a selectbox for the removed rows or columns
        Private Sub displaySelBox(ByRef dataSource As DataTable, ByVal displayMember As String, ByVal valueMember As String, ByRef arSelected As ArrayList)
            Dim svdRows As New showRC

            With svdRows.lbRC
                .DataSource = dataSource
                .DisplayMember = displayMember
                .ValueMember = valueMember
            End With
            ' The labels are chosen by reference identity with main.dtErasedRows, not by content.
            svdRows.accept.Text = CStr(IIf(dataSource Is main.dtErasedRows, "Add", "Show"))
            svdRows.Text = "swCP3report [Show " & CStr(IIf(dataSource Is main.dtErasedRows, "Rows", "Columns")) & "]"

            svdRows.ShowDialog(Me)

        End Sub

        ' returns DataGridTableStyle MappingName from the selected index
        Private Function getColNameFromGrid(ByVal colNum As Int32) As String
            Dim tb As DataGridTableStyle = TableStyles.Item("swCP3report")

            getColNameFromGrid = tb.GridColumnStyles(colNum).MappingName
        End Function

    End Class

End Namespace
