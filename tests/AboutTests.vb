''' <summary>The About window (gForm's About menu).</summary>
Public Class AboutTests
    Inherits ReportTest

    <Fact>
    Public Sub AboutShowsVersionAndCopyrightAndItsLinksHandTheirAddressToTheUrlHandler()
        ' The one file gives the report a row, so the grid and its menus are there when the window
        ' opens.
        makePart(Path.Combine(dir, "part.sldprt"), "PartNo=P-1")
        ' A rundll32 first on PATH that records the address it is handed.
        Dim urls As String = Path.Combine(dir, "urls.txt")
        ' The script appends its second argument to urls.txt. The URL handler is called with
        ' url.dll,FileProtocolHandler and then the address, so the second argument is the address.
        File.WriteAllText(Path.Combine(dir, "rundll32"), "#!/bin/sh" & vbLf & "echo ""$2"" >> '" & urls & "'" & vbLf)
        ' WaitForExit makes sure the script is executable before any link is clicked.
        Process.Start("chmod", "+x " & Path.Combine(dir, "rundll32")).WaitForExit()
        Dim path0 As String = Environment.GetEnvironmentVariable("PATH")
        ' ":" is the Unix PATH separator. Putting dir first means this rundll32 is found before
        ' any other.
        Environment.SetEnvironmentVariable("PATH", dir & ":" & path0)
        Dim version As String = Nothing
        Dim copyright As String = Nothing

        Try
            openReport(dir, False, Sub(report)
                                       whenDialog(Sub(dlg)
                                                      Dim about As About = CType(dlg, About)
                                                      version = about.lblVersion.Text
                                                      copyright = about.lblCopyright.Text
                                                      For Each link As LinkLabel In {about.lnkWeb, about.lnkMail}
                                                          ' OnLinkClicked is protected, so reflection raises
                                                          ' LinkClicked for the first link, as a click would.
                                                          callPrivate(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
                                                      Next
                                                      about.btnOK.PerformClick()
                                                  End Sub)
                                       report.mnuAbout.PerformClick()
                                   End Sub)
        Finally
            ' Restored in Finally so that a failing assertion still leaves PATH as later tests
            ' expect.
            Environment.SetEnvironmentVariable("PATH", path0)
        End Try

        Assert.Equal("Version 1.20", version)
        Assert.Equal("Copyright (C) 2004  Example Author", copyright)
        Dim waited As Integer = 0
        ' The handlers run as separate processes and may still be writing. The loop polls up to 50
        ' times at 100 ms, about 5 seconds, for both lines.
        While (Not File.Exists(urls) OrElse File.ReadAllLines(urls).Length < 2) And waited < 50
            Threading.Thread.Sleep(100)
            waited += 1
        End While
        ' The two processes may finish in either order, so the lines are sorted by length. The web
        ' address is the shorter one.
        Assert.Equal({"http://swcp3.example", "mailto:info@swcp3.example"}, File.ReadAllLines(urls).OrderBy(Function(u) u.Length))
    End Sub

End Class
