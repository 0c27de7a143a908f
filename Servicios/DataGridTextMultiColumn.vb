''' <summary>
''' A DataGrid text column that wraps its text over several lines of the cell (the table styles
''' give such rows a PreferredRowHeight of 40).
''' </summary>
Public Class DataGridTextMultiColumn
    Inherits DataGridTextBoxColumn

    Public Sub New()
        TextBox.Multiline = True
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer,
                                  ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        Dim valor As Object = GetColumnValueAtRow(source, rowNum)
        g.FillRectangle(backBrush, bounds)
        g.DrawString(If(valor Is Nothing OrElse IsDBNull(valor), NullText, valor.ToString), DataGridTableStyle.DataGrid.Font, foreBrush, New RectangleF(bounds.X, bounds.Y + 2, bounds.Width, bounds.Height - 2))
    End Sub
End Class
