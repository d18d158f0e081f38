<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class selRows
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
    Friend WithEvents sel As System.Windows.Forms.Button
    Friend WithEvents cancel As System.Windows.Forms.Button
    Friend WithEvents value As System.Windows.Forms.ComboBox
    Friend WithEvents keyDisplay As System.Windows.Forms.Label
    Friend WithEvents rbAND As System.Windows.Forms.RadioButton
    Friend WithEvents rbOR As System.Windows.Forms.RadioButton
    Friend WithEvents rbNONE As System.Windows.Forms.RadioButton
    Friend WithEvents gbSelType As System.Windows.Forms.GroupBox
    Friend WithEvents bAdd As System.Windows.Forms.Button
    Friend WithEvents selNOT As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(selRows))
        Me.sel = New System.Windows.Forms.Button()
        Me.cancel = New System.Windows.Forms.Button()
        Me.value = New System.Windows.Forms.ComboBox()
        Me.keyDisplay = New System.Windows.Forms.Label()
        Me.gbSelType = New System.Windows.Forms.GroupBox()
        Me.rbNONE = New System.Windows.Forms.RadioButton()
        Me.rbOR = New System.Windows.Forms.RadioButton()
        Me.rbAND = New System.Windows.Forms.RadioButton()
        Me.bAdd = New System.Windows.Forms.Button()
        Me.selNOT = New System.Windows.Forms.Button()
        Me.gbSelType.SuspendLayout()
        Me.SuspendLayout()
        '
        'sel
        '
        Me.sel.Location = New System.Drawing.Point(208, 112)
        Me.sel.Name = "sel"
        Me.sel.Size = New System.Drawing.Size(72, 24)
        Me.sel.TabIndex = 1
        Me.sel.Text = "Select"
        '
        'cancel
        '
        Me.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel.Location = New System.Drawing.Point(128, 112)
        Me.cancel.Name = "cancel"
        Me.cancel.Size = New System.Drawing.Size(72, 24)
        Me.cancel.TabIndex = 1
        Me.cancel.Text = "Cancel"
        '
        'value
        '
        Me.value.Location = New System.Drawing.Point(176, 16)
        Me.value.Name = "value"
        Me.value.Size = New System.Drawing.Size(104, 21)
        Me.value.Sorted = True
        Me.value.TabIndex = 2
        Me.value.Text = "value"
        '
        'keyDisplay
        '
        Me.keyDisplay.Location = New System.Drawing.Point(16, 16)
        Me.keyDisplay.Name = "keyDisplay"
        Me.keyDisplay.Size = New System.Drawing.Size(112, 21)
        Me.keyDisplay.TabIndex = 3
        Me.keyDisplay.Text = "key ="
        Me.keyDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbSelType
        '
        Me.gbSelType.Controls.Add(Me.rbNONE)
        Me.gbSelType.Controls.Add(Me.rbOR)
        Me.gbSelType.Controls.Add(Me.rbAND)
        Me.gbSelType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbSelType.Location = New System.Drawing.Point(8, 48)
        Me.gbSelType.Name = "gbSelType"
        Me.gbSelType.Size = New System.Drawing.Size(272, 48)
        Me.gbSelType.TabIndex = 8
        Me.gbSelType.TabStop = False
        Me.gbSelType.Text = "Add To Previous Selections"
        '
        'rbNONE
        '
        Me.rbNONE.Location = New System.Drawing.Point(24, 20)
        Me.rbNONE.Name = "rbNONE"
        Me.rbNONE.Size = New System.Drawing.Size(56, 20)
        Me.rbNONE.TabIndex = 11
        Me.rbNONE.Text = "None"
        '
        'rbOR
        '
        Me.rbOR.Location = New System.Drawing.Point(120, 20)
        Me.rbOR.Name = "rbOR"
        Me.rbOR.Size = New System.Drawing.Size(56, 20)
        Me.rbOR.TabIndex = 10
        Me.rbOR.Text = "OR"
        '
        'rbAND
        '
        Me.rbAND.Location = New System.Drawing.Point(208, 20)
        Me.rbAND.Name = "rbAND"
        Me.rbAND.Size = New System.Drawing.Size(56, 20)
        Me.rbAND.TabIndex = 9
        Me.rbAND.Text = "AND"
        '
        'bAdd
        '
        Me.bAdd.Location = New System.Drawing.Point(48, 112)
        Me.bAdd.Name = "bAdd"
        Me.bAdd.Size = New System.Drawing.Size(72, 24)
        Me.bAdd.TabIndex = 9
        Me.bAdd.Text = "Add"
        '
        'selNOT
        '
        Me.selNOT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.selNOT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.selNOT.Location = New System.Drawing.Point(128, 16)
        Me.selNOT.Name = "selNOT"
        Me.selNOT.Size = New System.Drawing.Size(40, 21)
        Me.selNOT.TabIndex = 10
        Me.selNOT.Text = "NOT"
        '
        'selRows
        '
        Me.AcceptButton = Me.sel
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cancel
        Me.ClientSize = New System.Drawing.Size(288, 151)
        Me.Controls.Add(Me.selNOT)
        Me.Controls.Add(Me.bAdd)
        Me.Controls.Add(Me.gbSelType)
        Me.Controls.Add(Me.keyDisplay)
        Me.Controls.Add(Me.value)
        Me.Controls.Add(Me.cancel)
        Me.Controls.Add(Me.sel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "selRows"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "selRows"
        Me.gbSelType.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
