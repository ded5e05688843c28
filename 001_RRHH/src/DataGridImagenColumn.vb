''' <summary>
''' Read-only DataGrid column that shows a picture stored as bytes (the IMAGEN of a document),
''' scaled into the cell. Bytes that are not a picture leave the cell blank.
''' </summary>
Public Class DataGridImagenColumn
    Inherits System.Windows.Forms.DataGridColumnStyle

    Private mUltimosDatos As Byte()
    Private mUltimaImagen As System.Drawing.Image

    Protected Overrides Sub Abort(ByVal rowNum As Integer)
    End Sub

    Protected Overrides Function Commit(ByVal dataSource As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer) As Boolean
        Return True
    End Function

    Protected Overloads Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer,
                                           ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean,
                                           ByVal displayText As String, ByVal cellIsVisible As Boolean)
    End Sub

    Protected Overrides Function GetMinimumHeight() As Integer
        Return 20
    End Function

    Protected Overrides Function GetPreferredHeight(ByVal g As System.Drawing.Graphics, ByVal value As Object) As Integer
        Return 60
    End Function

    Protected Overrides Function GetPreferredSize(ByVal g As System.Drawing.Graphics, ByVal value As Object) As System.Drawing.Size
        Return New System.Drawing.Size(80, 60)
    End Function

    Protected Overloads Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle,
                                            ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer)
        Paint(g, bounds, source, rowNum, False)
    End Sub

    Protected Overloads Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle,
                                            ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer,
                                            ByVal alignToRight As Boolean)
        Using fondo As New System.Drawing.SolidBrush(DataGridTableStyle.BackColor)
            Paint(g, bounds, source, rowNum, fondo, System.Drawing.Brushes.Black, alignToRight)
        End Using
    End Sub

    Protected Overloads Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle,
                                            ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer,
                                            ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush,
                                            ByVal alignToRight As Boolean)
        g.FillRectangle(backBrush, bounds)
        Dim imagen As System.Drawing.Image = LeerImagen(GetColumnValueAtRow(source, rowNum))
        If imagen Is Nothing OrElse imagen.Width = 0 OrElse imagen.Height = 0 Then Return
        Dim escala As Double = Math.Min((bounds.Width - 4) / imagen.Width, (bounds.Height - 4) / imagen.Height)
        escala = Math.Min(escala, 1.0)
        Dim ancho As Integer = CInt(imagen.Width * escala)
        Dim alto As Integer = CInt(imagen.Height * escala)
        g.DrawImage(imagen, bounds.X + (bounds.Width - ancho) \ 2, bounds.Y + (bounds.Height - alto) \ 2, ancho, alto)
    End Sub

    ''' <summary>The picture of the bytes, kept for the last row drawn.</summary>
    Private Function LeerImagen(ByVal valor As Object) As System.Drawing.Image
        Dim datos As Byte() = TryCast(valor, Byte())
        If datos Is Nothing OrElse datos.Length = 0 Then Return Nothing
        If datos Is mUltimosDatos Then Return mUltimaImagen
        If mUltimaImagen IsNot Nothing Then mUltimaImagen.Dispose()
        mUltimosDatos = datos
        mUltimaImagen = Nothing
        Try
            Using flujo As New System.IO.MemoryStream(datos)
                Using leida As System.Drawing.Image = System.Drawing.Image.FromStream(flujo)
                    mUltimaImagen = New System.Drawing.Bitmap(leida)
                End Using
            End Using
        Catch ex As ArgumentException
        End Try
        Return mUltimaImagen
    End Function
End Class
