' Builds a salary-complement payment sheet for Banco Familiar in a new Excel workbook through
' Office interop, as one part of the RangoPagoComplementoBancoFamiliar form. The only method sorts
' the "Detalle" table's default view by campo3 and writes a fixed header block in rows 1 to 13. It
' then writes one row per record from row 14 down. Header text comes from form state: the company
' name through funcion.Descripcion_Tabla with EmpCodigo, the credit date from Fecha3.FechaCadena,
' and the debit account from TextBox10. The last sorted record also fills the "la suma de Gs."
' line in row 9, and Excel is then shown and the sheet saved to fileName.
Imports System.Data.SqlClient
Imports System.Windows.Forms.Cursors
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.EventArgs
Partial Public Class RangoPagoComplementoBancoFamiliar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The dsEx argument needs a table named "Detalle" with columns campo3, Campo10, Campo8, Campo5
    ''' and Numero3. Lookups written as "detalle" still find it, because DataSet table names match
    ''' regardless of case. All header cells are written inside the loop, so an empty table produces
    ''' a blank sheet that is still shown and saved.
    ''' </summary>
    Sub CreaObjetoExcelBANCOFAMILIARANTESDELCAMBIO30052014(ByVal dsEx As DataSet, ByVal fileName As String)

        Dim DconCuentaD As New DataTable


        ' Starts a separate Excel instance that stays hidden until the sheet is filled, and is
        ' left running afterwards for the user.
        Dim ApExcel As New Microsoft.Office.Interop.Excel.Application
        Dim libro As Microsoft.Office.Interop.Excel.Workbook
        Dim Hoja As Microsoft.Office.Interop.Excel.Worksheet
        libro = ApExcel.Workbooks.Add

        Hoja = libro.Worksheets(1)

        Dim i As Long = 0

        Dim fila As Int64
        ' The row counter is incremented before each write, so record i lands on row 14 + i. For
        ' example, i = 0 goes to row 14, just under the column titles in row 13, and i = 2 goes to
        ' row 16.
        fila = 13


        ' The sort also decides which record is last. That record's Numero3 and Campo3 feed the
        ' amount shown in row 9.
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"

        For i = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            fila = fila + 1

            'Cabecera del Recibo===============================================================================
            Hoja.Cells(1, 2) = "PLANILLA DE PAGOS DE SALARIO"
            ' The header block is rewritten with the same values on every pass, so the final sheet
            ' matches what a single write would give.
            Hoja.Cells(1, 2).Font.Bold = True
            Hoja.Cells(1, 2).Font.Size = 18
            Hoja.Cells(1, 2).Font.Name = "ARIAL"
            Hoja.Range("A1", "E1").MergeCells = True
            Hoja.Range("A1", "A2").MergeCells = True
            Hoja.Range("A1", "E1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Hoja.Range("A1", "A2").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter

            ' The company code is passed twice to Descripcion_Tabla to look up NOMFANTASIA in the
            ' EMPRESA table.
            Hoja.Cells(3, 2) = "EMPRESA: " & funcion.Descripcion_Tabla("NOMFANTASIA", "EMPRESA", "CODEMPRESA", EmpCodigo, EmpCodigo)
            Hoja.Cells(3, 2).Font.Bold = True
            Hoja.Cells(3, 2).Font.Size = 14
            Hoja.Cells(3, 2).Font.Name = "ARIAL"
            Hoja.Range("A3", "E3").MergeCells = True
            Hoja.Range("A3", "A4").MergeCells = True
            Hoja.Range("A3", "E3").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Hoja.Range("A3", "A4").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            Hoja.Cells(5, 2) = "La fecha de acreditación es: " & Fecha3.FechaCadena
            Hoja.Cells(5, 2).Font.Size = 12
            Hoja.Cells(5, 2).Font.Name = "Arial Rounded MT Bold"
            Hoja.Range("A5", "C5").MergeCells = True
            Hoja.Range("A5", "C5").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Hoja.Cells(6, 1) = "Concepto de: Pago de Complemento"
            Hoja.Cells(6, 1).Font.Size = 12
            Hoja.Cells(6, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            'CABECERA LLENA
            Hoja.Cells(8, 1) = "Autorizamos a Banco Familiar S.A.E.C.A a debitar de nuestra cuenta Nro. " & TextBox10.Text
            Hoja.Cells(8, 1).Font.Size = 10
            Hoja.Cells(8, 1).Font.Name = "ARIAL ROUNDED MT BOLD"
            Hoja.Cells(9, 1) = "la suma de Gs. "
            Hoja.Cells(9, 1).Font.Size = 10
            Hoja.Cells(9, 1).Font.Name = "ARIAL ROUNDED MT BOLD"
            Hoja.Cells(10, 1) = "y acreditar a las cuentas según detalle"
            Hoja.Cells(10, 1).Font.Size = 10
            Hoja.Cells(10, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            ' Column B is narrow because it is merged with A for the CI column. C holds names and
            ' D and E hold account and amount.
            Hoja.Cells(12, 1).ColumnWidth = 15

            Hoja.Cells(12, 3).ColumnWidth = 50

            Hoja.Cells(12, 4).ColumnWidth = 20
            Hoja.Cells(12, 5).ColumnWidth = 20

            Hoja.Cells(13, 1) = "CI"
            Hoja.Cells(13, 1).Font.Bold = True
            Hoja.Cells(13, 1).Font.Size = 10
            Hoja.Cells(13, 1).Font.Name = "ARIAL"
            Hoja.Range("A13", "B13").MergeCells = True
            Hoja.Range("A13", "B13").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Hoja.Range("A13:B13").BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            Hoja.Cells(13, 3) = "NOMBRE"
            Hoja.Cells(13, 3).Font.Bold = True
            Hoja.Cells(13, 3).Font.Size = 10
            Hoja.Cells(13, 3).Font.Name = "ARIAL"
            Hoja.Range("C13", "C13").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Hoja.Range("C13:C13").BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            Hoja.Cells(13, 4) = "NROCUENTA"
            Hoja.Cells(13, 4).Font.Bold = True
            Hoja.Cells(13, 4).Font.Size = 10
            Hoja.Cells(13, 4).Font.Name = "ARIAL"
            Hoja.Range("D13", "D13").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Hoja.Range("D13:D13").BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)


            Hoja.Cells(13, 5) = "GUARANIES"
            Hoja.Cells(13, 5).Font.Bold = True
            Hoja.Cells(13, 5).Font.Size = 10
            Hoja.Cells(13, 5).Font.Name = "ARIAL"
            Hoja.Range("E13", "E13").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Hoja.Range("E13:E13").BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            ' Each CI value is placed in merged A:B cells on its own row to line up with the
            ' merged "CI" title.
            Hoja.Cells(fila, 1) = dsEx.Tables("detalle").DefaultView.Item(CInt(i)).Item("Campo10")
            Hoja.Cells(fila, 1).Font.Size = 10
            Hoja.Cells(fila, 1).Font.Name = "ARIAL"
            Hoja.Range("A" & fila, "B" & fila).MergeCells = True
            Hoja.Range("A" & fila, "B" & fila).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Hoja.Cells(fila, 3) = dsEx.Tables("detalle").DefaultView.Item(CInt(i)).Item("Campo8")
            Hoja.Cells(fila, 3).Font.Size = 10
            Hoja.Cells(fila, 3).Font.Name = "ARIAL"


            Hoja.Cells(fila, 4) = dsEx.Tables("detalle").DefaultView.Item(CInt(i)).Item("Campo5")
            Hoja.Cells(fila, 4).Font.Size = 10
            Hoja.Cells(fila, 4).Font.Name = "ARIAL"

            ' Only the last sorted record is bolded. Its Numero3 is also copied into B9, beside
            ' the "la suma de Gs." text in A9.
            If (i = dsEx.Tables("Detalle").DefaultView.Count - 1) Then
                Hoja.Cells(fila, 5) = dsEx.Tables("detalle").DefaultView.Item(CInt(i)).Item("Numero3")
                Hoja.Cells(fila, 5).Font.Bold = True
                Hoja.Cells(fila, 5).Font.Size = 10
                Hoja.Cells(fila, 5).Font.Name = "ARIAL"
                Hoja.Range("E" & fila, "E" & fila).NumberFormat = "#,##0"

                ' B9 is written without changing row 9's height, and "#,##0" shows the amount with
                ' thousands separators.
                Hoja.Cells(9, 2) = dsEx.Tables("detalle").DefaultView.Item(CInt(i)).Item("Numero3")
                Hoja.Cells(9, 2).ColumnWidth = 10
                Hoja.Cells(9, 2).Font.Bold = True
                Hoja.Cells(9, 2).Font.Size = 10
                Hoja.Cells(9, 2).Font.Name = "ARIAL"
                Hoja.Range("B9", "B9").NumberFormat = "#,##0"

                ' Campo3 of the last record is wrapped as "(Son Guaranies …)" in C9, next to the
                ' amount.
                Hoja.Cells(9, 3) = "  (Son Guaranies " & dsEx.Tables("detalle").DefaultView.Item(CInt(i)).Item("Campo3") & ")"
                Hoja.Cells(9, 3).Font.Bold = True
                Hoja.Cells(9, 3).Font.Size = 10
                Hoja.Cells(9, 3).Font.Name = "ARIAL"

            Else
                Hoja.Cells(fila, 5) = dsEx.Tables("detalle").DefaultView.Item(CInt(i)).Item("Numero3")
                Hoja.Cells(fila, 5).Font.Size = 10
                Hoja.Cells(fila, 5).Font.Name = "ARIAL"
                Hoja.Range("E" & fila, "E" & fila).NumberFormat = "#,##0"

            End If

        Next


        ' Excel is made visible before saving, so the user sees the workbook even if SaveAs then
        ' fails.
        ApExcel.Visible = True
        Hoja.SaveAs(fileName)
    End Sub
End Class
