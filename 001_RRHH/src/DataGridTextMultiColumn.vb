''' <summary>
''' Text column of a DataGrid that wraps its text over several lines, for the long descriptions and
''' observations shown in rows made taller with PreferredRowHeight.
''' </summary>
Public Class DataGridTextMultiColumn
    Inherits System.Windows.Forms.DataGridTextBoxColumn

    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle,
                                  ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer,
                                  ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush,
                                  ByVal alignToRight As Boolean)
        Dim valor As Object = GetColumnValueAtRow(source, rowNum)
        Dim texto As String
        If valor Is Nothing OrElse TypeOf valor Is DBNull Then
            texto = NullText
        Else
            texto = CStr(valor)
        End If
        g.FillRectangle(backBrush, bounds)
        Using formato As New System.Drawing.StringFormat
            If alignToRight Then formato.FormatFlags = System.Drawing.StringFormatFlags.DirectionRightToLeft
            Select Case Alignment
                Case HorizontalAlignment.Center
                    formato.Alignment = System.Drawing.StringAlignment.Center
                Case HorizontalAlignment.Right
                    formato.Alignment = System.Drawing.StringAlignment.Far
            End Select
            formato.Trimming = System.Drawing.StringTrimming.EllipsisWord
            Dim area As New System.Drawing.RectangleF(bounds.X + 2, bounds.Y + 2, bounds.Width - 4, bounds.Height - 4)
            g.DrawString(texto, DataGridTableStyle.DataGrid.Font, foreBrush, area, formato)
        End Using
    End Sub
End Class
