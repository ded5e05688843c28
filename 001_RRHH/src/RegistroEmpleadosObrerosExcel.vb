' Lets the user enter a year, a semester and an optional branch range, then exports an employee
' register from informe.infRegistroEmpleados into a new Excel workbook. On load it wires events,
' clears the criteria, sets captions and applies the window state and gradient colours stored in
' ElriVo.xml beside the executable. On closing it writes those same keys back. Key handlers move
' focus between the four boxes and fill them through star shortcuts or a branch search. A click on
' cmdMostrar runs Validaciones, then ArmarCondicion, then InformeExcel, which hands the query
' result to CreaObjetoExcel; a right-click beforehand sets Tipo.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Public Class RegistroEmpleadosObrerosExcel
    ''' <summary>
    ''' Class-level counter; CreaObjetoExcel declares its own local i, so its loop does not touch
    ''' this one.
    ''' </summary>
    Dim i As Integer
    Dim Color1, Color2 As String
    ''' <summary>
    ''' SQL filter fragment rebuilt by ArmarCondicion on every cmdMostrar click and passed unchanged
    ''' to informe.infRegistroEmpleados; an empty value means no branch filter.
    ''' </summary>
    Dim condiciones As String = ""
    ''' <summary>
    ''' Report type sent to informe.infRegistroEmpleados; it starts at 0 and changes only through
    ''' the right-click prompt on cmdMostrar.
    ''' </summary>
    Dim Tipo As Integer = 0
    ''' <summary>
    ''' Color.Name gives a known name such as "Red" when the colour has one. Configuraciones reads
    ''' it back with ColorDesdeNombre. Color1 and Color2 are set only here.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints at once so OnPaintBackground redraws with the new pair of colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient, from TopLeftColor at the top-left
    ''' corner to BottomRightColor at the bottom-right, instead of the default flat background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Using TheBrush As Brush = New LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            ' Any exception raised while filling is swallowed, so a failed paint leaves the
            ' background undrawn instead of stopping the form.
            Try
                e.Graphics.FillRectangle(TheBrush, Me.ClientRectangle)
            Catch
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so each resize forces a full repaint to stretch it
    ''' to the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads per-form settings from ElriVo.xml. Under configuration/Usuario, each add element pairs
    ''' a key with a value. The key equal to the form's Name holds the window state. Name plus
    ''' Color1 or Color2 holds a colour name. For a form named X the keys are X, XColor1 and
    ''' XColor2, and keys for other forms are ignored.
    ''' </summary>
    Private Sub Configuraciones()
        Dim strexeFilePath As String = System.Reflection.Assembly.GetExecutingAssembly.Location   ''Ruta y nombre del exe conectado
        Dim strWorkPath As String

        'OBTIENE SOLO LA RUTA SIN EL NOMBRE DEL EXE
        strWorkPath = System.IO.Path.GetDirectoryName(strexeFilePath)

        ' The file is looked up in the running assembly's folder, not the current working
        ' directory, so the result does not depend on how the program was started.
        Dim nombreArchivo As New System.IO.FileInfo(strWorkPath + "\ElriVo.xml")
        Dim docXML As New System.Xml.XmlDocument

        ' XmlDocument.Load throws if the file is missing or malformed, and the exception escapes
        ' to _Load.
        docXML.Load(nombreArchivo.FullName)   ''Carga el Documento XML

        ' Item returns Nothing for a missing element, so the file has to contain configuration
        ' with a Usuario child for this loop to run.
        For Each nodo As System.Xml.XmlNode In docXML.Item("configuration").Item("Usuario")
            ' Only add elements are considered; comments or other child nodes are skipped.
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then          ''Atributo Clave o Valor (Nombre_Formulario = Maximizado o normal)
                    ' Only the exact text 1 maximizes; 0, an empty value or anything else gives
                    ' Normal.
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then                 ''Si es 1 es maximizado
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then         ''Atributo Clave o Valor (Nombre_FormColor1 = Color)
                    ' The stored text is the Color.Name written by _Closing, so ColorDesdeNombre
                    ' receives the same form of name it is read back from.
                    Me.TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)  ''El color esta guardado con nombre Ej. Red
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then         ''Atributo Clave o Valor (Nombre_FormColor2 = Color)
                    Me.BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the current window state and colours back into the same ElriVo.xml entries as the
    ''' form closes. It only updates add elements whose key already exists and never creates missing
    ''' ones, so a form without entries in the file keeps nothing between sessions. The whole
    ''' document is saved back, so other forms' entries are kept.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim strexeFilePath As String = System.Reflection.Assembly.GetExecutingAssembly.Location   ''Ruta y nombre del exe conectado
        Dim strWorkPath As String

        'OBTIENE SOLO LA RUTA SIN EL NOMBRE DEL EXE
        strWorkPath = System.IO.Path.GetDirectoryName(strexeFilePath)

        Dim nombreArchivo As New System.IO.FileInfo(strWorkPath + "\ElriVo.xml")
        Dim docXML As New System.Xml.XmlDocument

        docXML.Load(nombreArchivo.FullName)
        For Each nodo As System.Xml.XmlNode In docXML.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then                    ''Atributo Clave o Valor (Nombre_Formulario= Maximizado o normal)
                    ' Minimized counts as not maximized and is stored as 0, so the form reopens
                    ' Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"                               ''Si es 1 es maximizado
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then                    ''Atributo Clave o Valor (Nombre_FormColor1= Color)
                    ' Color.Name gives a known name for named colours and a hexadecimal ARGB text
                    ' otherwise; either is what Configuraciones later passes to ColorDesdeNombre.
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then                    ''Atributo Clave o Valor (Nombre_FormColor2= Color)
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saving overwrites the file in place; a write failure here is raised during Closing.
        docXML.Save(nombreArchivo.FullName)
    End Sub
    ''' <summary>
    ''' Form-level KeyPress handler attached in Texto. Escape (code 27) closes the form, which
    ''' raises Closing and so saves the settings through _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Only Escape acts here; all other keys pass through untouched.
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets the year, semester and both branch boxes and the two branch description labels. It
    ''' then returns the cursor to the year box, where the Enter chain starts.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        Label12.Text = ""
        Label13.Text = ""
        TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Sets captions and tooltips and attaches Salir to the form's KeyPress; _Load calls it once,
    ''' so one handler is attached.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Año"
        Label16.Text = "Semestre (1) (2)"
        Label8.Text = "Desde Sucursal"
        Label9.Text = "Hasta Sucursal"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' AsignarEventos(Me) runs before the boxes are cleared and captioned. Configuraciones runs
    ''' last, so the stored window state and colours are applied after everything else is set.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Year box: accepts only digits, star, Enter (13) and Backspace (8), and cancels any other key
    ''' by turning KeyAscii into 0. Enter moves to the semester box. Star replaces the text with the
    ''' current year, shows a message and is itself suppressed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim sTexto = "0123456789*" + Chr(13) + Chr(8)
        ' InStr returns 0 when the typed character is not in the allowed set, which marks the key
        ' for rejection further down.
        If InStr(sTexto, e.KeyChar) = 0 Then
            KeyAscii = 0
        End If
        ' Enter is in the allowed set, so it is not suppressed after moving focus.
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        If KeyAscii = 42 Then
            TextBox1.Text = Now.Date.Year
            Mensaje("Año Actual")
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Semester box: accepts only 1, 2, star, Enter and Backspace. Star picks the semester from the
    ''' current month: months 1 to 6 give 1 and months 7 to 12 give 2, so month 7 yields 2 and month
    ''' 6 yields 1.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim sTexto = "12*" + Chr(13) + Chr(8)
        If InStr(sTexto, e.KeyChar) = 0 Then
            KeyAscii = 0
        End If
        If KeyAscii = 13 Then
            TextBox5.Focus()
        End If
        If KeyAscii = 42 Then
            If Now.Date.Month > 6 Then
                TextBox2.Text = 2
            Else
                TextBox2.Text = 1
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Starting branch box; unlike the year and semester boxes it does not filter characters. Star
    ''' opens the branch search through Buscar_Tabla, which leaves its choice in the shared
    ''' Campo_clave_tablas and Campo_numero_tablas values read below.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox6.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            ' A key whose Val is 0 is taken as no selection, so the box and label stay as they
            ' were.
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If

            ' The box gets the branch number, while the description is looked up by the branch key
            ' together with the company code EmpCodigo.
            TextBox5.Text = Campo_numero_tablas
            Label12.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            ' A description of 0 is treated as not found and blanked.
            If Label12.Text = "0" Then
                Label12.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Ending branch box. It works like TextBox5_KeyPress but fills TextBox6 and Label13, and Enter
    ''' goes to cmdMostrar. Enter therefore walks year, semester, from branch, to branch and then
    ''' the button.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            cmdMostrar.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If

            TextBox6.Text = Campo_numero_tablas
            Label13.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            If Label13.Text = "0" Then
                Label13.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down cycle focus through the four boxes in the order year, semester, from branch, to
    ''' branch, wrapping at both ends. Up from here goes to the to-branch box and Down to the
    ''' semester box; Handled keeps the arrow from reaching the text box.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Middle of the cycle: Up returns to the year box and Down goes on to the starting branch.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to the semester box and Down goes on to the ending branch.
    ''' </summary>
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Down from the last box wraps back to the year box.
    ''' </summary>
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' After the starting branch is validated, descripcion_rango receives the box and Label12 and
    ''' returns the text that Mensaje shows.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label12, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Same check for the ending branch, using Label13.
    ''' </summary>
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Checks the criteria before export and returns False at the first problem, after showing a
    ''' message and focusing the box to correct. The year is required. The branch range is optional
    ''' and is only compared when both ends are filled.
    ''' </summary>
    Public Function Validaciones() As Boolean
        'valida los campos obligatorios del informe

        If TextBox1.Text.Trim.Length = 0 Then
            Mensaje("Especifique el Año...")
            TextBox1.Focus()
            Return False
        End If
        ' The year is tested by appending it to a first-of-January prefix; text that does not form
        ' a valid date, such as letters, is rejected.
        If Not IsDate("01/01/" + TextBox1.Text) Then
            Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If
        ' Three-character years are rejected even when they pass the date check.
        If TextBox1.Text.Trim.Length = 3 Then
            Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If
        ' When both ends are numbers they are compared by value, so from 9 to 10 passes; compared
        ' as text, 9 would sort after 10 and be refused. Values that are not both numeric are
        ' compared as text.
        If TextBox5.Text.Trim.Length <> 0 And TextBox6.Text.Trim.Length <> 0 Then
            If IsNumeric(TextBox5.Text) And IsNumeric(TextBox6.Text) Then
                If Val(TextBox5.Text) > Val(TextBox6.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox6.Focus()
                    Return False
                End If
            Else
                ' In the text comparison focus goes to the starting box, whereas the numeric case
                ' focuses the ending box.
                If TextBox5.Text > TextBox6.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox5.Focus()
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds the branch-range filter into condiciones from the two branch boxes. Both filled gives
    ''' a lower and an upper bound, one filled gives a single bound, and both empty leaves
    ''' condiciones empty. The three tests exclude each other, so at most one fragment is appended.
    ''' For from 3 and to 7 the result is AND SS.NUMSUCURSAL &gt;='3' AND SS.NUMSUCURSAL &lt;='7'.
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciones = ""
        'codsuc
        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length > 0 Then
            ' Single quotes are doubled so a quote typed in a box stays inside the SQL string
            ' literal instead of ending it. Each fragment begins with AND, so it follows a
            ' condition already in the query.
            condiciones = condiciones + " AND SS.NUMSUCURSAL >='" + TextBox5.Text.Trim.Replace("'", "''") + "'" + " AND SS.NUMSUCURSAL <='" + TextBox6.Text.Trim.Replace("'", "''") + "'"
        End If
        ' Only the ending branch is filled: upper bound only.
        If TextBox5.Text.Trim.Length = 0 And TextBox6.Text.Trim.Length > 0 Then
            condiciones = condiciones + " AND SS.NUMSUCURSAL <='" + TextBox6.Text.Trim.Replace("'", "''") + "'"
        End If
        ' Only the starting branch is filled: lower bound only.
        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length = 0 Then
            condiciones = condiciones + " AND SS.NUMSUCURSAL >='" + TextBox5.Text.Trim.Replace("'", "''") + "'"
        End If
    End Sub

    ''' <summary>
    ''' Validation has to pass first. Condiciones is then rebuilt from the current boxes, so a
    ''' filter from an earlier run is never reused, and only then does the export run.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() = False Then
            Exit Sub
        End If
        Call ArmarCondicion()
        infRegistroEmpleado()
    End Sub
    Private Sub infRegistroEmpleado()
        Ver = New VerInformes
        InformeExcel()
    End Sub
    ''' <summary>
    ''' Asks for the target file first. A cancelled dialog leaves fileName empty, which shows a
    ''' message and skips both the query and Excel.
    ''' </summary>
    Private Sub InformeExcel()
        Dim fileName As String = ""
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            fileName = SaveFileDialog1.FileName

        End If
        If fileName = "" Then
            Mensaje("No ha Seleccionado directorio para exportar")
        Else
            Dim dsd As New DataSet
            Dim Siguiente As Integer = 0
            ' The query receives the year text, Siguiente as 0, Tipo and the branch filter built
            ' by ArmarCondicion.
            dsd = informe.infRegistroEmpleados(TextBox1.Text, Siguiente, Tipo, condiciones)
            CreaObjetoExcel(dsd, fileName)
        End If
    End Sub
    ''' <summary>
    ''' Writes the Detalle table of dsEx into the first sheet of a new Excel workbook, with header
    ''' titles in row 1 and one data row per record from row 2. It then shows Excel and saves to
    ''' fileName. Excel is driven through COM, so it has to be installed where this runs.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)

        Dim dtExcel As New DataTable
        Dim ObjetoExcel As Excel.Application
        Dim Libro As Excel.Workbook             ' creamos un libro de trabajo
        Dim Hoja As Excel.Worksheet            ' creamos una hoja de trabajo

        ' CreateObject starts an Excel process through COM; it is left running and visible once
        ' the method ends.
        ObjetoExcel = CreateObject("Excel.Application") ' Creamos el objeto Excel

        Libro = ObjetoExcel.Workbooks.Add()

        ' Excel collections are 1-based, so index 1 is the first sheet.
        Hoja = CType(Libro.Worksheets(1), Excel.Worksheet)

        Dim i As Long = 0
        ' Row counter, incremented before each record is written, so view index i lands on sheet
        ' row i + 2: the first record (i = 0) goes to row 2, under the headers.
        Dim iExcel As Long = 1 'Numero de la fila que representa los datos

        ' Sorting the DefaultView by Campo27 sets the row order in the sheet, since the loop reads
        ' through the view and not the table. The name is written Detalle here and detalle below;
        ' DataSet table lookup falls back to a case-insensitive match, so both reach the same
        ' table.
        dsEx.Tables("Detalle").DefaultView.Sort = "Campo27"
        Dim ua As String
        ' The header cells in row 1 are written inside this loop, so when Detalle has no rows the
        ' sheet is saved with neither headers nor data.
        For i = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            iExcel = iExcel + 1
            ' Each header column gets bold Arial 8, centring, wrapping and a fixed column width
            ' chosen per field.
            Hoja.Cells(1, 1) = "NROPATRONAL" 'cabeceras para el ejercicio
            Hoja.Cells(1, 1).Font.Bold = True
            Hoja.Cells(1, 1).Font.Name = "Arial"
            Hoja.Cells(1, 1).Font.Size = 8
            'UNIR  
            Hoja.Range("A1", "A1").MergeCells = True
            Hoja.Range("A1", "A1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("A1", "A1").WrapText = True
            Hoja.Range("A1", "A1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("A1", "A1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 1).ColumnWidth = 12


            Hoja.Cells(1, 2) = "DOCUMENTO"
            Hoja.Cells(1, 2).Font.Bold = True
            Hoja.Cells(1, 2).Font.Name = "Arial"
            Hoja.Cells(1, 2).Font.Size = 8

            Hoja.Range("B1", "B1").MergeCells = True
            Hoja.Range("B1", "B1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("B1", "B1").WrapText = True
            Hoja.Range("B1", "B1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("B1", "B1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 2).ColumnWidth = 10

            Hoja.Cells(1, 3) = "NOMBRE"
            Hoja.Cells(1, 3).Font.Bold = True
            Hoja.Cells(1, 3).Font.Name = "Arial"
            Hoja.Cells(1, 3).Font.Size = 8

            Hoja.Range("C1", "C1").MergeCells = True
            Hoja.Range("C1", "C1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("C1", "C1").WrapText = True
            Hoja.Range("C1", "C1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("C1", "C1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 3).ColumnWidth = 25


            Hoja.Cells(1, 4) = "APELLIDO" 'cabeceras para el ejercicio
            Hoja.Cells(1, 4).Font.Bold = True
            Hoja.Cells(1, 4).Font.Name = "Arial"
            Hoja.Cells(1, 4).Font.Size = 8
            'UNIR  
            Hoja.Range("D1", "D1").MergeCells = True
            Hoja.Range("D1", "D1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("D1", "D1").WrapText = True
            Hoja.Range("D1", "D1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("D1", "D1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 4).ColumnWidth = 25

            Hoja.Cells(1, 5) = "SEXO"
            Hoja.Cells(1, 5).Font.Bold = True
            Hoja.Cells(1, 5).Font.Name = "Arial"
            Hoja.Cells(1, 5).Font.Size = 8

            Hoja.Range("E1", "E1").MergeCells = True
            Hoja.Range("E1", "E1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("E1", "E1").WrapText = True
            Hoja.Range("E1", "E1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("E1", "E1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 5).ColumnWidth = 8

            Hoja.Cells(1, 6) = "ESTADOCIVIL" 'cabeceras para el ejercicio
            Hoja.Cells(1, 6).Font.Bold = True
            Hoja.Cells(1, 6).Font.Name = "Arial"
            Hoja.Cells(1, 6).Font.Size = 8
            'UNIR  
            Hoja.Range("F1", "F1").MergeCells = True
            Hoja.Range("F1", "F1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("F1", "F1").WrapText = True
            Hoja.Range("F1", "F1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("F1", "F1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 6).ColumnWidth = 12

            Hoja.Cells(1, 7) = "FECHANAC"
            Hoja.Cells(1, 7).Font.Bold = True
            Hoja.Cells(1, 7).Font.Name = "Arial"
            Hoja.Cells(1, 7).Font.Size = 8

            Hoja.Range("G1", "G1").MergeCells = True
            Hoja.Range("G1", "G1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("G1", "G1").WrapText = True
            Hoja.Range("G1", "G1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("G1", "G1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 7).ColumnWidth = 12

            Hoja.Cells(1, 8) = "NACIONALIDAD" 'cabeceras para el ejercicio
            Hoja.Cells(1, 8).Font.Bold = True
            Hoja.Cells(1, 8).Font.Name = "Arial"
            Hoja.Cells(1, 8).Font.Size = 8
            'UNIR  
            Hoja.Range("H1", "H1").MergeCells = True
            Hoja.Range("H1", "H1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("H1", "H1").WrapText = True
            Hoja.Range("H1", "H1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("H1", "H1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 8).ColumnWidth = 15

            Hoja.Cells(1, 9) = "DOMICILIO"
            Hoja.Cells(1, 9).Font.Bold = True
            Hoja.Cells(1, 9).Font.Name = "Arial"
            Hoja.Cells(1, 9).Font.Size = 8

            Hoja.Range("I1", "I1").MergeCells = True
            Hoja.Range("I1", "I1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("I1", "I1").WrapText = True
            Hoja.Range("I1", "I1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("I1", "I1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 9).ColumnWidth = 40


            Hoja.Cells(1, 10) = "FECHANACMENOR" 'cabeceras para el ejercicio
            Hoja.Cells(1, 10).Font.Bold = True
            Hoja.Cells(1, 10).Font.Name = "Arial"
            Hoja.Cells(1, 10).Font.Size = 8
            'UNIR  
            Hoja.Range("J1", "J1").MergeCells = True
            Hoja.Range("J1", "J1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("J1", "J1").WrapText = True
            Hoja.Range("J1", "J1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("J1", "J1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 10).ColumnWidth = 15

            Hoja.Cells(1, 11) = "HIJOSMENORES"
            Hoja.Cells(1, 11).Font.Bold = True
            Hoja.Cells(1, 11).Font.Name = "Arial"
            Hoja.Cells(1, 11).Font.Size = 8

            Hoja.Range("K1", "K1").MergeCells = True
            Hoja.Range("K1", "K1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("K6", "K1").WrapText = True
            Hoja.Range("K1", "K1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("K1", "K1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 11).ColumnWidth = 15

            Hoja.Cells(1, 12) = "CARGO" 'cabeceras para el ejercicio
            Hoja.Cells(1, 12).Font.Bold = True
            Hoja.Cells(1, 12).Font.Name = "Arial"
            Hoja.Cells(1, 12).Font.Size = 8
            'UNIR  
            Hoja.Range("L1", "L1").MergeCells = True
            Hoja.Range("L1", "L1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("L1", "L1").WrapText = True
            Hoja.Range("L1", "L1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("L1", "L1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 12).ColumnWidth = 20

            Hoja.Cells(1, 13) = "PROFESION"
            Hoja.Cells(1, 13).Font.Bold = True
            Hoja.Cells(1, 13).Font.Name = "Arial"
            Hoja.Cells(1, 13).Font.Size = 8

            Hoja.Range("M1", "M1").MergeCells = True
            Hoja.Range("M1", "M1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("M1", "M1").WrapText = True
            Hoja.Range("M1", "M1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("M1", "M1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 13).ColumnWidth = 20

            Hoja.Cells(1, 14) = "FECHAENTRADA"
            Hoja.Cells(1, 14).Font.Bold = True
            Hoja.Cells(1, 14).Font.Name = "Arial"
            Hoja.Cells(1, 14).Font.Size = 8

            Hoja.Range("N1", "N1").MergeCells = True
            Hoja.Range("N1", "N1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("N6", "N1").WrapText = True
            Hoja.Range("N1", "N1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("N1", "N1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 14).ColumnWidth = 14

            Hoja.Cells(1, 15) = "HORARIOTRABAJO" 'cabeceras para el ejercicio
            Hoja.Cells(1, 15).Font.Bold = True
            Hoja.Cells(1, 15).Font.Name = "Arial"
            Hoja.Cells(1, 15).Font.Size = 8
            'UNIR  
            Hoja.Range("O1", "O1").MergeCells = True
            Hoja.Range("O1", "O1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("O6", "O1").WrapText = True
            Hoja.Range("O1", "O1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("O1", "O1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 15).ColumnWidth = 15

            Hoja.Cells(1, 16) = "MENORESCAPA"
            Hoja.Cells(1, 16).Font.Bold = True
            Hoja.Cells(1, 16).Font.Name = "Arial"
            Hoja.Cells(1, 16).Font.Size = 8

            Hoja.Range("P1", "P1").MergeCells = True
            Hoja.Range("P1", "P1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("P1", "P1").WrapText = True
            Hoja.Range("P1", "P1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("P1", "P1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 16).ColumnWidth = 15

            Hoja.Cells(1, 17) = "MENORESESCOLAR"
            Hoja.Cells(1, 17).Font.Bold = True
            Hoja.Cells(1, 17).Font.Name = "Arial"
            Hoja.Cells(1, 17).Font.Size = 8

            Hoja.Range("Q1", "Q1").MergeCells = True
            Hoja.Range("Q1", "Q1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("Q1", "Q1").WrapText = True
            Hoja.Range("Q1", "Q1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("Q1", "Q1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 17).ColumnWidth = 15

            Hoja.Cells(1, 18) = "FECHASALIDA" 'cabeceras para el ejercicio
            Hoja.Cells(1, 18).Font.Bold = True
            Hoja.Cells(1, 18).Font.Name = "Arial"
            Hoja.Cells(1, 18).Font.Size = 8
            'UNIR  
            Hoja.Range("R1", "R1").MergeCells = True
            Hoja.Range("R1", "R1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("R1", "R1").WrapText = True
            Hoja.Range("R1", "R1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("R1", "R1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 18).ColumnWidth = 12

            Hoja.Cells(1, 19) = "MOTIVOSALIDA"
            Hoja.Cells(1, 19).Font.Bold = True
            Hoja.Cells(1, 19).Font.Name = "Arial"
            Hoja.Cells(1, 19).Font.Size = 8

            Hoja.Range("S1", "S1").MergeCells = True
            Hoja.Range("S1", "S1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("S1", "S1").WrapText = True
            Hoja.Range("S1", "S1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("S1", "S1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 19).ColumnWidth = 30

            Hoja.Cells(1, 20) = "ESTADO" 'cabeceras para el ejercicio
            Hoja.Cells(1, 20).Font.Bold = True
            Hoja.Cells(1, 20).Font.Name = "Arial"
            Hoja.Cells(1, 20).Font.Size = 8
            Hoja.Range("T1", "T1").MergeCells = True
            Hoja.Range("T1", "T1").MergeCells = True ' Unimos las  celdas por lo q decimos que es true
            Hoja.Range("T1", "T1").WrapText = True
            Hoja.Range("T1", "T1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Range("T1", "T1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter ' centrar
            Hoja.Cells(1, 20).ColumnWidth = 7

            ' Each data cell copies one source column into one sheet column in Calibri 8. The
            ' order does not follow the Campo numbering; for example, sheet column 1 takes Campo19
            ' and column 5 takes Campo10.
            Hoja.Cells(iExcel, 1) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo19")
            Hoja.Cells(iExcel, 1).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 1).Font.Size = 8

            Hoja.Cells(iExcel, 2) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo1")
            Hoja.Cells(iExcel, 2).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 2).Font.Size = 8

            Hoja.Cells(iExcel, 3) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo2")
            Hoja.Cells(iExcel, 3).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 3).Font.Size = 8

            Hoja.Cells(iExcel, 4) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo3")
            Hoja.Cells(iExcel, 4).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 4).Font.Size = 8

            Hoja.Cells(iExcel, 5) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo10")
            Hoja.Cells(iExcel, 5).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 5).Font.Size = 8

            Hoja.Cells(iExcel, 6) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo5")
            Hoja.Cells(iExcel, 6).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 6).Font.Size = 8

            Hoja.Cells(iExcel, 7) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo17")
            Hoja.Cells(iExcel, 7).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 7).Font.Size = 8
            Hoja.Range("N" & iExcel.ToString, "N" & iExcel.ToString).NumberFormat = "yyyy-mm-dd"
            ' The whole of column 7 is formatted as year-month-day, so every value in it shows in
            ' that pattern whatever its row.
            Hoja.Cells(iExcel, 7).EntireColumn.NumberFormat = "yyyy-mm-dd"

            Hoja.Cells(iExcel, 8) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo7")
            Hoja.Cells(iExcel, 8).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 8).Font.Size = 8

            Hoja.Cells(iExcel, 9) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo4")
            Hoja.Cells(iExcel, 9).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 9).Font.Size = 8

            Hoja.Cells(iExcel, 10) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo6")
            Hoja.Cells(iExcel, 10).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 10).Font.Size = 8

            ' Column 11 comes from Numero3, the one field here not named Campo.
            Hoja.Cells(iExcel, 11) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Numero3")
            Hoja.Cells(iExcel, 11).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 11).Font.Size = 8

            Hoja.Cells(iExcel, 12) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo12")
            Hoja.Cells(iExcel, 12).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 12).Font.Size = 8

            Hoja.Cells(iExcel, 13) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo11")
            Hoja.Cells(iExcel, 13).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 13).Font.Size = 8

            Hoja.Cells(iExcel, 14) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo15")
            Hoja.Cells(iExcel, 14).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 14).Font.Size = 8
            Hoja.Range("N" & iExcel.ToString, "N" & iExcel.ToString).NumberFormat = "yyyy-mm-dd"
            ' Column 14 gets the same whole-column year-month-day format.
            Hoja.Cells(iExcel, 14).EntireColumn.NumberFormat = "yyyy-mm-dd"

            Hoja.Cells(iExcel, 15) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo9")
            Hoja.Cells(iExcel, 15).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 15).Font.Size = 8

            Hoja.Cells(iExcel, 16) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo8")
            Hoja.Cells(iExcel, 16).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 16).Font.Size = 8

            Hoja.Cells(iExcel, 17) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo8")
            Hoja.Cells(iExcel, 17).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 17).Font.Size = 8

            Hoja.Cells(iExcel, 18) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo13")
            Hoja.Cells(iExcel, 18).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 18).Font.Size = 8
            Hoja.Range("N" & iExcel.ToString, "N" & iExcel.ToString).NumberFormat = "yyyy-mm-dd"
            Hoja.Cells(iExcel, 18).EntireColumn.NumberFormat = " yyyy-mm-dd"

            Hoja.Cells(iExcel, 19) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo14")
            Hoja.Cells(iExcel, 19).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 19).Font.Size = 8

            Hoja.Cells(iExcel, 20) = dsEx.Tables("detalle").DefaultView.Item(i).Item("Campo21")
            Hoja.Cells(iExcel, 20).Font.Name = "Calibri"
            Hoja.Cells(iExcel, 20).Font.Size = 8
        Next

        ' Excel is made visible before saving, so the user sees the workbook open once the export
        ' finishes.
        ObjetoExcel.Application.Visible = True                         ' Hace visible el objeto Excel
        ' SaveAs on the sheet saves its workbook under the name chosen in the dialog.
        Hoja.SaveAs(fileName)

    End Sub

    ''' <summary>
    ''' A right-click on the Mostrar button picks the report type before the export is run. An
    ''' answer of 2 sets Tipo to 1, and any other answer, including the empty one from Cancel, sets
    ''' 0. The value stays until the next right-click.
    ''' </summary>
    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" + vbCrLf + "1 Anual" + vbCrLf + "2 SemestraL")
            If respuesta = "2" Then
                Tipo = 1
            Else
                Tipo = 0
            End If
        End If
    End Sub
End Class
