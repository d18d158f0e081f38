Imports System.IO
Imports System.Xml

Public Class fDirSel
    Private prevDrv As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        frameSel.Items.Clear()

        readRegVal()        'read Windows registry

        ' The drive is the part of startDir before its first backslash, so "D:\parts" selects
        ' "D:". startDir must contain a backslash.
        drvSel.SelectedIndex = drvSel.FindString(Strings.Left(startDir, InStr(1, startDir, "\") - 1))     'set combobox entry of drive to drvSel
        prevDrv = drvSel.Text

        xmlDOM = readXMLfile(getswCP3Dir() & "swCP3.xml")

        Dim nsmgr As New XmlNamespaceManager(New NameTable)
        nsmgr.AddNamespace("ns", "http://www.swCP3.com/")

        Dim oNode As XmlNode
        Dim allNodes As XmlNodeList
        Dim attributeNodes As XmlAttributeCollection
        Dim aXPath As String
        aXPath = "/ns:root/ns:frame"

        ' List entries follow the order of the frame elements in swCP3.xml, and selFrameNum is an
        ' index into that order. Elements outside the swCP3 namespace are not matched.
        allNodes = xmlDOM.SelectNodes(aXPath, nsmgr)

        For Each oNode In allNodes
            attributeNodes = oNode.Attributes
            frameSel.Items.Add(attributeNodes.GetNamedItem("name").Value)
        Next

        ' If any saved setting cannot be restored, all three fall back to defaults. Examples are a
        ' folder that is gone or a frame index beyond the list.
        Try
            recurseDir.Checked = isRecurse

            frameSel.SelectedIndex = selFrameNum

            dirSel.Path = startDir

        Catch
            recurseDir.Checked = False
            frameSel.SelectedIndex = 0
            dirSel.Path = "c:\"
            drvSel.SelectedIndex = drvSel.FindString("C:")

        End Try

        Me.Text = "swCP3report [Select Directory]"

        ' Makes this form reachable through oDirSel.
        oDirSel = Me
    End Sub

    Private Sub cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cancel.Click
        ' With no grid form open yet, cancelling ends the application. Otherwise it returns to the
        ' grid.
        If (dgForm Is Nothing) Then
            Me.Close()
            Me.Dispose()
            End
        Else
            Me.Hide()
            dgForm.Show()
        End If
    End Sub

    Private Sub drvSel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drvSel.SelectedIndexChanged
        Try
            ' prevDrv changes only after the new drive's path was accepted.
            dirSel.Path = drvSel.Text   'update directory selector to drive

            prevDrv = drvSel.Text       'update prevDrv 

        Catch
            MessageBox.Show("Drive [" & drvSel.Text & "] is unavailable!    ", "swCP3report [Error]", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' Switching back triggers this handler again with the last working drive.
            drvSel.SelectedIndex = drvSel.FindString(prevDrv)   'set combobox entry of drive to prevDrv

        End Try
    End Sub

    Private Sub dirSel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dirSel.SelectedIndexChanged

    End Sub

    Private Sub go_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles go.Click
        Me.Hide()

        startDir = dirSel.Path  'set startDir to directory selected

        selFrame = frameSel.SelectedItem.ToString()

        ' The choices are saved before the scan, so they are kept even if the scan fails.
        saveRegVal()

        createDS()

        alFiles = New ArrayList

        Dim alFileExt As New ArrayList
        alFileExt.Add("*.sldprt")
        alFileExt.Add("*.sldasm")

        ' isRecurse follows the check box through recurseDir_CheckedChanged.
        getFiles(startDir, isRecurse, alFileExt)

        loadCP()

        If Not (dgForm Is Nothing) Then
            dgForm.dg.removeHandlers()
        End If

        If (dgForm Is Nothing) Then
            dgForm = New gForm
        End If

        ' One gForm is reused across runs, and its grid handlers are removed before it is
        ' initialised again.
        dgForm.gForm_Initalize()

        ' A report hidden by Select Directory keeps DialogResult Cancel, and Mono then closes it,
        ' ending the program, when it is hidden the next time.
        dgForm.DialogResult = DialogResult.None
        dgForm.ShowDialog(Me)
        ' ShowDialog is modal, so this line runs only after the grid form closes.
        dgForm.TopMost = True
        ' Mono leaves this window disabled when the report was hidden rather than closed.
        Me.Enabled = True

    End Sub

    Private Sub frameSel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles frameSel.SelectedIndexChanged
        selFrameNum = frameSel.SelectedIndex
    End Sub

    Private Sub recurseDir_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles recurseDir.CheckedChanged
        isRecurse = recurseDir.Checked
    End Sub


End Class
