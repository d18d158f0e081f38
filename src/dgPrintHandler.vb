' Prints the table "swCP3report" of a DataSet through one PrintDocument, using a DataGrid's table
' style for column order, header text and alignment, and splits the table into pages both down the
' rows and across the columns. A caller sets the DataSet and DataGrid, optionally a title, and
' calls Print or PrintPreview; either applies default landscape page settings first unless page
' setup is already done. The document then raises BeginPrint, which resets the paging state, and
' PrintPage once per page, where PrintDataSet draws one page and stores the first row and column
' of the next one in fields. Footers number pages as row band and column section, such as 1-1,
' 1-2, 2-1.
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class dgPrintHandler

#Region "Class Variables and Properties"
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on PrintDataSet and resetPages receive its
    ''' PrintPage and BeginPrint events; the page settings chosen in PageSetupDialog live on this
    ''' one object and are reused by every later preview or print.
    ''' </summary>
    Private WithEvents myDocumentToPrint As PrintDocument
    Private myDataSetToPrint As DataSet
    Private myDataGridToUse As DataGrid
    Private myReportTitle As String = ""
    ''' <summary>
    ''' Becomes True once defaults were applied and the setup dialog, if shown, was not cancelled;
    ''' while False, Print and PrintPreview apply the default margins and landscape orientation
    ''' again before printing.
    ''' </summary>
    Private myPageSetUp As Boolean = False
    Private myDialogCancel As Boolean = False
    ''' <summary>
    ''' txtFont sets both the measured column widths and the row heights; headerFont sets the height
    ''' of the title and footer bands.
    ''' </summary>
    Dim txtFont As New Font("Microsoft Sans Serif", 10)
    Dim headerFont As New Font("Microsoft Sans Serif", 12)
    ''' <summary>
    ''' Paging state kept between PrintPage calls: the first column-style index and first filtered
    ''' row drawn on the next page, and the page shown in the footer as pageNum-pageSec.
    ''' </summary>
    Dim iStartColumnInPage As Integer = 0
    Dim iStartRowInPage As Integer = 0
    Dim pageNum As Integer = 1
    Dim pageSec As Integer = 1
    ''' <summary>
    ''' Refreshed at the start of every page from the DataSet, the DataGrid and
    ''' getFilteredSortedRows.
    ''' </summary>
    Dim dt As DataTable
    Dim dg As DataGrid
    Dim drFiltered() As DataRow

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Help Classes - Printer Object
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Sub New()
        myDocumentToPrint = New PrintDocument
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Dataset
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public WriteOnly Property dataSetToPrint() As DataSet
        Set(ByVal Value As DataSet)
            myDataSetToPrint = Value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Report Title - Optional
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public WriteOnly Property ReportTitle() As String
        Set(ByVal Value As String)
            myReportTitle = Value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Is PageSetup Done?
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property isPageSetupDone() As Boolean
        Get
            Return myPageSetUp
        End Get
        Set(ByVal Value As Boolean)
            myPageSetUp = Value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Did User Cancel Dialog? - Return
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property isDialogCancel() As Boolean
        Get
            Return myDialogCancel
        End Get
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' DataGrid to print
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public WriteOnly Property DataGridToPrint() As DataGrid
        Set(ByVal Value As DataGrid)
            myDataGridToUse = Value
        End Set
    End Property

#End Region

#Region "Class Functions"

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function:Do Page Setup Dialog
    '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub PageSetupDialog(ByVal theShowDialogFlag As Boolean)
        Try
            Dim thePSD As New PageSetupDialog

            thePSD.Document = myDocumentToPrint

            ' Defaults are applied only while setup is not done, so margins or orientation
            ' accepted in the dialog survive later calls. Margins are in hundredths of an inch, so
            ' 50 is half an inch.
            If myPageSetUp = False Then
                With thePSD.Document.DefaultPageSettings
                    .Margins.Top = 50
                    .Margins.Left = 50
                    .Margins.Right = 50
                    .Margins.Bottom = 50
                    .Landscape = True
                End With
            End If

            If theShowDialogFlag = True Then
                myDialogCancel = (thePSD.ShowDialog() = DialogResult.Cancel)
            Else
                myDialogCancel = False
            End If

            ' The first = assigns and the second compares, so setup counts as done exactly when
            ' the dialog was not cancelled or was not shown; after a cancel the defaults are
            ' applied again on the next call.
            myPageSetUp = myDialogCancel = False

        Catch ex As Exception

            Throw New Exception("Error displaying Page Setup dialog.", ex)

        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function:Do PrintPreview
    '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub PrintPreview()
        Try


            iStartColumnInPage = 0
            iStartRowInPage = 0
            pageNum = 1
            pageSec = 1

            ' Without a shown dialog this only applies the default margins and landscape
            ' orientation.
            If myPageSetUp = False Then
                PageSetupDialog(False)
            End If

            ' Mono's preview leaves its own print controller on the document, so it is put back.
            Dim printController As PrintController = myDocumentToPrint.PrintController
            Dim Preview As New PrintPreviewDialog

            With Preview
                .Document = myDocumentToPrint
                ' The preview window takes the size of the application's currently active form.
                .Size = Form.ActiveForm.Size
                .StartPosition = FormStartPosition.CenterScreen
                ' ShowDialog blocks until the preview is closed; rendering the preview raises
                ' BeginPrint and PrintPage on the document.
                .ShowDialog()
            End With
            myDocumentToPrint.PrintController = printController


        Catch ex As Exception

            Throw New Exception("Unable to preview report.", ex)

        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function:Do Print
    '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub Print()
        Try

            ' With no DataSet set, Print returns without printing and without an error.
            If myDataSetToPrint Is Nothing Then
                Exit Sub
            End If

            ' Same reset as in PrintPreview; resetPages does it again when the print job begins.
            iStartColumnInPage = 0
            iStartRowInPage = 0
            pageNum = 1
            pageSec = 1

            If myPageSetUp = False Then
                PageSetupDialog(False)
            End If

            ' Raises BeginPrint, then PrintDataSet for each page until it sets HasMorePages to
            ' False.
            myDocumentToPrint.Print()

        Catch ex As Exception

            Throw New Exception("Unable to print report.", ex)

        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function:Print one page of the data set
    '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub PrintDataSet(ByVal Sender As Object, ByVal ev As PrintPageEventArgs) Handles myDocumentToPrint.PrintPage
        ' Draws one page: title and footer bands, striped row backgrounds, then each printable
        ' column with its header and the rows that fit below it, left to right until a column
        ' would cross the right margin. Where the column and row loops stopped then decides
        ' HasMorePages and the start of the next page.
        Dim headerHeight, maxHeight As Single

        Dim marginLeft, marginTop, marginRight, marginBottom As Single
        Dim boundsWidth As Single

        Dim headerBounds, footerBounds As RectangleF

        Dim strPosTopRight, strPosTopCenter, strPosTopLeft As String
        Dim strPosBottomRight, strPosBottomCenter, strPosBottomLeft As String

        Dim dataRowSingleLineHeight As Single
        Dim gsc As GridColumnStylesCollection
        Dim i, j As Integer
        Dim strColName As String
        Dim textSize As SizeF

        'holds starting x,y of string for page
        Dim printColWidthStartX As Single
        Dim printRowWidthStartY As Single

        'holds xy per cell per row or column
        Dim cellRect, cellTextRect, detailCellBounds As RectangleF

        Dim isMorePagesInColumn, isMorePagesInRow As Boolean
        Dim txtBrush, fillBrush As Brush
        Dim drawPen As Pen
        Dim printTxtFormat As StringFormat

        Try

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'get sizes which will hold header and footer info
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            headerHeight = headerFont.GetHeight(ev.Graphics)

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Set bounds 
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            marginLeft = ev.MarginBounds.Left
            marginTop = ev.MarginBounds.Top
            marginRight = ev.MarginBounds.Right
            marginBottom = ev.MarginBounds.Bottom
            boundsWidth = marginRight - marginLeft

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Set Rect for Header
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            headerBounds = New RectangleF
            headerBounds.X = marginLeft
            headerBounds.Y = marginTop
            headerBounds.Width = boundsWidth
            headerBounds.Height = headerHeight

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Set Rect for Footer
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            footerBounds = New RectangleF
            footerBounds.X = marginLeft
            footerBounds.Y = marginBottom - headerHeight
            footerBounds.Width = boundsWidth
            footerBounds.Height = headerHeight


            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''------
            'Build Header and Footer - HARD CODED RIGHT NOW!
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''------
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''------
            'Build Header:  - Changed by page not time page is generated.  Keeps
            'total page # consistant!
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''------

            'header
            strPosTopLeft = ""
            strPosTopCenter = myReportTitle
            strPosTopRight = ""

            'footer
            strPosBottomLeft = Format(Today, "")
            strPosBottomCenter = ""
            ' For the second column section of the second row band this reads Page: 2-2.
            strPosBottomRight = "Page: " & pageNum.ToString & "-" & pageSec.ToString


            'set brushes and pens to be used for printing
            txtBrush = Brushes.Black
            drawPen = New Pen(Color.Black, 1)
            fillBrush = Brushes.LightYellow

            'set text format and display output
            printTxtFormat = New StringFormat
            ' Mono prints no text that is clipped to its layout rectangle.
            printTxtFormat.FormatFlags = StringFormatFlags.NoClip
            printTxtFormat.Alignment = StringAlignment.Near
            ev.Graphics.DrawString(strPosTopLeft, headerFont, txtBrush, headerBounds, printTxtFormat)

            printTxtFormat.Alignment = StringAlignment.Center
            ev.Graphics.DrawString(strPosTopCenter, headerFont, txtBrush, headerBounds, printTxtFormat)

            printTxtFormat.Alignment = StringAlignment.Far
            ev.Graphics.DrawString(strPosTopRight, headerFont, txtBrush, headerBounds, printTxtFormat)

            printTxtFormat.Alignment = StringAlignment.Near
            ev.Graphics.DrawString(strPosBottomLeft, headerFont, txtBrush, footerBounds, printTxtFormat)

            printTxtFormat.Alignment = StringAlignment.Center
            ev.Graphics.DrawString(strPosBottomCenter, headerFont, txtBrush, footerBounds, printTxtFormat)

            printTxtFormat.Alignment = StringAlignment.Far
            ev.Graphics.DrawString(strPosBottomRight, headerFont, txtBrush, footerBounds, printTxtFormat)


            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'build table -- 
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'starting height for header --  start after y of last header printed
            printRowWidthStartY = marginTop + 2 * headerHeight

            ' The table header starts one blank line below the title band, and no row may start
            ' below maxHeight, which leaves one line above the footer band.
            maxHeight = marginBottom - 2 * headerHeight  'constant -- the ending max height of a cell or header

            'get dataset, datagrid for data, dataRows, and no. of rows
            dt = myDataSetToPrint.Tables("swCP3report")
            dg = myDataGridToUse

            drFiltered = getFilteredSortedRows()

            'get reference to data grid column styles collection
            gsc = dg.TableStyles("swCP3report").GridColumnStyles

            'get loction to start printing columns
            printColWidthStartX = marginLeft

            'measure the height of a cell based on font
            Dim dummySize As SizeF = ev.Graphics.MeasureString("DUMMY", txtFont)
            ' This height is used only for the background stripes; cell text uses the height
            ' measured from each column's maxWidthString.
            dataRowSingleLineHeight = dummySize.Height

            'we do need to get rows prior to starting column loop
            For i = iStartRowInPage To UBound(drFiltered)
                cellRect.X = marginLeft
                ' A row k lines below the start sits at start + (k+1) × line height, the +1
                ' leaving the header line free. With marginTop 50, header height 20 and
                ' marginBottom 800, start is 90 and maxHeight 760; with line height 16 a top of at
                ' most 760 needs k+1 ≤ 41, so 41 rows fit.
                cellRect.Y = printRowWidthStartY + ((i - iStartRowInPage) + 1) * dataRowSingleLineHeight
                cellRect.Width = boundsWidth
                cellRect.Height = dataRowSingleLineHeight

                If cellRect.Y > maxHeight Then
                    Exit For
                End If

                ' Stripes go on indices 1, 3, 5 and so on of the whole filtered list, so the
                ' pattern stays in step across pages.
                If (i + 1) Mod 2 = 0 Then
                    ev.Graphics.FillRectangle(fillBrush, cellRect)
                End If

            Next i

            ' Starts at the column where the previous page stopped; columns not marked for
            ' printing are skipped but still advance j.
            For j = iStartColumnInPage To gsc.Count - 1

                strColName = gsc.Item(j).MappingName

                'loop through columns
                If CInt(dt.Columns(strColName).ExtendedProperties("isPrintColumn")) = True Then

                    ' A column is exactly as wide as its maxWidthString measured in txtFont, so
                    ' that string must cover the longest value the column shows.
                    textSize = ev.Graphics.MeasureString(CStr(dt.Columns(strColName).ExtendedProperties("maxWidthString")), txtFont)

                    'create the header
                    cellTextRect.X = printColWidthStartX
                    cellTextRect.Y = printRowWidthStartY
                    cellTextRect.Width = textSize.Width
                    cellTextRect.Height = textSize.Height

                    Select Case gsc.Item(j).Alignment
                        Case HorizontalAlignment.Left
                            printTxtFormat.Alignment = StringAlignment.Near
                        Case HorizontalAlignment.Right
                            printTxtFormat.Alignment = StringAlignment.Far
                        Case HorizontalAlignment.Center
                            printTxtFormat.Alignment = StringAlignment.Center

                    End Select
                    printColWidthStartX += textSize.Width

                    ' The right edge is added before the test, so a column is drawn only if it
                    ' ends within the right margin; otherwise j stays on it and the next column
                    ' section begins there.
                    If printColWidthStartX > marginRight Then Exit For

                    ev.Graphics.DrawString(gsc.Item(j).HeaderText, txtFont, txtBrush, cellTextRect, printTxtFormat)
                    ' Vertical line at the right edge of the header cell, as tall as the header
                    ' text.
                    ev.Graphics.DrawLine(drawPen, printColWidthStartX, printRowWidthStartY, printColWidthStartX, printRowWidthStartY + textSize.Height)

                    'loop through rows
                    For i = iStartRowInPage To UBound(drFiltered)

                        'text rectangle for a table cell
                        detailCellBounds.X = cellTextRect.X
                        ' Same placement as the stripes, but stepping by the height measured for
                        ' this column.
                        detailCellBounds.Y = printRowWidthStartY + ((i - iStartRowInPage) + 1) * cellTextRect.Height
                        detailCellBounds.Width = cellTextRect.Width
                        detailCellBounds.Height = cellTextRect.Height

                        If detailCellBounds.Y > maxHeight Then
                            Exit For
                        End If

                        ' IIf evaluates both branches; DBNull values print as an empty string.
                        ev.Graphics.DrawString(CStr(IIf(IsDBNull(drFiltered(i)(strColName)), "", drFiltered(i)(strColName))), txtFont, txtBrush, detailCellBounds, printTxtFormat)
                    Next i


                End If

                ' The line under the header row spans the full margin width at the height of the
                ' most recently measured column, and is drawn on every pass of j, skipped columns
                ' included.
                ev.Graphics.DrawLine(drawPen, marginLeft, printRowWidthStartY + textSize.Height, marginRight, printRowWidthStartY + textSize.Height)


            Next j


            'check if more pages in column
            ' j and i stop at the first column and row that did not fit, or one past the last.
            isMorePagesInColumn = (j <= gsc.Count - 1)

            'check if more pages in row
            isMorePagesInRow = (i <= UBound(drFiltered))

            ' i is shared by both row loops, so it holds where the last drawn column stopped. With
            ' no rows UBound is -1, neither loop runs, i keeps its start value and no row page is
            ' requested.
            ev.HasMorePages = isMorePagesInColumn Or isMorePagesInRow


            ' Both cases with columns left keep the row start, so the next page repeats the same
            ' rows with the remaining columns and raises only the section number.
            If isMorePagesInColumn And isMorePagesInRow Then

                iStartColumnInPage = j

                'print page section
                pageSec += 1

            ElseIf isMorePagesInColumn And Not isMorePagesInRow Then

                iStartColumnInPage = j

                'print page section
                pageSec += 1

            ElseIf Not isMorePagesInColumn And isMorePagesInRow Then

                ' All columns are done but rows remain: the next page returns to the first column
                ' at the first row that did not fit, with the next page number and section 1.
                iStartColumnInPage = 0
                iStartRowInPage = i

                'print page
                pageNum += 1
                pageSec = 1

            ElseIf Not isMorePagesInColumn And Not isMorePagesInRow Then

                ' Nothing remains; the loop ends are stored, and BeginPrint resets them before the
                ' next job.
                iStartColumnInPage = j
                iStartRowInPage = i
            End If
            ' Only the Pen and StringFormat created here are disposed; the Brushes members are
            ' shared objects.
            drawPen.Dispose()
            printTxtFormat.Dispose()

        Catch ex As Exception
            ' The error is shown and not rethrown; an error before HasMorePages is set ends the
            ' job after this page, since that flag defaults to False.
            MsgBox(ex.Message)
        End Try


    End Sub

    ' Every print job, also one started from the preview window's print button, starts at the
    ' first row, first column and page 1-1.
    Private Sub resetPages(ByVal Sender As Object, ByVal ev As PrintEventArgs) Handles myDocumentToPrint.BeginPrint
        iStartColumnInPage = 0
        iStartRowInPage = 0
        pageNum = 1
        pageSec = 1
    End Sub

#End Region

End Class
