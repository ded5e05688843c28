' Windows form that runs the generation of the "Conceptos Fijos" for a one-month period. It
' collects a date range, a Quincena or Fin de Mes period, optional employee, movement-type and
' sucursal ranges, and a rate. It turns these into SQL AND fragments and hands them to
' sentGenerar.OTROSCONCEPTOSFIJOS. On load it resets the criteria, sets captions, restores window
' state and gradient colours from ElriVo.xml, and loads the default currency with its decimals and
' rates; closing writes the state and colours back to the same file. Validated events and
' MonedaPredeterminada keep codmoneda, canDecimales and the cotizacion fields current, and
' cmdGenerar refreshes the rates once more before validaciones runs.
Imports System.Xml
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports LaMarvin.Windows.Forms
Public Class GeneracionMovimientosFijos2
    ''' <summary>
    ''' Runs the generation itself; one instance lives as long as the form.
    ''' </summary>
    Dim sentGenerar As New MireVia.Generacion
    Private condicion As String
    ''' <summary>
    ''' Colour names captured on each ColorChanged; _Closing reads the pickers directly, not these
    ''' fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal count for amounts: 0 when the currency's DECIMALES is 0, otherwise
    ''' CANDECIMALESIMPORTE. Set by DecimalMoneda and passed to the generation.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' Key of the default currency, set by MonedaPredeterminada and used by the rate lookup and the
    ''' generation; it stays 0 until a lookup returns a row.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Sale rates held as text. MonedaCotizacion fills the first two, or sets them to Nothing when
    ''' its query fails, and cmdGenerar reshapes them into dot-decimal strings before use.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    Dim cotizacion3 As String
    Dim Porcentaje As Decimal
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaint so the gradient shows the new colour. Colour names of the last change are kept.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' Any drawing error is swallowed so it does not escape the paint, and the brush is disposed
    ''' either way.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Brush As Brush

        Try
            Brush = New LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(Brush, Me.ClientRectangle)
        Catch x As Exception
        Finally
            ' Brush is still Nothing when the constructor fails, hence the check before Dispose.
            If Brush IsNot Nothing Then Brush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is sized from the current ClientRectangle, so the whole form must repaint after
    ''' a resize.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the assembly's folder, under configuration/Usuario. The key equal to
    ''' the form name holds "1" for maximised. The name + "Color1" and name + "Color2" keys hold
    ''' colour names. A missing file, or an add element without key or value attributes, raises an
    ''' exception here.
    ''' </summary>
    Private Sub Configuraciones()
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim exeName As String = a.Location
        Dim dir As String = Path.GetDirectoryName(exeName)
        Dim file As New System.IO.FileInfo(dir & "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.Load(file.FullName)
        Dim nodo As System.Xml.XmlNode


        Dim iter As System.Collections.IEnumerator
        ' The XmlNode indexer returns the first child element with that name, or Nothing; a
        ' missing configuration or Usuario element makes GetEnumerator throw.
        iter = doc("configuration")("Usuario").GetEnumerator
        Do While iter.MoveNext
            nodo = iter.Current
            If nodo.Name = "add" Then
                ' The three key tests run independently on every add node, so one node can match
                ' at most one of them.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Mirror of Configuraciones. It updates the value attribute of add nodes that already exist
    ''' and adds no new keys; then it saves the whole file. Maximised is written as "1" and any
    ''' other state as "0". Color.Name gives a known colour's name, or the ARGB value in hex for
    ''' other colours, which ColorDesdeNombre must read back on the next load. A load or save error
    ''' propagates out of the Closing handler.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim exeName As String = a.Location
        Dim dir As String = Path.GetDirectoryName(exeName)
        Dim file As New System.IO.FileInfo(dir & "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.Load(file.FullName)
        Dim nodo As System.Xml.XmlNode


        Dim iter As System.Collections.IEnumerator
        iter = doc("configuration")("Usuario").GetEnumerator
        Do While iter.MoveNext
            nodo = iter.Current
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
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
        Loop

        doc.Save(file.FullName)
    End Sub
    ''' <summary>
    ''' Attached to Me.KeyPress by Texto; it closes the form on Escape (character code 27).
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Key As Short = Asc(e.KeyChar)
        If Key = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets the criteria to the current month. Fecha1 gets day 1 and Fecha2 the last day from
    ''' DaysInMonth, so a 30-day month gives 30. A Tag of 0 marks no selected key.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()

        ' The date text is built as day/month/year; CDate parses it with the current culture and
        ' ToShortDateString formats it back.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Fecha2.Text = CDate(System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        FlatComboBox3.Items.Clear()
        FlatComboBox3.Items.Add("Quincena")
        FlatComboBox3.Items.Add("Fin de Mes")
        ' Index 0 is Quincena; cmdGenerar and validaciones compare SelectedItem against that exact
        ' text.
        FlatComboBox3.SelectedIndex = 0

        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox1.Text = ""
        TextBox2.Text = ""

        TextBox1.Tag = 0
        TextBox2.Tag = 0
        TextBox5.Text = ""
        TextBox5.Tag = 0

        Label10.Text = ""
        Label3.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label14.Text = ""
        TxtMoneda5.Text = ""

        ' Called with Nothing arguments so that, when Fecha2 holds a date, the default currency is
        ' reloaded and TxtMoneda5 gets cotizacion2 for the new period.
        Fecha2_Validated(Nothing, Nothing)
        Fecha1.Focus()
        FlatCheckBox5.Checked = False
    End Sub
    ''' <summary>
    ''' Sets captions and tooltips and attaches Salir. It runs once from _Load; a second call would
    ''' attach Salir again.
    ''' </summary>
    Private Sub Texto()
        Me.Label9.Text = "Desde Fecha"
        Me.Label20.Text = "Hasta Fecha"
        Me.Label45.Text = "Periodo"

        Me.Label5.Text = "Desde Empleado*"
        Me.Label7.Text = "Hasta Empleado*"
        Me.Label15.Text = "Sucursal*"
        Me.Label11.Text = "Desde Movimiento*"
        Me.Label4.Text = "Hasta Movimiento*"
        Label2.Text = "Generación de Conceptos Fijos "
        Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Label2.ForeColor = Color.Black
        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"


        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Limpiar runs before Configuraciones and MonedaPredeterminada. Through Fecha2_Validated it
    ''' may already fetch the currency and rates, so they can be fetched twice on load.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        MonedaPredeterminada()

    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' literal: ab'c becomes ab''c.
    ''' </summary>
    Private Function SqlTexto(ByVal valor As String) As String
        Return valor.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Refreshes the rates and reshapes them to dot-decimal text. Builds SQL AND fragments from the
    ''' optional ranges, then, once validaciones passes, calls OTROSCONCEPTOSFIJOS and shows the
    ''' string it returns.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGenerar.Click
        Dim condicionEmpleados As String = ""
        Dim condicion2 As String = ""
        Dim excepciones = ""
        MonedaCotizacion()
        ' MonedaCotizacion sets both rates to Nothing only when its query fails. An empty result
        ' leaves the earlier values in place, so generation can go on with them.
        If cotizacion1 Is Nothing OrElse cotizacion2 Is Nothing Then Exit Sub
        ' Turns grouped comma-decimal text into dot-decimal: 1.234,56 becomes 1234,56 and then
        ' 1234.56. Dots must go first; swapping commas first would let the dot removal erase the
        ' new decimal point.
        cotizacion1 = cotizacion1.Replace(".", "")
        cotizacion1 = cotizacion1.Replace(",", ".")
        cotizacion2 = cotizacion2.Replace(".", "")
        cotizacion2 = cotizacion2.Replace(",", ".")

        cotizacion3 = TxtMoneda5.Text
        cotizacion3 = cotizacion3.Replace(".", "")
        cotizacion3 = cotizacion3.Replace(",", ".")
        ' The three cases give an inclusive range, only a lower bound, or only an upper bound.
        ' With both boxes empty, no employee filter is added. Numbers are compared as quoted
        ' strings in SQL.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicionEmpleados = condicionEmpleados & "AND E.NUMEMPLEADO >= '" & SqlTexto(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & SqlTexto(TextBox4.Text) & "' "
            excepciones = excepciones + "AND E.NUMEMPLEADO >= '" & SqlTexto(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & SqlTexto(TextBox4.Text) & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicionEmpleados = condicionEmpleados & "AND E.NUMEMPLEADO >= '" & SqlTexto(TextBox3.Text) & "'"
            excepciones = excepciones + "AND E.NUMEMPLEADO >= '" & SqlTexto(TextBox3.Text) & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicionEmpleados = condicionEmpleados & "AND E.NUMEMPLEADO <= '" & SqlTexto(TextBox4.Text) & "' "
            excepciones = excepciones + "AND E.NUMEMPLEADO <= '" & SqlTexto(TextBox4.Text) & "' "
        End If

        If TextBox5.Text.Length <> 0 Then
            ' Both bounds use the same value, so this selects a single NUMSUCURSAL.
            condicionEmpleados = condicionEmpleados & "AND SS.NUMSUCURSAL >= '" & SqlTexto(TextBox5.Text) & "' AND SS.NUMSUCURSAL <= '" & SqlTexto(TextBox5.Text) & "' "
        End If

        ' The movement-type range goes into condicion2, which is a separate argument from the
        ' employee filter.
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion2 = condicion2 & "AND T.NUMTIPOMOV >= '" & SqlTexto(TextBox1.Text) & "' AND T.NUMTIPOMOV <= '" & SqlTexto(TextBox2.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion2 = condicion2 & "AND T.NUMTIPOMOV >= '" & SqlTexto(TextBox1.Text) & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion2 = condicion2 & "AND T.NUMTIPOMOV <= '" & SqlTexto(TextBox2.Text) & "' "
        End If
        ' Sel is 0 for Quincena and 1 for Fin de Mes, and it is passed as the first argument of
        ' the generation.
        Dim Sel As Integer = 1
        If FlatComboBox3.SelectedItem = ("Quincena") Then
            Sel = 0
        End If
        If validaciones() Then


            If Sel = 1 Then
                ' Appending FECHASALIDA IS NULL limits the run to employees with no exit date.
                ' MDI.ProgressBar1 is handed over for progress display.
                Dim resultado As String = sentGenerar.OTROSCONCEPTOSFIJOS(Sel, Fecha1.Text, Fecha2.Text, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, condicionEmpleados & " AND E.FECHASALIDA IS NULL ", 0, 0, canDecimales, condicion2, MDI.ProgressBar1)
                Mensaje(resultado)
            Else

                Dim resultado As String = sentGenerar.OTROSCONCEPTOSFIJOS(Sel, Fecha1.Text, Fecha2.Text, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, condicionEmpleados & " AND E.FECHASALIDA IS NULL ", 0, 0, canDecimales, condicion2, MDI.ProgressBar1)

                Mensaje(resultado)
            End If

        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter (13) moves to Fecha2, and '*' (42) shows the control's Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If Key = 13 Then Fecha2.Focus()
        If Key = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If Key = 13 Then FlatComboBox3.Focus()
        If Key = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    Private Sub Flatcombobox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox3.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If Key = 13 Then TextBox3.Focus()
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        ' Characters absent from StringCadena are dropped by setting Key to 0 and marking the
        ' event handled; Enter and '*' reach their cases only if StringCadena contains them.
        If InStr(StringCadena, Chr(Key)) = 0 Then
            Key = 0
        Else
            If Key = 13 Then TextBox4.Focus()
            If Key = 42 Then
                ' Buscar_Tabla leaves the pick in the shared Campo_clave_tablas and
                ' Campo_numero_tablas. Only a nonzero key is copied, and the name label is then
                ' filled from that key. Setting Key to 0 keeps the '*' out of the box.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                Key = 0
            End If
        End If
        If Key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Key)) = 0 Then
            Key = 0
        Else
            If Key = 13 Then TextBox1.Focus()
            If Key = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                Key = 0
            End If
        End If
        If Key = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Same character filter as the other boxes; Enter moves straight to cmdGenerar.
    ''' </summary>
    Private Sub Txtmoneda5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda5.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Key)) = 0 Then
            Key = 0
        Else
            If Key = 13 Then cmdGenerar.Focus()
        End If
        If Key = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Up and Down walk the chain Fecha1, Fecha2, FlatComboBox3, TextBox3, TextBox4, TextBox1,
    ''' TextBox2, TextBox5, TxtMoneda5, and Down on TxtMoneda5 wraps to Fecha1. Up on Fecha1 stays
    ''' put, and Up on TxtMoneda5 jumps to TextBox2.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up  'Subir
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down 'Bajar 
                Fecha2.Focus()
                e.Handled = True

        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up  'Subir
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down 'Bajar 
                Flatcombobox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub FlatCombobox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox3.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up  'Subir
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down 'Bajar 
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up  'Subir
                Flatcombobox3.Focus()
                e.Handled = True
            Case Keys.Down 'Bajar 
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up  'Subir
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down 'Bajar 
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Txtmoneda5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda5.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up  'Subir
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down 'Bajar 
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    ''' <summary>
    ''' Runs when Fecha2 is left and also from Limpiar. When a date is present, it reloads the
    ''' default currency and rates and puts cotizacion2 in TxtMoneda5, so the rate box follows the
    ''' period; the text is then passed to TextoSQL.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)

        If Fecha2.FechaCadena <> "" Then
            MonedaPredeterminada()
            TxtMoneda5.Text = cotizacion2
            TxtMoneda5.TextoSQL(TxtMoneda5.Text)
        End If

    End Sub
    ''' <summary>
    ''' descripcion_rango fills Label6 for the typed employee number, and Mensaje shows whatever it
    ''' returns.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    ''' <summary>
    ''' On a returned row it also sets canDecimales and then the rates. That order is needed because
    ''' MonedaCotizacion queries with the codmoneda just assigned.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New DataTable
            ' Takes the first row returned. Any exception is shown and codmoneda keeps its
            ' previous value, which is 0 before the first success.
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                codmoneda = CLng(dt.Rows(0)("CODMONEDA"))
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Mensaje(ex.Message)


        Finally


        End Try
    End Sub
    ''' <summary>
    ''' Reads the sale rates for codmoneda on Fecha1's date. With no row, the message names Fecha2's
    ''' text and both rates keep their old values. A failed query sets both to Nothing, which makes
    ''' cmdGenerar stop.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                ' CDec parses the column, then the value is stored as text in the current
                ' culture's format; cmdGenerar later strips the group dots and swaps the comma.
                cotizacion1 = CDec(dt.Rows(0)("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0)("COTIZACION2VENTA"))
            Else
                Dim Msgcotizacion As String = "No existe una cotización cargada para la fecha " & Fecha2.Text
                If Msgcotizacion Is Nothing Then Msgcotizacion = ""
                Mensaje(Msgcotizacion)
            End If
        Catch ex As Exception
            cotizacion1 = Nothing
            cotizacion2 = Nothing
            Mensaje(ex.Message)
        Finally
            dt.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up DECIMALES for the MONEDA1 number; a result of 0 means whole amounts. The result is
    ''' copied to canDecimales and to the rate box's decimals.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        TxtMoneda5.TxtMonedaDecimales = canDecimales
    End Sub
    ''' <summary>
    ''' Runs the checks in order and stops at the first failure, showing a message and focusing the
    ''' field to fix. The order is: both dates present, movement range ordered, Fecha2 not before
    ''' Fecha1 and in the same year and month, period end, rate box filled. Returns True only when
    ''' all pass.
    ''' </summary>
    Function validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Mensaje("Debe Ingresar la Fecha de Inicio del periodo")
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Debe Ingresar la Fecha Fin del periodo")
            Fecha2.Focus()
            Return False
        End If

        If TextBox1.Text.Trim.Length <> 0 And TextBox2.Text.Trim.Length <> 0 Then

            ' Numeric bounds compare with Val, so 9 is below 10. Other text compares as strings,
            ' where "10" sorts before "9".
            If IsNumeric(TextBox1.Text) And IsNumeric(TextBox2.Text) Then
                If Val(TextBox1.Text) > Val(TextBox2.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox2.Focus()
                    Return False
                End If
            Else
                If TextBox1.Text > TextBox2.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox2.Focus()
                    Return False
                End If
            End If
        End If

        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then

            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha desde debe ser Menor")
                Fecha2.Focus()
                Return False
            End If
            ' Requiring the same year and the same month keeps the period inside one calendar
            ' month.
            If Fecha2.FechaDate.Year <> Fecha1.FechaDate.Year Then
                Mensaje("Las fechas deber ser del mismo Año...")
                Fecha1.Focus()
                Return False
            End If
            If Fecha2.FechaDate.Month <> Fecha1.FechaDate.Month Then
                Mensaje("Las fechas deben ser del mismo Mes... ")
                Fecha1.Focus()
                Return False
            End If

        Else

            Mensaje("Ingrese las Fechas...")
            Fecha1.Focus()
            Return False

        End If
        ' With Fecha2's text in dd/MM/yyyy form, Substring(2, 8) is /MM/yyyy, so the bound is day
        ' 20 of the same month. A Quincena period ending after that day asks for confirmation, and
        ' No cancels.
        If FlatComboBox3.SelectedItem = ("Quincena") And Fecha2.FechaDate > "20" & Fecha2.Text.Substring(2, 8) Then
            Dim Rpta As MsgBoxResult
            Rpta = MsgBox(" ¿Esta Seguro que desea Continuar con el Proceso?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Generación Movimientos")
            If Rpta = MsgBoxResult.No Then
                FlatComboBox3.Focus()
                Return False
            End If
        ElseIf Not FlatComboBox3.SelectedItem = ("Quincena") Then
            Select Case Fecha2.FechaDate.Month
                Case 1, 3, 5, 7, 8, 10, 12
                    If Fecha2.FechaDate.Day <> 31 Then
                        Mensaje("La fecha Hasta debe terminar el 31 del Mes ingresado")
                        Fecha2.Focus()
                        Return False
                    End If
                Case 4, 6, 9, 11
                    If Fecha2.FechaDate.Day <> 30 Then
                        Mensaje("La fecha Hasta debe terminar el 30 del Mes ingresado")
                        Fecha2.Focus()
                        Return False
                    End If
                Case 2
                    If Date.IsLeapYear(Fecha2.FechaDate.Year) = True Then
                        If Fecha2.FechaDate.Day <> 29 Then
                            Mensaje("La fecha Hasta debe terminar el 29 del Mes ingresado")
                            Fecha2.Focus()
                            Return False
                        End If
                    Else
                        If Fecha2.FechaDate.Day <> 28 Then
                            Mensaje("La fecha Hasta debe terminar el 28 del Mes ingresado")
                            Fecha2.Focus()
                            Return False
                        End If
                    End If

            End Select

        End If
        ' Only emptiness is checked here; the rate text is not parsed.
        If TxtMoneda5.Text = "" Then
            Mensaje("Indique la Cotizacion del Día, para los préstamos en Dolares..")
            TxtMoneda5.Focus()
            Return False
        End If

        Return True

    End Function


    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up  'Subir
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down 'Bajar 
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' '*' opens the movement-type lookup only while TextBox2 is editable, and the chosen
    ''' description goes straight into Label10.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Key)) = 0 Then
            Key = 0
        Else
            If Key = 13 Then TextBox2.Focus()
            If Key = 42 And TextBox2.ReadOnly = False Then
                Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label10.Text = Campo_descripcion_tablas
                End If
                Key = 0
            End If
        End If
        If Key = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
    ''' <summary>
    ''' Label10 shows NUMTIPOMOV and DESTIPOMOV joined for the typed number.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label10, "NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV +' '+ DESTIPOMOV", EmpCodigo))
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub


    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up  'Subir
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down 'Bajar 
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Enter jumps to TxtMoneda5, skipping TextBox5, while Down goes to TextBox5.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Key)) = 0 Then
            Key = 0
        Else
            If Key = 13 Then TxtMoneda5.Focus()
            If Key = 42 And TextBox2.ReadOnly = False Then
                Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label3.Text = Campo_descripcion_tablas
                End If
                Key = 0
            End If
        End If
        If Key = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label3, "NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV +' '+ DESTIPOMOV", EmpCodigo))

    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case (e.KeyCode)

            Case Keys.Up  'Subir
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down 'Bajar 
                TxtMoneda5.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' The sucursal lookup opens on '*' under the same TextBox2.ReadOnly test; Enter moves to
    ''' cmdGenerar.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Key)) = 0 Then
            Key = 0
        Else
            If Key = 13 Then cmdGenerar.Focus()

            If Key = 42 And TextBox2.ReadOnly = False Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label14.Text = Campo_descripcion_tablas
                End If
                Key = 0
            End If
        End If
        If Key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        ' The scalar is CODSUCURSAL for the typed number. The inner ISNULL turns a NULL code into
        ' 0, and the outer one returns 0 when no row matches. A positive key fills Label14 and
        ' moves focus to the rate box; otherwise the label is cleared.
        TextBox5.Tag = funcion.ExecuteScalar("SELECT ISNULL((Select ISNULL(CODSUCURSAL,0) FROM SUCURSAL WHERE NUMSUCURSAL='" & SqlTexto(TextBox5.Text) & "'),0) ")
        If TextBox5.Tag > 0 Then
            Mensaje(funcion.descripcion_rango(TextBox5, Label14, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
            TxtMoneda5.Focus()
        Else
            Label14.Text = ""
        End If
    End Sub
    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub
End Class
