''' <summary>
''' A dialog that the caller configures through isAdd before showing it, then reads isValid and
''' isNOT from after it closes. The Load handler arranges the buttons for one of two layouts. In the
''' add layout it also shows the selection-type group. Either accept button marks the result valid;
''' cancel leaves it invalid. The rbNONE radio button decides which accept button is enabled, and
''' selNOT toggles the negation flag.
''' </summary>
Public Class selRows
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before the form loads, because init reads it then.
    ''' </summary>
    Public isAdd As Boolean = False
    ''' <summary>
    ''' Stays False unless sel or bAdd closed the form.
    ''' </summary>
    Public isValid As Boolean = False
    Public [isNOT] As Boolean = False

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sel.Click, bAdd.Click
        isValid = True
        Me.Close()
    End Sub

    Private Sub cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel.Click
        Me.Close()
    End Sub

    Private Sub rbNONE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNONE.CheckedChanged
        bAdd.Enabled = Not rbNONE.Checked
        sel.Enabled = rbNONE.Checked
    End Sub

    Private Sub init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gbSelType.Enabled = isAdd
        gbSelType.Visible = isAdd
        bAdd.Enabled = isAdd
        bAdd.Visible = isAdd
        ' Add mode moves the buttons down to make room for gbSelType.
        If isAdd = True Then
            sel.Left = 208
            sel.Top = 105
            cancel.Left = 48
            cancel.Top = sel.Top
            bAdd.Left = 128
            bAdd.Top = sel.Top
            Me.Height = 145 + 20
            gbSelType.Left = 8
            gbSelType.Top = 45
            gbSelType.Width = 272
            gbSelType.Height = 48
        Else
            sel.Left = 208
            sel.Top = 50
            cancel.Left = 128
            cancel.Top = sel.Top
            Me.Height = 110
        End If
        ' A change here raises CheckedChanged, which sets which accept button is enabled.
        rbNONE.Checked = True
        ' Reset on each load, so a reshown form starts with negation off.
        [isNOT] = False
        selNOT.ForeColor = SystemColors.GrayText
        selNOT.BackColor = SystemColors.Control

    End Sub

    Private Sub selNOT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selNOT.Click
        If [isNOT] Then
            selNOT.ForeColor = SystemColors.GrayText
            selNOT.BackColor = SystemColors.Control
        Else
            selNOT.ForeColor = SystemColors.ControlText
            selNOT.BackColor = SystemColors.HighlightText
        End If
        [isNOT] = Not [isNOT]
        ' Focus goes back to value so the user can keep typing.
        value.Focus()
    End Sub
#End Region

End Class
