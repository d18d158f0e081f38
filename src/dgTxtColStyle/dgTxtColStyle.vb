Imports System.Drawing
Imports System.Windows.Forms

Namespace dgTxtColStyle
Public Class dgTxtColStyle
    Inherits DataGridTextBoxColumn

    Protected Overloads Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
    ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, _
    ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, _
    ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)

        ' A locked row, found by its dirPath, is drawn red on grey. This takes priority over the
        ' grey text used for read-only columns. rowNum indexes the grid's sorted and filtered
        ' view, source's list, which Mono's grid may still paint past just after a filter.
        If rowNum < source.Count AndAlso CBool(main.dgRowsReadOnly(CType(source.List(rowNum), DataRowView).Item("dirPath"))) = True Then
            foreBrush = Brushes.IndianRed
            backBrush = Brushes.LightGray
        ElseIf [ReadOnly] = True Then
            foreBrush = Brushes.Gray
        End If

        MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
    End Sub

    Protected Overloads Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, _
    ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal isReadOnly As Boolean, _
    ByVal instantText As String, ByVal cellIsVisible As Boolean)

        ' Returning without calling the base Edit means no edit box opens in read-only columns or
        ' locked rows.
        If [ReadOnly] = True Or CBool(main.dgRowsReadOnly(CType(source.List(rowNum), DataRowView).Item("dirPath"))) = True Then
            Return
        End If

        MyBase.Edit(source, rowNum, bounds, isReadOnly, instantText, cellIsVisible)
    End Sub


End Class
End Namespace
