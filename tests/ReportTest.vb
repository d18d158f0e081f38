Imports System.Reflection
Imports Microsoft.Win32
Imports NPOI.HPSF
Imports NPOI.POIFS.FileSystem

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test works in a folder of its own, with part and assembly files made through NPOI, and
''' answers the program's modal windows as a user would, from a timer.
''' </summary>
Public MustInherit Class ReportTest
    Implements IDisposable

    Protected ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "swCP3test-" & System.Guid.NewGuid.ToString("N"))
    Private ReadOnly timers As New List(Of Timer)
    Private ReadOnly waiting As New List(Of Func(Of Form, Boolean))
    Private guard As Timer
    Private Shared testWindows() As String
    Private failure As Exception

    Protected Sub New()
        ' swCP3.xml is read from the current folder here.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t As Timer In timers
            t.Dispose()
        Next
        Registry.CurrentUser.DeleteSubKeyTree(main.APP_REG_KEY, False)
        Directory.Delete(dir, True)
        checkDialogs()
    End Sub

    Protected Sub checkDialogs()
        Dim ex As Exception = failure
        failure = Nothing
        If ex IsNot Nothing Then Throw New Exception("A modal window's check failed.", ex)
    End Sub

    ''' <summary>The program's form of a path: with backslashes.</summary>
    Protected Shared Function backslashed(ByVal p As String) As String
        Return p.Replace("/", "\")
    End Function

    Protected Shared Sub saveSettings(ByVal startDir As String, ByVal frame As Integer, ByVal recurse As Boolean)
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey(main.APP_REG_KEY)
        key.SetValue(main.FRAME, CStr(frame))
        key.SetValue(main.IS_RECURSE, CStr(recurse))
        key.SetValue(main.START_DIR, startDir)
        key.Flush()
        key.Close()
    End Sub

    ''' <summary>Writes a compound file whose custom properties are the name=value pairs.</summary>
    Protected Shared Sub makePart(ByVal filePath As String, ParamArray props() As String)
        Dim fs As New POIFSFileSystem()
        fs.CreateDocument(New MemoryStream(New Byte() {1, 2, 3}), "Contents")
        Dim dsi As DocumentSummaryInformation = PropertySetFactory.CreateDocumentSummaryInformation()
        Dim custProps As New CustomProperties
        For Each prop As String In props
            custProps.Put(prop.Split("="c)(0), prop.Substring(prop.IndexOf("="c) + 1))
        Next
        dsi.CustomProperties = custProps
        dsi.Write(fs.Root, DocumentSummaryInformation.DEFAULT_STREAM_NAME)
        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        Using out As Stream = File.Create(filePath)
            fs.WriteFileSystem(out)
        End Using
    End Sub

    Protected Shared Function readProp(ByVal filePath As String, ByVal name As String) As String
        Using input As Stream = File.OpenRead(filePath)
            Dim fs As New POIFSFileSystem(input)
            Dim dsi As DocumentSummaryInformation = CType(PropertySetFactory.Create(fs.Root, DocumentSummaryInformation.DEFAULT_STREAM_NAME), DocumentSummaryInformation)
            Return CStr(dsi.CustomProperties(name))
        End Using
    End Function

    ''' <summary>a.sldprt to e.sldprt, Part Nos P-5 down to P-1.</summary>
    Protected Sub makeFiveParts()
        Dim materials() As String = {"Steel", "Brass", "Steel", "bolt's steel", "Aluminium"}
        Dim descriptions() As String = {"Bracket", "Plate", "Cover", "M8 ""hex"" \ bolt", "Frame"}
        For i As Integer = 0 To 4
            makePart(Path.Combine(dir, "abcde".Substring(i, 1) & ".sldprt"), "PartNo=P-" & (5 - i), "Material=" & materials(i), "Description=" & descriptions(i), "Finish=F" & i)
        Next
    End Sub

    ''' <summary>
    ''' Answers the next window that opens, of dialogType if one is named, once it is the active
    ''' window (Mono ignores closing a modal window before that) and ready, if given, says that what
    ''' the answer checks is there, within a minute. A report window shows the windows it owns, such
    ''' as the CAD program's, again with it.
    ''' </summary>
    Protected Sub whenDialog(ByVal answer As Action(Of Form), Optional ByVal dialogType As Type = Nothing, Optional ByVal ready As Func(Of Boolean) = Nothing)
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible))
        Dim takes As Func(Of Form, Boolean) = Function(f) f.Visible And Not before.Contains(f) And (dialogType Is Nothing OrElse dialogType.IsInstanceOfType(f))
        Dim shownFor As Stopwatch = Nothing
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f As Form = Application.OpenForms.Cast(Of Form).ToList.FirstOrDefault(takes)
                               If f Is Nothing Then Return
                               If shownFor Is Nothing Then shownFor = Stopwatch.StartNew
                               Dim isReady As Boolean = Form.ActiveForm Is f AndAlso (ready Is Nothing OrElse ready())
                               If Not isReady And shownFor.Elapsed.TotalSeconds < 60 Then Return
                               t.Stop()
                               waiting.Remove(takes)
                               Try
                                   If Not isReady Then Throw New TimeoutException("The window " & f.Text & " was not active and ready within a minute.")
                                   answer(f)
                               Catch ex As Exception
                                   If failure Is Nothing Then failure = ex
                                   f.Hide()
                               End Try
                           End Sub
        waiting.Add(takes)
        timers.Add(t)
        t.Start()
        If guard Is Nothing Then
            guard = New Timer With {.Interval = 50}
            AddHandler guard.Tick, AddressOf closeUnexpected
            timers.Add(guard)
            guard.Start()
        End If
    End Sub

    ''' <summary>A message box that no answer waits for fails the test with its text, and is closed.</summary>
    Private Sub closeUnexpected(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f.Visible And f.GetType().Name = "MessageBoxForm" And Not waiting.Any(Function(takes) takes(f)) Then
                If failure Is Nothing Then failure = New Exception("Unexpected window " & f.Text & ": " & messageText(f))
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>The text of a message box.</summary>
    Protected Shared Function messageText(ByVal box As Form) As String
        Return String.Join("", box.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box))))
    End Function

    ''' <summary>Answers a list of removed rows or hidden columns: notes what it lists, picks one and accepts.</summary>
    Protected Sub pickFromList(ByVal index As Integer, ByVal listed As List(Of String))
        whenDialog(Sub(dlg)
                       Dim rc As showRC = CType(dlg, showRC)
                       listed.AddRange(rc.lbRC.Items.Cast(Of Object).Select(Function(i) rc.lbRC.GetItemText(i)))
                       rc.lbRC.ClearSelected()
                       rc.lbRC.SetSelected(index, True)
                       rc.accept.PerformClick()
                   End Sub)
    End Sub

    ''' <summary>Types the file name into a save dialog and saves.</summary>
    Protected Sub saveAs(ByVal filePath As String)
        whenDialog(Sub(dlg)
                       Dim controls As List(Of Control) = dlg.Controls.Cast(Of Control).ToList
                       controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = filePath
                       controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                   End Sub)
    End Sub

    ''' <summary>
    ''' Starts the Select Directory window on startDir, clicks GO, and runs inReport while the report
    ''' window shows; the window is then hidden, which ends its modal loop.
    ''' </summary>
    Protected Function openReport(ByVal startDir As String, ByVal recurse As Boolean, ByVal inReport As Action(Of gForm), Optional ByVal frame As Integer = 0) As fDirSel
        saveSettings(backslashed(startDir), frame, recurse)
        ' Mono can leave the report window disabled after a test hid it outside a message loop.
        If main.dgForm IsNot Nothing Then main.dgForm.Enabled = True
        Dim sel As New fDirSel
        sel.Show()
        whenDialog(Sub(f)
                       Try
                           inReport(CType(f, gForm))
                       Finally
                           f.Hide()
                       End Try
                   End Sub, GetType(gForm))
        sel.go.PerformClick()
        checkDialogs()
        Return sel
    End Function

    ''' <summary>Starts the program in a process of its own, as the README does: its End stops the process.</summary>
    Protected Shared Function startProgram() As Process
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "swCP3report.exe")
        ' Windows of this test process can stay on the display after they are hidden.
        testWindows = visibleWindows(".")
        Return Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.WorkingDirectory = Path.GetDirectoryName(exe), .UseShellExecute = False})
    End Function

    ''' <summary>Types the keys into the program's window whose title matches, once it shows (within 30 seconds).</summary>
    Protected Shared Sub pressKeys(ByVal title As String, ParamArray keys() As String)
        Dim window As String = Nothing
        Dim waited As Stopwatch = Stopwatch.StartNew
        While window Is Nothing And waited.Elapsed.TotalSeconds < 30
            window = visibleWindows(title).Except(testWindows).FirstOrDefault
            If window Is Nothing Then Threading.Thread.Sleep(100)
        End While
        Assert.NotNull(window)
        ' The window takes the keys in order once it is active.
        Process.Start("xdotool", "windowactivate --sync " & window & " key " & String.Join(" ", keys)).WaitForExit()
    End Sub

    ''' <summary>The windows on the display whose title matches; a search that meets a window going finds none.</summary>
    Private Shared Function visibleWindows(ByVal title As String) As String()
        Return output("xdotool", "search --onlyvisible --name """ & title & """").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>What the program prints when run with the arguments.</summary>
    Protected Shared Function output(ByVal program As String, ByVal args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo(program, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim text As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return text
    End Function

    ''' <summary>Runs the steps on a program started by startProgram, and checks that it ended.</summary>
    Protected Shared Sub assertEnds(ByVal program As Process, ByVal steps As Action)
        Try
            steps()
            Assert.True(program.WaitForExit(30000))
            Assert.Equal(0, program.ExitCode)
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    Protected Shared Function callPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    Protected Shared Function privateField(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>
    ''' Right-clicks at (x, y) in the grid, and clicks the menu item named click, if one is named.
    ''' Returns the menu's items as they were shown.
    ''' </summary>
    Protected Shared Function popMenu(ByVal dg As myDataGrid.myDataGrid, ByVal pos As Drawing.Point, Optional ByVal click As String = Nothing) As Menu.MenuItemCollection
        Dim popup As ContextMenu = CType(privateField(dg, "mnuMyDG"), ContextMenu)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' Mono's menu loop runs while the menu's window shows: it is closed once it does.
                               Dim shown As Control = CType(GetType(Menu).GetField("Wnd", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(popup), Control)
                               If shown Is Nothing OrElse Not shown.Visible Then Return
                               t.Dispose()
                               popup.GetType().GetMethod("Hide", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(popup, Nothing)
                               If click IsNot Nothing Then popup.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = click).PerformClick()
                           End Sub
        t.Start()
        mouse(dg, "OnMouseDown", MouseButtons.Right, pos)
        t.Dispose()
        Return popup.MenuItems
    End Function

    Protected Shared Sub mouse(ByVal dg As myDataGrid.myDataGrid, ByVal onEvent As String, ByVal button As MouseButtons, ByVal pos As Drawing.Point)
        callPrivate(dg, onEvent, New MouseEventArgs(button, 1, pos.X, pos.Y, 0))
    End Sub

    Protected Shared Function rowHeader(ByVal dg As DataGrid, ByVal row As Integer) As Drawing.Point
        Dim cell As Drawing.Rectangle = dg.GetCellBounds(row, 0)
        Return New Drawing.Point(cell.X - 5, cell.Y + cell.Height \ 2)
    End Function

    Protected Shared Function columnHeader(ByVal dg As DataGrid, ByVal col As Integer) As Drawing.Point
        Dim cell As Drawing.Rectangle = dg.GetCellBounds(0, col)
        Return New Drawing.Point(cell.X + 5, cell.Y - 5)
    End Function

    ''' <summary>The mapping names of the grid's columns, in display order.</summary>
    Protected Shared Function gridColumns(ByVal dg As DataGrid) As String()
        Return dg.TableStyles("swCP3report").GridColumnStyles.Cast(Of DataGridColumnStyle).Select(Function(c) c.MappingName).ToArray
    End Function

    Protected Shared Function shownRows(ByVal column As String) As String()
        Return main.dv.Cast(Of DataRowView).Select(Function(r) r(column).ToString).ToArray
    End Function

End Class
