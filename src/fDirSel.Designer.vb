Partial Class fDirSel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents go As System.Windows.Forms.Button
    Friend WithEvents cancel As System.Windows.Forms.Button
    Friend WithEvents frameSel As System.Windows.Forms.ComboBox
    Friend WithEvents recurseDir As System.Windows.Forms.CheckBox
    Friend WithEvents dirSel As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
    Friend WithEvents drvSel As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fDirSel))
        Me.go = New System.Windows.Forms.Button
        Me.dirSel = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.drvSel = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
        Me.frameSel = New System.Windows.Forms.ComboBox
        Me.recurseDir = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'go
        '
        Me.go.Location = New System.Drawing.Point(184, 328)
        Me.go.Name = "go"
        Me.go.Size = New System.Drawing.Size(72, 22)
        Me.go.TabIndex = 0
        Me.go.Text = "GO!"
        '
        'dirSel
        '
        Me.dirSel.IntegralHeight = False
        Me.dirSel.Location = New System.Drawing.Point(8, 40)
        Me.dirSel.Name = "dirSel"
        Me.dirSel.Size = New System.Drawing.Size(248, 224)
        Me.dirSel.TabIndex = 1
        '
        'drvSel
        '
        Me.drvSel.Location = New System.Drawing.Point(8, 8)
        Me.drvSel.Name = "drvSel"
        Me.drvSel.Size = New System.Drawing.Size(248, 21)
        Me.drvSel.TabIndex = 2
        '
        'frameSel
        '
        Me.frameSel.Location = New System.Drawing.Point(8, 328)
        Me.frameSel.Name = "frameSel"
        Me.frameSel.Size = New System.Drawing.Size(160, 21)
        Me.frameSel.TabIndex = 3
        '
        'recurseDir
        '
        Me.recurseDir.Location = New System.Drawing.Point(8, 272)
        Me.recurseDir.Name = "recurseDir"
        Me.recurseDir.Size = New System.Drawing.Size(160, 24)
        Me.recurseDir.TabIndex = 4
        Me.recurseDir.Text = "Recurse Directories"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 304)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Select Custom Properties Frame"
        '
        'cancel
        '
        Me.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel.Location = New System.Drawing.Point(184, 296)
        Me.cancel.Name = "cancel"
        Me.cancel.Size = New System.Drawing.Size(72, 22)
        Me.cancel.TabIndex = 6
        Me.cancel.Text = "Cancel"
        '
        'fDirSel
        '
        Me.AcceptButton = Me.go
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cancel
        Me.ClientSize = New System.Drawing.Size(264, 359)
        Me.Controls.Add(Me.cancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.recurseDir)
        Me.Controls.Add(Me.frameSel)
        Me.Controls.Add(Me.drvSel)
        Me.Controls.Add(Me.dirSel)
        Me.Controls.Add(Me.go)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fDirSel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Directory"
        Me.ResumeLayout(False)

    End Sub

End Class
