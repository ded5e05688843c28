Imports MireVia
Imports System.IO
Imports System.Reflection
Imports System.Xml

''' <summary>
''' Collects a date period, an optional employee-number range and a currency with its exchange
''' rates, then asks sentGenerar to create the current-account discount movements of type
''' CTACTECLIENTES. On load it resets the criteria, fills in the default currency and its rates,
''' labels the controls, and restores the window state and gradient colors from an XML settings file
''' beside the executable; it writes them back when the form closes. The generate button builds
''' three SQL filter fragments from the range and validates the input. It stops if a closing already
''' exists for Fecha3's month, and asks for confirmation if movements for that month were already
''' generated. Fecha1 supplies the date used to look up exchange rates.
''' </summary>
Public Class GeneracionDescuentoCtaCte2
    ''' <summary>
    ''' Receives SUELDO in Texto and performs the generation in cmdctacte_Click.
    ''' </summary>
    Dim sentGenerar As New Generacion
    ''' <summary>
    ''' ArmarCondicion rebuilds all three. condicion filters on E.NUMEMPLEADO and goes to the
    ''' generator. condicion2 and condicion3 filter on CODEMPLEADO under the P and md aliases of the
    ''' two period checks.
    ''' </summary>
    Dim condicion As String
    Dim condicion2 As String
    Dim condicion3 As String
    ''' <summary>
    ''' ColorChanged keeps these names in step with the pickers. The settings file is written from
    ''' the pickers' own colors, not from these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda to 0 or CANDECIMALESIMPORTE and passed to the generator.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' porcentaje and movimientos are both read from the TIPOMOVIMIENTOSUELDO row for
    ''' CTACTECLIENTES in cmdctacte_Click. A zero in movimientos stops generation.
    ''' </summary>
    Dim porcentaje As Decimal
    Dim movimientos As Long


#Region "Color Fondo"

    ''' <summary>
    ''' Refresh triggers OnPaintBackground, so the gradient is redrawn with the newly chosen colors.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        ' refresh the form, the paint method will make the changes

        Me.Refresh()

        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub


    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient running from TopLeftColor to
    ''' BottomRightColor.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' handle the LinearGradient brush

        Dim gradientBrush As Drawing.Brush

        Try

            gradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush( _
            Me.ClientRectangle, TopLeftColor.Color, _
            BottomRightColor.Color, Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(gradientBrush, Me.ClientRectangle)

        Catch

        Finally

            ' The Finally disposes the brush whether or not the fill succeeded, so no GDI brush is
            ' left behind on each repaint.
            If Not gradientBrush Is Nothing Then

                gradientBrush.Dispose()

            End If

        End Try

    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so it must be repainted after every resize or it
    ''' would stretch incorrectly.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()

    End Sub

#End Region

#Region "Configuraciones"
    ''' <summary>
    ''' Restores the window state and the two gradient colors saved by _Closing. It matches each add
    ''' element's key against the form's Name, and against Name plus "Color1" or "Color2".
    ''' </summary>
    Private Sub Configuraciones()

        Dim ArchivoGlobal As Assembly = Assembly.GetExecutingAssembly()
        Dim rutaGlobal As String = ArchivoGlobal.Location
        Dim dirName2 As String = Path.GetDirectoryName(rutaGlobal)
        Dim fileinfosAppSettings As New FileInfo(dirName2 & "\ElriVo.xml")
        Dim xmlAppSettings As New XmlDocument()
        xmlAppSettings.Load(fileinfosAppSettings.FullName)

        ' The file must contain a configuration/Usuario element, and every add element needs key
        ' and value attributes, or these lookups throw before the form finishes loading.
        For Each nodeLocal As XmlNode In xmlAppSettings("configuration")("Usuario")
            If nodeLocal.Name = "add" Then
                If nodeLocal.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A value of "1" means maximized. Any other value gives a normal window,
                    ' matching the "1"/"0" written on close.
                    If nodeLocal.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If

                End If

                If nodeLocal.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color1" Then
                    ' The value is a Color.Name string written by _Closing, so the saved colors
                    ' round-trip through ColorDesdeNombre.
                    TopLeftColor.Color = ColorDesdeNombre(nodeLocal.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodeLocal.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodeLocal.Attributes.GetNamedItem("value").Value.ToString)
                End If

            End If

        Next

    End Sub

#End Region
#Region "Salir"
    ''' <summary>
    ''' Writes the current window state and color names back into the same keys, then saves the
    ''' file. Keys not already present are not added, so a form with no entries saves nothing new.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim ArchivoGlobal As Assembly = Assembly.GetExecutingAssembly()
        Dim rutaGlobal As String = ArchivoGlobal.Location
        Dim dirName2 As String = Path.GetDirectoryName(rutaGlobal)
        Dim fileinfosAppSettings As New FileInfo(dirName2 & "\ElriVo.xml")
        Dim xmlAppSettings As New XmlDocument()
        xmlAppSettings.Load(fileinfosAppSettings.FullName)

        For Each nodeLocal As XmlNode In xmlAppSettings("configuration")("Usuario")
            If nodeLocal.Name = "add" Then
                If nodeLocal.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodeLocal.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodeLocal.Attributes.GetNamedItem("value").Value = "0"
                    End If

                End If

                If nodeLocal.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color1" Then
                    nodeLocal.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodeLocal.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color2" Then
                    nodeLocal.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If

        Next

        xmlAppSettings.Save(fileinfosAppSettings.FullName)


    End Sub
    ''' <summary>
    ''' Closes the form when Esc (code 27) is pressed. Texto attaches it to the form's KeyPress.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub

#End Region
#Region "Limpiar"
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox8.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label19.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""


        ' The amount boxes show CANDECIMALESIMPORTE decimals only when the company's main currency
        ' uses decimals; otherwise they show none.
        If funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE

        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0

        End If

        RadioButton3.Checked = True

        Fecha1.Text = DateAndTime.Now.ToShortDateString
        ' Fecha2 becomes day 1 of the current month. Fecha3 becomes the last day, from
        ' DaysInMonth; in a 30-day month the string is "30/m/yyyy". The strings are built
        ' day-first before CDate parses them.
        Fecha2.Text = CDate("01" & "/" & DateAndTime.Now.Month.ToString & "/" & DateAndTime.Now.Year.ToString).ToShortDateString
        Fecha3.Text = CDate(System.DateTime.DaysInMonth(DateAndTime.Now.Year, DateAndTime.Now.Month) & "/" & DateAndTime.Now.Month.ToString & "/" & DateAndTime.Now.Year.ToString).ToShortDateString
        ' Each non-empty date reloads the default currency and the rates for Fecha1. In practice
        ' this runs up to three times with the same result.
        If (Fecha1.FechaCadena <> "") Then
            MonedaPredeterminada()
        End If
        If (Fecha2.FechaCadena <> "") Then
            MonedaPredeterminada()
        End If
        If (Fecha3.FechaCadena <> "") Then
            MonedaPredeterminada()
        End If
        ' Fecha1 stays hidden until "Por una Fecha dada" is chosen, although it still holds
        ' today's date and drives the rate lookup.
        Label9.Visible = False
        Fecha1.Visible = False
    End Sub

#End Region
#Region "Texto"
    ''' <summary>
    ''' Sets the captions and tooltips and passes Sueldo to the generator. It also attaches the Esc
    ''' handler, so calling it more than once would attach Salir again.
    ''' </summary>
    Private Sub Texto()

        sentGenerar.SUELDO = Sueldo

        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label9.Text = "Fecha"
        Label16.Text = "Moneda"
        Label17.Text = "Cotización 1"
        Label18.Text = "Cotización 2"
        Label20.Text = "Desde Fecha"
        Label23.Text = "Hasta Fecha"
        RadioButton1.Text = "1er. Vecimiento"
        RadioButton2.Text = "Por una Fecha dada"
        RadioButton3.Text = "Todos"

        cmdLimpiar.Text = "&Limpiar"
        cmdctacte.Text = "&Generar Cta. Cte."

        Tool.SetToolTip(cmdctacte, "Genera el Movimiento  a los Descuentos de Cuenta Corriente")
        Tool.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        AddHandler KeyPress, AddressOf Salir

    End Sub
#End Region
#Region "Foco"
#End Region
#Region "Load"
    ''' <summary>
    ''' Order matters. Limpiar needs the events assigned, and Configuraciones runs last so the saved
    ''' window state and colors override the defaults.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        Configuraciones()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub


#End Region
#Region "KeyPress"
    ''' <summary>
    ''' For the date boxes, Enter (13) moves focus along the form and '*' (42) shows the control's
    ''' Mensaje text. Here Enter does nothing.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = 13 Then
        End If
        If keyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = 13 Then
            Fecha3.Focus()
        End If
        If keyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = 13 Then
            TextBox3.Focus()
        End If
        If keyAscii = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Restricts input to the characters in StringCadena. Enter moves to the upper bound, and '*'
    ''' opens an employee search by surname with name, DNI and IPS columns.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        ' A character not found in StringCadena is zeroed and then swallowed via e.Handled. Enter
        ' and '*' reach the checks below only if StringCadena contains them.
        If InStr(StringCadena, (Chr(keyAscii))) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TextBox4.Focus()
            End If
            If keyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", _
                               "NOMBRE", "Nombre", _
                               "DOCUMENTOIDENTIDAD", "DNI", _
                               "NUMEROIPS", "Número IPS", "", "", "")
                ' A nonzero Campo_clave_tablas means a row was picked. Its key goes into Tag for
                ' the CODEMPLEADO filters and its number into Text for the NUMEMPLEADO filter.
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas : TextBox3.Text = Campo_numero_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                ' Zeroing the key swallows the '*' so it is not typed into the box.
                keyAscii = 0
            End If
        End If
        If keyAscii = 0 Then e.Handled = True

    End Sub

    ''' <summary>
    ''' Same rules as TextBox3 but for the upper bound of the range. Enter jumps straight to the
    ''' generate button.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, (Chr(keyAscii))) = 0 Then
            keyAscii = 0
        Else

            If keyAscii = 13 Then
                cmdctacte.Focus()
            End If
            If keyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", _
                               "NOMBRE", "Nombre", _
                               "DOCUMENTOIDENTIDAD", "DNI", _
                               "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas : TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                keyAscii = 0
            End If
        End If
        If keyAscii = 0 Then e.Handled = True

    End Sub

#End Region
#Region "Key Down"
    ''' <summary>
    ''' Up goes back to the option buttons. Down is swallowed, so the arrow does not change the
    ''' date.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                RadioButton2.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Arrow keys walk the chain Fecha2, Fecha3, TextBox3, TextBox4, TextBox8. Up from Fecha2 goes
    ''' back to TextBox4.
    ''' </summary>
    Private Sub Fecha2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub

#End Region
#Region "Validated"
#Region "Fecha"
    ''' <summary>
    ''' Validating any date refreshes the default currency and rates. Editing Fecha1 is what changes
    ''' the rate date.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
        If Fecha1.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
        If Fecha2.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
        If Fecha3.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If
    End Sub

#End Region
#Region "TextBox"
    ''' <summary>
    ''' Shows the employee's name in Label6 and stores the CODEMPLEADO matching the typed
    ''' NUMEMPLEADO in Tag. That Tag is what ArmarCondicion writes into condicion2 and condicion3.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox4.Text, EmpCodigo)
    End Sub

#End Region
#End Region
#Region "Validaciones"
    ''' <summary>
    ''' Requires Fecha1 and Fecha2, and, when both bounds are filled, an upper bound not below the
    ''' lower. It focuses the offending control and returns False on the first failure.
    ''' </summary>
    Function Validaciones() As Boolean

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        ElseIf (TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0) Then
            ' The bounds are compared as strings, not numbers, following the same text ordering as
            ' the NUMEMPLEADO filter.
            If TextBox4.Text < TextBox3.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False
            End If
        End If

        Return True

    End Function
#End Region
#Region "Armar Condición"
    ''' <summary>
    ''' Each fragment starts with "AND " so callers can append it after an existing WHERE clause.
    ''' Both bounds empty leaves all three empty, which selects every employee.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = "" : condicion2 = "" : condicion3 = ""
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then

            ' Quotes are doubled so typed text stays inside the SQL string literal.
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "' AND E.NUMEMPLEADO <= '" & Replace(TextBox4.Text, "'", "''") & "' "
            ' The CODEMPLEADO bounds come from the Tags set at validation or lookup, not from the
            ' typed text.
            condicion2 = condicion2 & "AND P.CODEMPLEADO >= " & TextBox3.Tag & " AND P.CODEMPLEADO <=" & TextBox4.Tag & ""
            condicion3 = condicion3 & "AND md.CODEMPLEADO >= " & TextBox3.Tag & " AND md.CODEMPLEADO <=" & TextBox4.Tag & ""
        Else
            ' With only one bound filled, the filter is open-ended on the other side. The
            ' CODEMPLEADO value is quoted in these branches.
            If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
                condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "'"
                condicion2 = condicion2 & "AND P.CODEMPLEADO >= '" & TextBox3.Tag & "'"
                condicion3 = condicion3 & "AND md.CODEMPLEADO >= '" & TextBox3.Tag & "'"
            End If
            If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
                condicion = condicion & "AND E.NUMEMPLEADO <= '" & Replace(TextBox4.Text, "'", "''") & "' "
                condicion2 = condicion2 & "AND P.CODEMPLEADO<= '" & TextBox4.Tag & "' "
                condicion3 = condicion3 & "AND md.CODEMPLEADO<= '" & TextBox4.Tag & "' "
            End If
        End If

    End Sub

#End Region
#Region "Moneda Predeterminada"
    ''' <summary>
    ''' Loads the company's default currency into TextBox8 (Tag holds CODMONEDA, Text holds
    ''' NUMMONEDA), then its decimals and rates. Any error is reported through Mensaje rather than
    ''' raised.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtMoneda As DataTable = New DataTable
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                TextBox8.Tag = dtMoneda.Rows(0).Item("CODMONEDA")
                TextBox8.Text = dtMoneda.Rows(0).Item("NUMMONEDA")
                Label19.Text = dtMoneda.Rows(0).Item("DESMONEDA")
                ' TextBox8.Tag must be set first, because both DecimalMoneda and MonedaCotizacion
                ' read it.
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
    ''' Fills the two rate boxes with the sale quotes of the selected currency for Fecha1's date. If
    ''' no rate row exists it shows a message and leaves the boxes unchanged.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtMoneda As DataTable = New DataTable


        Try
            ' If TextBox8.Tag is empty, CLng throws here and the Catch reports it.
            dtMoneda = funcion.Moneda_Cotizacion(EmpCodigo, CLng(TextBox8.Tag), Fecha1.FechaCadena).Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                TxtMoneda1.TextoSQL(CDec(dtMoneda.Rows(0).Item("COTIZACION1VENTA")))
                TxtMoneda2.TextoSQL(CDec(dtMoneda.Rows(0).Item("COTIZACION2VENTA")))
            Else
                Dim textoMensaje As String = "No existe una cotización cargada para la fecha " & Fecha1.Text
                Mensaje(textoMensaje)
            End If
        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
            dtMoneda.Dispose()
        End Try

    End Sub


#End Region
#Region "Decimales de Moneda"
    ''' <summary>
    ''' A currency whose DECIMALES value is 0 generates amounts with no decimals; any other value
    ''' uses CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox8.Tag), EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
#End Region
#Region "Radio Button"

    ''' <summary>
    ''' Only "Por una Fecha dada" shows Fecha1; the other two options hide it again.
    ''' </summary>
    Private Sub RadioButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        If RadioButton2.Checked = True Then
            Label9.Visible = True
            Fecha1.Visible = True

        End If
    End Sub

    Private Sub RadioButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        If RadioButton1.Checked = True Then
            Label9.Visible = False
            Fecha1.Visible = False
        End If
    End Sub

    Private Sub RadioButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        If RadioButton3.Checked = True Then
            Label9.Visible = False
            Fecha1.Visible = False
        End If
    End Sub
#End Region
#Region "Generar"

    ''' <summary>
    ''' Runs the pre-checks and then the generation for the chosen range and period.
    ''' </summary>
    Private Sub cmdctacte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdctacte.Click
        Dim vencimiento As Integer
        ' The filters are built before validation, so they exist even when validation fails and
        ' the method exits.
        ArmarCondicion()
        If Validaciones() = False Then Exit Sub
        ' Finds the highest closing code whose start and end dates both fall in Fecha3's month and
        ' year, for this company, movement type and active employees in the range. The outer
        ' ISNULL makes an empty result come back as 0.
        Dim cierrePeriodoEmpleados As String = funcion.ExecuteScalar("select isnull((select isnull(max(P.CODCIERRE),0) from procesocierre p with(nolock)" & vbCrLf &
            " inner join empleado e with(nolock) on P.codempleado=e.codempleado " & vbCrLf &
            " where MONTH(FECHADESDE) =  MONTH(CAST('" & Fecha3.FechaCadena & "' AS DATETIME)) and " & vbCrLf &
            " YEAR(FECHADESDE) =  YEAR(CAST('" & Fecha3.FechaCadena & "' AS DATETIME)) " & vbCrLf &
            " AND MONTH(FECHAHASTA) =  MONTH(CAST('" & Fecha3.FechaCadena & "' AS DATETIME)) and " & vbCrLf &
            " YEAR(FECHAHASTA) =  YEAR(CAST('" & Fecha3.FechaCadena & "' AS DATETIME)) " & vbCrLf &
            " and p.codempresa = " & EmpCodigo & " AND CODTIPOMOV=" & CTACTECLIENTES & " " & vbCrLf &
            " and e.FECHASALIDA is null " & condicion2 & " ),0)")
        ' Any closing found blocks generation outright, with no override.
        If CDbl(cierrePeriodoEmpleados) > 0 Then
            MsgBox("Este movimiento es parte de una Liquidación que ya fue cerrada." & vbNewLine & " NO es posible Generarlo..", vbInformation)
            Exit Sub
        End If

        ' Same month test against movement dates, looking for existing CTACTECLIENTES movements
        ' for active employees in the range.
        Dim movimientoPeriodoEmpleados As String = funcion.ExecuteScalar("select isnull((select isnull(max(m.CODMOVI),0) from movisueldo m with(nolock)" & vbCrLf &
            " inner join movisueldodetalle md with(nolock) on m.codmovi=md.codmovi " & vbCrLf &
            " inner join empleado e with(nolock) on md.codempleado=e.codempleado " & vbCrLf &
            " where MONTH(FECHAMOVI) =  MONTH(CAST('" & Fecha3.FechaCadena & "' AS DATETIME)) and " & vbCrLf &
            " YEAR(FECHAMOVI) =  YEAR(CAST('" & Fecha3.FechaCadena & "' AS DATETIME)) " & vbCrLf &
            " and m.codempresa = " & EmpCodigo & " AND CODTIPOMOV=" & CTACTECLIENTES & " " & vbCrLf &
            " and e.FECHASALIDA is null " & condicion3 & " ),0)")
        If CDbl(movimientoPeriodoEmpleados) > 0 Then
            Dim message = New frmMensaje()
            ' If FechaCadena is in dd/mm/yyyy form, Substring(3, 7) yields the mm/yyyy part shown
            ' in the prompt.
            message.lblMensaje.Text = "Ya existe un movimiento generado en el período " & Fecha3.FechaCadena.Substring(3, 7) & vbNewLine &
                "¿Desea generar este movimiento de todos modos?"
            Dim respuesta As DialogResult = message.ShowDialog()
            message.Dispose()
            ' Only an explicit Yes continues. Closing the dialog in any other way cancels.
            If respuesta <> DialogResult.Yes Then
                Exit Sub
            End If
        End If

        ' Maps the options to the code passed to the generator: 1 for first due date, 2 for a
        ' given date, 3 for all.
        If RadioButton1.Checked = True Then
            vencimiento = 1
        ElseIf RadioButton2.Checked = True Then
            vencimiento = 2
        Else
            vencimiento = 3
        End If

        porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", CTACTECLIENTES, EmpCodigo)
        ' A movement type missing from TIPOMOVIMIENTOSUELDO yields 0 here, which the next check
        ' treats as not configured.
        movimientos = funcion.Descripcion_Tabla("''), ISNULL(CODTIPOMOV, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", CTACTECLIENTES, EmpCodigo)

        If movimientos = 0 Then
            Mensaje("No Existe Tipo de Movimientos en Configuración de Sueldos..Atención")
            Exit Sub
        End If

        ' The generator receives all three dates, the currency and both base rates, condicion,
        ' porcentaje, canDecimales and vencimiento, and reports progress on MDI.ProgressBar1. Its
        ' return value is shown as the message.
        Mensaje(sentGenerar.DESCUENTOSCTACTE_1(CTACTECLIENTES, Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion, porcentaje, canDecimales, vencimiento, MDI.ProgressBar1))

    End Sub


#End Region
#Region "Generar Cta Cte"
    ''' <summary>
    ''' Only warns when PRESTAMOS is 0; with a loan movement type defined it does nothing.
    ''' </summary>
    Private Sub cmdadelanto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If PRESTAMOS = 0 Then
            Mensaje("Debe Definir un Tipo de Movimiento para los Prestamos  del Empleado.. Verifique")
            Exit Sub
        End If
    End Sub
#End Region

    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged

    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub TextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub


    Private Sub Fecha3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub


    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub


End Class
