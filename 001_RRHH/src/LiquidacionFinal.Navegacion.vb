' Shows a saved final settlement and its employee data on the form, handles the currency's
' decimals and exchange rate, and moves focus between fields from the keyboard. Ultimo picks a
' settlement code from the last row of dtCodigo, while Buscar takes it from a search into
' TextBox6.Tag. Both then go through the same loader, which queries dtDescripcion, binds it to the
' controls for a moment, works out the service time and daily average, calls CargarDetalle, and
' removes the bindings. Form fields carry state between these methods: dtCodigo, dtDescripcion,
' canDecimales, CodLiquidacionEmpleado and the Campo_clave_tablas search result. Each KeyPress
' handler moves focus on Enter (13); some also open a lookup or show a field message on '*' (42),
' or drop characters not found in StringCadena.
Partial Public Class LiquidacionFinal
    Inherits System.Windows.Forms.Form

    Private Sub Ultimo()
        VerificarDatos()
        ' With 5 rows in dtCodigo this sets the position to 4, the last row; AsignarDataBinds then
        ' reads that row's CODLIQUIDACION through the TextBox6.Tag binding.
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub
    Private Sub Buscar()
        ' The search lists settlements by the employee's trimmed surname and name, returns
        ' L.CODLIQUIDACION, and adds the settlement date in SQL Server style 103 (dd/mm/yyyy),
        ' with an empty string when the date is null.
        Buscar_Tabla("LIQUIDACIONSUELDO L INNER JOIN EMPLEADO E ON L.CODEMPLEADO = E.CODEMPLEADO ", "LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) ", "L.CODLIQUIDACION", "L.CODLIQUIDACION", "Buscar Liquidación Final", "L.CODEMPRESA = ", "", "", "ISNULL(CONVERT(VARCHAR(10),L.FECHALIQUIDACION,103),'')", "Fecha Liquidación", "", "", "", "", "", "", "")
        ' A zero key is read as "nothing chosen", and the form keeps the record it is showing.
        If Campo_clave_tablas <> 0 Then
            ' The search result goes straight into TextBox6.Tag and dtCodigo's position stays
            ' where it was, so the next step has to be the loader variant that does not bind
            ' TextBox6.
            TextBox6.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub
    ''' <summary>
    ''' Sets the currency fields from the first row that funcion.Predeterminado returns.
    ''' TextBox3.Tag must be set before DecimalMoneda and MonedaCotizacion, because both of them
    ''' read the currency code from it.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtMoneda As New DataTable
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            ' When no row comes back, only a message is shown, and the currency, decimal and rate
            ' fields keep their previous values.
            If dtMoneda.Rows.Count <> 0 Then
                TextBox3.Tag = dtMoneda.Rows(0).Item("CODMONEDA")
                TextBox3.Text = dtMoneda.Rows(0).Item("NUMMONEDA")
                Label6.Text = dtMoneda.Rows(0).Item("DESMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada", WinPopup1)
            End If
        Catch ex As Exception
            Mensaje(ex.Message, WinPopup1)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Looks up the exchange rates for the currency in TextBox3.Tag on the date in Fecha1 and
    ''' writes the sale rates into TxtMoneda1 and TxtMoneda2.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtCotizacion As New DataTable
        Try
            dtCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, TextBox3.Tag, Fecha1.FechaCadena).Tables("Table")
            If dtCotizacion.Rows.Count <> 0 Then
                ' A null rate fails in CDec and ends in the Catch, which shows the error; the rate
                ' fields keep their previous values.
                TxtMoneda1.TextoSQL(CDec(dtCotizacion.Rows(0).Item("COTIZACION1VENTA")))
                TxtMoneda2.TextoSQL(CDec(dtCotizacion.Rows(0).Item("COTIZACION2VENTA")))

            Else
                ' The message shows Fecha1 as it appears on screen, while the lookup used
                ' Fecha1.FechaCadena.
                Dim Mensaje1 As String = ("No existe una cotización cargada para la fecha " & Fecha1.Text)
                Mensaje(Mensaje1, WinPopup1)
            End If
        Catch ex As Exception
            Mensaje(ex.Message, WinPopup1)
        Finally
            ' The table is disposed on every path, including after an error has been shown.
            dtCotizacion.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' When the currency row has a nonzero DECIMALES value, amounts get CANDECIMALESIMPORTE
    ''' decimals; otherwise they get 0. The rate boxes TxtMoneda1 to TxtMoneda4 are not set here.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox3.Tag), EmpCodigo) <> 0 Then
            canDecimales = CANDECIMALESIMPORTE
        Else
            canDecimales = 0
        End If
        ' The same count goes to all seven amount boxes, so every amount on the form uses the same
        ' precision.
        TxtMoneda8.TxtMonedaDecimales = canDecimales
        TxtMoneda9.TxtMonedaDecimales = canDecimales
        TxtMoneda10.TxtMonedaDecimales = canDecimales
        TxtMoneda5.TxtMonedaDecimales = canDecimales
        TxtMoneda6.TxtMonedaDecimales = canDecimales
        TxtMoneda7.TxtMonedaDecimales = canDecimales
        TxtMoneda11.TxtMonedaDecimales = canDecimales
    End Sub
    ''' <summary>
    ''' A control property can hold only one binding, and WinForms throws when a second one is
    ''' added. For that reason this runs before each round of Add calls, and again afterwards to
    ''' detach the controls.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        TextBox6.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox15.DataBindings.Clear()
        TextBox16.DataBindings.Clear()
        TextBox17.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda6.DataBindings.Clear()
        TxtMoneda8.DataBindings.Clear()
        TxtMoneda9.DataBindings.Clear()
        TxtMoneda10.DataBindings.Clear()
        Label2.DataBindings.Clear()
        Label35.DataBindings.Clear()
        Label36.DataBindings.Clear()
        Label37.DataBindings.Clear()
        Label6.DataBindings.Clear()
        Fecha1.DataBindings.Clear()
        Fecha4.DataBindings.Clear()
        Fecha5.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Loads the settlement at dtCodigo's current position. Ultimo calls it after moving the
    ''' position, and the body must match AsignarDataBindsBuscar except for the TextBox6 binding.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        ' TextBox6.Tag now follows dtCodigo's current row, and the query two lines down reads the
        ' settlement code from it.
        TextBox6.DataBindings.Add(New Binding("Tag", dtCodigo, "CODLIQUIDACION"))
        ' The rows of the old table are cleared before the variable is pointed at the newly
        ' returned table.
        dtDescripcion.Rows.Clear()
        ' The controls bound below show the first row of the new table, because a fresh table
        ' starts at position 0.
        dtDescripcion = SentLiquidacion.DsRecorrerMovimiento(Val(TextBox6.Tag))
        TextBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODEMPLEADO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMEMPLEADO"))
        Label2.DataBindings.Add(New Binding("Text", dtDescripcion, "EMPLEADO"))
        Label35.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
        Label36.DataBindings.Add(New Binding("Text", dtDescripcion, "DESDEPARTAMENTO"))
        Label37.DataBindings.Add(New Binding("Text", dtDescripcion, "FUNCION"))
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAINGRESO"))
        Fecha4.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHASALIDA"))
        Fecha5.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHALIQUIDACION"))
        TextBox8.DataBindings.Add(New Binding("Text", dtDescripcion, "ANTIGUEDAD"))
        TextBox16.DataBindings.Add(New Binding("Text", dtDescripcion, "MOTIVOSALIDA"))
        TextBox15.DataBindings.Add(New Binding("Text", dtDescripcion, "OBS1"))
        TextBox17.DataBindings.Add(New Binding("Text", dtDescripcion, "OBS2"))
        TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODMONEDA"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMONEDA"))
        Label6.DataBindings.Add(New Binding("Text", dtDescripcion, "DESMONEDA"))
        TextBox4.DataBindings.Add(New Binding("Text", dtDescripcion, "PREPARO"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "REVISO"))
        ' This call comes after the TextBox3.Tag binding, so the DECIMALES lookup uses the loaded
        ' record's currency and not the previous one.
        DecimalMoneda()
        ' TextBox4 gets two bindings: Text for PREPARO and Tag for CODLIQUIDACION. The Tag value
        ' is copied into CodLiquidacionEmpleado right away.
        TextBox4.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODLIQUIDACION"))
        CodLiquidacionEmpleado = Val(TextBox4.Tag)
        TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION1"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION2"))
        TxtMoneda8.DataBindings.Add(New Binding("Text", dtDescripcion, "PROMEDIO"))
        ' A null PROMEDIO shows as empty text. Converting "" to CargarOtro's Decimal parameter
        ' would throw, so the text is set to 0 first.
        If TxtMoneda8.Text = "" Then TxtMoneda8.Text = 0
        ' CargarOtro reads Fecha1 and Fecha4, which is why it runs only after those two date
        ' bindings have been added.
        CargarOtro(TxtMoneda8.Text)
        CargarDetalle()
        ' Removes the bindings after the row is shown, so the controls keep the loaded values but
        ' no longer follow or write back to dtDescripcion. The TextoSQL calls below then only
        ' reformat the plain text; the rates come as the query's text ("7300.0000"), which Val reads.
        LimpiarDatabinds()
        TxtMoneda1.TextoSQL(Val(TxtMoneda1.Text))
        TxtMoneda2.TextoSQL(Val(TxtMoneda2.Text))
        ' Unlike the two rates above, these amounts are passed on as text without Val.
        TxtMoneda8.TextoSQL(TxtMoneda8.Text)
        TxtMoneda9.TextoSQL(TxtMoneda9.Text)
        TxtMoneda10.TextoSQL(TxtMoneda10.Text)

    End Sub
    ''' <summary>
    ''' Same steps as AsignarDataBinds, but TextBox6 is not bound to dtCodigo, because Buscar has
    ''' already written the code into its Tag. Any change to one loader has to be copied to the
    ''' other.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()
        dtDescripcion.Rows.Clear()
        dtDescripcion = SentLiquidacion.DsRecorrerMovimiento(Val(TextBox6.Tag))
        TextBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODEMPLEADO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMEMPLEADO"))
        Label2.DataBindings.Add(New Binding("Text", dtDescripcion, "EMPLEADO"))
        Label35.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
        Label36.DataBindings.Add(New Binding("Text", dtDescripcion, "DESDEPARTAMENTO"))
        Label37.DataBindings.Add(New Binding("Text", dtDescripcion, "FUNCION"))
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAINGRESO"))
        Fecha4.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHASALIDA"))
        Fecha5.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHALIQUIDACION"))
        TextBox8.DataBindings.Add(New Binding("Text", dtDescripcion, "ANTIGUEDAD"))
        TextBox16.DataBindings.Add(New Binding("Text", dtDescripcion, "MOTIVOSALIDA"))
        TextBox15.DataBindings.Add(New Binding("Text", dtDescripcion, "OBS1"))
        TextBox17.DataBindings.Add(New Binding("Text", dtDescripcion, "OBS2"))
        TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODMONEDA"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMONEDA"))
        Label6.DataBindings.Add(New Binding("Text", dtDescripcion, "DESMONEDA"))
        TextBox4.DataBindings.Add(New Binding("Text", dtDescripcion, "PREPARO"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "REVISO"))
        DecimalMoneda()
        TextBox4.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODLIQUIDACION"))
        CodLiquidacionEmpleado = Val(TextBox4.Tag)
        TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION1"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION2"))
        TxtMoneda8.DataBindings.Add(New Binding("Text", dtDescripcion, "PROMEDIO"))
        If TxtMoneda8.Text = "" Then TxtMoneda8.Text = 0
        CargarOtro(TxtMoneda8.Text)
        CargarDetalle()
        LimpiarDatabinds()
        TxtMoneda1.TextoSQL(Val(TxtMoneda1.Text))
        TxtMoneda2.TextoSQL(Val(TxtMoneda2.Text))
        TxtMoneda8.TextoSQL(TxtMoneda8.Text)
        TxtMoneda9.TextoSQL(TxtMoneda9.Text)
        TxtMoneda10.TextoSQL(TxtMoneda10.Text)

    End Sub
    ''' <summary>
    ''' Fills the service time from Fecha1 (start) to Fecha4 (end), counting both ends, and derives
    ''' the daily figure from the monthly average. IsDate and CDate parse the dates with the current
    ''' culture.
    ''' </summary>
    Private Sub CargarOtro(ByVal promedio As Decimal)
        If IsDate(Fecha1.Text) And IsDate(Fecha4.Text) Then
            ' Months are inclusive days / 365 * 12, rounded to two places. For example, 01/01/2020
            ' to 31/12/2020 gives 365 + 1 = 366 days and 366 / 365 * 12 = 12.03 months.
            TextBox9.Text = Math.Round((DateDiff(DateInterval.Day, CDate(Fecha1.Text), CDate(Fecha4.Text)) + 1) / 365 * 12, 2)
            TextBox10.Text = (DateDiff(DateInterval.Day, CDate(Fecha1.Text), CDate(Fecha4.Text)) + 1)
        Else
            ' If either date is missing or cannot be read, both duration boxes are left empty and
            ' no 0 is written.
            TextBox9.Text = ""
            TextBox10.Text = ""
        End If
        ' The daily figure is the average divided by 30; an average of 3000000 gives 100000. A
        ' zero or negative average sets both boxes to 0.
        If promedio > 0 Then
            TxtMoneda8.Text = promedio
            TxtMoneda9.Text = promedio / 30
        Else
            TxtMoneda8.Text = 0
            TxtMoneda9.Text = 0
        End If
        ' TxtMoneda10 is reset to 0 each time a record is loaded.
        TxtMoneda10.Text = 0
    End Sub
    ''' <summary>
    ''' A character not found in StringCadena is dropped: tecla becomes 0 and the key is marked
    ''' handled. Enter moves to Fecha1, and '*' opens the employee lookup.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                Fecha1.Focus()
            End If
            If tecla = 42 Then
                ' The lookup lists only employees of the company whose FECHASALIDA is filled. Its
                ' extra columns are name, document, exit date in style 103, and IPS number.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "FECHASALIDA IS NOT NULL AND CODEMPRESA = ", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "ISNULL(CONVERT(VARCHAR(10),FECHASALIDA,103),'')", "Fecha Salida", "NUMEROIPS", "Número IPS", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    ' Label2 gets the surname and name of the selected key, trimmed on the left.
                    Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Campo_clave_tablas, EmpCodigo)
                End If
                ' '*' is always consumed, whether or not a row was picked, so it never ends up in
                ' the box.
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' In these handlers tecla is never set to 0, so a key is marked handled only when its own code
    ''' is 0; Enter and '*' still reach the control.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha4.Focus()
        End If
        ' '*' shows the date control's own Mensaje text in the popup.
        If tecla = 42 Then
            Mensaje(Fecha1.Mensaje, WinPopup1)
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha5.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha4.Mensaje, WinPopup1)
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub Fecha5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha5.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox16.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha5.Mensaje, WinPopup1)
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Enter carries focus on through TextBox8, TextBox9, TextBox10 and TextBox15 into the amount
    ''' boxes.
    ''' </summary>
    Private Sub Textbox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox8.Focus()
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox9.Focus()
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub Textbox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox10.Focus()
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub Textbox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox15.Focus()
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub Textbox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TxtMoneda8.Focus()
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' The amount boxes use the same StringCadena filter as TextBox1, and Enter steps through
    ''' TxtMoneda8, TxtMoneda9, TxtMoneda10 and then TextBox17.
    ''' </summary>
    Private Sub TxtMoneda8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda8.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TxtMoneda9.Focus()
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub TxtMoneda9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda9.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TxtMoneda10.Focus()
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub TxtMoneda10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda10.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox17.Focus()
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' From the observations, Enter moves into the detail-entry fields, starting with the movement
    ''' type.
    ''' </summary>
    Private Sub Textbox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox7.Focus()
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter on an empty movement type skips the detail row and goes to the currency box TextBox3;
    ''' with a type entered, focus goes to the first detail date.
    ''' </summary>
    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            If TextBox7.Text = "" Then
                TextBox3.Focus()
            Else
                Fecha2.Focus()
            End If

        End If
        If tecla = 42 Then
            ' Unlike the employee lookup, no filter is passed here, so the search lists movement
            ' types from TIPOMOVIMIENTOSUELDO by trimmed description.
            Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "RTRIM(DESTIPOMOV)", "CODTIPOMOV", "RTRIM(NUMTIPOMOV)", "Buscar Tipo Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox7.Tag = Campo_clave_tablas
                TextBox7.Text = Campo_numero_tablas
                ' TextBox5 gets the description of the chosen type, and TextBox7 keeps its key in
                ' Tag and its number in Text.
                TextBox5.Text = funcion.Descripcion_Tabla("LTRIM(DESTIPOMOV)", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Campo_clave_tablas, EmpCodigo)
            End If
            ' '*' is consumed in every case, so it is not typed into the type box.
            tecla = 0
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub Textbox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha2.Focus()
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' This handler and the next never set e.Handled, so every key reaches the date control.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha3.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha2.Mensaje, WinPopup1)
        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TxtMoneda3.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha3.Mensaje, WinPopup1)
        End If
    End Sub

    ''' <summary>
    ''' Detail amounts follow the order TxtMoneda3, TxtMoneda4, TxtMoneda11, TxtMoneda5, and each
    ''' one is filtered by StringCadena.
    ''' </summary>
    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TxtMoneda4.Focus()
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub TxtMoneda4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TxtMoneda11.Focus()
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub TxtMoneda11_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda11.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TxtMoneda5.Focus()
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The last detail amount ends the row: Enter calls AgregarDetalle when the value is numeric,
    ''' for example "1500".
    ''' </summary>
    Private Sub TxtMoneda5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda5.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                ' IsNumeric uses the current culture; when the text fails, focus moves to
                ' TxtMoneda7 and no detail row is added.
                If IsNumeric(TxtMoneda5.Text) Then
                    AgregarDetalle()
                Else
                    TxtMoneda7.Focus()
                End If
            End If
        End If
        If tecla = 0 Then e.Handled = True

    End Sub
End Class
