' Collects a year, a branch, an employee-number range and two more text fields, then exports a
' one-sheet Excel workbook of company and contact data. On load it wires events, clears the
' inputs, sets captions and restores window state and gradient colours from ElriVo.xml; on closing
' it writes them back to the same file. Mostrar runs Validaciones, then ArmarCondicion writes the
' SQL filter fragment into the shared field condiciones, then infSueldosJornalesSemestrales picks
' the decimal count and InformeExcel asks for a file, fetches a DataSet and hands it to
' CreaObjetoExcel. Enter and the arrow keys move focus through the text boxes in a fixed ring, and
' "*" fills a value or opens a lookup.
Imports System, System.IO, System.Data, System.Drawing
Imports LaMarvin.Windows.Forms
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop
Public Class RegistroEmpresaExcel
    Inherits System.Windows.Forms.Form
    Dim i As Integer
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Filter fragment rebuilt by ArmarCondicion on every Mostrar and read by InformeExcel; empty
    ''' when no employee bound is given.
    ''' </summary>
    Private condiciones As String = ""
    ''' <summary>
    ''' Set by infSueldosJornalesSemestrales just before the export, either 0 or the global
    ''' CANDECIMALESIMPORTE, and passed through to the data query.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' Set by a right-click on Mostrar: 1 when the user types "2", otherwise 0.
    ''' </summary>
    Dim Tipo As Integer = 0

#Region " Efecto de colores en el fondo del Formulario "
    ''' <summary>
    ''' Keeps the colour names in Color1 and Color2 and repaints the gradient.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString()
        Color2 = BottomRightColor.Color.Name.ToString()
    End Sub
    ''' <summary>
    ''' Paints the whole client area as a diagonal gradient between the two colour pickers. The
    ''' empty Catch swallows brush creation failures, such as the ArgumentException
    ''' LinearGradientBrush raises for a zero-width or zero-height client rectangle when the form is
    ''' minimized. Finally disposes the brush on both paths.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Brush As Brush = Nothing
        Try
            Brush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(Brush, Me.ClientRectangle)
        Catch
        Finally
            If Brush IsNot Nothing Then Brush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' A full repaint on resize makes the gradient get recomputed for the new client rectangle.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Restores window state and gradient colours from ElriVo.xml beside the executing assembly.
    ''' Under configuration/Usuario, the key equal to the form name holds "1" for maximized,
    ''' anything else for normal; keys ending in Color1 and Color2 hold names for ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Ensamblado As Reflection.Assembly
        Ensamblado = Reflection.Assembly.GetExecutingAssembly
        Dim Ruta = Ensamblado.Location
        Dim directorio = System.IO.Path.GetDirectoryName(ruta)
        Dim fileInfo As New FileInfo(directorio + "\ElriVo.xml")
        Dim doc As New Xml.XmlDocument
        ' Load throws if ElriVo.xml is missing or malformed; since Configuraciones runs from
        ' _Load, the exception leaves the Load handler.
        doc.Load(fileInfo.FullName)
        Dim nodo As Xml.XmlNode
        ' Both elements must exist; if either is missing the indexer returns Nothing and the loop
        ' throws. Each "add" node must also carry key and value attributes, or the .Value reads
        ' below throw.
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
#End Region
    ''' <summary>
    ''' Mirrors Configuraciones: it only overwrites values of "add" nodes that already exist, so a
    ''' key absent from the file is never created and that setting is not persisted. Minimized
    ''' counts as not maximized and is saved as "0".
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Ensamblado As Reflection.Assembly
        Ensamblado = Reflection.Assembly.GetExecutingAssembly
        Dim Ruta = Ensamblado.Location
        Dim directorio = System.IO.Path.GetDirectoryName(ruta)
        Dim fileInfo As New FileInfo(directorio + "\ElriVo.xml")
        Dim doc As New Xml.XmlDocument
        doc.Load(fileInfo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saving rewrites the whole document in place, including the nodes for other forms that
        ' were left unchanged.
        doc.Save(fileInfo.FullName)
    End Sub

    ''' <summary>
    ''' Closes the form on Escape (ASCII 27). Texto attaches it to the form's KeyPress event.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Clears the criteria and the two branch description labels, then focuses the year.
    ''' TextBox9.Tag and TextBox10.Tag, which hold branch keys, are not reset here.
    ''' </summary>
    Private Sub Limpiar()

        TextBox1.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        Label22.Text = ""
        Label21.Text = ""
        TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Label8 and Label9 are assigned twice; the second captions, "Nombre y Apellido" and
    ''' "Teléfono", are the ones that remain.
    ''' </summary>
    Private Sub Texto()


        Label1.Text = "Año"
        Label8.Text = "Desde Empleado"
        Label9.Text = "Hasta Empleado"
        Label20.Text = "Desde Sucursal"
        Label19.Text = "Hasta Sucursal"


        Label8.Text = "Nombre y Apellido"
        Label9.Text = "Teléfono"
        Label2.Text = "Celular"
        Label3.Text = "E-mail"

        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"

        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir


    End Sub
    ''' <summary>
    ''' Configuraciones runs last, after the controls are wired, cleared and captioned. An error
    ''' reading the XML stops the rest of the Load handler.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' The order matters: Validaciones also copies TextBox9 into TextBox10, and ArmarCondicion must
    ''' fill condiciones before InformeExcel reads it.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() = True Then
            ArmarCondicion()
            infSueldosJornalesSemestrales()
        End If
    End Sub

    ''' <summary>
    ''' Lets only digits, "*", Enter and Backspace through. Any other key gives InStr 0, so KeyAscii
    ''' becomes 0 and the key is swallowed; for example "a" is never typed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim texto1 As Object
        texto1 = "0123456789*" & Chr(13) & Chr(8)
        If InStr(texto1, e.KeyChar) = 0 Then
            KeyAscii = 0
        End If

        Select Case KeyAscii
            Case 13
                TextBox9.Focus()
            ' "*" puts the current year in the box and is marked handled so the asterisk itself is
            ' not inserted.
            Case 42
                TextBox1.Text = Now.Year()
                Mensaje("Año Actual")
                e.Handled = True
        End Select
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to TextBox10; "*" opens the branch lookup, which returns its choice through the
    ''' globals Campo_clave_tablas (key) and Campo_numero_tablas (visible number).
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case KeyAscii
            Case 13
                TextBox10.Focus()
            Case 42
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", _
              "", "", "", "", "", "", "", "", "")
                ' A key whose Val is 0, including an empty string, leaves the box and label
                ' untouched.
                If Val(Campo_clave_tablas) = 0 Then
                    e.Handled = True
                    Exit Sub
                End If
                ' The key is kept in Tag and the number in Text; InformeExcel sends TextBox9.Tag,
                ' not the text, to the query.
                TextBox9.Tag = Campo_clave_tablas
                TextBox9.Text = Campo_numero_tablas
                Label22.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
                ' A description of "0" from Descripcion_Tabla is shown as an empty label.
                If Label22.Text = "0" Then
                    Label22.Text = ""
                End If
                e.Handled = True
        End Select
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same lookup as TextBox9 for the upper branch, writing Tag, Text and Label21. Its Validated
    ''' handler then copies TextBox9 over the text and label.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case KeyAscii
            Case 13
                TextBox3.Focus()
            Case 42
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", _
              "", "", "", "", "", "", "", "", "")
                If Val(Campo_clave_tablas) = 0 Then
                    e.Handled = True
                    Exit Sub
                End If
                TextBox10.Tag = Campo_clave_tablas
                TextBox10.Text = Campo_numero_tablas
                Label21.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
                If Label21.Text = "0" Then
                    Label21.Text = ""
                End If
                e.Handled = True
        End Select
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' "*" opens the employee lookup with name, document and IPS number as extra columns.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case KeyAscii
            Case 13
                TextBox4.Focus()
            Case 42
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", _
              "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Val(Campo_clave_tablas) = 0 Then
                    e.Handled = True
                    Exit Sub
                End If
                ' The box receives the employee number, a space, then the trimmed surname and name
                ' joined by a space.
                TextBox3.Text = Campo_numero_tablas + " " + funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                e.Handled = True
        End Select
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to TextBox5; no key filtering is done here.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case KeyAscii
            Case 13
                TextBox5.Focus()
        End Select
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The Up and Down handlers form one ring: TextBox1, 9, 10, 3, 4, 5, 6 and back to TextBox1, so
    ''' Up here wraps to TextBox6.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down

                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down

                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down

                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down

                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down

                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down

                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' The validation helper's return value is shown through Mensaje. Then the branch number and
    ''' description are copied into the upper branch, so choosing a lower branch fills both.
    ''' </summary>
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox9, Label22, _
        "CODSUCURSAL", "SUCURSAL", "RTRIM(DESSUCURSAL)", "NUMSUCURSAL", EmpCodigo, 0))

        TextBox10.Text = TextBox9.Text
        Label21.Text = Label22.Text
    End Sub
    ''' <summary>
    ''' After validation, text and label are reset from TextBox9 and Label22, so the upper branch
    ''' always ends equal to the lower one. Tag is not copied.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox10, Label21, _
        "CODSUCURSAL", "SUCURSAL", "RTRIM(DESSUCURSAL)", "NUMSUCURSAL", EmpCodigo, 0))

        TextBox10.Text = TextBox9.Text
        Label21.Text = Label22.Text
    End Sub
    ''' <summary>
    ''' Returns False after showing a message and focusing the offending box; True only when a year
    ''' and a lower branch are present.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If TextBox1.Text.Trim.Length() = 0 Then
            Mensaje("Especifique el Año...")
            TextBox1.Focus()
            Return False
        End If
        ' "01/01/" reads the same day in day-first and month-first cultures. Text that cannot form
        ' a date gives the message.
        If Not IsDate("01/01/" + TextBox1.Text) Then
            Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If
        ' A three-character year can still form a date, so it is rejected separately; one-, two-
        ' and four-character entries pass when IsDate accepts them.
        If TextBox1.Text.Trim.Length() = 3 Then
            Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If


        ' Only the lower branch is required. The upper one is then forced to match it.
        If TextBox9.Text = "" Then
            Mensaje("Ingrese la Sucursal")
            TextBox9.Focus()
            Return False
        End If
        If TextBox9.Text <> TextBox10.Text Then
            TextBox10.Text = TextBox9.Text
        End If

        Return True

    End Function
    ''' <summary>
    ''' Each clause starts with " AND ", so the result only fits when added after an existing
    ''' condition. Quotes are doubled before quoting. Example: TextBox3 "10" and TextBox4 empty give
    ''' " AND E.NUMEMPLEADO &gt;='10'"; both empty give "".
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciones = ""
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones = condiciones + " AND E.NUMEMPLEADO >='" + TextBox3.Text.Trim.Replace("'", "''") + "' AND E.NUMEMPLEADO <='" + TextBox4.Text.Trim.Replace("'", "''") + "'"
        End If
        If TextBox3.Text.Trim.Length = 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones = condiciones + " AND E.NUMEMPLEADO <='" + TextBox4.Text.Trim.Replace("'", "''") + "'"
        End If
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length = 0 Then
            condiciones = condiciones + " AND E.NUMEMPLEADO >='" + TextBox3.Text.Trim.Replace("'", "''") + "'"
        End If
    End Sub

    ''' <summary>
    ''' Ver is set to a new VerInformes first. A DECIMALES value of 0 for MONEDA1 gives 0 decimals;
    ''' any other value uses the global CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub infSueldosJornalesSemestrales()
        Ver = New VerInformes
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        InformeExcel()
    End Sub

    ''' <summary>
    ''' A cancelled save dialog leaves fileName empty, which shows a message and skips the query and
    ''' export.
    ''' </summary>
    Private Sub InformeExcel()
        Dim fileName As String = ""
        If dlExportar.ShowDialog() = DialogResult.OK Then
            fileName = dlExportar.FileName
        End If
        If fileName = "" Then
            Mensaje("No ha Seleccionado directorio para exportar")
        Else
            Dim ds As New DataSet
            Dim i As Integer = 0

            ' The amount globals, canDecimales, the year, the branch key in TextBox9.Tag, the
            ' company code and the four free text fields all go to the query in this order.
            ds = informe.InfDatosdelaEmpresAexcel(condiciones, SUELDO, IPS, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, _
                                                  VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, _
                                                  DIASLABORALES, REPOSO, HORASEXTRAS30, AGUINALDOPROPORCIONAL, VACACIONESPROPORCIONALES, canDecimales, _
                                                  TextBox1.Text, TextBox9.Tag, EmpCodigo, TextBox3.Text, TextBox4.Text, TextBox5.Text, TextBox6.Text)

            CreaObjetoExcel(ds, fileName)

        End If
    End Sub


    ''' <summary>
    ''' Writes labels in column B, rows 4 to 17, and values in column C from the first row of the
    ''' DefaultView of table "detalle". The table must exist and have at least one row, or the first
    ''' read in the Try throws. Any error inside the Try makes Excel quit without prompts and is
    ''' rethrown.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)

        Dim Tabla As New DataTable()
        Dim ObjetoXLS As Excel.Application
        Dim Libro As Excel.Workbook
        Dim Hoja As Excel.Worksheet
        Dim registro As Long = 0
        '***************************************
        'Abrimos la aplicacion de Excel para exportar la información
        '***************************************


        ObjetoXLS = New Excel.Application
        Try

        'Declaramos: Objeto para libro , objeto para las hojas

        Libro = ObjetoXLS.Workbooks.Add()
        Hoja = CType(Libro.Worksheets(1), Excel.Worksheet)

        '***************************************
        'Exportamos información
        '***************************************

        Dim n As Integer = 4

        ' Row 4 is a section title merged across B4:C4 and centred, as is row 13 further down.
        Hoja.Cells(4, 2) = "Datos de la Empresa"
        Hoja.Cells(4, 2).Font.Bold = True
        Hoja.Cells(4, 2).Font.Size = 11
        Hoja.Cells(4, 2).Font.Name = "Arial"

        Hoja.Range("B4", "C4").MergeCells = True
        Hoja.Range("B4", "B4").MergeCells = True
        Hoja.Range("B4", "C4").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Hoja.Range("B4", "B4").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter


        Hoja.Cells(5, 2) = "Nombre de la Empresa"
        Hoja.Cells(5, 2).Font.Bold = True
        Hoja.Cells(5, 2).Font.Name = "Arial"
        Hoja.Cells(5, 2).Font.Size = 11
        Hoja.Range("B5", "B5").MergeCells = True
        Hoja.Range("B5", "B5").MergeCells = True
        Hoja.Range("B5", "B5").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        ' Setting the width on one cell sizes the whole column, so columns B and C get 34 and 38
        ' for every row.
        Hoja.Cells(5, 2).ColumnWidth = 34
        Hoja.Cells(5, 3).ColumnWidth = 38


        Hoja.Cells(6, 2) = "Nro Patronal MJT"
        Hoja.Cells(6, 2).Font.Bold = True
        Hoja.Cells(6, 2).Font.Name = "Arial"
        Hoja.Cells(6, 2).Font.Size = 11
        Hoja.Range("B6", "B6").MergeCells = True
        Hoja.Range("B6", "B6").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Hoja.Cells(7, 2) = "Nro Patronal IPS"
        Hoja.Cells(7, 2).Font.Bold = True
        Hoja.Cells(7, 2).Font.Name = "Arial"
        Hoja.Cells(7, 2).Font.Size = 11
        Hoja.Range("B7", "B7").MergeCells = True
        Hoja.Range("B7", "B7").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Hoja.Cells(8, 2) = "RUC"
        Hoja.Cells(8, 2).Font.Bold = True
        Hoja.Cells(8, 2).Font.Name = "Arial"
        Hoja.Cells(8, 2).Font.Size = 11
        Hoja.Range("B8", "B8").MergeCells = True
        Hoja.Range("B8", "B8").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Hoja.Cells(9, 2) = "Departamento"
        Hoja.Cells(9, 2).Font.Bold = True
        Hoja.Cells(9, 2).Font.Name = "Arial"
        Hoja.Cells(9, 2).Font.Size = 11
        Hoja.Range("B9", "B9").MergeCells = True
        Hoja.Range("B9", "B9").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Hoja.Cells(10, 2) = "Localidad"
        Hoja.Cells(10, 2).Font.Bold = True
        Hoja.Cells(10, 2).Font.Name = "Arial"
        Hoja.Cells(10, 2).Font.Size = 11
        Hoja.Range("B10", "B10").MergeCells = True
        Hoja.Range("B10", "B10").MergeCells = True
        Hoja.Range("B10", "B10").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


        Hoja.Cells(11, 2) = "Direccion"
        Hoja.Cells(11, 2).Font.Bold = True
        Hoja.Cells(11, 2).Font.Name = "Arial"
        Hoja.Cells(11, 2).Font.Size = 11
        Hoja.Range("B11", "B11").MergeCells = True
        Hoja.Range("B11", "B11").MergeCells = True
        Hoja.Range("B11", "B11").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


        Hoja.Cells(12, 2) = "Teléfono de la Empresa"
        Hoja.Cells(12, 2).Font.Bold = True
        Hoja.Cells(12, 2).Font.Name = "Arial"
        Hoja.Cells(12, 2).Font.Size = 11
        Hoja.Range("B12", "B12").MergeCells = True
        Hoja.Range("B12", "B12").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Hoja.Cells(13, 2) = "Persona a Contactar"
        Hoja.Cells(13, 2).Font.Bold = True
        Hoja.Cells(13, 2).Font.Name = "Arial"
        Hoja.Cells(13, 2).Font.Size = 11
        Hoja.Range("B13", "C13").MergeCells = True
        Hoja.Range("B13", "B13").MergeCells = True
        Hoja.Range("B13", "C13").WrapText = True
        Hoja.Range("B13", "C13").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Hoja.Range("B13", "B13").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter

        Hoja.Cells(14, 2) = "Nombre y Apellido"
        Hoja.Cells(14, 2).Font.Bold = True
        Hoja.Cells(14, 2).Font.Name = "Arial"
        Hoja.Cells(14, 2).Font.Size = 11
        Hoja.Range("B14", "B14").MergeCells = True
        Hoja.Range("B14", "B14").MergeCells = True
        Hoja.Range("B14", "B14").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Hoja.Cells(15, 2) = "Teléfono"
        Hoja.Cells(15, 2).Font.Bold = True
        Hoja.Cells(15, 2).Font.Name = "Arial"
        Hoja.Cells(15, 2).Font.Size = 11
        Hoja.Range("B15", "B15").MergeCells = True
        Hoja.Range("B15", "B15").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Hoja.Cells(16, 2) = "Celular"
        Hoja.Cells(16, 2).Font.Bold = True
        Hoja.Cells(16, 2).Font.Name = "Arial"
        Hoja.Cells(16, 2).Font.Size = 11
        Hoja.Range("B16", "B16").MergeCells = True
        Hoja.Range("B16", "B16").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Hoja.Cells(17, 2) = "E-mail"
        Hoja.Cells(17, 2).Font.Bold = True
        Hoja.Cells(17, 2).Font.Name = "Arial"
        Hoja.Cells(17, 2).Font.Size = 11
        Hoja.Range("B17", "B17").MergeCells = True
        Hoja.Range("B17", "B17").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft



        ' Field mapping: Campo3 name, Campo6 MJT number, Campo5 IPS number, Campo4 RUC, Campo7 to
        ' Campo9 locality, address and phone, Campo10 to Campo13 the contact person's details.
        Hoja.Cells(5, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo3")
        Hoja.Cells(5, 3).Font.Name = "Arial"
        Hoja.Cells(5, 3).Font.Size = 8


        Hoja.Cells(6, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo6")
        Hoja.Cells(6, 3).Font.Name = "Arial"
        Hoja.Cells(6, 3).Font.Size = 8
        ' The "@" format marks the cell as text.
        Hoja.Cells(6, 3).NumberFormat = "@"

        Hoja.Cells(7, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo5")
        Hoja.Cells(7, 3).Font.Name = "Arial"
        Hoja.Cells(7, 3).Font.Size = 8
        Hoja.Cells(7, 3).NumberFormat = "@"

        Hoja.Cells(8, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo4")
        Hoja.Cells(8, 3).Font.Name = "Arial"
        Hoja.Cells(8, 3).Font.Size = 8
        Hoja.Cells(8, 3).NumberFormat = "@"

        ' The department cell is always the fixed text "CENTRAL"; nothing is read from the data
        ' for it.
        Hoja.Cells(9, 3) = "CENTRAL"
        Hoja.Cells(9, 3).Font.Name = "Arial"
        Hoja.Cells(9, 3).Font.Size = 8

        Hoja.Cells(10, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo7")
        Hoja.Cells(10, 3).Font.Name = "Arial"
        Hoja.Cells(10, 3).Font.Size = 8

        Hoja.Cells(11, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo8")
        Hoja.Cells(11, 3).Font.Name = "Arial"
        Hoja.Cells(11, 3).Font.Size = 8

        Hoja.Cells(12, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo9")
        Hoja.Cells(12, 3).Font.Name = "Arial"
        Hoja.Cells(12, 3).Font.Size = 8


        Hoja.Cells(14, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo10")
        Hoja.Cells(14, 3).Font.Name = "Arial"
        Hoja.Cells(14, 3).Font.Size = 8

        Hoja.Cells(15, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo11")
        Hoja.Cells(15, 3).Font.Name = "Arial"
        Hoja.Cells(15, 3).Font.Size = 8

        Hoja.Cells(16, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo12")
        Hoja.Cells(16, 3).Font.Name = "Arial"
        Hoja.Cells(16, 3).Font.Size = 8
        Hoja.Cells(16, 3).NumberFormat = "@"

        Hoja.Cells(17, 3) = dsEx.Tables("detalle").DefaultView(registro).Item("Campo13")
        Hoja.Cells(17, 3).Font.Name = "Arial"
        Hoja.Cells(17, 3).Font.Size = 8
        Catch
            ObjetoXLS.DisplayAlerts = False
            ObjetoXLS.Quit()
            Throw
        End Try

        ' Excel is shown and left running; once the sheet is filled this method never calls Quit,
        ' so closing it is left to the user.
        ObjetoXLS.Application.Visible = True
        ' SaveAs runs outside the Try, so a failure here leaves Excel open and visible.
        Hoja.SaveAs(fileName)

    End Sub

    ''' <summary>
    ''' A right-click asks for the report type; "2" sets Tipo to 1, and anything else, including an
    ''' empty reply, sets 0. Right-clicking does not raise Click, so no report is produced.
    ''' </summary>
    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        Dim TipoInforme As String
        If e.Button = Windows.Forms.MouseButtons.Right Then
            TipoInforme = InputBox("Ingrese el tipo de reporte" + vbCrLf + "1 Anual" + vbCrLf + "2 Semestral")
            If TipoInforme = "2" Then
                Me.Tipo = 1
            Else
                Me.Tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to TextBox6; no key filtering is done here.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case KeyAscii
            Case 13
                TextBox6.Focus()
        End Select
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Enter moves focus to the Mostrar button, ending the field chain without running the report.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Select Case KeyAscii
            Case 13
                cmdMostrar.Focus()
        End Select
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub
End Class
