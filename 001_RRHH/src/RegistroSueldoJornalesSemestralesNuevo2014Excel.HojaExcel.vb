' Exports the rows of a dataset's Detalle table to a new Excel workbook, one worksheet row per
' data row, and saves it under a path the caller supplies. A single method drives Excel through
' COM. It starts an Excel instance, sorts the table's default view by Campo1, then walks that view
' in order, writing a fixed 39-column layout with headers in row 1 and data from row 2 down. Each
' sheet column is tied to one named field, so the column letters, the header text and the field
' names read must be kept in step by hand when anything changes. After the loop, Excel is made
' visible and the workbook is saved, and the instance is left open for the user.
Imports System.Data.SqlClient
Imports System.Convert
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports Microsoft.Office.Interop
Imports BD.Funciones

Partial Public Class RegistroSueldoJornalesSemestralesNuevo2014Excel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Precondition: dsEx must hold a table named Detalle with Campo1, Campo3, Campo4, Campo5 and
    ''' every Numero field read below. A missing field makes the view indexer throw on the first
    ''' row, and by then Excel has already been started and this method does nothing to close it.
    ''' fileName goes straight to Excel's SaveAs with no checking here.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable
        Dim xlApp As Excel.Application
        Dim xlLibro As Excel.Workbook
        Dim xlHoja1 As Excel.Worksheet

        ' fila is the zero-based position in the sorted view, and inicio is the one-based sheet
        ' row being written. After the increment at the top of each pass, inicio equals fila + 2.
        Dim fila As Long = 0
        Dim inicio As Long = 0

        ' CreateObject starts a new Excel instance through COM late binding, and the result is
        ' held as the Interop Application type. Workbooks.Add then creates a blank workbook for
        ' the output.
        xlApp = CreateObject("Excel.Application")
        xlLibro = xlApp.Workbooks.Add
        ' Worksheets(1) is the first sheet of the new workbook and the only one this method
        ' writes; any other sheets the workbook starts with stay empty.
        xlHoja1 = xlLibro.Worksheets(1)

        ' Row 1 is reserved for headers, so inicio starts one row above the first data row and is
        ' bumped before each write. fila 0 therefore lands on row 2, and the fifth view row (fila
        ' 4) lands on row 6.
        inicio = 1
        fila = 0
        ' Sorting the DefaultView reorders only the view, not the table's own rows. Every read
        ' below goes through that same view by position, so the sheet follows Campo1 order.
        ' DefaultView is a single shared view, so anything else bound to it also sees the Campo1
        ' sort after this call.
        dsEx.Tables("Detalle").DefaultView.Sort = "Campo1"
        ' The loop runs once per view row. With an empty table, Count - 1 is -1 and the body never
        ' runs, so not even the header row is written and a blank sheet is saved.
        While fila <= dsEx.Tables("Detalle").DefaultView.Count - 1
            inicio = inicio + 1
            ' The header block sits inside the loop, so row 1 is rewritten with the same text and
            ' formatting on every pass. The sheet ends up as if the headers were written once, and
            ' this placement is why no header appears when the view is empty.
            xlHoja1.Cells(1, 1) = "NROPATRONAL"
            xlHoja1.Cells(1, 1).Font.Bold = True
            xlHoja1.Cells(1, 1).Font.Name = "Arial"
            xlHoja1.Cells(1, 1).Font.Size = 8
            xlHoja1.Range("A1", "A1").MergeCells = True
            xlHoja1.Range("A1", "A1").WrapText = True
            ' Header cells are centred and set to wrap, so a label wider than its fixed column
            ' width breaks onto extra lines within the cell instead of spilling into the next one.
            xlHoja1.Range("A1", "A1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("A1", "A1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            ' ColumnWidth set through a single cell applies to its whole column, so it also sizes
            ' the data cells below. The unit is the width of one character of the workbook's
            ' standard font.
            xlHoja1.Cells(1, 1).ColumnWidth = 15


            xlHoja1.Cells(1, 2) = "DOCUMENTO"
            xlHoja1.Cells(1, 2).Font.Bold = True
            xlHoja1.Cells(1, 2).Font.Name = "Arial"
            xlHoja1.Cells(1, 2).Font.Size = 8
            xlHoja1.Range("B1", "B1").MergeCells = True
            xlHoja1.Range("B1", "B1").WrapText = True
            xlHoja1.Range("B1", "B1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("B1", "B1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            ' Columns B and C get narrower widths (13 and 12) than the 15 used for most other
            ' columns.
            xlHoja1.Cells(1, 2).ColumnWidth = 13

            xlHoja1.Cells(1, 3) = "FORMADEPAGO"
            xlHoja1.Cells(1, 3).Font.Bold = True
            xlHoja1.Cells(1, 3).Font.Name = "Arial"
            xlHoja1.Cells(1, 3).Font.Size = 8
            xlHoja1.Range("C1", "C1").MergeCells = True
            xlHoja1.Range("C1", "C1").WrapText = True
            xlHoja1.Range("C1", "C1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("C1", "C1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 3).ColumnWidth = 12

            ' IMPORTEUNITARIO in column D is the only column before the monthly pairs whose data
            ' cells later get a whole-number format.
            xlHoja1.Cells(1, 4) = "IMPORTEUNITARIO"
            xlHoja1.Cells(1, 4).Font.Bold = True
            xlHoja1.Cells(1, 4).Font.Name = "Arial"
            xlHoja1.Cells(1, 4).Font.Size = 8
            xlHoja1.Range("D1", "D1").MergeCells = True
            xlHoja1.Range("D1", "D1").WrapText = True
            xlHoja1.Range("D1", "D1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("D1", "D1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 4).ColumnWidth = 15

            ' From column E onward the headers come in H_/S_ pairs: one pair per month from ENE to
            ' DIC in E through AB, then H_50/S_50 and H_100/S_100 in AC through AF. Only the first
            ' column of each pair gets the "###0" format in the data rows.
            xlHoja1.Cells(1, 5) = "H_ENE"
            xlHoja1.Cells(1, 5).Font.Bold = True
            xlHoja1.Cells(1, 5).Font.Name = "Arial"
            xlHoja1.Cells(1, 5).Font.Size = 8
            xlHoja1.Range("E1", "E1").MergeCells = True
            xlHoja1.Range("E1", "E1").WrapText = True
            xlHoja1.Range("E1", "E1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("E1", "E1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 5).ColumnWidth = 15

            xlHoja1.Cells(1, 6) = "S_ENE"
            xlHoja1.Cells(1, 6).Font.Bold = True
            xlHoja1.Cells(1, 6).Font.Name = "Arial"
            xlHoja1.Cells(1, 6).Font.Size = 8
            xlHoja1.Range("F1", "F1").MergeCells = True
            xlHoja1.Range("F1", "F1").WrapText = True
            xlHoja1.Range("F1", "F1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("F1", "F1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 6).ColumnWidth = 15

            xlHoja1.Cells(1, 7) = "H_FEB"
            xlHoja1.Cells(1, 7).Font.Bold = True
            xlHoja1.Cells(1, 7).Font.Name = "Arial"
            xlHoja1.Cells(1, 7).Font.Size = 8
            xlHoja1.Range("G1", "G1").MergeCells = True
            xlHoja1.Range("G1", "G1").WrapText = True
            xlHoja1.Range("G1", "G1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("G1", "G1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 7).ColumnWidth = 15

            xlHoja1.Cells(1, 8) = "S_FEB"
            xlHoja1.Cells(1, 8).Font.Bold = True
            xlHoja1.Cells(1, 8).Font.Name = "Arial"
            xlHoja1.Cells(1, 8).Font.Size = 8
            xlHoja1.Range("H1", "H1").MergeCells = True
            xlHoja1.Range("H1", "H1").WrapText = True
            xlHoja1.Range("H1", "H1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("H1", "H1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 8).ColumnWidth = 15


            xlHoja1.Cells(1, 9) = "H_MAR"
            xlHoja1.Cells(1, 9).Font.Bold = True
            xlHoja1.Cells(1, 9).Font.Name = "Arial"
            xlHoja1.Cells(1, 9).Font.Size = 8
            xlHoja1.Range("I1", "I1").MergeCells = True
            xlHoja1.Range("I1", "I1").WrapText = True
            xlHoja1.Range("I1", "I1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("I1", "I1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 9).ColumnWidth = 15

            xlHoja1.Cells(1, 10) = "S_MAR"
            xlHoja1.Cells(1, 10).Font.Bold = True
            xlHoja1.Cells(1, 10).Font.Name = "Arial"
            xlHoja1.Cells(1, 10).Font.Size = 8
            xlHoja1.Range("J1", "J1").MergeCells = True
            xlHoja1.Range("J1", "J1").WrapText = True
            xlHoja1.Range("J1", "J1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("J1", "J1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 10).ColumnWidth = 15

            xlHoja1.Cells(1, 11) = "H_ABR"
            xlHoja1.Cells(1, 11).Font.Bold = True
            xlHoja1.Cells(1, 11).Font.Name = "Arial"
            xlHoja1.Cells(1, 11).Font.Size = 8
            xlHoja1.Range("K1", "K1").MergeCells = True
            xlHoja1.Range("K1", "K1").WrapText = True
            xlHoja1.Range("K1", "K1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("K1", "K1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 11).ColumnWidth = 15

            xlHoja1.Cells(1, 12) = "S_ABR"
            xlHoja1.Cells(1, 12).Font.Bold = True
            xlHoja1.Cells(1, 12).Font.Name = "Arial"
            xlHoja1.Cells(1, 12).Font.Size = 8
            xlHoja1.Range("L1", "L1").MergeCells = True
            xlHoja1.Range("L1", "L1").WrapText = True
            xlHoja1.Range("L1", "L1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("L1", "L1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 12).ColumnWidth = 15

            xlHoja1.Cells(1, 13) = "H_MAY"
            xlHoja1.Cells(1, 13).Font.Bold = True
            xlHoja1.Cells(1, 13).Font.Name = "Arial"
            xlHoja1.Cells(1, 13).Font.Size = 8
            xlHoja1.Range("M1", "M1").MergeCells = True
            xlHoja1.Range("M1", "M1").WrapText = True
            xlHoja1.Range("M1", "M1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("M1", "M1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 13).ColumnWidth = 15

            xlHoja1.Cells(1, 14) = "S_MAY"
            xlHoja1.Cells(1, 14).Font.Bold = True
            xlHoja1.Cells(1, 14).Font.Name = "Arial"
            xlHoja1.Cells(1, 14).Font.Size = 8
            xlHoja1.Range("N1", "N1").MergeCells = True
            xlHoja1.Range("N1", "N1").WrapText = True
            xlHoja1.Range("N1", "N1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("N1", "N1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 14).ColumnWidth = 15

            xlHoja1.Cells(1, 15) = "H_JUN"
            xlHoja1.Cells(1, 15).Font.Bold = True
            xlHoja1.Cells(1, 15).Font.Name = "Arial"
            xlHoja1.Cells(1, 15).Font.Size = 8
            xlHoja1.Range("O1", "O1").MergeCells = True
            xlHoja1.Range("O1", "O1").WrapText = True
            xlHoja1.Range("O1", "O1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("O1", "O1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 15).ColumnWidth = 15

            xlHoja1.Cells(1, 16) = "S_JUN"
            xlHoja1.Cells(1, 16).Font.Bold = True
            xlHoja1.Cells(1, 16).Font.Name = "Arial"
            xlHoja1.Cells(1, 16).Font.Size = 8
            xlHoja1.Range("P1", "P1").MergeCells = True
            xlHoja1.Range("P1", "P1").WrapText = True
            xlHoja1.Range("P1", "P1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("P1", "P1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 16).ColumnWidth = 15

            xlHoja1.Cells(1, 17) = "H_JUL"
            xlHoja1.Cells(1, 17).Font.Bold = True
            xlHoja1.Cells(1, 17).Font.Name = "Arial"
            xlHoja1.Cells(1, 17).Font.Size = 8
            xlHoja1.Range("Q1", "Q1").MergeCells = True
            xlHoja1.Range("Q1", "Q1").WrapText = True
            xlHoja1.Range("Q1", "Q1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("Q1", "Q1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 17).ColumnWidth = 15

            xlHoja1.Cells(1, 18) = "S_JUL"
            xlHoja1.Cells(1, 18).Font.Bold = True
            xlHoja1.Cells(1, 18).Font.Name = "Arial"
            xlHoja1.Cells(1, 18).Font.Size = 8
            xlHoja1.Range("R1", "R1").MergeCells = True
            xlHoja1.Range("R1", "R1").WrapText = True
            xlHoja1.Range("R1", "R1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("R1", "R1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 18).ColumnWidth = 15


            xlHoja1.Cells(1, 19) = "H_AGO"
            xlHoja1.Cells(1, 19).Font.Bold = True
            xlHoja1.Cells(1, 19).Font.Name = "Arial"
            xlHoja1.Cells(1, 19).Font.Size = 8
            xlHoja1.Range("S1", "S1").MergeCells = True
            xlHoja1.Range("S1", "S1").WrapText = True
            xlHoja1.Range("S1", "S1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("S1", "S1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 19).ColumnWidth = 15


            xlHoja1.Cells(1, 20) = "S_AGO"
            xlHoja1.Cells(1, 20).Font.Bold = True
            xlHoja1.Cells(1, 20).Font.Name = "Arial"
            xlHoja1.Cells(1, 20).Font.Size = 8
            xlHoja1.Range("T1", "T1").MergeCells = True
            xlHoja1.Range("T1", "T1").WrapText = True
            xlHoja1.Range("T1", "T1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("T1", "T1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 20).ColumnWidth = 15

            xlHoja1.Cells(1, 21) = "H_SET"
            xlHoja1.Cells(1, 21).Font.Bold = True
            xlHoja1.Cells(1, 21).Font.Name = "Arial"
            xlHoja1.Cells(1, 21).Font.Size = 8
            xlHoja1.Range("U1", "U1").MergeCells = True
            xlHoja1.Range("U1", "U1").MergeCells = True
            xlHoja1.Range("U1", "U1").WrapText = True
            xlHoja1.Range("U1", "U1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("U1", "U1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 21).ColumnWidth = 15

            xlHoja1.Cells(1, 22) = "S_SET"
            xlHoja1.Cells(1, 22).Font.Bold = True
            xlHoja1.Cells(1, 22).Font.Name = "Arial"
            xlHoja1.Cells(1, 22).Font.Size = 8
            xlHoja1.Range("V1", "V1").MergeCells = True
            xlHoja1.Range("V1", "V1").MergeCells = True
            xlHoja1.Range("V1", "V1").WrapText = True
            xlHoja1.Range("V1", "V1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("V1", "V1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 22).ColumnWidth = 15

            xlHoja1.Cells(1, 23) = "H_OCT"
            xlHoja1.Cells(1, 23).Font.Bold = True
            xlHoja1.Cells(1, 23).Font.Name = "Arial"
            xlHoja1.Cells(1, 23).Font.Size = 8
            xlHoja1.Range("W1", "W1").MergeCells = True
            xlHoja1.Range("W1", "W1").MergeCells = True
            xlHoja1.Range("W1", "W1").WrapText = True
            xlHoja1.Range("W1", "W1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("W1", "W1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 23).ColumnWidth = 15

            xlHoja1.Cells(1, 24) = "S_OCT"
            xlHoja1.Cells(1, 24).Font.Bold = True
            xlHoja1.Cells(1, 24).Font.Name = "Arial"
            xlHoja1.Cells(1, 24).Font.Size = 8
            xlHoja1.Range("X1", "X1").MergeCells = True
            xlHoja1.Range("X1", "X1").MergeCells = True
            xlHoja1.Range("X1", "X1").WrapText = True
            xlHoja1.Range("X1", "X1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("X1", "X1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 24).ColumnWidth = 15

            xlHoja1.Cells(1, 25) = "H_NOV"
            xlHoja1.Cells(1, 25).Font.Bold = True
            xlHoja1.Cells(1, 25).Font.Name = "Arial"
            xlHoja1.Cells(1, 25).Font.Size = 8
            xlHoja1.Range("Y1", "Y1").MergeCells = True
            xlHoja1.Range("Y1", "Y1").WrapText = True
            xlHoja1.Range("Y1", "Y1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("Y1", "Y1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 25).ColumnWidth = 15

            xlHoja1.Cells(1, 26) = "S_NOV"
            xlHoja1.Cells(1, 26).Font.Bold = True
            xlHoja1.Cells(1, 26).Font.Name = "Arial"
            xlHoja1.Cells(1, 26).Font.Size = 8
            xlHoja1.Range("Z1", "Z1").MergeCells = True
            xlHoja1.Range("Z1", "Z1").WrapText = True
            xlHoja1.Range("Z1", "Z1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("Z1", "Z1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 26).ColumnWidth = 15

            xlHoja1.Cells(1, 27) = "H_DIC"
            xlHoja1.Cells(1, 27).Font.Bold = True
            xlHoja1.Cells(1, 27).Font.Name = "Arial"
            xlHoja1.Cells(1, 27).Font.Size = 8
            xlHoja1.Range("AA1", "AA1").MergeCells = True
            xlHoja1.Range("AA1", "AA1").WrapText = True
            xlHoja1.Range("AA1", "AA1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AA1", "AA1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 27).ColumnWidth = 15

            xlHoja1.Cells(1, 28) = "S_DIC"
            xlHoja1.Cells(1, 28).Font.Bold = True
            xlHoja1.Cells(1, 28).Font.Name = "Arial"
            xlHoja1.Cells(1, 28).Font.Size = 8
            xlHoja1.Range("AB1", "AB1").MergeCells = True
            xlHoja1.Range("AB1", "AB1").WrapText = True
            xlHoja1.Range("AB1", "AB1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AB1", "AB1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            ' S_DIC in AB is the only column given width 20; the month, overtime and total columns
            ' otherwise use 15.
            xlHoja1.Cells(1, 28).ColumnWidth = 20

            ' The overtime pairs keep the H_/S_ naming of the months, and their field mapping is
            ' given where the data cells are written.
            xlHoja1.Cells(1, 29) = "H_50"
            xlHoja1.Cells(1, 29).Font.Bold = True
            xlHoja1.Cells(1, 29).Font.Name = "Arial"
            xlHoja1.Cells(1, 29).Font.Size = 8
            xlHoja1.Range("AC1", "AC1").MergeCells = True
            xlHoja1.Range("AC1", "AC1").MergeCells = True
            xlHoja1.Range("AC1", "AC1").WrapText = True
            xlHoja1.Range("AC1", "AC1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AC1", "AC1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 29).ColumnWidth = 15

            xlHoja1.Cells(1, 30) = "S_50"
            xlHoja1.Cells(1, 30).Font.Bold = True
            xlHoja1.Cells(1, 30).Font.Name = "Arial"
            xlHoja1.Cells(1, 30).Font.Size = 8
            xlHoja1.Range("AD1", "AD1").MergeCells = True
            xlHoja1.Range("AD1", "AD1").MergeCells = True
            xlHoja1.Range("AD1", "AD1").WrapText = True
            xlHoja1.Range("AD1", "AD1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AD1", "AD1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 30).ColumnWidth = 15

            xlHoja1.Cells(1, 31) = "H_100"
            xlHoja1.Cells(1, 31).Font.Bold = True
            xlHoja1.Cells(1, 31).Font.Name = "Arial"
            xlHoja1.Cells(1, 31).Font.Size = 8
            xlHoja1.Range("AE1", "AE1").MergeCells = True
            xlHoja1.Range("AE1", "AE1").MergeCells = True
            xlHoja1.Range("AE1", "AE1").WrapText = True
            xlHoja1.Range("AE1", "AE1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AE1", "AE1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 31).ColumnWidth = 15

            xlHoja1.Cells(1, 32) = "S_100"
            xlHoja1.Cells(1, 32).Font.Bold = True
            xlHoja1.Cells(1, 32).Font.Name = "Arial"
            xlHoja1.Cells(1, 32).Font.Size = 8
            xlHoja1.Range("AF1", "AF1").MergeCells = True
            xlHoja1.Range("AF1", "AF1").MergeCells = True
            xlHoja1.Range("AF1", "AF1").WrapText = True
            xlHoja1.Range("AF1", "AF1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AF1", "AF1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 32).ColumnWidth = 15

            ' AGUINALDO through VACACION (AG to AJ) are single columns rather than H_/S_ pairs,
            ' and their data cells get no number format.
            xlHoja1.Cells(1, 33) = "AGUINALDO"
            xlHoja1.Cells(1, 33).Font.Bold = True
            xlHoja1.Cells(1, 33).Font.Name = "Arial"
            xlHoja1.Cells(1, 33).Font.Size = 8
            xlHoja1.Range("AG1", "AG1").MergeCells = True
            xlHoja1.Range("AG1", "AG1").MergeCells = True
            xlHoja1.Range("AG1", "AG1").WrapText = True
            xlHoja1.Range("AG1", "AG1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AG1", "AG1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 33).ColumnWidth = 15

            xlHoja1.Cells(1, 34) = "BENEFICIOS"
            xlHoja1.Cells(1, 34).Font.Bold = True
            xlHoja1.Cells(1, 34).Font.Name = "Arial"
            xlHoja1.Cells(1, 34).Font.Size = 8
            xlHoja1.Range("AH1", "AH1").MergeCells = True
            xlHoja1.Range("AH1", "AH1").MergeCells = True
            xlHoja1.Range("AH1", "AH1").WrapText = True
            xlHoja1.Range("AH1", "AH1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AH1", "AH1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 34).ColumnWidth = 15

            xlHoja1.Cells(1, 35) = "BONIFICACIONES"
            xlHoja1.Cells(1, 35).Font.Bold = True
            xlHoja1.Cells(1, 35).Font.Name = "Arial"
            xlHoja1.Cells(1, 35).Font.Size = 8
            xlHoja1.Range("AI1", "AI1").MergeCells = True
            xlHoja1.Range("AI1", "AI1").MergeCells = True
            xlHoja1.Range("AI1", "AI1").WrapText = True
            xlHoja1.Range("AI1", "AI1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AI1", "AI1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 35).ColumnWidth = 15

            xlHoja1.Cells(1, 36) = "VACACION"
            xlHoja1.Cells(1, 36).Font.Bold = True
            xlHoja1.Cells(1, 36).Font.Name = "Arial"
            xlHoja1.Cells(1, 36).Font.Size = 8
            xlHoja1.Range("AJ1", "AJ1").MergeCells = True
            xlHoja1.Range("AJ1", "AJ1").MergeCells = True
            xlHoja1.Range("AJ1", "AJ1").WrapText = True
            xlHoja1.Range("AJ1", "AJ1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AJ1", "AJ1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 36).ColumnWidth = 15

            ' TOTAL_H, TOTAL_S and TOTALGENERAL close the layout in AK, AL and AM. AM is the 39th
            ' and last column, so a column inserted anywhere earlier shifts every later letter,
            ' both in the header block and in the data block.
            xlHoja1.Cells(1, 37) = "TOTAL_H"
            xlHoja1.Cells(1, 37).Font.Bold = True
            xlHoja1.Cells(1, 37).Font.Name = "Arial"
            xlHoja1.Cells(1, 37).Font.Size = 8
            xlHoja1.Range("AK1", "AK1").MergeCells = True
            xlHoja1.Range("AK1", "AK1").MergeCells = True
            xlHoja1.Range("AK1", "AK1").WrapText = True
            xlHoja1.Range("AK1", "AK1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AK1", "AK1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 37).ColumnWidth = 15

            xlHoja1.Cells(1, 38) = "TOTAL_S"
            xlHoja1.Cells(1, 38).Font.Bold = True
            xlHoja1.Cells(1, 38).Font.Name = "Arial"
            xlHoja1.Cells(1, 38).Font.Size = 8
            xlHoja1.Range("AL1", "AL1").MergeCells = True
            xlHoja1.Range("AL1", "AL1").MergeCells = True
            xlHoja1.Range("AL1", "AL1").WrapText = True
            xlHoja1.Range("AL1", "AL1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AL1", "AL1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 38).ColumnWidth = 15

            xlHoja1.Cells(1, 39) = "TOTALGENERAL"
            xlHoja1.Cells(1, 39).Font.Bold = True
            xlHoja1.Cells(1, 39).Font.Name = "Arial"
            xlHoja1.Cells(1, 39).Font.Size = 8
            xlHoja1.Range("AM1", "AM1").MergeCells = True
            xlHoja1.Range("AM1", "AM1").MergeCells = True
            xlHoja1.Range("AM1", "AM1").WrapText = True
            xlHoja1.Range("AM1", "AM1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Range("AM1", "AM1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            xlHoja1.Cells(1, 39).ColumnWidth = 15

            ' Fields are mapped to columns by name, not by their position in the table: Campo4
            ' goes to A, Campo5 to B and Campo3 to C. Reordering the table's columns therefore
            ' leaves the sheet unchanged. Campo1, the sort key, is never written. The table is
            ' looked up here as "detalle" but was sorted as "Detalle"; DataSet table lookup
            ' ignores case when only one table matches the name, so both reach the same table and
            ' view.
            xlHoja1.Cells(inicio, 1) = dsEx.Tables("detalle").DefaultView(fila)("Campo4")
            ' Data cells get the same Arial 8 font as the headers but are not bold and get no
            ' alignment. Excel's General alignment therefore applies: numbers right-aligned, text
            ' left-aligned.
            xlHoja1.Cells(inicio, 1).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 1).Font.Size = 8
            xlHoja1.Cells(inicio, 2) = dsEx.Tables("detalle").DefaultView(fila)("Campo5")
            xlHoja1.Cells(inicio, 2).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 2).Font.Size = 8
            ' FORMADEPAGO in column C is copied from Campo3 exactly as stored, with no lookup or
            ' translation.
            xlHoja1.Cells(inicio, 3) = dsEx.Tables("detalle").DefaultView(fila)("Campo3")
            xlHoja1.Cells(inicio, 3).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 3).Font.Size = 8
            ' Numero2 fills IMPORTEUNITARIO in column D.
            xlHoja1.Cells(inicio, 4) = dsEx.Tables("detalle").DefaultView(fila)("Numero2")
            xlHoja1.Cells(inicio, 4).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 4).Font.Size = 8
            ' "###0" shows a value as a whole number without thousands separators, while the cell
            ' still stores the exact value. For example, 1234.6 displays as 1235 but stays 1234.6
            ' for formulas. The format is applied to D, to the first column of each H_/S_ pair,
            ' and to TOTAL_H.
            xlHoja1.Range("D" & inicio, "D" & inicio).NumberFormat = "###0"

            ' January to June read consecutive fields. ENE uses Numero3/Numero4, and each later
            ' month adds 2, so FEB is 5/6, MAR 7/8, ABR 9/10, MAY 11/12 and JUN 13/14.
            xlHoja1.Cells(inicio, 5) = dsEx.Tables("detalle").DefaultView(fila)("Numero3")
            xlHoja1.Cells(inicio, 5).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 5).Font.Size = 8
            xlHoja1.Range("E" & inicio, "E" & inicio).NumberFormat = "###0"
            ' The S_ column of each pair, here Numero4 in F, keeps Excel's General format, so any
            ' decimals stored in it show as Excel displays them by default rather than rounded.
            xlHoja1.Cells(inicio, 6) = dsEx.Tables("detalle").DefaultView(fila)("Numero4")
            xlHoja1.Cells(inicio, 6).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 6).Font.Size = 8

            xlHoja1.Cells(inicio, 7) = dsEx.Tables("detalle").DefaultView(fila)("Numero5")
            xlHoja1.Cells(inicio, 7).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 7).Font.Size = 8
            xlHoja1.Range("G" & inicio, "G" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 8) = dsEx.Tables("detalle").DefaultView(fila)("Numero6")
            xlHoja1.Cells(inicio, 8).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 8).Font.Size = 8

            xlHoja1.Cells(inicio, 9) = dsEx.Tables("detalle").DefaultView(fila)("Numero7")
            xlHoja1.Cells(inicio, 9).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 9).Font.Size = 8
            xlHoja1.Range("I" & inicio, "I" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 10) = dsEx.Tables("detalle").DefaultView(fila)("Numero8")
            xlHoja1.Cells(inicio, 10).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 10).Font.Size = 8

            xlHoja1.Cells(inicio, 11) = dsEx.Tables("detalle").DefaultView(fila)("Numero9")
            xlHoja1.Cells(inicio, 11).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 11).Font.Size = 8
            xlHoja1.Range("K" & inicio, "K" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 12) = dsEx.Tables("detalle").DefaultView(fila)("Numero10")
            xlHoja1.Cells(inicio, 12).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 12).Font.Size = 8

            xlHoja1.Cells(inicio, 13) = dsEx.Tables("detalle").DefaultView(fila)("Numero11")
            xlHoja1.Cells(inicio, 13).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 13).Font.Size = 8
            xlHoja1.Range("M" & inicio, "M" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 14) = dsEx.Tables("detalle").DefaultView(fila)("Numero12")
            xlHoja1.Cells(inicio, 14).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 14).Font.Size = 8

            xlHoja1.Cells(inicio, 15) = dsEx.Tables("detalle").DefaultView(fila)("Numero13")
            xlHoja1.Cells(inicio, 15).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 15).Font.Size = 8
            xlHoja1.Range("O" & inicio, "O" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 16) = dsEx.Tables("detalle").DefaultView(fila)("Numero14")
            xlHoja1.Cells(inicio, 16).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 16).Font.Size = 8

            ' From July on the fields are not consecutive. JUL reads Numero29 then Numero26, AGO
            ' 27/28, SET 39/40, OCT 33/34, NOV 35/36 and DIC 37/38. Any change to these months
            ' must follow this mapping rather than a +2 pattern.
            xlHoja1.Cells(inicio, 17) = dsEx.Tables("detalle").DefaultView(fila)("Numero29")
            xlHoja1.Cells(inicio, 17).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 17).Font.Size = 8
            xlHoja1.Range("Q" & inicio, "Q" & inicio).NumberFormat = "###0"
            ' S_JUL reads Numero26 while H_JUL reads the higher Numero29; this is the one pair
            ' whose H_ field number is larger than its S_ field number.
            xlHoja1.Cells(inicio, 18) = dsEx.Tables("detalle").DefaultView(fila)("Numero26")
            xlHoja1.Cells(inicio, 18).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 18).Font.Size = 8

            xlHoja1.Cells(inicio, 19) = dsEx.Tables("detalle").DefaultView(fila)("Numero27")
            xlHoja1.Cells(inicio, 19).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 19).Font.Size = 8
            xlHoja1.Range("S" & inicio, "S" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 20) = dsEx.Tables("detalle").DefaultView(fila)("Numero28")
            xlHoja1.Cells(inicio, 20).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 20).Font.Size = 8

            ' SET, in columns U and V, reads Numero39 and Numero40, the highest field numbers used
            ' anywhere in this method.
            xlHoja1.Cells(inicio, 21) = dsEx.Tables("detalle").DefaultView(fila)("Numero39")
            xlHoja1.Cells(inicio, 21).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 21).Font.Size = 8
            xlHoja1.Range("U" & inicio, "U" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 22) = dsEx.Tables("detalle").DefaultView(fila)("Numero40")
            xlHoja1.Cells(inicio, 22).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 22).Font.Size = 8

            xlHoja1.Cells(inicio, 23) = dsEx.Tables("detalle").DefaultView(fila)("Numero33")
            xlHoja1.Cells(inicio, 23).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 23).Font.Size = 8
            xlHoja1.Range("W" & inicio, "W" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 24) = dsEx.Tables("detalle").DefaultView(fila)("Numero34")
            xlHoja1.Cells(inicio, 24).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 24).Font.Size = 8

            xlHoja1.Cells(inicio, 25) = dsEx.Tables("detalle").DefaultView(fila)("Numero35")
            xlHoja1.Cells(inicio, 25).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 25).Font.Size = 8
            xlHoja1.Range("Y" & inicio, "Y" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 26) = dsEx.Tables("detalle").DefaultView(fila)("Numero36")
            xlHoja1.Cells(inicio, 26).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 26).Font.Size = 8

            xlHoja1.Cells(inicio, 27) = dsEx.Tables("detalle").DefaultView(fila)("Numero37")
            xlHoja1.Cells(inicio, 27).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 27).Font.Size = 8
            ' AA, the H_DIC column, is the last month column given the whole-number format.
            xlHoja1.Range("AA" & inicio, "AA" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 28) = dsEx.Tables("detalle").DefaultView(fila)("Numero38")
            xlHoja1.Cells(inicio, 28).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 28).Font.Size = 8

            ' The overtime columns read Numero15, Numero31, Numero16 and Numero32, in that order,
            ' and not consecutive fields.
            xlHoja1.Cells(inicio, 29) = dsEx.Tables("detalle").DefaultView(fila)("Numero15")
            xlHoja1.Cells(inicio, 29).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 29).Font.Size = 8
            ' As with the months, only the H_ column of each overtime pair gets the "###0" format:
            ' AC here and AE below, while AD and AF keep General.
            xlHoja1.Range("AC" & inicio, "AC" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 30) = dsEx.Tables("detalle").DefaultView(fila)("Numero31")
            xlHoja1.Cells(inicio, 30).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 30).Font.Size = 8

            ' H_100 in AE is paired with S_100 in AF, following the field order noted above.
            xlHoja1.Cells(inicio, 31) = dsEx.Tables("detalle").DefaultView(fila)("Numero16")
            xlHoja1.Cells(inicio, 31).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 31).Font.Size = 8
            xlHoja1.Range("AE" & inicio, "AE" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 32) = dsEx.Tables("detalle").DefaultView(fila)("Numero32")
            xlHoja1.Cells(inicio, 32).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 32).Font.Size = 8


            ' Columns AG to AJ take Numero20, Numero23, Numero21 and Numero22, in that order.
            ' BENEFICIOS in AH therefore reads Numero23, not the field that follows AGUINALDO's
            ' Numero20.
            xlHoja1.Cells(inicio, 33) = dsEx.Tables("detalle").DefaultView(fila)("Numero20")
            xlHoja1.Cells(inicio, 33).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 33).Font.Size = 8

            xlHoja1.Cells(inicio, 34) = dsEx.Tables("detalle").DefaultView(fila)("Numero23")
            xlHoja1.Cells(inicio, 34).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 34).Font.Size = 8
            xlHoja1.Cells(inicio, 35) = dsEx.Tables("detalle").DefaultView(fila)("Numero21")
            xlHoja1.Cells(inicio, 35).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 35).Font.Size = 8
            xlHoja1.Cells(inicio, 36) = dsEx.Tables("detalle").DefaultView(fila)("Numero22")
            xlHoja1.Cells(inicio, 36).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 36).Font.Size = 8

            ' TOTAL_H and TOTAL_S read Numero18 and Numero19 as stored; they are not summed from
            ' the month cells. The sheet shows whatever totals the table carries, even where they
            ' differ from the monthly values beside them.
            xlHoja1.Cells(inicio, 37) = dsEx.Tables("detalle").DefaultView(fila)("Numero18")
            xlHoja1.Cells(inicio, 37).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 37).Font.Size = 8
            ' TOTAL_H is the only one of the three total columns given the whole-number format.
            xlHoja1.Range("AK" & inicio, "AK" & inicio).NumberFormat = "###0"
            xlHoja1.Cells(inicio, 38) = dsEx.Tables("detalle").DefaultView(fila)("Numero19")
            xlHoja1.Cells(inicio, 38).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 38).Font.Size = 8

            ' TOTALGENERAL in AM comes from Numero24 and is the last value written for the row.
            xlHoja1.Cells(inicio, 39) = dsEx.Tables("detalle").DefaultView(fila)("Numero24")
            xlHoja1.Cells(inicio, 39).Font.Name = "Arial"
            xlHoja1.Cells(inicio, 39).Font.Size = 8

            ' Advancing fila is what eventually ends the loop. inicio is advanced at the top of
            ' the next pass, which keeps the two counters in step.
            fila = fila + 1
        End While
        ' Visible is set before saving, so the user sees the filled sheet. The method neither
        ' closes the workbook nor quits Excel, so the instance stays open with this workbook after
        ' the call returns.
        xlHoja1.Application.Visible = True
        ' SaveAs on the worksheet saves its whole workbook under fileName. With no format
        ' argument, Excel uses its default file format. Any failure reported by Excel, such as a
        ' bad path, surfaces as a COM exception after the sheet is already on screen.
        xlHoja1.SaveAs(fileName)
    End Sub
End Class
