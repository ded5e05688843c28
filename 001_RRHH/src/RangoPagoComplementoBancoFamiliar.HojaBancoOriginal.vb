' Builds a salary payment sheet in a new Excel workbook from the "Detalle" table of the given
' DataSet, then shows Excel and saves the workbook to fileName. The fixed heading block in rows 1
' to 13 is written inside the loop, so it is rewritten on every pass with the same values. Detail
' rows are written from row 14 downward in campo3 order. The last sorted row's Numero3 is also
' copied into the debit sentence at B9, together with its Campo3 text.
Imports Microsoft.VisualBasic.MsgBoxResult
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports Microsoft.Office.Interop.Excel
Imports Reportes


Imports CrystalDecisions.CrystalReports.Engine


Partial Public Class RangoPagoComplementoBancoFamiliar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads form state (Fecha3, TextBox10) and Principal, so it has to run on this form's instance
    ''' with those values already set.
    ''' </summary>
    Public Sub CreaObjetoExcelORIGINAL(ByVal dsEx As DataSet, ByVal fileName As String)
        ' Crear una nueva aplicación de Excel
        Dim objDT As New DataTable

        ' Excel is started through late-bound COM with CreateObject, so Excel must be installed on
        ' the machine. The Excel instance is left open for the user afterwards.
        Dim app As Microsoft.Office.Interop.Excel.Application = CreateObject("Excel.Application")
        Dim Libro As Workbook = app.Workbooks.Add
        ' Mostrar en hoja 1
        Dim hoja As Microsoft.Office.Interop.Excel.Worksheet = Libro.Worksheets(1)

        Dim nCont As Long = 0
        ' Starts at 13 and is incremented before each write, so the first detail row lands on row
        ' 14, just below the column headings in row 13.
        Dim nLinea As Long = 13

        ' The DefaultView sort decides the row order and which row counts as last. Table lookups
        ' here mix "Detalle" and "detalle", which DataSet resolves without regard to case when
        ' only one table matches.
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"

        'Ordenamos y Mostramos el Inicio
        For nCont = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            nLinea = nLinea + 1
            'PARA LA CABECERA

            hoja.Cells(1, 2) = "PLANILLA DE PAGOS DE SALARIO"
            hoja.Cells(1, 2).Font.Bold = True
            hoja.Cells(1, 2).Font.Size = 18
            hoja.Cells(1, 2).Font.Name = "ARIAL"
            hoja.Range("A1", "E1").MergeCells = True
            hoja.Range("A1", "A2").MergeCells = True
            ' -4108 is Excel's xlCenter constant. The same value is used for every centred range
            ' below.
            hoja.Range("A1", "E1").HorizontalAlignment = -4108
            hoja.Range("A1", "A2").VerticalAlignment = -4108

            ' The company display name is looked up through Principal.funcion.Descripcion_Tabla
            ' using Principal.EmpCodigo.
            hoja.Cells(3, 2) = "EMPRESA: " & Principal.funcion.Descripcion_Tabla("NOMFANTASIA", "EMPRESA", "CODEMPRESA", Principal.EmpCodigo, Principal.EmpCodigo)
            hoja.Cells(3, 2).Font.Bold = True
            hoja.Cells(3, 2).Font.Size = 14
            hoja.Cells(3, 2).Font.Name = "ARIAL"
            hoja.Range("A3", "E3").MergeCells = True
            hoja.Range("A3", "A4").MergeCells = True
            hoja.Range("A3", "E3").HorizontalAlignment = -4108
            hoja.Range("A3", "A4").VerticalAlignment = -4108

            hoja.Cells(5, 2) = "La fecha de acreditación es: " & Fecha3.FechaCadena
            hoja.Cells(5, 2).Font.Size = 12
            hoja.Cells(5, 2).Font.Name = "Arial Rounded MT Bold"
            hoja.Range("A5", "C5").MergeCells = True
            hoja.Range("A5", "C5").HorizontalAlignment = -4108

            hoja.Cells(6, 1) = "Concepto de: Pago de Complemento"
            hoja.Cells(6, 1).Font.Size = 12
            hoja.Cells(6, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            ' The debit account number is taken straight from TextBox10 as typed.
            hoja.Cells(8, 1) = "Autorizamos a Banco Familiar S.A.E.C.A a debitar de nuestra cuenta Nro. " & TextBox10.Text
            hoja.Cells(8, 1).Font.Size = 10
            hoja.Cells(8, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            ' Only the label goes here. The amount for B9 is filled in when the loop reaches the
            ' last row.
            hoja.Cells(9, 1) = "la suma de Gs. "
            hoja.Cells(9, 1).Font.Size = 10
            hoja.Cells(9, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            hoja.Cells(10, 1) = "y acreditar a las cuentas según detalle"
            hoja.Cells(10, 1).Font.Size = 10
            hoja.Cells(10, 1).Font.Name = "ARIAL ROUNDED MT BOLD"

            ' Column widths are set through cells in row 12, but the width applies to the whole
            ' column (A, C, D, E).
            hoja.Cells(12, 1).ColumnWidth = 15
            hoja.Cells(12, 3).ColumnWidth = 50
            hoja.Cells(12, 4).ColumnWidth = 20
            hoja.Cells(12, 5).ColumnWidth = 20

            hoja.Cells(13, 1) = "CI"
            hoja.Cells(13, 1).Font.Bold = True
            hoja.Cells(13, 1).Font.Size = 10
            hoja.Cells(13, 1).Font.Name = "ARIAL"
            ' The CI heading spans A:B, matching the merged A:B cell that each detail row uses for
            ' Campo10.
            hoja.Range("A13", "B13").MergeCells = True
            hoja.Range("A13", "B13").HorizontalAlignment = -4108
            hoja.Range("A13:B13").BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin, XlColorIndex.xlColorIndexAutomatic, 1)

            hoja.Cells(13, 3) = "NOMBRE"
            hoja.Cells(13, 3).Font.Bold = True
            hoja.Cells(13, 3).Font.Size = 10
            hoja.Cells(13, 3).Font.Name = "ARIAL"
            hoja.Range("C13", "C13").HorizontalAlignment = -4108
            hoja.Range("C13:C13").BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin, XlColorIndex.xlColorIndexAutomatic, 1)


            hoja.Cells(13, 4) = "NROCUENTA"
            hoja.Cells(13, 4).Font.Bold = True
            hoja.Cells(13, 4).Font.Size = 10
            hoja.Cells(13, 4).Font.Name = "ARIAL"
            hoja.Range("D13", "D13").HorizontalAlignment = -4108
            hoja.Range("D13:D13").BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin, XlColorIndex.xlColorIndexAutomatic, 1)

            hoja.Cells(13, 5) = "GUARANIES"
            hoja.Cells(13, 5).Font.Bold = True
            hoja.Cells(13, 5).Font.Size = 10
            hoja.Cells(13, 5).Font.Name = "ARIAL"
            hoja.Range("E13", "E13").HorizontalAlignment = -4108
            hoja.Range("E13:E13").BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin, XlColorIndex.xlColorIndexAutomatic, 1)

            'PARA EL DETALLE

            hoja.Cells(nLinea, 1) = dsEx.Tables("detalle").DefaultView.Item(nCont).Item("Campo10")

            hoja.Cells(nLinea, 1).Font.Size = 10
            hoja.Cells(nLinea, 1).Font.Name = "ARIAL"

            hoja.Range("A" & nLinea, "B" & nLinea).MergeCells = True
            ' -4131 is Excel's xlLeft constant, so the merged CI cell is left-aligned.
            hoja.Range("A" & nLinea, "B" & nLinea).HorizontalAlignment = -4131


            hoja.Cells(nLinea, 3) = dsEx.Tables("detalle").DefaultView.Item(nCont).Item("Campo8")

            hoja.Cells(nLinea, 3).Font.Size = 10
            hoja.Cells(nLinea, 3).Font.Name = "ARIAL"

            hoja.Cells(nLinea, 4) = dsEx.Tables("detalle").DefaultView.Item(nCont).Item("Campo5")


            hoja.Cells(nLinea, 4).Font.Size = 10
            hoja.Cells(nLinea, 4).Font.Name = "ARIAL"

            ' True only on the final view row. For example, with 3 rows nLinea takes the values
            ' 14, 15 and 16, and only row 16 gets the bold amount plus the B9/C9 copy.
            If nCont = dsEx.Tables("Detalle").DefaultView.Count - 1 Then
                hoja.Cells(nLinea, 5) = dsEx.Tables("detalle").DefaultView.Item(nCont).Item("Numero3")

                hoja.Cells(nLinea, 5).Font.Bold = True
                hoja.Cells(nLinea, 5).Font.Size = 10
                hoja.Cells(nLinea, 5).Font.Name = "ARIAL"
                hoja.Range("E" & nLinea, "E" & nLinea).NumberFormat = "#,##0"


                ' The last row's Numero3 is repeated as the amount in "la suma de Gs." and
                ' formatted with thousands separators.
                hoja.Cells(9, 2) = dsEx.Tables("detalle").DefaultView.Item(nCont).Item("Numero3")
                hoja.Cells(9, 2).ColumnWidth = 10
                hoja.Cells(9, 2).Font.Bold = True
                hoja.Cells(9, 2).Font.Size = 10
                hoja.Cells(9, 2).Font.Name = "ARIAL"
                hoja.Range("B9", "B9").NumberFormat = "#,##0"


                ' The C9 text is built from the last row's Campo3 wrapped in "(Son Guaranies
                ' ...)".
                hoja.Cells(9, 3) = "  (Son Guaranies " & dsEx.Tables("detalle").DefaultView.Item(nCont).Item("Campo3") & ")"
                hoja.Cells(9, 3).Font.Bold = True
                hoja.Cells(9, 3).Font.Size = 10
                hoja.Cells(9, 3).Font.Name = "ARIAL"


            Else
                hoja.Cells(nLinea, 5) = dsEx.Tables("detalle").DefaultView.Item(nCont).Item("Numero3")

                hoja.Cells(nLinea, 5).Font.Size = 10
                hoja.Cells(nLinea, 5).Font.Name = "ARIAL"
                hoja.Range("E" & nLinea, "E" & nLinea).NumberFormat = "#,##0"

            End If

        Next

        ' Excel is made visible before saving. If "Detalle" has no rows, the loop never runs and a
        ' blank sheet is shown and saved.
        hoja.Application.Visible = True
        ' SaveAs uses the path exactly as given and saves in Excel's default format for that call.
        hoja.SaveAs((fileName))

    End Sub

End Class
