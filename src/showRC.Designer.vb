<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class showRC
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents accept As System.Windows.Forms.Button
    Friend WithEvents cancel As System.Windows.Forms.Button
    Friend WithEvents lbRC As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(showRC))
        Me.accept = New System.Windows.Forms.Button()
        Me.cancel = New System.Windows.Forms.Button()
        Me.lbRC = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'accept
        '
        Me.accept.Location = New System.Drawing.Point(24, 288)
        Me.accept.Name = "accept"
        Me.accept.Size = New System.Drawing.Size(64, 24)
        Me.accept.TabIndex = 0
        Me.accept.Text = "Add"
        '
        'cancel
        '
        Me.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel.Location = New System.Drawing.Point(144, 288)
        Me.cancel.Name = "cancel"
        Me.cancel.Size = New System.Drawing.Size(64, 24)
        Me.cancel.TabIndex = 1
        Me.cancel.Text = "Cancel"
        '
        'lbRC
        '
        Me.lbRC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbRC.Location = New System.Drawing.Point(8, 8)
        Me.lbRC.MultiColumn = True
        Me.lbRC.Name = "lbRC"
        Me.lbRC.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbRC.Size = New System.Drawing.Size(216, 262)
        Me.lbRC.TabIndex = 2
        '
        'showRC
        '
        Me.AcceptButton = Me.accept
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cancel
        Me.ClientSize = New System.Drawing.Size(232, 325)
        Me.Controls.Add(Me.lbRC)
        Me.Controls.Add(Me.cancel)
        Me.Controls.Add(Me.accept)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "showRC"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "showRC"
        Me.ResumeLayout(False)

    End Sub

End Class
