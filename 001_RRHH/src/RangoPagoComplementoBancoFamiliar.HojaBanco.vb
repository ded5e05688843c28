' Builds a bank payroll sheet in Excel from the "Detalle" table of a dataset, sorted by campo3,
' and saves it under the given file name. The one method drives Excel through COM. It writes a
' fixed heading block in rows 1 to 13, then one line per sorted row starting at row 14. Form
' controls supply the debit account (TextBox10), the payment concept (TextBox4) and the date
' (Fecha3). The last sorted row is handled apart: its amount feeds the Total cell and a closing
' authorization text instead of the Monto column.
Imports System.Data.SqlClient
Imports System.Management
Imports System.IO.File
Imports System.Data.SqlTypes
Partial Public Class RangoPagoComplementoBancoFamiliar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects dsEx to hold a table named "Detalle" with columns campo3, Campo8, Campo10 and
    ''' Numero3. DataSet lookups by name fall back to case-insensitive matching, so "detalle" and
    ''' "Detalle" reach the same table. If the view is empty, the loop never runs and a blank sheet
    ''' is saved.
    ''' </summary>
    Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable
        Dim appl As Microsoft.Office.Interop.Excel.Application = CreateObject("Excel.Application")
        Dim workbook As Microsoft.Office.Interop.Excel.Workbook = appl.Workbooks.Add
        Dim objSheet As Microsoft.Office.Interop.Excel.Worksheet
        objSheet = workbook.Worksheets(1)
        Dim i As Long = 0
        ' j is the sheet row of the current data line. It starts at 13, the column-header row, and
        ' is raised before each write, so the first line lands on row 14.
        Dim j As Long = 13


        ' Sort reorders only the view, not the table's rows. All later reads go through the view
        ' by index i, so this order decides which row comes last and therefore which row feeds the
        ' authorization text.
        dsEx.Tables("Detalle").DefaultView.Sort = ("campo3")
        For i = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            j = j + 1
            ' The heading block is rewritten on every pass with the same values. Only E12 changes
            ' between passes.
            objSheet.Cells(1, 2) = "PLANILLA DE PAGOS DE SALARIO"
            objSheet.Cells(1, 2).Font.Bold = True 'Propiedades de la Fuente
            objSheet.Cells(1, 2).Font.Size = 18 'Propiedades de la Fuente
            objSheet.Cells(1, 2).Font.Name = "ARIAL" 'Propiedades de la Fuente
            objSheet.Range("A1", "E1").MergeCells = True
            objSheet.Range("A1", "A2").MergeCells = True
            objSheet.Range("A1", "E1").HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            objSheet.Range("A1", "A2").VerticalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ' The company name comes from Principal.funcion.Descripcion_Tabla with the current
            ' Principal.EmpCodigo. Being inside the loop, it is called once per row.
            objSheet.Cells(3, 2) = "EMPRESA: " & Principal.funcion.Descripcion_Tabla("NOMFANTASIA", "EMPRESA", "CODEMPRESA", Principal.EmpCodigo, Principal.EmpCodigo)
            objSheet.Cells(3, 2).Font.Bold = True
            objSheet.Cells(3, 2).Font.Size = 14
            objSheet.Cells(3, 2).Font.Name = "ARIAL"
            objSheet.Range("A3", "E3").MergeCells = True
            objSheet.Range("A3", "A4").MergeCells = True
            objSheet.Range("A3", "E3").HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            objSheet.Range("A3", "A4").VerticalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            objSheet.Cells(11, 1) = "Numero: "
            objSheet.Cells(11, 1).Font.Size = 10
            objSheet.Cells(11, 1).Font.Name = "Arial Rounded MT Bold" 'Propiedades de la Fuente
            objSheet.Range("A11", "A11").MergeCells = True
            objSheet.Range("A11", "A11").HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            objSheet.Cells(12, 1) = Fecha3.FechaCadena
            objSheet.Cells(12, 1).Font.Size = 10
            objSheet.Cells(12, 1).Font.Name = "Arial" 'Propiedades de la Fuente
            objSheet.Range("A12", "A12").MergeCells = True
            objSheet.Range("A12", "A12").HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter


            objSheet.Cells(11, 2) = "Fecha de acreditación"
            objSheet.Cells(11, 2).Font.Size = 10
            objSheet.Cells(11, 2).Font.Name = "ARIAL ROUNDED MT BOLD"
            objSheet.Cells(12, 2) = Fecha3.FechaCadena
            objSheet.Cells(12, 2).Font.Size = 10
            objSheet.Cells(12, 2).Font.Name = "ARIAL"


            objSheet.Cells(11, 3) = "Tipo de Liquidación"
            objSheet.Cells(11, 3).Font.Size = 10
            objSheet.Cells(11, 3).Font.Name = "ARIAL ROUNDED MT BOLD"
            objSheet.Cells(12, 3) = "Complemento"
            objSheet.Cells(12, 3).Font.Size = 10
            objSheet.Cells(12, 3).Font.Name = "ARIAL"


            objSheet.Cells(11, 4) = "Nota:"
            objSheet.Cells(11, 4).Font.Size = 10
            objSheet.Cells(11, 4).Font.Name = "ARIAL ROUNDED MT BOLD"
            objSheet.Cells(12, 4) = ""
            objSheet.Cells(12, 4).Font.Size = 10
            objSheet.Cells(12, 4).Font.Name = "ARIAL ROUNDED MT BOLD"


            objSheet.Cells(11, 5) = "Total:"
            objSheet.Cells(11, 5).Font.Size = 10
            objSheet.Cells(11, 5).Font.Name = "ARIAL ROUNDED MT BOLD"
            ' Overwritten on each pass, so after the loop E12 holds the last sorted row's Numero3,
            ' the same figure used in the authorization sentence.
            objSheet.Cells(12, 5) = dsEx.Tables("detalle").DefaultView(CInt(i))("Numero3")
            objSheet.Cells(12, 5).Font.Size = 10
            objSheet.Cells(12, 5).Font.Name = "ARIAL"

            objSheet.Cells(11, 6) = "Moneda"
            objSheet.Cells(11, 6).Font.Size = 10
            objSheet.Cells(11, 6).Font.Name = "ARIAL ROUNDED MT BOLD"
            objSheet.Cells(12, 6) = "PYG"
            objSheet.Cells(12, 6).Font.Size = 10
            objSheet.Cells(12, 6).Font.Name = "ARIAL"

            ' ColumnWidth on a single cell resizes its whole column, so these set the widths of
            ' columns A to E. Column F, holding the currency, keeps Excel's default width.
            objSheet.Cells(12, 1).ColumnWidth = 15
            objSheet.Cells(12, 2).ColumnWidth = 22
            objSheet.Cells(12, 3).ColumnWidth = 50
            objSheet.Cells(12, 4).ColumnWidth = 20
            objSheet.Cells(12, 5).ColumnWidth = 20

            ' The bordered headers in row 13 match the per-line writes: A gets the literal "CI", B
            ' gets Campo10, C gets Campo8, D gets Numero3 and E gets an empty note.
            objSheet.Cells(13, 1) = "Tipo Documento"
            objSheet.Cells(13, 1).Font.Bold = True 'Propiedades de la Fuente
            objSheet.Cells(13, 1).Font.Size = 10
            objSheet.Cells(13, 1).Font.Name = "ARIAL"
            objSheet.Range("A13", "A13").MergeCells = True
            objSheet.Range("A13", "A13").HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            objSheet.Range("A13:A13").BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)

            objSheet.Cells(13, 2) = "Nro. Documento"
            objSheet.Cells(13, 2).Font.Bold = True 'Propiedades de la Fuente
            objSheet.Cells(13, 2).Font.Size = 10
            objSheet.Cells(13, 2).Font.Name = "ARIAL"
            objSheet.Range("B13", "B13").MergeCells = True
            objSheet.Range("B13", "B13").HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            objSheet.Range("B13:B13").BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)

            objSheet.Cells(13, 3) = "Nombre"
            objSheet.Cells(13, 3).Font.Bold = True 'Propiedades de la Fuente
            objSheet.Cells(13, 3).Font.Size = 10
            objSheet.Cells(13, 3).Font.Name = "ARIAL"

            objSheet.Range("C13", "C13").HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            objSheet.Range("C13:C13").BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)

            objSheet.Cells(13, 4) = "Monto"
            objSheet.Cells(13, 4).Font.Bold = True 'Propiedades de la Fuente
            objSheet.Cells(13, 4).Font.Size = 10
            objSheet.Cells(13, 4).Font.Name = "ARIAL"

            objSheet.Range("D13", "D13").HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            objSheet.Range("D13:D13").BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)


            objSheet.Cells(13, 5) = "Notas"
            objSheet.Cells(13, 5).Font.Bold = True 'Propiedades de la Fuente
            objSheet.Cells(13, 5).Font.Size = 10
            objSheet.Cells(13, 5).Font.Name = "ARIAL"

            objSheet.Range("E13", "E13").HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            objSheet.Range("E13:E13").BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)

            ' The document type is the same literal on every line; no column of the row is read
            ' for it.
            objSheet.Cells(j, 1) = "CI"
            objSheet.Cells(j, 1).Font.Size = 10
            objSheet.Cells(j, 1).Font.Name = "ARIAL"

            objSheet.Cells(j, 2) = dsEx.Tables("detalle").DefaultView(CInt(i))("Campo10")
            objSheet.Cells(j, 2).Font.Size = 10
            objSheet.Cells(j, 2).Font.Name = "ARIAL"
            objSheet.Range("B" & j, "B" & j).MergeCells = True
            objSheet.Range("B" & j, "B" & j).HorizontalAlignment = _
                                Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            objSheet.Cells(j, 3) = dsEx.Tables("detalle").DefaultView(CInt(i))("Campo8")
            objSheet.Cells(j, 3).Font.Size = 10
            objSheet.Cells(j, 3).Font.Name = "ARIAL"
            ' The last sorted row gets no Monto cell; instead three text lines follow in column B
            ' at rows j+1 to j+3. Example: with three rows in the view, data lands on rows 14, 15
            ' and 16, D16 stays empty, and the text fills B17, B18 and B19 using row three's
            ' Numero3 and Campo3.
            If i = dsEx.Tables("Detalle").DefaultView.Count - 1 Then
                objSheet.Cells(j + 1, 2) = "Autorizamos a Banco Familiar S.A.E.C.A a debitar de nuestra cuenta Nro. " & TextBox10.Text
                objSheet.Cells(j + 1, 2).Font.Size = 10
                objSheet.Cells(j + 1, 2).Font.Name = "ARIAL"
                ' Numero3 is concatenated as it stands, with no number formatting, and Campo3
                ' follows "Son Guaranies:".
                objSheet.Cells(j + 2, 2) = "la suma de Gs.  " & dsEx.Tables("detalle").DefaultView(CInt(i))("Numero3") & _
                                            "  (Son Guaranies: " & dsEx.Tables("detalle").DefaultView(CInt(i))("Campo3") & ")"
                objSheet.Cells(j + 2, 2).Font.Size = 10
                objSheet.Cells(j + 2, 2).Font.Name = "ARIAL"
                objSheet.Cells(j + 3, 2) = "y acreditar a las cuentas según detalle, en concepto de " & TextBox4.Text.Trim & " "
                objSheet.Cells(j + 3, 2).Font.Size = 10
                objSheet.Cells(j + 3, 2).Font.Name = "ARIAL"
            Else
                ' Every row except the last gets its Numero3 in the Monto column.
                objSheet.Cells(j, 4) = dsEx.Tables("detalle").DefaultView(CInt(i))("Numero3")
                objSheet.Cells(j, 4).Font.Size = 10
                objSheet.Cells(j, 4).Font.Name = "ARIAL"
            End If
            ' Column E gets an empty string on every line, including the last.
            objSheet.Cells(j, 5) = ""
            objSheet.Cells(j, 5).Font.Size = 10
            objSheet.Cells(j, 5).Font.Name = "ARIAL"
        Next
        ' Excel is made visible before SaveAs, so the sheet appears on screen while it is saved.
        ' SaveAs on the worksheet writes the whole workbook to fileName.
        appl.Visible = True
        objSheet.SaveAs(fileName)
    End Sub

End Class
