' Windows form that takes a year and branch and employer-number filters, and exports an annual
' summary of people employed to an Excel workbook, one row per record in the report's Detalle
' table. Loading runs AsignarEventos, then Limpiar (which rebinds the employer-number combo from
' SentEmpleado), then Texto, then Configuraciones; closing writes the window state and gradient
' colours back to ElriVo.xml for the next load. Mostrar validates the year and refreshes the
' branch code kept in TextBox9.Tag. When the tipo field set by right-clicking Mostrar is 0, it
' then asks for a file path, fetches the dataset from informe and hands it to CreaObjetoExcel.
' Enter and the arrow keys move focus around a fixed ring of fields, and '*' fills a default into
' the year, semester and branch fields. Option Strict is off because the Excel cells are reached
' late-bound and several text boxes take numbers without explicit conversion.
Option Strict Off
Option Explicit On
Imports System.IO
Imports Microsoft.Office.Interop
Public Class ResumenPersonasOcupadasExcel
    Dim i As Integer
    Dim Color1 As String
    Dim Color2 As String
    Dim condiciones As String = ""
    Dim canDecimales As Integer
    ''' <summary>
    ''' Report kind chosen by right-clicking Mostrar: 0 is annual and the default, 1 is semestral.
    ''' It persists until the next right-click, since Limpiar does not reset it.
    ''' </summary>
    Dim tipo As Integer = 0
    Dim NumPatronal As String = ""
    ''' <summary>
    ''' Data access object whose SucursalPatronal supplies the rows bound to FlatComboBox1.
    ''' </summary>
    Dim SentEmpleado As New SentEmpleado.Empleado
    ''' <summary>
    ''' Table bound to FlatComboBox1; CargarCombo replaces it with the table returned on each
    ''' reload.
    ''' </summary>
    Dim dt As New DataTable("PATRONAL")

    ''' <summary>
    ''' Handles both colour pickers. Refresh makes OnPaintBackground redraw the gradient with the
    ''' new colours at once.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        'Refresh form and save colors
        Me.Refresh()
        ' Color1 and Color2 hold the colour names of the last change.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor at the top-left
    ''' corner to BottomRightColor at the bottom-right, sized to the current client area. The base
    ''' method is not called, so no plain background is drawn first.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Draw gradient background
        Dim br As Brush

        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush( _
                Me.ClientRectangle, _
                TopLeftColor.Color, _
                BottomRightColor.Color, _
                Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' Finally disposes the brush whether or not the fill succeeded. The Nothing check
            ' covers the case where creating the brush failed and br was never assigned.
            If Not br Is Nothing Then br.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' The gradient is computed from ClientRectangle, so the whole form is repainted after every
    ''' size change to spread the gradient over the new area.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh() 'When resizing 

    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Only "add" nodes under
    ''' configuration/Usuario are read. The key equal to the form name gives the window state ("1"
    ''' means maximized, anything else normal). The keys ending in Color1 and Color2 give the
    ''' gradient colours as colour names. A missing key leaves the designer value in place.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim appPath As String = ensamblado.Location
        Dim appDir As String = System.IO.Path.GetDirectoryName(appPath)
        ' The settings file must sit next to the executable, or Load throws.
        Dim doc As New FileInfo(appDir & "\ElriVo.xml")

        Dim opciones As New Xml.XmlDocument
        opciones.Load(doc.FullName)
        ' Both the configuration and Usuario elements must exist: Item returns Nothing for a
        ' missing child, and the loop cannot run over Nothing.
        For Each nodo As Xml.XmlNode In opciones.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                '========== Poner el Tamaño =========

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If

                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then

                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)

                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones. It updates only the add entries that already exist for this form's
    ''' name, so keys absent from the file are never created, and then saves the whole document over
    ''' the same file.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim appPath As String = ensamblado.Location
        Dim appDir As String = System.IO.Path.GetDirectoryName(appPath)
        Dim doc As New FileInfo(appDir & "\ElriVo.xml")
        Dim opciones As New Xml.XmlDocument
        opciones.Load(doc.FullName)
        For Each nodo As Xml.XmlNode In opciones.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then

                '@@@@@@@@@@@@@@@@ TAMAÑO @@@@@@@@@@@@@@@@@@@@@@@
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only Maximized is stored as "1". Normal and Minimized both store "0" and
                    ' reopen as Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"

                    End If

                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString

                End If
            End If
        Next
        opciones.Save(doc.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress by Texto. Escape arrives as character code 27, which equals
    ''' Keys.Escape, so the comparison closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets every input, reloads the employer-number list and returns focus to the year field.
    ''' Used on load and by the Limpiar button.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox9.Text = ""
        TextBox3.Text = ""
        Label22.Text = ""
        ' DataSource must be cleared first, because Items.Clear throws while the combo is
        ' data-bound.
        FlatComboBox1.DataSource = Nothing
        FlatComboBox1.Items.Clear()
        CargarCombo()

        TextBox1.Focus()

    End Sub
    Private Sub CargarCombo()
        dt.Rows.Clear()

        ' EmpCodigo selects the company, and the resulting rows show NUMPATRONAL and carry
        ' CODSUCURSAL as the value. With no rows the combo stays unbound and empty, so the report
        ' receives an empty employer number.
        dt = SentEmpleado.SucursalPatronal(EmpCodigo, 1)
        If dt.Rows.Count > 0 Then
            FlatComboBox1.DataSource = dt
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"
        End If
    End Sub
    Private Sub Texto()
        Label1.Text = "Año"
        Label16.Text = "Semestre (1) (2)"
        Label20.Text = "Sucursal"
        Label45.Text = "Número Patronal"
        Label2.Text = "Distrito Patronal"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"


        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' Because the handler is added here, Texto must run only once per form, or Salir would be
        ' attached twice.
        AddHandler Me.KeyPress, AddressOf Salir

    End Sub
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        ' This runs last, so the window state and colours saved in ElriVo.xml override the
        ' designer defaults.
        Configuraciones()
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        ' Only digits, '*', Enter and Backspace pass. Any other key is mapped to 0 and swallowed
        ' below.
        Const Numeros As Object = "0123456789*" & ChrW(13) & ChrW(8)
        If InStr(Numeros, e.KeyChar) = 0 Then
            keyAscii = 0
        End If

        If keyAscii = 13 Then
            TextBox2.Focus()
        End If

        ' '*' (code 42) fills in the four digits of the current year. It is itself swallowed, so
        ' it never lands in the text.
        If keyAscii = 42 Then
            TextBox1.Text = Now.Year
            Mensaje("Año Actual", Nothing)
            e.Handled = True
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        ' The semester field accepts only '1', '2', '*', Enter and Backspace.
        Const Numeros As Object = "12*" & ChrW(13) & ChrW(8)
        If InStr(Numeros, e.KeyChar) = 0 Then
            keyAscii = 0
        End If


        If keyAscii = 13 Then
            TextBox9.Focus()
        End If

        If keyAscii = 42 Then
            ' '*' picks the semester from today's month: months 1 to 6 give 1 and months 7 to 12
            ' give 2, so September gives 2.
            If Now.Month <= 6 Then
                TextBox2.Text = 1
            Else
                TextBox2.Text = 2
            End If

            e.Handled = True
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)

        If keyAscii = 13 Then
            FlatComboBox1.Focus()
        End If
        If keyAscii = 42 Then
            ' '*' opens the branch lookup, which reports the choice through Campo_clave_tablas and
            ' Campo_numero_tablas. A key that Val reads as 0 counts as no selection and leaves the
            ' field unchanged.
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) <> 0 Then
                TextBox9.Text = Campo_numero_tablas

                Label22.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
                ' Descripcion_Tabla yields "0" when it finds no description, and that is shown as
                ' blank.
                If Label22.Text = "0" Then
                    Label22.Text = ""
                End If

                ' In both branches '*' is swallowed, so it never appears in the branch field.
                e.Handled = True
            Else

                e.Handled = True
            End If
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Enter moves on to TextBox3, and from there to cmdMostrar, which completes the Enter order of
    ''' the fields.
    ''' </summary>
    Private Sub FlatCombobox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = 13 Then
            TextBox3.Focus()
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = 13 Then
            cmdMostrar.Focus()
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Up and Down move focus around the ring TextBox1, TextBox2, TextBox9, FlatComboBox1, TextBox3
    ''' and back to TextBox1, matching the Enter order. The handlers below follow the same ring, so
    ''' Up on the first field wraps to the last and Down on the last wraps to the first.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                TextBox3.Focus()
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
                FlatComboBox1.Focus()
                e.Handled = True

        End Select
    End Sub
    Private Sub FlatCombobox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox1.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True

        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                FlatComboBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True

        End Select
    End Sub
    ''' <summary>
    ''' Shows the result of descripcion_rango for the typed branch number, then stores the matching
    ''' CODSUCURSAL in Tag. InformeExcel reads the branch code only from Tag, through
    ''' CLng(Val(...)), so an empty or non-numeric Tag sends 0.
    ''' </summary>
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated


        Mensaje(funcion.descripcion_rango(TextBox9, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo), Nothing)
        TextBox9.Tag = funcion.Descripcion_Tabla("CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", TextBox9.Text, EmpCodigo)


    End Sub
    ''' <summary>
    ''' Checks only the year, in this order: not empty, parses as the first of January of that year,
    ''' and exactly four characters after trimming. The first failure shows a message, focuses
    ''' TextBox1 and returns False.
    ''' </summary>
    Function Validaciones() As Boolean
        If TextBox1.Text.Trim.Length = 0 Then
            Mensaje("Especifique el Año...", Nothing)
            TextBox1.Focus()
            Validaciones = False
            Exit Function
        End If
        ' IsDate follows the current culture's date parsing. Letters such as "abcd" build a string
        ' that does not parse, so they fail here.
        If Not IsDate("01/01/" & TextBox1.Text) Then
            Mensaje("Año no válido...", Nothing)
            TextBox1.Focus()
            Validaciones = False
            Exit Function
        End If
        ' A year shorter than four digits such as "202" is rejected. MaxLength keeps the field at
        ' no more than four characters.
        If TextBox1.Text.Trim.Length <> 4 Then
            Mensaje("Año no válido...", Nothing)
            TextBox1.Focus()
            Validaciones = False
            Exit Function
        End If
        Validaciones = True
    End Function
    ''' <summary>
    ''' Order matters here. The year must be valid before CInt reads it, and TextBox9_Validated is
    ''' called directly so Tag matches the current branch text before the export reads it.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            TextBox9_Validated(Nothing, Nothing)
            infResumenPersonasOcupadas()
        End If

    End Sub
    Private Sub infResumenPersonasOcupadas()
        Ver = New VerInformes

        ' Only tipo 0 (annual) is exported. Tipo 1 (semestral, by right-clicking Mostrar) shows a
        ' message and asks for no file.
        If tipo = 0 Then
            InformeExcel()
        Else
            Mensaje("Opción no disponible", Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Cancelling the dialog leaves filePath empty, which shows a message and exports nothing.
    ''' </summary>
    Private Sub InformeExcel()
        Dim filePath As String = ""
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            filePath = SaveFileDialog1.FileName
        End If
        If filePath = "" Then
            Mensaje("No ha Seleccionado directorio para exportar", Nothing)
        Else

            Dim ds As DataSet
            ds = New DataSet

            Dim i As Integer = 0

            ' The year comes from CInt on the already validated text, the employer number from the
            ' combo's displayed text, the branch code from TextBox9.Tag and the last filter from
            ' TextBox3. The uppercase arguments and informe come from elsewhere in the program.
            ds = informe.infResumenPersonasOcupadasAnual(AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, HORASLABORALES, DIASLABORALES, SUPERVISOR, EMPLEADOS, OBRERO, MENOR, MASCULINO, FEMENINO, canDecimales, CInt(TextBox1.Text), FlatComboBox1.Text.Trim, CLng(Val(TextBox9.Tag)), IPS, TextBox3.Text.Trim)
            CreaObjetoExcel(ds, filePath)
        End If
    End Sub
    ''' <summary>
    ''' Starts a new Excel instance late-bound, fills the first worksheet of a new workbook and
    ''' saves it to fileName.
    ''' </summary>
    Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dtEx As New DataTable

        Dim oExcel As Microsoft.Office.Interop.Excel.Application
        oExcel = CreateObject("Excel.Application")

        Dim oBook As Microsoft.Office.Interop.Excel.Workbook
        oBook = oExcel.Workbooks.Add ''Añadimos un nuevo libro
        '######################################################## Agregamos las cabeceras de columnas 

        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        oSheet = oBook.Worksheets(1) 'Seleccionamos la primera tabla
        Dim k As Long = 0
        Dim Nro As Long = 0
        Dim nrofila As Long

        ' Row 1 holds the headers. nrofila is incremented before each write, so record k goes to
        ' row k + 2, and Nro, its 1-based ordinal, goes to column K. For example, the third record
        ' (k = 2) lands in row 4 with ORDEN 3.
        nrofila = 1

        ' The headers are written inside the loop, so with zero rows in Detalle the sheet is saved
        ' completely empty. Detalle and detalle name the same table, because DataSet table lookup
        ' ignores case when only one table matches.
        For k = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            nrofila = nrofila + 1
            Nro = Nro + 1
            oSheet.Cells(1, 1) = "NROPATRONAL"
            oSheet.Cells(1, 1).Font.Bold = True
            oSheet.Cells(1, 1).Font.Name = "Arial"
            oSheet.Cells(1, 1).Font.Size = 8


            oSheet.Range("A1", "A1").MergeCells = True
            oSheet.Range("A1", "A1").WrapText = True
            oSheet.Range("A1", "A1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("A1", "A1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 1).ColumnWidth = 15
            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 2) = "ANHO"
            oSheet.Cells(1, 2).Font.Bold = True
            oSheet.Cells(1, 2).Font.Name = "Arial"
            oSheet.Cells(1, 2).Font.Size = 8


            oSheet.Range("B1", "B1").MergeCells = True
            oSheet.Range("B1", "B1").WrapText = True
            oSheet.Range("B1", "B1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("B1", "B1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 2).ColumnWidth = 10
            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 3) = "SUPJEFESVARONES"
            oSheet.Cells(1, 3).Font.Bold = True
            oSheet.Cells(1, 3).Font.Name = "Arial"
            oSheet.Cells(1, 3).Font.Size = 8


            oSheet.Range("C1", "C1").MergeCells = True
            oSheet.Range("C1", "C1").WrapText = True
            oSheet.Range("C1", "C1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("C1", "C1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 3).ColumnWidth = 15

            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 4) = "SUPJEFESMUJERES"
            oSheet.Cells(1, 4).Font.Bold = True
            oSheet.Cells(1, 4).Font.Name = "Arial"
            oSheet.Cells(1, 4).Font.Size = 8


            oSheet.Range("D1", "D1").MergeCells = True
            oSheet.Range("D1", "D1").WrapText = True
            oSheet.Range("D1", "D1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("D1", "D1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 4).ColumnWidth = 15


            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 5) = "EMPLEADOSVARONES"
            oSheet.Cells(1, 5).Font.Bold = True
            oSheet.Cells(1, 5).Font.Name = "Arial"
            oSheet.Cells(1, 5).Font.Size = 8


            oSheet.Range("E1", "E1").MergeCells = True
            oSheet.Range("E1", "E1").WrapText = True
            oSheet.Range("E1", "E1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("E1", "E1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 5).ColumnWidth = 18

            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 6) = "EMPLEADOSMUJERES"
            oSheet.Cells(1, 6).Font.Bold = True
            oSheet.Cells(1, 6).Font.Name = "Arial"
            oSheet.Cells(1, 6).Font.Size = 8


            oSheet.Range("F1", "F1").MergeCells = True
            oSheet.Range("F1", "F1").WrapText = True
            oSheet.Range("F1", "F1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("F1", "F1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 6).ColumnWidth = 18
            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 7) = "OBREROSVARONES"
            oSheet.Cells(1, 7).Font.Bold = True
            oSheet.Cells(1, 7).Font.Name = "Arial"
            oSheet.Cells(1, 7).Font.Size = 8


            oSheet.Range("G1", "G1").MergeCells = True
            oSheet.Range("G1", "G1").WrapText = True
            oSheet.Range("G1", "G1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("G1", "G1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 7).ColumnWidth = 15


            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 8) = "OBREROSMUJERES"
            oSheet.Cells(1, 8).Font.Bold = True
            oSheet.Cells(1, 8).Font.Name = "Arial"
            oSheet.Cells(1, 8).Font.Size = 8


            oSheet.Range("H1", "H1").MergeCells = True
            oSheet.Range("H1", "H1").WrapText = True
            oSheet.Range("H1", "H1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("H1", "H1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 8).ColumnWidth = 15
            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 9) = "MENORESVARONES"
            oSheet.Cells(1, 9).Font.Bold = True
            oSheet.Cells(1, 9).Font.Name = "Arial"
            oSheet.Cells(1, 9).Font.Size = 8


            oSheet.Range("I1", "I1").MergeCells = True
            oSheet.Range("I1", "I1").WrapText = True
            oSheet.Range("I1", "I1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("I1", "I1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 9).ColumnWidth = 15


            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 10) = "MENORESMUJERES"
            oSheet.Cells(1, 10).Font.Bold = True
            oSheet.Cells(1, 10).Font.Name = "Arial"
            oSheet.Cells(1, 10).Font.Size = 8


            oSheet.Range("J1", "J1").MergeCells = True
            oSheet.Range("J1", "J1").WrapText = True
            oSheet.Range("J1", "J1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("J1", "J1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 10).ColumnWidth = 15
            '===== Ponemos el titulo de las columnas =====
            oSheet.Cells(1, 11) = "ORDEN"
            oSheet.Cells(1, 11).Font.Bold = True
            oSheet.Cells(1, 11).Font.Name = "Arial"
            oSheet.Cells(1, 11).Font.Size = 8


            oSheet.Range("K1", "K1").MergeCells = True
            oSheet.Range("K1", "K1").WrapText = True
            oSheet.Range("K1", "K1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("K1", "K1").VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(1, 11).ColumnWidth = 8

            ' Columns A to J take, in order, Campo3, the typed year, then Numero1, Numero2,
            ' Numero3, Numero5, Numero6, Numero7, Numero8 and Numero9.
            oSheet.Cells(nrofila, 1) = dsEx.Tables("detalle").DefaultView(k).Item("Campo3")
            oSheet.Cells(nrofila, 1).Font.Name = "Arial"
            oSheet.Cells(nrofila, 1).Font.Size = 8

            oSheet.Cells(nrofila, 2) = TextBox1.Text.Trim
            oSheet.Cells(nrofila, 2).Font.Name = "Arial"
            oSheet.Cells(nrofila, 2).Font.Size = 8

            oSheet.Cells(nrofila, 3) = dsEx.Tables("detalle").DefaultView(k).Item("Numero1")
            oSheet.Cells(nrofila, 3).Font.Name = "Arial"
            oSheet.Cells(nrofila, 3).Font.Size = 8

            oSheet.Cells(nrofila, 4) = dsEx.Tables("detalle").DefaultView(k).Item("Numero2")
            oSheet.Cells(nrofila, 4).Font.Name = "Arial"
            oSheet.Cells(nrofila, 4).Font.Size = 8
            oSheet.Range("D" & nrofila, "D" & nrofila).NumberFormat = "###0"

            oSheet.Cells(nrofila, 5) = dsEx.Tables("detalle").DefaultView(k).Item("Numero3")
            oSheet.Cells(nrofila, 5).Font.Name = "Arial"
            oSheet.Cells(nrofila, 5).Font.Size = 8
            oSheet.Range("E" & nrofila, "E" & nrofila).NumberFormat = "###0"

            oSheet.Cells(nrofila, 6) = dsEx.Tables("detalle").DefaultView(k).Item("Numero5")
            oSheet.Cells(nrofila, 6).Font.Name = "Arial"
            oSheet.Cells(nrofila, 6).Font.Size = 8

            oSheet.Cells(nrofila, 7) = dsEx.Tables("detalle").DefaultView(k).Item("Numero6")
            oSheet.Cells(nrofila, 7).Font.Name = "Arial"
            oSheet.Cells(nrofila, 7).Font.Size = 8
            oSheet.Range("G" & nrofila, "G" & nrofila).NumberFormat = "###0"

            oSheet.Cells(nrofila, 8) = dsEx.Tables("detalle").DefaultView(k).Item("Numero7")
            oSheet.Cells(nrofila, 8).Font.Name = "Arial"
            oSheet.Cells(nrofila, 8).Font.Size = 8

            oSheet.Cells(nrofila, 9) = dsEx.Tables("detalle").DefaultView(k).Item("Numero8")
            oSheet.Cells(nrofila, 9).Font.Name = "Arial"
            oSheet.Cells(nrofila, 9).Font.Size = 8
            oSheet.Range("I" & nrofila, "I" & nrofila).NumberFormat = "###0"

            oSheet.Cells(nrofila, 10) = dsEx.Tables("detalle").DefaultView(k).Item("Numero9")
            oSheet.Cells(nrofila, 10).Font.Name = "Arial"
            oSheet.Cells(nrofila, 10).Font.Size = 8

            oSheet.Cells(nrofila, 11) = Nro
            oSheet.Cells(nrofila, 11).Font.Name = "Arial"
            oSheet.Cells(nrofila, 11).Font.Size = 8
            oSheet.Range("K" & nrofila, "K" & nrofila).NumberFormat = "###0"
        Next k
        ' Excel is made visible before saving, and the workbook stays open in it for the user
        ' after SaveAs writes it to fileName.
        oSheet.Application.Visible = True
        oSheet.SaveAs(fileName)

        '######################################################### Dejamos el libro en las manos del usuario
    End Sub
    ''' <summary>
    ''' A right-click prompts for the report kind. "2" sets tipo to 1, and any other answer,
    ''' including the empty string from Cancel, sets 0. Other mouse buttons leave tipo unchanged.
    ''' </summary>
    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Anual" & vbCrLf & "2 SemestraL")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
End Class
