' Exports the rows of the DataSet's Detalle table to a new Excel workbook through COM automation
' and saves it under the given file name. CreaObjetoExcel starts Excel, adds a workbook and writes
' only to its first worksheet. It sorts the table's default view by Campo1 and walks it in that
' order. On each pass it writes the 39 bold Arial 8 header captions into row 1, then copies one
' view row into the next sheet row, so view row x lands in sheet row x + 2. After the loop Excel
' is made visible and the workbook is saved, and the Excel instance stays open.
Partial Public Class RegistroSueldoJornalesExcel
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the sheet cell by cell through COM calls, so every Cells access is a call into the
    ''' Excel process and a large view means many such calls. dsEx must contain a table named
    ''' Detalle holding Campo1, Campo3, Campo9 and every NumeroN column read below. If the table is
    ''' missing, Tables returns Nothing and the next member access throws. If a column is missing,
    ''' Item throws. There is no Try, so either exception leaves this method after Excel has already
    ''' been started. fileName is passed unchanged to SaveAs at the end.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim tablaAux As New DataTable()

        ' CreateObject resolves the Excel.Application ProgID at run time, so Excel must be
        ' installed and registered on the machine. The returned COM object is cast to the interop
        ' Application type, so the calls that follow on the application, workbook and sheet are
        ' typed.
        Dim xlApp As Microsoft.Office.Interop.Excel.Application = CType(Microsoft.VisualBasic.CreateObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
        ' Workbooks.Add creates a blank workbook. Excel collections are one-based, so
        ' Worksheets(1) is its first sheet, and that is the only sheet this method writes to.
        Dim xlWb As Microsoft.Office.Interop.Excel.Workbook = xlApp.Workbooks.Add
        Dim xlHoja As Microsoft.Office.Interop.Excel.Worksheet = CType(xlWb.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)
        ' x indexes the sorted DataView from 0. y is the sheet row and starts at 1 so that the
        ' increment at the top of the first pass gives row 2, directly under the header row.
        Dim x As Long = 0
        Dim y As Long = 1


        ' Setting Sort on the table's DefaultView changes the order the view indexer returns, so
        ' rows are exported in ascending Campo1 order, compared by that column's data type. For
        ' example, in a string column "10" sorts before "9". The sort stays on the caller's
        ' DataSet after this method returns, so anything else using that DefaultView sees the same
        ' order.
        dsEx.Tables("Detalle").DefaultView.Sort = "Campo1"
        ' Count is read once, when the For starts. With an empty view the range 0 To -1 runs zero
        ' times, so nothing is written, not even the header row, before the sheet is shown and
        ' saved. The row reads below spell the table "detalle" in lower case. DataTableCollection
        ' falls back to a case-insensitive match, so they reach the same table as long as no other
        ' table name differs from it only in case.
        For x = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            ' y is incremented before any cell of the pass is written. For x = 0 the data goes to
            ' row 2 and for x = 5 to row 7, so y always equals x + 2.
            y = y + 1

            ' The header block sits inside the loop, so its captions and formatting are rewritten
            ' with the same values on every pass. They therefore appear only when the view has at
            ' least one row. Each header cell gets bold Arial 8, centered and wrapped text, and a
            ' fixed width for its column.
            xlHoja.Cells(1, 1) = "NROPATRONAL"
            ' Cells(1, 1) yields an Object, so Font and ColumnWidth are resolved late-bound at run
            ' time. A misspelt member name here compiles and only fails when the line runs.
            xlHoja.Cells(1, 1).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 1).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 1).Font.Size = 8 'tamaño de letra


            ' Range("A1", "A1") addresses the same single cell as Cells(1, 1). The letter used in
            ' each Range call must stay in step with the column number used just above it (A = 1,
            ' B = 2, and so on).
            xlHoja.Range("A1", "A1").MergeCells = True
            ' WrapText lets a caption longer than the column width break onto extra lines inside
            ' row 1 instead of running into the neighbouring header cell.
            xlHoja.Range("A1", "A1").WrapText = True
            xlHoja.Range("A1", "A1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("A1", "A1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            ' ColumnWidth is set through one cell but applies to the whole of column A, so the
            ' data rows below share the width of 15, measured in characters of the standard font.
            xlHoja.Cells(1, 1).ColumnWidth = 15


            ' Column 2 (B) receives Campo1, the sort key, so the sheet rows appear ordered by this
            ' column even though it is not the first one.
            xlHoja.Cells(1, 2) = "DOCUMENTO"
            xlHoja.Cells(1, 2).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 2).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 2).Font.Size = 8 'tamaño de letra


            xlHoja.Range("B1", "B1").MergeCells = True
            xlHoja.Range("B1", "B1").WrapText = True
            xlHoja.Range("B1", "B1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("B1", "B1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            ' B gets width 13, narrower than the 15 used for most columns. C below uses 12 and AB
            ' uses 20; these are the only widths that differ from 15.
            xlHoja.Cells(1, 2).ColumnWidth = 13


            xlHoja.Cells(1, 3) = "FORMADEPAGO"
            xlHoja.Cells(1, 3).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 3).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 3).Font.Size = 8 'tamaño de letra


            xlHoja.Range("C1", "C1").MergeCells = True
            xlHoja.Range("C1", "C1").WrapText = True
            xlHoja.Range("C1", "C1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("C1", "C1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 3).ColumnWidth = 12


            ' Column 4 (D) reads Numero2 and is the first data column given the "###0" number
            ' format.
            xlHoja.Cells(1, 4) = "IMPORTEUNITARIO"
            xlHoja.Cells(1, 4).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 4).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 4).Font.Size = 8 'tamaño de letra


            xlHoja.Range("D1", "D1").MergeCells = True
            xlHoja.Range("D1", "D1").WrapText = True
            xlHoja.Range("D1", "D1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("D1", "D1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 4).ColumnWidth = 15


            ' From column 5 (E) to column 28 (AB) the captions come in H_/S_ pairs, one pair for
            ' each suffix ENE through DIC. The H_ caption always sits in an odd column and the S_
            ' caption in the next even one. For example, H_JUN is column 15 (O) and S_JUN is
            ' column 16 (P).
            xlHoja.Cells(1, 5) = "H_ENE"
            xlHoja.Cells(1, 5).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 5).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 5).Font.Size = 8 'tamaño de letra


            xlHoja.Range("E1", "E1").MergeCells = True
            xlHoja.Range("E1", "E1").WrapText = True
            xlHoja.Range("E1", "E1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("E1", "E1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 5).ColumnWidth = 15


            xlHoja.Cells(1, 6) = "S_ENE"
            xlHoja.Cells(1, 6).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 6).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 6).Font.Size = 8 'tamaño de letra


            xlHoja.Range("F1", "F1").MergeCells = True
            xlHoja.Range("F1", "F1").WrapText = True
            xlHoja.Range("F1", "F1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("F1", "F1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 6).ColumnWidth = 15


            xlHoja.Cells(1, 7) = "H_FEB"
            xlHoja.Cells(1, 7).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 7).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 7).Font.Size = 8 'tamaño de letra


            xlHoja.Range("G1", "G1").MergeCells = True
            xlHoja.Range("G1", "G1").WrapText = True
            xlHoja.Range("G1", "G1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("G1", "G1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 7).ColumnWidth = 15


            xlHoja.Cells(1, 8) = "S_FEB"
            xlHoja.Cells(1, 8).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 8).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 8).Font.Size = 8 'tamaño de letra


            xlHoja.Range("H1", "H1").MergeCells = True
            xlHoja.Range("H1", "H1").WrapText = True
            xlHoja.Range("H1", "H1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("H1", "H1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 8).ColumnWidth = 15


            xlHoja.Cells(1, 9) = "H_MAR"
            xlHoja.Cells(1, 9).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 9).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 9).Font.Size = 8 'tamaño de letra


            xlHoja.Range("I1", "I1").MergeCells = True
            xlHoja.Range("I1", "I1").WrapText = True
            xlHoja.Range("I1", "I1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("I1", "I1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 9).ColumnWidth = 15


            xlHoja.Cells(1, 10) = "S_MAR"
            xlHoja.Cells(1, 10).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 10).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 10).Font.Size = 8 'tamaño de letra


            xlHoja.Range("J1", "J1").MergeCells = True
            xlHoja.Range("J1", "J1").WrapText = True
            xlHoja.Range("J1", "J1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("J1", "J1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 10).ColumnWidth = 15


            xlHoja.Cells(1, 11) = "H_ABR"
            xlHoja.Cells(1, 11).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 11).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 11).Font.Size = 8 'tamaño de letra


            xlHoja.Range("K1", "K1").MergeCells = True
            xlHoja.Range("K1", "K1").WrapText = True
            xlHoja.Range("K1", "K1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("K1", "K1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 11).ColumnWidth = 15



            xlHoja.Cells(1, 12) = "S_ABR"
            xlHoja.Cells(1, 12).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 12).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 12).Font.Size = 8 'tamaño de letra


            xlHoja.Range("L1", "L1").MergeCells = True
            xlHoja.Range("L1", "L1").WrapText = True
            xlHoja.Range("L1", "L1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("L1", "L1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 12).ColumnWidth = 15


            xlHoja.Cells(1, 13) = "H_MAY"
            xlHoja.Cells(1, 13).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 13).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 13).Font.Size = 8 'tamaño de letra


            xlHoja.Range("M1", "M1").MergeCells = True
            xlHoja.Range("M1", "M1").WrapText = True
            xlHoja.Range("M1", "M1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("M1", "M1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 13).ColumnWidth = 15


            xlHoja.Cells(1, 14) = "S_MAY"
            xlHoja.Cells(1, 14).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 14).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 14).Font.Size = 8 'tamaño de letra


            xlHoja.Range("N1", "N1").MergeCells = True
            xlHoja.Range("N1", "N1").WrapText = True
            xlHoja.Range("N1", "N1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("N1", "N1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 14).ColumnWidth = 15


            xlHoja.Cells(1, 15) = "H_JUN"
            xlHoja.Cells(1, 15).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 15).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 15).Font.Size = 8 'tamaño de letra


            xlHoja.Range("O1", "O1").MergeCells = True
            xlHoja.Range("O1", "O1").WrapText = True
            xlHoja.Range("O1", "O1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("O1", "O1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 15).ColumnWidth = 15


            xlHoja.Cells(1, 16) = "S_JUN"
            xlHoja.Cells(1, 16).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 16).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 16).Font.Size = 8 'tamaño de letra


            xlHoja.Range("P1", "P1").MergeCells = True
            xlHoja.Range("P1", "P1").WrapText = True
            xlHoja.Range("P1", "P1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("P1", "P1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 16).ColumnWidth = 15


            xlHoja.Cells(1, 17) = "H_JUL"
            xlHoja.Cells(1, 17).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 17).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 17).Font.Size = 8 'tamaño de letra


            xlHoja.Range("Q1", "Q1").MergeCells = True
            xlHoja.Range("Q1", "Q1").WrapText = True
            xlHoja.Range("Q1", "Q1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("Q1", "Q1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 17).ColumnWidth = 15


            xlHoja.Cells(1, 18) = "S_JUL"
            xlHoja.Cells(1, 18).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 18).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 18).Font.Size = 8 'tamaño de letra


            xlHoja.Range("R1", "R1").MergeCells = True
            xlHoja.Range("R1", "R1").WrapText = True
            xlHoja.Range("R1", "R1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("R1", "R1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 18).ColumnWidth = 15


            xlHoja.Cells(1, 19) = "H_AGO"
            xlHoja.Cells(1, 19).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 19).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 19).Font.Size = 8 'tamaño de letra


            xlHoja.Range("S1", "S1").MergeCells = True
            xlHoja.Range("S1", "S1").WrapText = True
            xlHoja.Range("S1", "S1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("S1", "S1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 19).ColumnWidth = 15


            xlHoja.Cells(1, 20) = "S_AGO"
            xlHoja.Cells(1, 20).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 20).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 20).Font.Size = 8 'tamaño de letra


            xlHoja.Range("T1", "T1").MergeCells = True
            xlHoja.Range("T1", "T1").WrapText = True
            xlHoja.Range("T1", "T1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("T1", "T1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 20).ColumnWidth = 15


            xlHoja.Cells(1, 21) = "H_SET"
            xlHoja.Cells(1, 21).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 21).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 21).Font.Size = 8 'tamaño de letra


            xlHoja.Range("U1", "U1").MergeCells = True
            xlHoja.Range("U1", "U1").MergeCells = True
            xlHoja.Range("U1", "U1").WrapText = True
            xlHoja.Range("U1", "U1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("U1", "U1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 21).ColumnWidth = 15


            xlHoja.Cells(1, 22) = "S_SET"
            xlHoja.Cells(1, 22).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 22).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 22).Font.Size = 8 'tamaño de letra


            xlHoja.Range("V1", "V1").MergeCells = True
            xlHoja.Range("V1", "V1").MergeCells = True
            xlHoja.Range("V1", "V1").WrapText = True
            xlHoja.Range("V1", "V1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("V1", "V1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 22).ColumnWidth = 15


            xlHoja.Cells(1, 23) = "H_OCT"
            xlHoja.Cells(1, 23).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 23).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 23).Font.Size = 8 'tamaño de letra


            xlHoja.Range("W1", "W1").MergeCells = True
            xlHoja.Range("W1", "W1").MergeCells = True
            xlHoja.Range("W1", "W1").WrapText = True
            xlHoja.Range("W1", "W1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("W1", "W1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 23).ColumnWidth = 15


            xlHoja.Cells(1, 24) = "S_OCT"
            xlHoja.Cells(1, 24).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 24).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 24).Font.Size = 8 'tamaño de letra


            xlHoja.Range("X1", "X1").MergeCells = True
            xlHoja.Range("X1", "X1").MergeCells = True
            xlHoja.Range("X1", "X1").WrapText = True
            xlHoja.Range("X1", "X1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("X1", "X1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 24).ColumnWidth = 15


            xlHoja.Cells(1, 25) = "H_NOV"
            xlHoja.Cells(1, 25).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 25).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 25).Font.Size = 8 'tamaño de letra


            xlHoja.Range("Y1", "Y1").MergeCells = True
            xlHoja.Range("Y1", "Y1").WrapText = True
            xlHoja.Range("Y1", "Y1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("Y1", "Y1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 25).ColumnWidth = 15


            xlHoja.Cells(1, 26) = "S_NOV"
            xlHoja.Cells(1, 26).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 26).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 26).Font.Size = 8 'tamaño de letra


            xlHoja.Range("Z1", "Z1").MergeCells = True
            xlHoja.Range("Z1", "Z1").WrapText = True
            xlHoja.Range("Z1", "Z1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("Z1", "Z1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 26).ColumnWidth = 15


            ' Column 27 is the first two-letter address. After Z (26) the letters continue AA, AB
            ' and so on, so 27 = AA, 28 = AB and 39 = AM. A column added after 39 would be AN in
            ' every Range call.
            xlHoja.Cells(1, 27) = "H_DIC"
            xlHoja.Cells(1, 27).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 27).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 27).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AA1", "AA1").MergeCells = True
            xlHoja.Range("AA1", "AA1").WrapText = True
            xlHoja.Range("AA1", "AA1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AA1", "AA1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            xlHoja.Cells(1, 27).ColumnWidth = 15


            xlHoja.Cells(1, 28) = "S_DIC"
            xlHoja.Cells(1, 28).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 28).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 28).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AB1", "AB1").MergeCells = True
            xlHoja.Range("AB1", "AB1").WrapText = True
            xlHoja.Range("AB1", "AB1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AB1", "AB1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            ' Column AB, under S_DIC, gets width 20, wider than all the other H_/S_ columns.
            xlHoja.Cells(1, 28).ColumnWidth = 20


            ' Columns 29 to 32 (AC to AF) hold H_50, S_50, H_100 and S_100, again alternating H_
            ' and S_ captions.
            xlHoja.Cells(1, 29) = "H_50"
            xlHoja.Cells(1, 29).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 29).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 29).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AC1", "AC1").MergeCells = True
            xlHoja.Range("AC1", "AC1").MergeCells = True
            xlHoja.Range("AC1", "AC1").WrapText = True
            xlHoja.Range("AC1", "AC1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AC1", "AC1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 29).ColumnWidth = 15


            xlHoja.Cells(1, 30) = "S_50"
            xlHoja.Cells(1, 30).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 30).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 30).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AD1", "AD1").MergeCells = True
            xlHoja.Range("AD1", "AD1").MergeCells = True
            xlHoja.Range("AD1", "AD1").WrapText = True
            xlHoja.Range("AD1", "AD1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AD1", "AD1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 30).ColumnWidth = 15


            xlHoja.Cells(1, 31) = "H_100"
            xlHoja.Cells(1, 31).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 31).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 31).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AE1", "AE1").MergeCells = True
            xlHoja.Range("AE1", "AE1").MergeCells = True
            xlHoja.Range("AE1", "AE1").WrapText = True
            xlHoja.Range("AE1", "AE1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AE1", "AE1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 31).ColumnWidth = 15


            xlHoja.Cells(1, 32) = "S_100"
            xlHoja.Cells(1, 32).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 32).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 32).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AF1", "AF1").MergeCells = True
            xlHoja.Range("AF1", "AF1").MergeCells = True
            xlHoja.Range("AF1", "AF1").WrapText = True
            xlHoja.Range("AF1", "AF1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AF1", "AF1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 32).ColumnWidth = 15


            ' Columns 33 to 36 (AG to AJ) carry the single captions AGUINALDO, BENEFICIOS,
            ' BONIFICACIONES and VACACION. Each is filled from one NumeroN field.
            xlHoja.Cells(1, 33) = "AGUINALDO"
            xlHoja.Cells(1, 33).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 33).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 33).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AG1", "AG1").MergeCells = True
            xlHoja.Range("AG1", "AG1").MergeCells = True
            xlHoja.Range("AG1", "AG1").WrapText = True
            xlHoja.Range("AG1", "AG1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AG1", "AG1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 33).ColumnWidth = 15


            xlHoja.Cells(1, 34) = "BENEFICIOS"
            xlHoja.Cells(1, 34).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 34).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 34).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AH1", "AH1").MergeCells = True
            xlHoja.Range("AH1", "AH1").MergeCells = True
            xlHoja.Range("AH1", "AH1").WrapText = True
            xlHoja.Range("AH1", "AH1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AH1", "AH1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 34).ColumnWidth = 15


            xlHoja.Cells(1, 35) = "BONIFICACIONES"
            xlHoja.Cells(1, 35).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 35).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 35).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AI1", "AI1").MergeCells = True
            xlHoja.Range("AI1", "AI1").MergeCells = True
            xlHoja.Range("AI1", "AI1").WrapText = True
            xlHoja.Range("AI1", "AI1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AI1", "AI1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 35).ColumnWidth = 15


            xlHoja.Cells(1, 36) = "VACACION"
            xlHoja.Cells(1, 36).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 36).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 36).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AJ1", "AJ1").MergeCells = True
            xlHoja.Range("AJ1", "AJ1").MergeCells = True
            xlHoja.Range("AJ1", "AJ1").WrapText = True
            xlHoja.Range("AJ1", "AJ1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AJ1", "AJ1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 36).ColumnWidth = 15


            ' TOTAL_H, TOTAL_S and TOTALGENERAL fill AK, AL and AM, making column 39 the rightmost
            ' header. The data block below fills exactly the same 39 columns.
            xlHoja.Cells(1, 37) = "TOTAL_H"
            xlHoja.Cells(1, 37).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 37).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 37).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AK1", "AK1").MergeCells = True
            xlHoja.Range("AK1", "AK1").MergeCells = True
            xlHoja.Range("AK1", "AK1").WrapText = True
            xlHoja.Range("AK1", "AK1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AK1", "AK1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 37).ColumnWidth = 15


            xlHoja.Cells(1, 38) = "TOTAL_S"
            xlHoja.Cells(1, 38).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 38).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 38).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AL1", "AL1").MergeCells = True
            xlHoja.Range("AL1", "AL1").MergeCells = True
            xlHoja.Range("AL1", "AL1").WrapText = True
            xlHoja.Range("AL1", "AL1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AL1", "AL1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 38).ColumnWidth = 15


            xlHoja.Cells(1, 39) = "TOTALGENERAL"
            xlHoja.Cells(1, 39).Font.Bold = True 'Negrita
            xlHoja.Cells(1, 39).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(1, 39).Font.Size = 8 'tamaño de letra


            xlHoja.Range("AM1", "AM1").MergeCells = True
            xlHoja.Range("AM1", "AM1").MergeCells = True
            xlHoja.Range("AM1", "AM1").WrapText = True
            xlHoja.Range("AM1", "AM1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Range("AM1", "AM1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlHoja.Cells(1, 39).ColumnWidth = 15

            ' Data cells receive the current view row's values as they are. Which field feeds
            ' which sheet column is fixed only by the Item name, so a caption and its Item name
            ' must be edited together. Unlike the header, data cells get font name and size but
            ' not bold.
            xlHoja.Cells(y, 1) = dsEx.Tables("detalle").DefaultView(x).Item("Campo9")
            xlHoja.Cells(y, 1).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 1).Font.Size = 8 'tamaño de letra
            ' Column A is filled from Campo9, while the sort key Campo1 goes to column B.
            xlHoja.Cells(y, 2) = dsEx.Tables("detalle").DefaultView(x).Item("Campo1")
            xlHoja.Cells(y, 2).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 2).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 3) = dsEx.Tables("detalle").DefaultView(x).Item("Campo3")
            xlHoja.Cells(y, 3).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 3).Font.Size = 8 'tamaño de letra
            ' Columns 4 to 16 read Numero2 to Numero14 in order, so sheet column c takes NumeroN
            ' with N = c - 2. For example, column 10 (J) reads Numero8.
            xlHoja.Cells(y, 4) = dsEx.Tables("detalle").DefaultView(x).Item("Numero2")
            xlHoja.Cells(y, 4).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 4).Font.Size = 8 'tamaño de letra

            xlHoja.Range("D" & y, "D" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 5) = dsEx.Tables("detalle").DefaultView(x).Item("Numero3")
            xlHoja.Cells(y, 5).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 5).Font.Size = 8 'tamaño de letra

            ' Each format is set in the same pass as its row's value, so the formatted cells are
            ' exactly rows 2 to Count + 1 of that column. The header cell in row 1 is left
            ' untouched.
            xlHoja.Range("E" & y, "E" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 6) = dsEx.Tables("detalle").DefaultView(x).Item("Numero4")
            xlHoja.Cells(y, 6).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 6).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 7) = dsEx.Tables("detalle").DefaultView(x).Item("Numero5")
            xlHoja.Cells(y, 7).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 7).Font.Size = 8 'tamaño de letra

            xlHoja.Range("G" & y, "G" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 8) = dsEx.Tables("detalle").DefaultView(x).Item("Numero6")
            xlHoja.Cells(y, 8).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 8).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 9) = dsEx.Tables("detalle").DefaultView(x).Item("Numero7")
            xlHoja.Cells(y, 9).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 9).Font.Size = 8 'tamaño de letra

            xlHoja.Range("I" & y, "I" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 10) = dsEx.Tables("detalle").DefaultView(x).Item("Numero8")
            xlHoja.Cells(y, 10).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 10).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 11) = dsEx.Tables("detalle").DefaultView(x).Item("Numero9")
            xlHoja.Cells(y, 11).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 11).Font.Size = 8 'tamaño de letra

            xlHoja.Range("K" & y, "K" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 12) = dsEx.Tables("detalle").DefaultView(x).Item("Numero10")
            xlHoja.Cells(y, 12).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 12).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 13) = dsEx.Tables("detalle").DefaultView(x).Item("Numero11")
            xlHoja.Cells(y, 13).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 13).Font.Size = 8 'tamaño de letra

            xlHoja.Range("M" & y, "M" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 14) = dsEx.Tables("detalle").DefaultView(x).Item("Numero12")
            xlHoja.Cells(y, 14).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 14).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 15) = dsEx.Tables("detalle").DefaultView(x).Item("Numero13")
            xlHoja.Cells(y, 15).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 15).Font.Size = 8 'tamaño de letra

            xlHoja.Range("O" & y, "O" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 16) = dsEx.Tables("detalle").DefaultView(x).Item("Numero14")
            xlHoja.Cells(y, 16).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 16).Font.Size = 8 'tamaño de letra
            ' From column 17 on, the Item names no longer follow the column order. Q to T read
            ' Numero29, Numero26, Numero27 and Numero28. U and V read Numero39 and Numero40. W to
            ' AB read Numero33 to Numero38. Any change here must keep each H_/S_ caption above the
            ' field it currently labels.
            xlHoja.Cells(y, 17) = dsEx.Tables("detalle").DefaultView(x).Item("Numero29")
            xlHoja.Cells(y, 17).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 17).Font.Size = 8 'tamaño de letra

            xlHoja.Range("Q" & y, "Q" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 18) = dsEx.Tables("detalle").DefaultView(x).Item("Numero26")
            xlHoja.Cells(y, 18).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 18).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 19) = dsEx.Tables("detalle").DefaultView(x).Item("Numero27")
            xlHoja.Cells(y, 19).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 19).Font.Size = 8 'tamaño de letra

            xlHoja.Range("S" & y, "S" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 20) = dsEx.Tables("detalle").DefaultView(x).Item("Numero28")
            xlHoja.Cells(y, 20).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 20).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 21) = dsEx.Tables("detalle").DefaultView(x).Item("Numero39")
            xlHoja.Cells(y, 21).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 21).Font.Size = 8 'tamaño de letra

            xlHoja.Range("U" & y, "U" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 22) = dsEx.Tables("detalle").DefaultView(x).Item("Numero40")
            xlHoja.Cells(y, 22).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 22).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 23) = dsEx.Tables("detalle").DefaultView(x).Item("Numero33")
            xlHoja.Cells(y, 23).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 23).Font.Size = 8 'tamaño de letra

            xlHoja.Range("W" & y, "W" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 24) = dsEx.Tables("detalle").DefaultView(x).Item("Numero34")
            xlHoja.Cells(y, 24).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 24).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 25) = dsEx.Tables("detalle").DefaultView(x).Item("Numero35")
            xlHoja.Cells(y, 25).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 25).Font.Size = 8 'tamaño de letra

            xlHoja.Range("Y" & y, "Y" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 26) = dsEx.Tables("detalle").DefaultView(x).Item("Numero36")
            xlHoja.Cells(y, 26).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 26).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 27) = dsEx.Tables("detalle").DefaultView(x).Item("Numero37")
            xlHoja.Cells(y, 27).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 27).Font.Size = 8 'tamaño de letra

            xlHoja.Range("AA" & y, "AA" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 28) = dsEx.Tables("detalle").DefaultView(x).Item("Numero38")
            xlHoja.Cells(y, 28).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 28).Font.Size = 8 'tamaño de letra
            ' AC to AF read Numero17, Numero31, Numero16 and Numero32. Of these four, only AC gets
            ' the "###0" format.
            xlHoja.Cells(y, 29) = dsEx.Tables("detalle").DefaultView(x).Item("Numero17")
            xlHoja.Cells(y, 29).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 29).Font.Size = 8 'tamaño de letra

            xlHoja.Range("AC" & y, "AC" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 30) = dsEx.Tables("detalle").DefaultView(x).Item("Numero31")
            xlHoja.Cells(y, 30).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 30).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 31) = dsEx.Tables("detalle").DefaultView(x).Item("Numero16")
            xlHoja.Cells(y, 31).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 31).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 32) = dsEx.Tables("detalle").DefaultView(x).Item("Numero32")
            xlHoja.Cells(y, 32).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 32).Font.Size = 8 'tamaño de letra
            ' AG to AJ read Numero20, Numero23, Numero21 and Numero22. None of them is given a
            ' number format, so they display in General format.
            xlHoja.Cells(y, 33) = dsEx.Tables("detalle").DefaultView(x).Item("Numero20")
            xlHoja.Cells(y, 33).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 33).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 34) = dsEx.Tables("detalle").DefaultView(x).Item("Numero23")
            xlHoja.Cells(y, 34).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 34).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 35) = dsEx.Tables("detalle").DefaultView(x).Item("Numero21")
            xlHoja.Cells(y, 35).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 35).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 36) = dsEx.Tables("detalle").DefaultView(x).Item("Numero22")
            xlHoja.Cells(y, 36).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 36).Font.Size = 8 'tamaño de letra
            ' AK, AL and AM read Numero18, Numero19 and Numero24, and only AK gets "###0". These
            ' totals are copied from the view, not computed by formulas in the sheet. They show
            ' whatever the dataset holds, whether or not it matches the columns before them.
            xlHoja.Cells(y, 37) = dsEx.Tables("detalle").DefaultView(x).Item("Numero18")
            xlHoja.Cells(y, 37).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 37).Font.Size = 8 'tamaño de letra

            xlHoja.Range("AK" & y, "AK" & y).NumberFormat = "###0"
            xlHoja.Cells(y, 38) = dsEx.Tables("detalle").DefaultView(x).Item("Numero19")
            xlHoja.Cells(y, 38).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 38).Font.Size = 8 'tamaño de letra
            xlHoja.Cells(y, 39) = dsEx.Tables("detalle").DefaultView(x).Item("Numero24")
            xlHoja.Cells(y, 39).Font.Name = "Arial" 'tipo de letra
            xlHoja.Cells(y, 39).Font.Size = 8 'tamaño de letra


        Next
        ' Making Excel visible before SaveAs shows the finished sheet to the user. Nothing here
        ' closes the workbook or quits the application, so the Excel instance stays running with
        ' the saved workbook open until the user closes it.
        xlHoja.Application.Visible = True
        ' Worksheet.SaveAs writes the whole workbook under fileName. A COM failure here, such as
        ' an unwritable path, leaves this method as an exception after Excel is already visible
        ' with the unsaved sheet.
        xlHoja.SaveAs(fileName)
    End Sub

End Class
