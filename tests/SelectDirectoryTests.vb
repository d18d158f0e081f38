Imports Microsoft.Win32

''' <summary>The Select Directory window (fDirSel), the program's start.</summary>
Public Class SelectDirectoryTests
    Inherits ReportTest

    <Fact>
    Public Sub StartShowsDrivesFoldersRecurseAndFramesAsSaved()
        ' Creating "b" before "a" means the sorted order expected below cannot come from creation
        ' order alone.
        Directory.CreateDirectory(Path.Combine(dir, "b"))
        Directory.CreateDirectory(Path.Combine(dir, "a"))
        ' The folder, frame index and recurse flag saved here are read back when fDirSel is
        ' constructed, so index 1 selects "Purchased" and the recurse box starts checked.
        saveSettings(backslashed(dir), 1, True)

        Dim sel As New fDirSel

        Assert.Equal(Directory.GetLogicalDrives(), sel.drvSel.Items.Cast(Of String).ToArray)
        ' The list begins with ".." because the saved folder has a parent.
        Assert.Equal({"..", "a", "b"}, sel.dirSel.Items.Cast(Of String).ToArray)
        Assert.Equal(backslashed(dir), sel.dirSel.Path)
        Assert.True(sel.recurseDir.Checked)
        Assert.Equal({"Parts", "Purchased"}, sel.frameSel.Items.Cast(Of String).ToArray)
        Assert.Equal(1, sel.frameSel.SelectedIndex)
    End Sub

    <Fact>
    Public Sub FirstStartWritesTheDefaultSettings()
        ' The registry values are compared as strings, so the defaults are "0", "False" and "c:\".
        main.readRegVal()

        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(main.APP_REG_KEY)
        Assert.Equal("0", key.GetValue(main.FRAME))
        Assert.Equal("False", key.GetValue(main.IS_RECURSE))
        Assert.Equal("c:\", key.GetValue(main.START_DIR))
    End Sub

    <Fact>
    Public Sub AnUnreadableDriveGoesBackToTheLastDriveWhoseFoldersAreListed()
        saveSettings(backslashed(dir), 0, False)
        Dim sel As New fDirSel
        ' The first logical drive is where the selector is expected to land after the failure.
        Dim root As String = Directory.GetLogicalDrives()(0)
        Dim message As String = Nothing
        whenDialog(Sub(box)
                       message = messageText(box)
                       box.Close()
                   End Sub)

        ' The added item names a folder that was never created, so selecting it cannot list
        ' folders and raises the message box that the handler above records and closes.
        sel.drvSel.Items.Add(Path.Combine(dir, "gone"))
        sel.drvSel.SelectedIndex = sel.drvSel.Items.Count - 1

        Assert.Contains("Drive [" & Path.Combine(dir, "gone") & "] is unavailable!", message)
        Assert.Equal(root, sel.drvSel.Text)
        ' The root listing is compared by name, ordered ignoring case, and has no ".." entry.
        Assert.Equal(Directory.GetDirectories(root).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(d) d, StringComparer.OrdinalIgnoreCase), sel.dirSel.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub DoubleClickingFoldersMovesInAndOutAndGoScansTheFolderShown()
        makePart(Path.Combine(dir, "top.sldprt"), "PartNo=T-1")
        makePart(Path.Combine(dir, "sub", "inner.sldprt"), "PartNo=S-1")
        saveSettings(backslashed(dir), 0, False)
        Dim sel As New fDirSel
        sel.Show()

        sel.dirSel.SelectedItem = "sub"
        ' OnDoubleClick is invoked directly, so naming a folder moves into it and ".." moves back
        ' up.
        callPrivate(sel.dirSel, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(backslashed(Path.Combine(dir, "sub")), sel.dirSel.Path)
        sel.dirSel.SelectedItem = ".."
        callPrivate(sel.dirSel, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(backslashed(dir), sel.dirSel.Path)
        sel.dirSel.SelectedItem = "sub"
        callPrivate(sel.dirSel, "OnDoubleClick", EventArgs.Empty)

        Dim files() As String = Nothing
        whenDialog(Sub(report)
                       files = shownRows(main.FILENAME)
                       report.Hide()
                   End Sub, GetType(gForm))
        sel.go.PerformClick()

        ' Recursion was saved as off, so only the shown folder "sub" is scanned and top.sldprt is
        ' left out.
        Assert.Equal({"inner.sldprt"}, files)
    End Sub

    <Fact>
    Public Sub CancelWithNoReportOpenEndsTheProgram()
        saveSettings(backslashed(dir), 0, False)
        ' Escape is sent to the Select Directory window, and the started program is expected to
        ' end.
        assertEnds(startProgram(), Sub() pressKeys("Select Directory", "Escape"))
    End Sub

End Class
