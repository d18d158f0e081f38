#Region " Namespaces Imports"

Imports VB = Microsoft.VisualBasic
Imports swCP3report.main

#End Region

Partial Public Class About

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.lblVersion.Text = "Version " & APP_VERSION
        Me.lblCopyright.Text = APP_COPYRIGHT


    End Sub

    Private Sub lnkWeb_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWeb.LinkClicked
        Dim url As String = Me.lnkWeb.Text
        ' Only the text before the first space is opened, so a label reading "target (info)" opens
        ' just "target". Text with no space is passed whole. The mail link does the same.
        If url.IndexOf(" ") >= 0 Then url = VB.Left(url, url.IndexOf(" "))
        VB.Shell("rundll32 url.dll,FileProtocolHandler " & url, AppWinStyle.NormalFocus)
    End Sub

    Private Sub lnkMail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkMail.LinkClicked
        Dim url As String = Me.lnkMail.Text
        If url.IndexOf(" ") >= 0 Then url = VB.Left(url, url.IndexOf(" "))
        VB.Shell("rundll32 url.dll,FileProtocolHandler " & url, AppWinStyle.NormalFocus)
    End Sub



    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
