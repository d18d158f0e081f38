Imports System.Windows.Forms

Namespace myDataGrid

    Partial Public Class myDataGrid

        ''' <summary>
        ''' Makes the grid show the rows of _dt as they now stand: its binding manager reads the
        ''' bound table again.
        ''' </summary>
        Public Sub updateDS()
            CType(BindingContext(DataSource, DataMember), CurrencyManager).Refresh()
        End Sub

    End Class

End Namespace
