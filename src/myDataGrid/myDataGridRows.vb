Imports System.Collections
Imports System.Data

Namespace myDataGrid

    Partial Public Class myDataGrid

        ''' <summary>
        ''' Makes the grid show the rows of _dt in the order of _dt.Rows. A view with no sort may
        ''' list a row put in place by InsertAt at the end, so the rows are added again in order.
        ''' </summary>
        Public Sub updateDS()
            Dim rowValues As New ArrayList
            For Each drow As DataRow In _dt.Rows
                rowValues.Add(drow.ItemArray)
            Next
            _dt.Rows.Clear()
            For Each values As Object() In rowValues
                _dt.Rows.Add(values)
            Next
        End Sub

    End Class

End Namespace
