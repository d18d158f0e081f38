''' <summary>
''' Shows the swCP3report table of the shared DataSet ds in the grid dg, and lets the user edit,
''' reload, save, print and export its rows. gForm_Initalize must run once that table is loaded. It
''' builds a column style for each visible column, marks dirPath as not for export and serNum as for
''' export, and leaves the grid showing the table's DefaultView dv with adding and deleting turned
''' off. The print handlers share the long-lived aPrintObj, and mnu_Reload passes each row's dirPath
''' to rwCustomProperties to read or write that file's properties. Every export writes only columns
''' whose isPrintColumn extended property is -1, taking rows from getFilteredSortedRows; CSV, HTML
''' and SQL follow the order of the grid's column styles.
''' </summary>
Public Class gForm

    'printing stuff
    Private aPrintObj As New dgPrintHandler
    ''' <summary>
    ''' Rebuilt on each call to gForm_Initalize; when a style from an earlier call exists, the
    ''' grid's styles are cleared before the new one is built.
    ''' </summary>
    Dim dcTblStyle As DataGridTableStyle

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Enclosed Sub gForm_Initalize --> Initallizing the form related stuff "
    ''' <summary>
    ''' Expects ds to hold a "swCP3report" table with dirPath, fileName and serNum columns, where
    ''' each shown column carries "maxWidthString" and "alignment" extended properties; the
    ''' named-column lookups below fail otherwise. fileName and serNum must also be visible, because
    ''' their column styles are looked up by name.
    ''' </summary>
    Public Sub gForm_Initalize()

        ' The grid is first bound through the DataSet so the table style's MappingName can be
        ' matched; the binding is replaced by the table itself near the end.
        Me.dg.DataSource = ds
        Me.dg.DataMember = "swCP3report"
        myDataGrid.myDataGrid._dt = ds.Tables(dg.DataMember)
        If Not dcTblStyle Is Nothing Then Me.dg.TableStyles.Clear()
        dcTblStyle = New DataGridTableStyle
        dcTblStyle.MappingName = ds.Tables(dg.DataMember).TableName

        Dim g As Graphics
        Dim i As Integer
        Dim ts As New Drawing.SizeF

        g = Me.CreateGraphics
        Dim dgTxtColStyle As swCP3report.dgTxtColStyle.dgTxtColStyle

        ' One text column style is added per remaining column, in DataTable column order; the
        ' exports later walk the columns in this same style order.
        For i = 0 To ds.Tables(dg.DataMember).Columns.Count - 1
            If ds.Tables(dg.DataMember).Columns(i).ColumnName = "dirPath" Then Continue For
            ' So does a column that createDS hid (visible="false").
            If ds.Tables(dg.DataMember).Columns(i).ColumnMapping = MappingType.Hidden Then Continue For

            dgTxtColStyle = New swCP3report.dgTxtColStyle.dgTxtColStyle
            dgTxtColStyle.MappingName = ds.Tables(dg.DataMember).Columns(i).ColumnName
            dgTxtColStyle.HeaderText = ds.Tables(dg.DataMember).Columns(dgTxtColStyle.MappingName).Caption
            dgTxtColStyle.NullText = ""

            ' Width is the measured width of the column's widest sample text in the grid font,
            ' plus the font size as padding. For example, a 80.0 px measurement with an 8.25 pt
            ' font gives 88.25, which is stored as 88 because Width is an Integer.
            ts = g.MeasureString(ds.Tables("swCP3report").Columns(dgTxtColStyle.MappingName).ExtendedProperties.Item("maxWidthString"), Me.dg.Font)
            dgTxtColStyle.Width = ts.Width + Me.dg.Font.Size
            ' The stored property must hold a HorizontalAlignment value; it is assigned without
            ' conversion.
            dgTxtColStyle.Alignment = ds.Tables(dg.DataMember).Columns(dgTxtColStyle.MappingName).ExtendedProperties.Item("alignment")

            dcTblStyle.GridColumnStyles.Add(dgTxtColStyle)

        Next

        ' dirPath has no column style, so it never shows in the grid, and flag 0 keeps it out of
        ' every export. Its value is still needed by mnu_Reload to locate each row's file.
        ds.Tables(dg.DataMember).Columns("dirPath").ReadOnly = True
        ds.Tables(dg.DataMember).Columns("dirPath").ExtendedProperties.Item("isPrintColumn") = 0 'hidden in data grid column

        ds.Tables(dg.DataMember).Columns("fileName").ReadOnly = True
        ' fileName is locked both in the table and in its grid column style.
        dcTblStyle.GridColumnStyles("fileName").ReadOnly = True

        ' serNum is centred, sized to fit four digits and read-only, and flag -1 puts it in the
        ' exports. Its maxWidthString is set only after the width here has been measured from
        ' "9999".
        dcTblStyle.GridColumnStyles("serNum").Alignment = HorizontalAlignment.Center
        ts = g.MeasureString("9999", dg.Font)
        dcTblStyle.GridColumnStyles("serNum").Width = ts.Width
        dcTblStyle.GridColumnStyles("serNum").ReadOnly = True
        ds.Tables(dg.DataMember).Columns("serNum").ExtendedProperties.Item("isPrintColumn") = -1
        ds.Tables(dg.DataMember).Columns("serNum").ExtendedProperties.Item("maxWidthString") = "999"
        g.Dispose()

        ' The client area becomes 80% of the primary screen's working area in each direction; for
        ' example, 1920x1040 becomes 1536x832.
        Dim pushWorkingArea As Rectangle = Screen.PrimaryScreen.WorkingArea
        pushWorkingArea.Width = (pushWorkingArea.Width * 0.8)
        pushWorkingArea.Height = (pushWorkingArea.Height * 0.8)
        Me.ClientSize = pushWorkingArea.Size

        dcTblStyle.RowHeadersVisible = True
        dcTblStyle.AlternatingBackColor = SystemColors.Info
        ' The grid ends up with exactly this one style, and the grid also keeps it as
        ' originalTableStyle.
        Me.dg.TableStyles.Clear()
        Me.dg.TableStyles.Add(dcTblStyle)
        Me.dg.originalTableStyle = dcTblStyle
        dcTblStyle.Dispose()
        ' Title shows the version and the lower-cased start folder, plus "\..." when recursing.
        ' For example, C:\Parts with isRecurse True gives "[c:\parts\...]".
        Me.Text = "swCP3report " & APP_VERSION & " [" & LCase(startDir) & IIf(isRecurse, "\...]", "]")

        Me.dg.CaptionVisible = False
        Me.dg.ReadOnly = False

        ' A grid bound to a DataTable shows that table's DefaultView, so the settings on dv below
        ' govern the grid. These settings block adding and deleting rows, allow editing, and clear
        ' any filter and sort.
        dv = ds.Tables("swCP3report").DefaultView
        dg.DataSource = dv.Table

        dv.AllowNew = False
        dv.AllowDelete = False
        dv.AllowEdit = True
        dv.RowFilter = Nothing
        dv.Sort = Nothing


    End Sub

#End Region

#Region "Enclosed sub 'gForm_Closed'"
    ''' <summary>
    ''' End stops the whole application, so closing this form also ends the program, after the
    ''' grid's handlers are removed.
    ''' </summary>
    Private Sub gForm_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        Me.dg.removeHandlers()
        GC.Collect()
        End
    End Sub
#End Region

#Region "(Sub-ed handler) mnu_SelDir [Shows the treeView Dialog]"

    ''' <summary>
    ''' The form is only hidden, not disposed, so the folder dialog can show it again later.
    ''' </summary>
    Private Sub mnu_SelDir(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelDir.Click
        Me.Hide()
        oDirSel.Show()
        oDirSel.TopMost = True
    End Sub
#End Region

#Region "(Sub-ed handler) mnu_Exit [Exits the program]"
    ''' <summary>
    ''' Does the same as closing the form, but first disposes this form, oDirSel and dgForm before
    ''' End stops the program.
    ''' </summary>
    Private Sub mnu_Exit(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuQuit.Click
        Me.dg.removeHandlers()
        GC.Collect()
        MyBase.Dispose(True)
        oDirSel.Dispose()
        dgForm.Dispose(True)
        End
    End Sub
#End Region

#Region "(Sub-ed handler) mnu_PrintSetup, mnu_PrintPreview, mnu_Print"
    ''' <summary>
    ''' Shared by all three print menus. It sets the title, data and grid each time and then runs
    ''' the page setup dialog, passing the negation of isPageSetupDone.
    ''' </summary>
    Private Sub printSetup()
        With aPrintObj
            .ReportTitle = "Parts List"
            .dataSetToPrint = ds
            .DataGridToPrint = Me.dg
            .PageSetupDialog(Not (.isPageSetupDone))
        End With
    End Sub

    Private Sub mnu_PrintSetup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintSetup.Click
        ' Clearing the flag first makes printSetup pass True, so this menu item always reaches the
        ' page setup dialog with that argument.
        aPrintObj.isPageSetupDone = False
        printSetup()
    End Sub

    Private Sub mnu_PrintPreview(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintPreview.Click
        printSetup()
        ' The preview runs only when the setup step left isDialogCancel False; mnu_Print applies
        ' the same rule.
        If Not aPrintObj.isDialogCancel Then aPrintObj.PrintPreview()
    End Sub
    Private Sub mnu_Print(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint.Click

        printSetup()
        If Not aPrintObj.isDialogCancel Then aPrintObj.Print()

    End Sub
#End Region

#Region "(Sub-ed handler) mnu_About [Shows the about dialog]"
    Private Sub mnu_About(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        ' The About box is modal to this form and is disposed once it closes.
        Dim about As New about
        about.ShowDialog(Me)
        about.Dispose()
    End Sub
#End Region

#Region "(Sub-ed handler) mnu_Reload [Saves/ reloads all the properties from/ to file]"
    ''' <summary>
    ''' Handles both Reload All and Save All, telling them apart by sender. The EndEdit call commits
    ''' the cell being edited so a typed value is in its row before it is saved or overwritten.
    ''' unlockSpecialColumns and lockSpecialColumns bracket the loop, which writes into rows that
    ''' have columns made read-only in gForm_Initalize.
    ''' </summary>
    Private Sub mnu_Reload(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReloadAll.Click, mnuSaveAll.Click
        Dim dRow As DataRow, dRow1 As DataRow, dirPath As String, i As Integer
        Me.dg.EndEdit(Me.dg.TableStyles("swCP3report").GridColumnStyles(Me.dg.CurrentCell.ColumnNumber), Me.dg.CurrentCell.RowNumber, False)
        unlockSpecialColumns()

        For i = 0 To ds.Tables("swCP3report").Rows.Count - 1
            dRow = ds.Tables("swCP3report").Rows(i)
            ' dirPath is the only per-row value handed to rwCustomProperties to find the file.
            dirPath = dRow.Item("dirPath").ToString
            If sender Is mnuSaveAll Then
                rwCustomProperties(dirPath, dRow, RW_mode.write)
            Else
                ' For a reload, properties are read into a new row that is never added to the
                ' table. The old serNum is carried over so the numbering does not change, and the
                ' whole new ItemArray then replaces the old row's values.
                dRow1 = ds.Tables("swCP3report").NewRow()
                rwCustomProperties(dirPath, dRow1, RW_mode.read)
                dRow1.Item("serNum") = dRow.Item("serNum")
                dRow.ItemArray() = dRow1.ItemArray
                dRow1.Delete()
            End If
        Next
        ' updateDS runs after every row is processed; the special columns are locked again
        ' afterwards.
        Me.dg.updateDS()
        lockSpecialColumns()
        GC.Collect()
    End Sub
#End Region

#Region "exportCSV Sub"
    ''' <summary>
    ''' Writes a header line of column captions, then one line per exported row. Every field is
    ''' quoted and followed by a comma, including the last one, so every line ends with a comma. A
    ''' missing isPrintColumn gives CInt(Nothing) = 0, so that column is skipped.
    ''' </summary>
    Private Sub exportCSV(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExportCSV.Click
        Dim dTblStyle As DataGridTableStyle = Me.dg.TableStyles("swCP3report")
        Dim columnName As String
        Dim gcoll As GridColumnStylesCollection = dTblStyle.GridColumnStyles

        Dim saveFileDlg As New SaveFileDialog

        With saveFileDlg
            .Title = "swCP3report [Save CSV File]"
            .InitialDirectory = startDir
            .DefaultExt = "*.csv"
            .Filter = "CSV Files (*.csv, *.txt)|*.csv;*.txt|All Files (*.*)|*.*"
            .AddExtension = True
            .RestoreDirectory = True
            .ValidateNames = True
        End With

        ' Any result other than OK, such as Cancel, ends the export without creating a file.
        If saveFileDlg.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim oStream As IO.StreamWriter
        Try
            ' If the file cannot be created, for example because it is locked or access is denied,
            ' the message is shown and the dialog is disposed; oStream is still Nothing here.
            oStream = IO.File.CreateText(saveFileDlg.FileName)
        Catch ex As Exception
            MsgBox(ex.Message)
            If Not oStream Is Nothing Then oStream.Close()
            If Not saveFileDlg Is Nothing Then saveFileDlg.Dispose()
            Exit Sub
        End Try

        Dim row_str As String = ""
        Try

            Dim i As Integer
            'first write the headers --------------------
            For i = 0 To gcoll.Count - 1

                columnName = dg.TableStyles("swCP3report").GridColumnStyles(i).MappingName
                If CInt(ds.Tables("swCP3report").Columns(columnName).ExtendedProperties.Item("isPrintColumn")) = -1 Then
                    row_str = row_str & """" & gcoll.Item(i).HeaderText & """" & ","
                End If
            Next
            oStream.WriteLine(row_str)

            Dim j As Integer
            ' An empty array has UBound -1, so the loop does not run and the file holds only the
            ' header line.
            Dim viewRows() As DataRow = getFilteredSortedRows()
            For j = LBound(viewRows) To UBound(viewRows)
                row_str = ""

                For i = 0 To gcoll.Count - 1
                    columnName = dg.TableStyles("swCP3report").GridColumnStyles(i).MappingName
                    If CInt(ds.Tables("swCP3report").Columns(columnName).ExtendedProperties.Item("isPrintColumn")) = -1 Then
                        ' DBNull becomes an empty field, and embedded quotes are doubled. For
                        ' example, 12" pipe is written as "12"" pipe",.
                        row_str &= """" & Replace(CStr(IIf(IsDBNull(viewRows(j).Item(columnName)), "", viewRows(j).Item(columnName))), """", """""") & """" & ","
                    End If
                Next
                oStream.WriteLine(row_str)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If Not oStream Is Nothing Then oStream.Close()
            If Not saveFileDlg Is Nothing Then saveFileDlg.Dispose()
        End Try
    End Sub
#End Region

#Region "exportHTML Sub"
    ''' <summary>
    ''' Writes a complete HTML page with inline styles and one table: a grey bold header row, then
    ''' one TR per exported row, with cells laid out using the alignment of their grid column.
    ''' </summary>
    Private Sub exportHTML(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExportHTML.Click
        Dim dTblStyle As DataGridTableStyle = Me.dg.TableStyles("swCP3report")
        Dim columnName As String
        Dim gcoll As GridColumnStylesCollection = dTblStyle.GridColumnStyles
        Dim saveFileDlg As New SaveFileDialog

        With saveFileDlg
            .Title = "swCP3report [Save HTML File]"
            .InitialDirectory = startDir
            .DefaultExt = "*.csv"
            .Filter = "HTML Files (*.html)|*.html|All Files (*.*)|*.*"
            .AddExtension = True
            .RestoreDirectory = True
            .ValidateNames = True
        End With

        If saveFileDlg.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim oStream As IO.StreamWriter
        Try
            oStream = IO.File.CreateText(saveFileDlg.FileName)
        Catch ex As Exception
            MsgBox(ex.Message)
            If Not oStream Is Nothing Then oStream.Close()
            If Not saveFileDlg Is Nothing Then saveFileDlg.Dispose()
            Exit Sub
        End Try

        Dim row_str As String = ""
        Dim align() As String

        Try
            Dim i As Integer
            Dim j As Integer
            With oStream
                .WriteLine("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN"">" & vbNewLine & _
                           "<!-- swCP3report, Copyright (C) 2004,  Jordan Sample -->" & vbNewLine & _
                           "<html><head><title>" & Me.Text & "</title>" & _
                           vbNewLine & "<style>" & _
                           vbNewLine & "<!-- " & _
                           vbNewLine & "FRAMESET {border: none, 0, black; border-style: none;)" & _
                           vbNewLine & "FRAME {border: none, 0, black; border-style: none;}" & _
                           vbNewLine & "BODY {margin: 10px 10px 20px 10px; padding: 0px 0px 0px 0px; background: whitesmoke; color: Black; font-family: Verdana, Arial, Helvetica, sans-serif;font-size: 80%;width: 100%;}" & _
                           vbNewLine & "h1, h2, h3, h4, h5, h6 {font-family: Verdana, Arial, Helvetica, sans-serif; margin: 0px 0px 10px 0px;font-weight: bold;}" & _
                           "h1 {font-size: 150%;}" & vbNewLine & _
                           "h2 {font-size: 130%;}" & vbNewLine & _
                           "h3 {font-size: 120%;}" & vbNewLine & _
                           "h4 {font-size: 100%;}" & vbNewLine & _
                           "table {width: 100%; margin: 10px 0px 20px 0px; font-size: 100%; border-width: 0px 0px 0px 0px; border-style: none; background-color: white; border-color: red; color: black; padding: 0px 0px 0px 0px; overflow: hidden; cursor: auto;}" & _
                           vbNewLine & "TD {background-color:whiteSmoke; vertical-align:top; padding: 5px 5px 5px 5px;}" & _
                           vbNewLine & "LI {margin-bottom: .5em;}" & _
                           vbNewLine & " -->" & _
                           vbNewLine & "</style>" & _
                           vbNewLine & "</head><body><TABLE cellSpacing=2><TR>")
                'write the headers
                For i = 0 To gcoll.Count - 1
                    columnName = dg.TableStyles("swCP3report").GridColumnStyles(i).MappingName
                    ' align grows by one entry for every column style, exported or not, so
                    ' align(i) always matches style index i in the row loop below.
                    ReDim Preserve align(i)
                    ' Center and Right map to their HTML align values; any other alignment becomes
                    ' Left.
                    Select Case dg.TableStyles("swCP3report").GridColumnStyles(i).Alignment
                        Case HorizontalAlignment.Center
                            align(i) = "align=center"
                        Case HorizontalAlignment.Right
                            align(i) = "align=right"
                        Case Else
                            align(i) = "align=Left"
                    End Select

                    If CInt(ds.Tables("swCP3report").Columns(columnName).ExtendedProperties.Item("isPrintColumn")) = -1 Then
                        row_str &= "<TD nowrap=true style=background-color:gainsboro " & align(i) & "><B>" & gcoll.Item(i).HeaderText & "</B></TD>"
                    End If
                Next
                .WriteLine(row_str & "</TR>")

                ' With no rows, only the header row and the closing tags are written.
                Dim viewRows() As DataRow = getFilteredSortedRows()
                For j = LBound(viewRows) To UBound(viewRows)
                    row_str = "<TR>"
                    For i = 0 To gcoll.Count - 1
                        columnName = dg.TableStyles("swCP3report").GridColumnStyles(i).MappingName
                        If CInt(ds.Tables("swCP3report").Columns(columnName).ExtendedProperties.Item("isPrintColumn")) = -1 Then
                            ' Values are HTML-encoded, so a value such as <b>&c shows as typed.
                            row_str &= "<TD nowrap=true " & align(i) & ">" & System.Net.WebUtility.HtmlEncode(CStr(IIf(IsDBNull(viewRows(j).Item(columnName)), "", viewRows(j).Item(columnName)))) & "</TD>"
                        End If
                    Next
                    .WriteLine(row_str & "</TR>")
                Next

                .WriteLine("</table></body></html>")
            End With


        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If Not oStream Is Nothing Then oStream.Close()
            If Not saveFileDlg Is Nothing Then saveFileDlg.Dispose()
        End Try
    End Sub
#End Region

#Region "exportSQL Sub"
    ''' <summary>
    ''' Writes a MySQL-style script: a database and a table named swCP3report, with every exported
    ''' column declared varchar(100), followed by a single INSERT statement listing all rows as
    ''' comma-separated tuples on one line.
    ''' </summary>
    Private Sub exportSQL(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExportSQL.Click
        Dim dTblStyle As DataGridTableStyle = Me.dg.TableStyles("swCP3report")
        Dim columnName As String
        Dim gcoll As GridColumnStylesCollection = dTblStyle.GridColumnStyles
        Dim saveFileDlg As New SaveFileDialog

        With saveFileDlg
            .Title = "swCP3report [Save SQL Script File]"
            .InitialDirectory = startDir
            .DefaultExt = "*.csv"
            .Filter = "SQL Script Files (*.sql)|*.sql|All Files (*.*)|*.*"
            .AddExtension = True
            .RestoreDirectory = True
            .ValidateNames = True
        End With

        If saveFileDlg.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim oStream As IO.StreamWriter
        Try
            oStream = IO.File.CreateText(saveFileDlg.FileName)
        Catch ex As Exception
            MsgBox(ex.Message)
            If Not oStream Is Nothing Then oStream.Close()
            If Not saveFileDlg Is Nothing Then saveFileDlg.Dispose()
            Exit Sub
        End Try

        Dim columnNames As String = ""
        Dim lineStr As String = ""
        ' These header lines are written outside the Try below.
        oStream.WriteLine("/* swCP3report, Copyright (C) 2004  Jordan Sample */")
        oStream.WriteLine("CREATE DATABASE /*!32312 IF NOT EXISTS*/ `swCP3report`;")
        oStream.WriteLine("USE `swCP3report`;")
        oStream.WriteLine("CREATE TABLE `swCP3report` (")
        Try

            Dim i As Integer, j As Integer
            ' The last column marked for export is followed by no comma.
            Dim lastCol As Integer = -1
            For i = 0 To gcoll.Count - 1
                ' lastCol ends as the style index of the last exported column. For example, with
                ' styles 0 to 3 and only 0 and 2 exported, lastCol is 2, so column 0 gets a comma
                ' and column 2 does not.
                If CInt(ds.Tables("swCP3report").Columns(gcoll.Item(i).MappingName).ExtendedProperties.Item("isPrintColumn")) = -1 Then lastCol = i
            Next
            'first print the stuff ------------------

            For i = 0 To gcoll.Count - 1
                columnName = dg.TableStyles("swCP3report").GridColumnStyles(i).MappingName
                If CInt(ds.Tables("swCP3report").Columns(columnName).ExtendedProperties.Item("isPrintColumn")) = -1 Then
                    ' Column names are quoted with backticks, and any backtick inside a name is
                    ' doubled.
                    lineStr = "   `" & Replace(dg.TableStyles("swCP3report").GridColumnStyles(i).MappingName, "`", "``") & "` varchar(100)"
                    columnNames = columnNames & "`" & Replace(dg.TableStyles("swCP3report").GridColumnStyles(i).MappingName, "`", "``") & "`"

                    If i < lastCol Then
                        lineStr &= ","
                        columnNames &= ","
                    End If
                    oStream.WriteLine(lineStr)
                End If
            Next

            oStream.WriteLine(") TYPE=MyISAM;")

            Dim viewRows() As DataRow = getFilteredSortedRows()
            ' With no rows to export, no INSERT statement is written.
            If UBound(viewRows) >= 0 Then oStream.Write("INSERT INTO `swCP3report` (" & columnNames & ") VALUES ")
            For j = LBound(viewRows) To UBound(viewRows)
                lineStr = "("
                For i = 0 To gcoll.Count - 1
                    columnName = dg.TableStyles("swCP3report").GridColumnStyles(i).MappingName
                    If CInt(ds.Tables("swCP3report").Columns(columnName).ExtendedProperties.Item("isPrintColumn")) = -1 Then
                        ' Backslashes are doubled and single quotes are doubled; DBNull becomes
                        ' ''. For example, O'Brien\A is written as 'O''Brien\\A'.
                        lineStr &= "'" & Replace(Replace(CStr(IIf(IsDBNull(viewRows(j).Item(columnName)), "", viewRows(j).Item(columnName))), "\", "\\"), "'", "''") & "'"

                        If i < lastCol Then lineStr &= ","
                    End If
                Next
                lineStr &= ")"
                ' Every tuple but the last is followed by a comma, and the closing semicolon is
                ' written only when there was at least one row.
                If j < UBound(viewRows) Then lineStr &= ","
                oStream.Write(lineStr)
            Next
            If UBound(viewRows) >= 0 Then oStream.WriteLine(";")
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If Not oStream Is Nothing Then oStream.Close()
            If Not saveFileDlg Is Nothing Then saveFileDlg.Dispose()
        End Try
    End Sub
#End Region

#Region "writeXML Sub"
    ''' <summary>
    ''' Builds a copy of the dataset's structure, fills its swCP3report table with the filtered,
    ''' sorted rows, and writes the data as XML.
    ''' </summary>
    Private Sub writeXML(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExportXML.Click
        Dim oXMLDlg As New SaveFileDialog

        With oXMLDlg
            .Title = "swCP3report [Save XML File]"
            .InitialDirectory = startDir
            .DefaultExt = "*.csv"
            .Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
            .AddExtension = True
            .RestoreDirectory = True
            .ValidateNames = True
        End With

        If oXMLDlg.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim ds1 As DataSet
        ' Clone copies only the structure, so the copy starts with no rows and ds is never
        ' changed.
        ds1 = ds.Clone

        Dim dRow As DataRow
        Dim dRows() As DataRow = getFilteredSortedRows()
        Dim i As Integer
        For i = 0 To ds1.Tables.Count - 1
            If ds1.Tables(i).TableName <> "swCP3report" Then ds1.Tables(i).Dispose()
        Next
        ' As in the other exports, only the columns marked for export are written.
        For Each dc As DataColumn In ds1.Tables("swCP3report").Columns
            ' The flag is read from the source table. A column whose flag is not -1, including a
            ' missing flag that CInt turns into 0, is hidden so it is not written.
            If CInt(ds.Tables("swCP3report").Columns(dc.ColumnName).ExtendedProperties.Item("isPrintColumn")) <> -1 Then dc.ColumnMapping = MappingType.Hidden
        Next

        For Each dRow In dRows
            ' ItemArray follows the column order of the source table, which the cloned table
            ' shares; rows keep the order returned by getFilteredSortedRows.
            ds1.Tables("swCP3report").Rows.Add(dRow.ItemArray)
        Next
        Try
            ' IgnoreSchema writes the data without an inline schema.
            ds1.WriteXml(oXMLDlg.FileName, XmlWriteMode.IgnoreSchema)
        Catch ex As Exception
            MsgBox(ex.Message)
            If Not oXMLDlg Is Nothing Then oXMLDlg.Dispose()
            If Not ds1 Is Nothing Then ds1.Dispose()
        End Try

    End Sub
#End Region


End Class
