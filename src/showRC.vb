Public Class showRC
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Removing from the highest index first keeps lower indices in arSelected valid, provided they
    ''' are ascending.
    ''' </summary>
    Private Sub accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles accept.Click
        arSelected.Clear()
        Dim rowNUMBER As Integer
        For Each rowNUMBER In lbRC.SelectedIndices
            arSelected.Add(rowNUMBER)
        Next
        Dim i As Integer = arSelected.Count - 1
        If lbRC.DataSource Is dtErasedRows Then
            Dim row As DataRow
            While i >= 0
                row = dtErasedRows.Rows(arSelected(i))
                ' A DataRow belongs to one table only, so its values are copied into a new report
                ' row.
                ds.Tables("swCP3report").Rows.Add(row.ItemArray)
                dtErasedRows.Rows.Remove(row)
                i = i - 1
            End While
        Else
            Dim row As DataRow
            While i >= 0
                row = dtErasedColumns.Rows(arSelected(i))
                ' The column shown again takes part in binding and XML export again.
                ds.Tables("swCP3report").Columns(CStr(row("colName"))).ColumnMapping = MappingType.Element
                dtErasedColumns.Rows.Remove(row)
                i = i - 1
            End While
        End If
        Me.Close()
    End Sub

#End Region

End Class
