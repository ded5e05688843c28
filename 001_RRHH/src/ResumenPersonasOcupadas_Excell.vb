' Collects a year, a semester and a branch number, checks them, then fetches a summary dataset for
' the branch and year and writes it row by row into a new Excel workbook saved at a path picked in
' a save dialog. On load the form wires events, clears the inputs, sets captions, fills the
' employer-number combo from a branch query, and then applies window state and gradient colors
' read from an XML file beside the executable. Closing the form writes those same settings back to
' that file. Key handlers move focus among the three text boxes, and '*' fills a default value or
' opens a branch search. The branch code stored in TextBox9.Tag when the box is validated is what
' the export passes to the report query.
Imports Reportes
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Public Class ResumenPersonasOcupadas_Excell
    Inherits System.Windows.Forms.Form
    Dim i As Int32
    Dim Color1 As String
    Dim Color2 As String
    Dim condiciones As String = ""
    Dim canDecimales As Integer
    Dim Tipo As Integer = 0
    ''' <summary>
    ''' CargarCombo uses this to fetch the branch and employer-number rows that feed FlatComboBox1.
    ''' </summary>
    Dim SentEmpleado As New SentEmpleado.Empleado
    ''' <summary>
    ''' Starts as an empty table named PATRONAL; CargarCombo replaces the instance with whatever the
    ''' query returns.
    ''' </summary>
    Dim dt As New DataTable("PATRONAL")


#Region "COLORES"
    'Colores
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' When the color of one of the ColorPickers changes, repaint the form's background.
        Me.Refresh()
        ' Color names of the last change are kept here.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Paint a linear gradient background using the two colors that the user selected.
        Dim gradientBrush As Drawing.Brush = Nothing
        Try
            ' ForwardDiagonal blends from the top-left corner to the bottom-right, which matches
            ' the names of the two pickers.
            gradientBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(gradientBrush, Me.ClientRectangle)
        Catch
        Finally
            ' Runs whether or not painting succeeded. The empty Catch above swallows failures such
            ' as an empty client rectangle after minimizing, so the paint call itself never
            ' throws.
            If Not gradientBrush Is Nothing Then gradientBrush.Dispose()
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient is sized to ClientRectangle, so the whole background must be repainted
        ' whenever the size changes.
        Me.Refresh()
    End Sub
#End Region


    'Lee las configuraciones del archivo XML
    Private Sub Configuraciones()
        ' The settings file is looked up in the folder of the running assembly. If the file or its
        ' configuration/Usuario element is missing, this method throws and nothing here catches
        ' it.
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim ubicacionAssembly As String = ensamblado.Location
        Dim directorio As String = Path.GetDirectoryName(ubicacionAssembly)
        Dim archivo As New FileInfo(directorio + "\ElriVo.xml")

        Dim doc As New XmlDocument

        doc.Load(archivo.FullName)

        Dim nodo As XmlNode
        ' Each add element under Usuario is a key/value pair. For a form whose Name is F, only the
        ' keys F, FColor1 and FColor2 are read; every other key is ignored.
        For Each nodo In doc("configuration")("Usuario")
            ' Every add element must carry both key and value attributes; GetNamedItem returns
            ' Nothing for a missing one, and reading .Value then throws.
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only the exact string "1" maximizes the window; "0" or any other value gives
                    ' Normal.
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then

                    ' The stored string is whatever _Closing wrote from Color.Name: a known color
                    ' name, or a hex ARGB string for custom colors.
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then

                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next


    End Sub

    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Mirrors Configuraciones but writes instead of reads. Only keys already present in the
        ' file are updated, so a setting whose key is absent is never saved.
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim ubicacionAssembly As String = ensamblado.Location
        Dim directorio As String = Path.GetDirectoryName(ubicacionAssembly)
        Dim archivo As New FileInfo(directorio + "\ElriVo.xml")

        Dim doc As New XmlDocument

        doc.Load(archivo.FullName)

        Dim nodo As XmlNode
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        ' Minimized is stored as "0", so a form closed while minimized reopens as
                        ' Normal.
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
        ' Overwrites the file in place, which needs write access to the executable's folder.
        doc.Save(archivo.FullName)
    End Sub
    'Ocultar ventana
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' Texto attaches this handler to the form's KeyPress; code 27 is Escape.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    'Limpiar los controles
    Private Sub Limpiar()
        ' TextBox9.Tag is not cleared here, so it keeps the last validated branch code until
        ' TextBox9 is validated again.
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox9.Text = ""
        Label22.Text = ""
        TextBox1.Focus()
    End Sub
    'Textos 
    Private Sub Texto()
        Label1.Text = "Año"
        Label16.Text = "Semestre (1) (2)"
        Label20.Text = "Sucursal"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        Label45.Text = "Número Patronal"

        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")



        ' The DataSource must be removed first, because Items cannot be modified on a bound
        ' ComboBox.
        FlatComboBox1.DataSource = Nothing
        FlatComboBox1.Items.Clear()
        CargarCombo()


        ' Texto runs once from _Load, so this handler is attached only once.
        AddHandler KeyPress, AddressOf Salir
        TextBox1.Focus()
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' The order matters: captions and the combo are set before Configuraciones, so stored
        ' window state and colors override designer defaults.
        AsignarEventos(Me)

        Limpiar()
        Me.Texto()

        Configuraciones()
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Only digits, '*', Enter (13) and Backspace (8) pass. Any other character is mapped to 0
        ' and swallowed below; typing 'a', for example, gives InStr 0, so the key becomes 0 and is
        ' marked Handled.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim cad As Object
        cad = "0123456789*" & Chr(13) & Chr(8)
        If InStr(cad, e.KeyChar) = 0 Then
            KeyAscii = 0
        End If

        ' Enter moves to the semester box and is not marked handled.
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        If KeyAscii = 42 Then
            ' '*' writes the current year and swallows the asterisk itself.
            TextBox1.Text = Now.Year
            Mensaje("Año Actual")
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim cad As Object
        ' Only '1', '2', '*', Enter and Backspace are accepted, which keeps the semester to a
        ' single digit of 1 or 2.
        cad = "12*" & Chr(13) & Chr(8)
        If InStr(cad, e.KeyChar) = 0 Then
            KeyAscii = 0
        End If

        If KeyAscii = 13 Then
            TextBox9.Focus()
        End If
        If KeyAscii = 42 Then
            ' Months 7–12 give semester 2 and months 1–6 give 1; a key press in June yields 1, one
            ' in July yields 2.
            If Now.Month > 6 Then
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

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        ' Unlike the other two boxes, this one has no character filter, so any typed key stays in
        ' the text.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            cmdMostrar.Focus()
        End If
        If KeyAscii = 42 Then

            ' '*' opens a branch search. The chosen key and number come back through
            ' Campo_clave_tablas and Campo_numero_tablas.
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            ' A key that evaluates to 0 leaves the box unchanged and swallows the asterisk; Val
            ' also returns 0 for text that is not numeric.
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox9.Text = Campo_numero_tablas

            ' The description is looked up by the branch code, not the number; a result of "0" is
            ' treated as no description and blanked below.
            Label22.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)

            If Label22.Text = "0" Then
                Label22.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' Up and Down cycle focus through TextBox1, TextBox2 and TextBox9 with wraparound, so Down
        ' from TextBox9 returns to TextBox1 and Up from TextBox1 goes to TextBox9.
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub


    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Validated fires when focus leaves the box, including a click on cmdMostrar, so the Tag is
    ''' refreshed before the click handler reads it.
    ''' </summary>
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))

        ' Converts the typed branch number into its CODSUCURSAL; this Tag value is the branch code
        ' sent to the report query.
        TextBox9.Tag = funcion.Descripcion_Tabla("CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", TextBox9.Text, EmpCodigo)
    End Sub


#Region "METODOS"

    Private Sub CargarCombo()
        ' When the query returns no rows, the combo stays unbound with no items, and the export
        ' then receives an empty employer number from FlatComboBox1.Text.
        dt.Rows.Clear()
        dt = SentEmpleado.SucursalPatronal(Principal.EmpCodigo, 1)
        If dt.Rows.Count > 0 Then
            FlatComboBox1.DataSource = dt
            ' The user sees the employer number, while SelectedValue holds the branch code.
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"
        End If

    End Sub


#End Region


    Function Validaciones() As Boolean
        'Validaciones
        If TextBox1.Text.Trim.Length = 0 Then
            Mensaje("Especifique el Año...")
            TextBox1.Focus()
            Return False
        End If
        ' The year is checked by prefixing a day and month and asking whether the result parses as
        ' a date.
        If Not IsDate("01/01/" & TextBox1.Text) Then
            Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If
        ' A year of fewer than four digits is refused even though it parses as a date. MaxLength
        ' already limits the year to four digits.
        If TextBox1.Text.Trim.Length < 4 Then
            Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If
        ' Only emptiness is checked here; the branch code itself comes from TextBox9.Tag, which is
        ' set on validation.
        If TextBox9.Text.Trim.Length = 0 Then
            Mensaje("Ingrese una Sucursal...")
            TextBox9.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        ' If validation fails, the message and focus change have already been set by Validaciones,
        ' so the click just stops.
        If Not Validaciones() Then Exit Sub
        Me.infResumenPersonasOcupadas(TextBox9.Tag)

    End Sub



    Private Sub infResumenPersonasOcupadas(ByVal codsucursal As Long)
        Ver = New VerInformes
        InformeExcel()


    End Sub

    Private Sub InformeExcel()
        Dim path As String = ""


        ' The path is set only when the dialog returns OK; Cancel leaves it empty and the check
        ' below stops the export.
        If dlExportar.ShowDialog = DialogResult.OK Then
            path = dlExportar.FileName
        End If

        If path = "" Then
            Mensaje("No ha Seleccionado directorio para exportar")
            Exit Sub
        End If


        Dim ds As New DataSet

        Dim orden As Integer = 0
        ' The year is converted with CInt after Validaciones has accepted it. The branch code is
        ' taken from TextBox9.Tag and the employer number is the combo's trimmed display text.
        ds = informe.infResumenPersonasOcupadasAnualExcell(AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, HORASLABORALES, DIASLABORALES, SUPERVISOR, EMPLEADOS, OBRERO, MENOR, MASCULINO, FEMENINO, canDecimales, CInt(TextBox1.Text), TextBox9.Tag, FlatComboBox1.Text.Trim, IPS)
        CreaObjetoExcel(ds, path)
    End Sub

    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable
        Dim oXL As Excel.Application
        Dim oWB As Excel.Workbook
        Dim oSheet As Excel.Worksheet
        Dim x As Long

        Dim i As Long = 0
        Dim count As Long = 0
        ' Late-bound creation starts a new Excel instance, so Excel must be installed on the
        ' machine.
        oXL = CreateObject("Excel.Application")
        oWB = oXL.Workbooks.Add
        oSheet = oWB.Worksheets(1)


        ' Row 1 holds the headers, so i starts at 1 and is incremented before each write; the
        ' first data row is 2.
        i = 1
        ' The loop walks the table's DefaultView, so any sort or filter on that view sets the
        ' output order. The lookup by "Detalle" and "detalle" reaches the same table because
        ' DataSet table-name lookup ignores case when only one name matches. With zero rows the
        ' loop body never runs, and a workbook with no headers is saved.
        For x = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            i = i + 1
            count = count + 1

            ' The header block is rewritten on every pass; the final sheet is the same as if it
            ' had been written once.
            oSheet.Cells(1, 1) = "NROPATRONAL"
            oSheet.Cells(1, 1).Font.Bold = True
            oSheet.Cells(1, 1).Font.Name = "Arial"
            oSheet.Cells(1, 1).Font.Size = 8
            oSheet.Range("A1", "A1").MergeCells = True
            oSheet.Range("A1", "A1").WrapText = True
            oSheet.Range("A1", "A1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("A1", "A1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 1).ColumnWidth = 15

            oSheet.Cells(1, 2) = "ANHO"
            oSheet.Cells(1, 2).Font.Bold = True
            oSheet.Cells(1, 2).Font.Name = "Arial"
            oSheet.Cells(1, 2).Font.Size = 8
            oSheet.Range("B1", "B1").MergeCells = True
            oSheet.Range("B1", "B1").WrapText = True
            oSheet.Range("B1", "B1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("B1", "B1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 2).ColumnWidth = 10


            oSheet.Cells(1, 3) = "SUPJEFESVARONES"
            oSheet.Cells(1, 3).Font.Bold = True
            oSheet.Cells(1, 3).Font.Name = "Arial"
            oSheet.Cells(1, 3).Font.Size = 8
            oSheet.Range("C1", "C1").MergeCells = True
            oSheet.Range("C1", "C1").WrapText = True
            oSheet.Range("C1", "C1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("C1", "C1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 3).ColumnWidth = 15


            oSheet.Cells(1, 4) = "SUPJEFESMUJERES"
            oSheet.Cells(1, 4).Font.Bold = True
            oSheet.Cells(1, 4).Font.Name = "Arial"
            oSheet.Cells(1, 4).Font.Size = 8
            oSheet.Range("D1", "D1").MergeCells = True
            oSheet.Range("D1", "D1").WrapText = True
            oSheet.Range("D1", "D1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("D1", "D1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 4).ColumnWidth = 15


            oSheet.Cells(1, 5) = "EMPLEADOSVARONES"
            oSheet.Cells(1, 5).Font.Bold = True
            oSheet.Cells(1, 5).Font.Name = "Arial"
            oSheet.Cells(1, 5).Font.Size = 8
            oSheet.Range("E1", "E1").MergeCells = True
            oSheet.Range("E1", "E1").WrapText = True
            oSheet.Range("E1", "E1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("E1", "E1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 5).ColumnWidth = 18


            oSheet.Cells(1, 6) = "EMPLEADOSMUJERES"
            oSheet.Cells(1, 6).Font.Bold = True
            oSheet.Cells(1, 6).Font.Name = "Arial"
            oSheet.Cells(1, 6).Font.Size = 8
            oSheet.Range("F1", "F1").MergeCells = True
            oSheet.Range("F1", "F1").WrapText = True
            oSheet.Range("F1", "F1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("F1", "F1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 6).ColumnWidth = 18

            oSheet.Cells(1, 7) = "OBREROSVARONES"
            oSheet.Cells(1, 7).Font.Bold = True
            oSheet.Cells(1, 7).Font.Name = "Arial"
            oSheet.Cells(1, 7).Font.Size = 8
            oSheet.Range("G1", "G1").MergeCells = True
            oSheet.Range("G1", "G1").WrapText = True
            oSheet.Range("G1", "G1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("G1", "G1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 7).ColumnWidth = 15

            oSheet.Cells(1, 8) = "OBREROSMUJERES"
            oSheet.Cells(1, 8).Font.Bold = True
            oSheet.Cells(1, 8).Font.Name = "Arial"
            oSheet.Cells(1, 8).Font.Size = 8
            oSheet.Range("H1", "H1").MergeCells = True
            oSheet.Range("H1", "H1").WrapText = True
            oSheet.Range("H1", "H1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("H1", "H1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 8).ColumnWidth = 15


            oSheet.Cells(1, 9) = "MENORESVARONES"
            oSheet.Cells(1, 9).Font.Bold = True
            oSheet.Cells(1, 9).Font.Name = "Arial"
            oSheet.Cells(1, 9).Font.Size = 8
            oSheet.Range("I1", "I1").MergeCells = True
            oSheet.Range("I1", "I1").WrapText = True
            oSheet.Range("I1", "I1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("I1", "I1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 9).ColumnWidth = 15

            oSheet.Cells(1, 10) = "MENORESMUJERES"
            oSheet.Cells(1, 10).Font.Bold = True
            oSheet.Cells(1, 10).Font.Name = "Arial"
            oSheet.Cells(1, 10).Font.Size = 8
            oSheet.Range("J1", "J1").MergeCells = True
            oSheet.Range("J1", "J1").WrapText = True
            oSheet.Range("J1", "J1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("J1", "J1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 10).ColumnWidth = 15

            oSheet.Cells(1, 11) = "ORDEN"
            oSheet.Cells(1, 11).Font.Bold = True
            oSheet.Cells(1, 11).Font.Name = "Arial"
            oSheet.Cells(1, 11).Font.Size = 8
            oSheet.Range("K1", "K1").MergeCells = True
            oSheet.Range("K1", "K1").WrapText = True
            oSheet.Range("K1", "K1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("K1", "K1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 11).ColumnWidth = 8


            'Detalle

            oSheet.Cells(i, 1) = dsEx.Tables("detalle").DefaultView.Item(x)("Campo3")
            oSheet.Cells(i, 1).Font.Name = "Arial"
            oSheet.Cells(i, 1).Font.Size = 8
            ' Column B takes the year typed on the form, not a value from the dataset.
            oSheet.Cells(i, 2) = TextBox1.Text.Trim
            oSheet.Cells(i, 2).Font.Name = "Arial"
            oSheet.Cells(i, 2).Font.Size = 8
            ' Columns C through J take Numero1, Numero2, Numero3, Numero5, Numero6, Numero7,
            ' Numero8 and Numero9 in that order; Numero4 is not written.
            oSheet.Cells(i, 3) = dsEx.Tables("detalle").DefaultView.Item(x)("Numero1")
            oSheet.Cells(i, 3).Font.Name = "Arial"
            oSheet.Cells(i, 3).Font.Size = 8
            oSheet.Cells(i, 4) = dsEx.Tables("detalle").DefaultView.Item(x)("Numero2")
            oSheet.Cells(i, 4).Font.Name = "Arial"
            oSheet.Cells(i, 4).Font.Size = 8
            oSheet.Range("D" & CStr(i), "D" & CStr(i)).NumberFormat = "###0"
            oSheet.Cells(i, 5) = dsEx.Tables("detalle").DefaultView.Item(x)("Numero3")
            oSheet.Cells(i, 5).Font.Name = "Arial"
            oSheet.Cells(i, 5).Font.Size = 8
            oSheet.Range("E" & CStr(i), "E" & CStr(i)).NumberFormat = "###0"
            oSheet.Cells(i, 6) = dsEx.Tables("detalle").DefaultView.Item(x)("Numero5")
            oSheet.Cells(i, 6).Font.Name = "Arial"
            oSheet.Cells(i, 6).Font.Size = 8
            oSheet.Cells(i, 7) = dsEx.Tables("detalle").DefaultView.Item(x)("Numero6")
            oSheet.Cells(i, 7).Font.Name = "Arial"
            oSheet.Cells(i, 7).Font.Size = 8
            oSheet.Range("G" & CStr(i), "G" & CStr(i)).NumberFormat = "###0"
            oSheet.Cells(i, 8) = dsEx.Tables("detalle").DefaultView.Item(x)("Numero7")
            oSheet.Cells(i, 8).Font.Name = "Arial"
            oSheet.Cells(i, 8).Font.Size = 8
            oSheet.Cells(i, 9) = dsEx.Tables("detalle").DefaultView.Item(x)("Numero8")
            oSheet.Cells(i, 9).Font.Name = "Arial"
            oSheet.Cells(i, 9).Font.Size = 8
            oSheet.Range("I" & CStr(i), "I" & CStr(i)).NumberFormat = "###0"
            oSheet.Cells(i, 10) = dsEx.Tables("detalle").DefaultView.Item(x)("Numero9")
            oSheet.Cells(i, 10).Font.Name = "Arial"
            oSheet.Cells(i, 10).Font.Size = 8
            ' count always equals x + 1, so ORDEN runs 1, 2, 3… For the third row, x = 2 gives
            ' count = 3 and i = 4.
            oSheet.Cells(i, 11) = count
            oSheet.Cells(i, 11).Font.Name = "Arial"
            oSheet.Cells(i, 11).Font.Size = 8
            oSheet.Range("K" & CStr(i), "K" & CStr(i)).NumberFormat = "###0"
        Next
        ' Excel is shown to the user before saving, and the instance and workbook are left open
        ' afterwards.
        oXL.Visible = True

        ' Saves the whole workbook through this sheet to the path chosen in the dialog.
        oSheet.SaveAs(fileName)
    End Sub
End Class
