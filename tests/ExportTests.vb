''' <summary>File > Export CSV, HTML, SQL Script and XML File (gForm).</summary>
Public Class ExportTests
    Inherits ReportTest

    Private Shared Function q(ByVal text As String) As String
        Return text.Replace("~", """")
    End Function

    <Fact>
    Public Sub ExportsWriteTheRowsAsFilteredAndSortedAndOnlyTheColumnsMarkedForExport()
        makeFiveParts()
        ' A sixth file whose Revision holds <, & and >, to check how HTML escapes them.
        makePart(Path.Combine(dir, "e.sldprt"), "PartNo=P-1", "Material=Aluminium", "Description=Frame", "Finish=F4", "Revision=<A&B>")
        Dim files As String() = {"r.csv", "r.html", "r.sql", "r.xml", "none.sql"}.Select(Function(f) Path.Combine(dir, f)).ToArray
        Dim message As String = Nothing
        openReport(dir, False, Sub(report)
                                   Dim dg As myDataGrid.myDataGrid = report.dg
                                   ' The rows are sorted by PartNo, then Brass is excluded with
                                   ' NOT. Each export must follow this shown order and filter.
                                   popMenu(dg, columnHeader(dg, 2), "S&ort Ascending")
                                   whenDialog(Sub(dlg)
                                                  Dim sr As selRows = CType(dlg, selRows)
                                                  sr.selNOT.PerformClick()
                                                  sr.value.Text = "Brass"
                                                  sr.sel.PerformClick()
                                              End Sub)
                                   popMenu(dg, columnHeader(dg, Array.IndexOf(gridColumns(dg), "Material")), "Se&lect Rows...")
                                   ' ApprovedBy is marked not to export, so none of the four files
                                   ' may contain it.
                                   popMenu(dg, columnHeader(dg, Array.IndexOf(gridColumns(dg), "ApprovedBy")), "&Don't Export or Print This Column")
                                   Dim menus() As MenuItem = {report.mnuExportCSV, report.mnuExportHTML, report.mnuExportSQL, report.mnuExportXML}
                                   ' saveAs sets each file name before its menu click; files 0 to
                                   ' 3 go to the CSV, HTML, SQL and XML menus in turn.
                                   For i As Integer = 0 To 3
                                       saveAs(files(i))
                                       menus(i).PerformClick()
                                       checkDialogs()
                                   Next

                                   ' A file that cannot be written is reported.
                                   saveAs(Path.Combine(dir, "missing", "r.xml"))
                                   ' MessageBoxForm is not public, so its type is looked up in the
                                   ' Windows Forms assembly. The message is read before the box is
                                   ' closed.
                                   whenDialog(Sub(box)
                                                  message = messageText(box)
                                                  box.Close()
                                              End Sub, GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBoxForm"))
                                   report.mnuExportXML.PerformClick()
                                   checkDialogs()
                                   ' With no rows shown, the SQL script has no INSERT statement.
                                   main.dv.RowFilter = "PartNo = 'none'"
                                   saveAs(files(4))
                                   report.mnuExportSQL.PerformClick()
                                   checkDialogs()
                               End Sub)

        ' ~ stands for a double quote.
        Dim csv() As String = File.ReadAllLines(files(0))
        ' The header uses captions, "Part No" and "Rev". S# comes first, every field is quoted,
        ' and every field ends with a comma.
        Assert.Equal(q("~S#~,~Part No~,~Description~,~Rev~,~Material~,~Weight~,~DrawnBy~,~CheckedBy~,"), csv(0))
        ' Quotes inside a CSV value are doubled: M8 "hex" \ bolt becomes "M8 ""hex"" \ bolt". The
        ' backslash is kept as it is, and empty properties give "".
        Assert.EndsWith(q(",~P-2~,~M8 ~~hex~~ \ bolt~,~~,~bolt's steel~,~~,~~,~~,"), csv(2))
        ' Field 1 of each data line is Part No. It appears once each, in sorted order, and P-4 is
        ' left out.
        Assert.Equal({"P-1", "P-2", "P-3", "P-5"}, csv.Skip(1).Select(Function(l) l.Split(","c)(1).Trim(""""c)))

        Dim html As String = File.ReadAllText(files(1))
        Assert.Contains("<TD nowrap=true style=background-color:gainsboro align=Left><B>Part No</B></TD>", html)
        Assert.DoesNotContain("ApprovedBy", html)
        Assert.True(html.IndexOf(">P-1<") < html.IndexOf(">P-2<") And html.IndexOf(">P-3<") < html.IndexOf(">P-5<"))
        Assert.DoesNotContain(">P-4<", html)
        ' The Revision value <A&B> reaches the HTML escaped as &lt;A&amp;B&gt;.
        Assert.Contains(">&lt;A&amp;B&gt;<", html)

        Dim sql As String = File.ReadAllText(files(2))
        ' The SQL uses column names, such as serNum and Revision, where the CSV uses captions.
        Assert.Contains("INSERT INTO `swCP3report` (`serNum`,`PartNo`,`Description`,`Revision`,`Material`,`Weight`,`DrawnBy`,`CheckedBy`) VALUES ('", sql)
        ' In SQL strings an apostrophe is doubled (bolt''s) and a backslash is doubled (\\).
        ' Double quotes stay as they are.
        Assert.Contains(q("','P-2','M8 ~hex~ \\ bolt','','bolt''s steel','','',''),('"), sql)
        ' Line endings are normalised so the check works whether the script uses CRLF or LF.
        Assert.Contains("   `CheckedBy` varchar(100)" & vbLf & ") TYPE=MyISAM;", sql.Replace(vbCrLf, vbLf))
        Assert.True(sql.IndexOf("'P-1'") < sql.IndexOf("'P-2'") And sql.IndexOf("'P-3'") < sql.IndexOf("'P-5'"))
        Assert.DoesNotContain("ApprovedBy", sql)
        ' The last row shown, P-5, closes the INSERT with a semicolon.
        Assert.EndsWith("','P-5','Bracket','','Steel','','','');", sql.TrimEnd())

        Dim xml As New Xml.XmlDocument
        xml.Load(files(3))
        Assert.Equal({"P-1", "P-2", "P-3", "P-5"}, xml.SelectNodes("//swCP3report/PartNo").Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText))
        ' Finish, dirPath and ApprovedBy produce no element in the XML.
        Assert.Equal(0, xml.SelectNodes("//ApprovedBy|//Finish|//dirPath").Count)
        Assert.Contains("missing", message)
        ' The script with no rows ends right after the table definition, with no INSERT.
        Assert.EndsWith(") TYPE=MyISAM;", File.ReadAllText(files(4)).TrimEnd())
    End Sub

End Class
