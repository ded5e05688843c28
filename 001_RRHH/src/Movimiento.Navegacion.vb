' Handles the movement form's record-level actions: cancelling an edit, deleting the current
' movement after checks on closed periods and dependent records, moving through the list of
' movements, searching, loading the default currency and its exchange rates, and filtering keys in
' the header fields. Moving to a record calls VerificarDatos, changes the BindingContext position
' over dtCodigo, then rebinds. The rebind takes that record's CODMOVI, reloads dtDescripcion,
' fills the header and detail grids, and then drops every binding so the controls keep plain
' values. Search skips dtCodigo: it sets TextBox1.Tag directly and uses a variant of the rebind
' that always loads the detail grids.
Partial Public Class Movimiento
    Inherits System.Windows.Forms.Form

#Region " Funciones"

    ''' <summary>
    ''' Runs only after the user confirms. The caption of cmdGrabar decides the mode: "&amp;Grabar
    ''' Mod." keeps the loaded record and only leaves edit mode, while any other caption clears the
    ''' form through Limpiar and VerificarDatos.
    ''' </summary>
    Private Sub Cancelar()
        If MsgBox("¿Desea cancelar la operación?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Movimiento RRHH") = MsgBoxResult.Yes Then
            Mensaje("Operación Cancelada", WinPopup1)
            HabilitarBotones()
            cmdNuevo.Focus()
            CargarDatos = True

            ' The button caption is the only edit-mode flag here, so the text must match exactly
            ' what is set when editing starts, or cancel will wipe the record.
            If cmdGrabar.Text = "&Grabar Mod." Then

                ' Restoring the caption and unlocking the header together returns the form to the
                ' state in which a new save is possible.
                cmdGrabar.Text = "&Grabar"
                BloquearCabecera(False)

                ' Zeroes the state and line counters of the detail, panel, loan and purchase
                ' editors as a group, so no editor keeps a line position from the cancelled edit.
                estadoDetalle = 0
                linea = 0

                estadopanel = 0
                lineapanel = 0
                estadoprestamo = 0
                lineaprestamo = 0
                EstadoCompra = 0
                LineaCompra = 0

                ' Any exception from unselecting the grid's current row is swallowed, so
                ' cancelling still finishes when the grid has no usable current row.
                Try
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                Catch ex As Exception
                End Try

            Else
                Limpiar()
                VerificarDatos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order before deleting. Any purchase line with a retention blocks the
    ''' delete. Movements other than AGUINALDO are blocked inside a closed period. CTACTE and
    ''' ANTICIPO/PRESTAMOS then check for documents already generated, and every path confirms
    ''' before calling sentMovimiento.Eliminar with the same arguments.
    ''' </summary>
    Private Sub Eliminar()
        ' The type description is read before any check because it is passed to
        ' sentMovimiento.Eliminar.
        Dim Descripcion As String = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV", TextBox2.Text, EmpCodigo)
        Dim Reten As Object
        ' Stops at the first purchase row whose CODRETEN is above zero. For example, with CODRETEN
        ' values 0, 0 and 5, the third row shows the message and nothing is deleted.
        For i As Integer = 0 To dtCompras.Rows.Count - 1
            Reten = dtCompras.Rows(i).Item("CODRETEN")
            If dtCompras.Rows(i).Item("CODRETEN") > 0 Then
                Mensaje("No se puede Eliminar este Movimiento, tiene Movimiento de Retención en RRHH", WinPopup1)
                Exit Sub
            End If
        Next
        ' Val of an empty Tag is 0, so with no movement loaded nothing is checked or deleted and
        ' only the focus moves to cmdNuevo.
        If Val(TextBox1.Tag) <> 0 Then
            If TextBox2.Tag = AGUINALDO Then

            Else
                ' A result above zero means a closing record of TIPOCIERRE 1 for this company has
                ' a FECHADESDE–FECHAHASTA range that contains the movement date.
                If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", CStr(EmpCodigo), CStr(EmpCodigo)) > 0 Then
                    MsgBox("Este movimiento es parte de una Liquidación que ya fue cerrada." & vbCrLf & " NO es posible Eliminarlo..", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If
            If TextBox2.Tag = CTACTE Then
                ' Looks up affected-invoice rows for this movement's code (TextBox1.Tag) with
                ' GENERADO matched against 2. Any hit means receipts were already generated, and
                ' the delete stops.
                If funcion.Validar_Tabla("GENERADO", "FACTURAAFECTADARRHH", "CODMOVI = " & Val(TextBox1.Tag) & " AND GENERADO", "2 ", CStr(EmpCodigo)) > 0 Then
                    MsgBox("Este movimiento ya Genero Recibo/s en Cta.Cte. NO es posible eliminarlo..", MsgBoxStyle.Information, "No es posible eliminar este Moviminento")
                    Exit Sub
                Else
                    ' Answering No leaves through Exit Sub, so the focus is not moved to cmdNuevo.
                    If MsgBox("¿Está seguro de eliminar este registro? ", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "RRHH - Carga Movimiento") = MsgBoxResult.Yes Then
                        ' On success the form is cleared, and CargarDatos plus VerificarDatos
                        ' reset it for the next entry. On failure the record stays on screen.
                        If sentMovimiento.Eliminar(Val(TextBox1.Tag), Val(TextBox2.Tag), TextBox1.Text, Fecha1.FechaCadena, Val(TextBox3.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, UsuCodigo, EmpCodigo, CTACTE, ANTICIPO, PRESTAMOS, dtCompras, dtRetencion, Descripcion) Then
                            Limpiar()
                            CargarDatos = True
                            VerificarDatos()
                            Mensaje("Registro Eliminado", WinPopup1)
                        Else
                            Mensaje("Registro no fue Eliminado", WinPopup1)
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            ElseIf TextBox2.Tag = ANTICIPO Or TextBox2.Tag = PRESTAMOS Then
                ' This branch matches NUMMOVI against the movement number in TextBox1.Text,
                ' whereas the CTACTE branch uses the internal code held in TextBox1.Tag.
                If funcion.Validar_Tabla("GENERADO", "PRESTAMOAFECTADO", "NUMMOVI = " & Val(TextBox1.Text) & " AND GENERADO", "2 ", CStr(EmpCodigo)) > 0 Then
                    MsgBox("Este movimiento ya Genero Descuentos. NO es posible eliminarlo..", MsgBoxStyle.Information, "No es posible eliminar este Moviminento")
                    Exit Sub
                Else
                    If MsgBox("¿Está seguro de eliminar este registro? ", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "RRHH - Carga Movimiento") = MsgBoxResult.Yes Then
                        If sentMovimiento.Eliminar(Val(TextBox1.Tag), Val(TextBox2.Tag), TextBox1.Text, Fecha1.FechaCadena, Val(TextBox3.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, UsuCodigo, EmpCodigo, CTACTE, ANTICIPO, PRESTAMOS, dtCompras, dtRetencion, Descripcion) Then
                            Limpiar()
                            CargarDatos = True
                            VerificarDatos()
                            Mensaje("Registro Eliminado", WinPopup1)
                        Else
                            Mensaje("Registro no fue Eliminado", WinPopup1)
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            Else
                ' Other movement types have no dependent-document check, only the confirmation
                ' prompt.
                If MsgBox("¿Está seguro de eliminar este registro? ", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "RRHH - Carga Movimiento") = MsgBoxResult.Yes Then
                    If sentMovimiento.Eliminar(Val(TextBox1.Tag), Val(TextBox2.Tag), TextBox1.Text, Fecha1.FechaCadena, Val(TextBox3.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, UsuCodigo, EmpCodigo, CTACTE, ANTICIPO, PRESTAMOS, dtCompras, dtRetencion, Descripcion) Then
                        Limpiar()
                        CargarDatos = True
                        VerificarDatos()
                        Mensaje("Registro Eliminado", WinPopup1)
                    Else
                        Mensaje("Registro no fue Eliminado", WinPopup1)
                    End If
                Else
                    Exit Sub
                End If
            End If
        End If
        ' Reached after a delete succeeds or fails and when no movement is loaded. Every early
        ' Exit Sub skips it.
        cmdNuevo.Focus()
    End Sub

    ''' <summary>
    ''' VerificarDatos runs before the position changes. The CurrencyManager clamps Position to the
    ''' list range, so moving back from the first record or forward from the last one keeps the same
    ''' record and only rebinds it.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        ' Count minus one is the index of the last row in dtCodigo.
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    Private Sub Buscar()
        ' The filter hides movements whose type appears in a TIPOCIERRE 1 closing record for an
        ' employee in the movement's detail, where that record's range is exactly the movement's
        ' calendar month. The first day is built as yyyymm plus "01". The last day is found by
        ' adding one month and then subtracting that date's day number. For example, for a
        ' movement on day 17, one month later is day 17 of the next month, and minus 17 days gives
        ' the last day of the original month.
        MdBuscador.Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON T.CODTIPOMOV = M.CODTIPOMOV", "CAST(M.NUMMOVI AS VARCHAR) +' - '+ T.DESTIPOMOV", "M.CODMOVI", "CONVERT(VARCHAR(10), M.FECHAMOVI, 103)", "Buscar Movimiento", "/*ISNULL((SELECT MAX(CODCIERRE) FROM PROCESOCIERRE WHERE TIPOCIERRE = 1 AND M.FECHAMOVI BETWEEN FECHADESDE AND FECHAHASTA),0) = 0 AND M.FECHAMOVI >= CAST('01/01/2012'AS DATETIME) AND*/ M.CODTIPOMOV NOT IN " & " (SELECT CODTIPOMOV FROM PROCESOCIERRE WHERE TIPOCIERRE = 1 AND CODEMPLEADO IN (SELECT CODEMPLEADO FROM MOVISUELDODETALLE WHERE CODMOVI = M.CODMOVI) " & " AND FECHADESDE IN (CAST(convert(char(6), FECHAMOVI, 112) + '01' AS DATE)) AND FECHAHASTA " & " IN  (CAST(CONVERT(DATE,DATEADD(dd,-(DAY(DATEADD(mm,1,FECHAMOVI))),DATEADD(mm,1,FECHAMOVI)),112)AS DATE))) AND M.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
        ' Campo_clave_tablas stays 0 when nothing was picked, so the current record is left
        ' untouched.
        If Not MdBuscador.Campo_clave_tablas = 0 Then
            ' Only the Tag is set; the BindingContext position over dtCodigo does not move, so
            ' later navigation continues from the earlier position.
            TextBox1.Tag = MdBuscador.Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub

    ''' <summary>
    ''' Uses the first row returned for the company's default currency. DecimalMoneda must run after
    ''' TextBox3.Tag is set, because it reads that tag. Any exception is shown as a popup message
    ''' instead of propagating.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim DtMonedaContizacion As New DataTable
            DtMonedaContizacion = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If Not DtMonedaContizacion.Rows.Count = 0 Then
                TextBox3.Tag = DtMonedaContizacion.Rows(0)("CODMONEDA")
                TextBox3.Text = DtMonedaContizacion.Rows(0)("NUMMONEDA")
                Label6.Text = DtMonedaContizacion.Rows(0)("DESMONEDA")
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
    ''' Needs TextBox3.Tag and the date in Fecha1 to be set first. It loads the two selling rates of
    ''' the first returned row, and both a missing row and any exception produce the same "no rate
    ''' for the date" message.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim DtMonedaContizacion As New DataTable
        Try
            DtMonedaContizacion = funcion.Moneda_Cotizacion(EmpCodigo, TextBox3.Tag, Fecha1.FechaCadena).Tables("Table")
            If Not DtMonedaContizacion.Rows.Count = 0 Then
                TxtMoneda1.TextoSQL(CDec(DtMonedaContizacion.Rows(0)("COTIZACION1VENTA")))
                TxtMoneda2.TextoSQL(CDec(DtMonedaContizacion.Rows(0)("COTIZACION2VENTA")))

            Else
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text, WinPopup1)
            End If
        Catch ex As Exception
            Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text, WinPopup1)
        Finally
            ' The Finally block disposes the table whether or not the lookup succeeded.
            DtMonedaContizacion.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A currency with DECIMALES 0 gets no decimals; any other value gets CANDECIMALESIMPORTE.
    ''' TxtMoneda5 always uses 2 for FAENA movements. For example, a currency without decimals on a
    ''' FAENA movement gives TxtMoneda5 two places and TxtMoneda6 none.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox3.Tag), EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        If Val(TextBox2.Tag) = FAENA Then
            TxtMoneda5.TxtMonedaDecimales = 2
        Else
            TxtMoneda5.TxtMonedaDecimales = canDecimales
        End If
        TxtMoneda6.TxtMonedaDecimales = canDecimales
    End Sub

#End Region

#Region "ConcalaVB"
    ''' <summary>
    ''' Removes every header binding, so the controls stop following dtDescripcion and keep the last
    ''' values pushed into them. CheckBox1 is cleared here even though only its Tag is ever bound.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        '---Cabecera
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        Fecha1.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        Label2.DataBindings.Clear()
        Label6.DataBindings.Clear()
        CheckBox1.DataBindings.Clear()
        Fecha1.Refresh()
    End Sub

    ''' <summary>
    ''' TextBox1.Tag must be bound to dtCodigo first, because its CODMOVI value is what selects the
    ''' record loaded into dtDescripcion on the next lines.
    ''' </summary>
    Private Sub AsignarDataBinds()
        'Registro Padre
        LimpiarDatabinds()
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODMOVI"))

        ' The old table's rows are cleared before the variable is pointed at the newly loaded
        ' table.
        dtDescripcion.Rows.Clear()
        dtDescripcion = sentMovimiento.DsRecorrerMovimiento(Val(TextBox1.Tag))

        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMOVI"))
        TextBox2.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODTIPOMOV"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOMOV"))
        Label2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESTIPOMOV"))
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAMOVI"))
        TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODMONEDA"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMONEDA"))
        Label6.DataBindings.Add(New Binding("Text", dtDescripcion, "DESMONEDA"))
        CheckBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "TIPO"))

        ' Maps TIPO to at most one checked box: 0 checks none, 1 checks CheckBox1, 2 checks
        ' CheckBox2, and 3 checks CheckBox3. Any other value leaves the boxes as they were.
        If CheckBox1.Tag = 0 Then
            CheckBox1.Checked = False
            CheckBox2.Checked = False
            CheckBox3.Checked = False
        ElseIf CheckBox1.Tag = 1 Then
            CheckBox1.Checked = True
            CheckBox2.Checked = False
            CheckBox3.Checked = False
        ElseIf CheckBox1.Tag = 2 Then
            CheckBox2.Checked = True
            CheckBox1.Checked = False
            CheckBox3.Checked = False
        ElseIf CheckBox1.Tag = 3 Then
            CheckBox3.Checked = True
            CheckBox1.Checked = False
            CheckBox2.Checked = False
        End If

        ' Runs after the currency and type tags are bound, so the decimal places follow the newly
        ' loaded record before the exchange rates are shown.
        DecimalMoneda()
        TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION1"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION2"))
        TxtMoneda5.ReadOnly = False
        ' The detail, panel, loan, purchase and retention grids are reloaded only when
        ' actualizaDetalle is True; otherwise only the header changes.
        If actualizaDetalle = True Then
            CargarDetalle()
            CargarDetallePanel()
            CargarDetallePrestamo()
            CargarDetalleCompras()
            CargarDetalleRetencion()

            TxtMoneda5.Text = ""
        End If

        ' Unbinding at the end keeps later edits from writing back into the loaded tables. The
        ' rates already displayed are then passed through TextoSQL again.
        LimpiarDatabinds()
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)

    End Sub

    ''' <summary>
    ''' Same steps as AsignarDataBinds, but TextBox1.Tag has already been set by Buscar and is not
    ''' bound to dtCodigo, and the detail grids always reload regardless of actualizaDetalle.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()
        dtDescripcion.Rows.Clear()
        dtDescripcion = sentMovimiento.DsRecorrerMovimiento(Val(TextBox1.Tag))

        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMOVI"))
        TextBox2.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODTIPOMOV"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOMOV"))
        Label2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESTIPOMOV"))
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAMOVI"))
        TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODMONEDA"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMONEDA"))
        Label6.DataBindings.Add(New Binding("Text", dtDescripcion, "DESMONEDA"))
        DecimalMoneda()
        TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION1"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION2"))

        CheckBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "TIPO"))

        If CheckBox1.Tag = 0 Then
            CheckBox1.Checked = False
            CheckBox2.Checked = False
            CheckBox3.Checked = False
        ElseIf CheckBox1.Tag = 1 Then
            CheckBox1.Checked = True
            CheckBox2.Checked = False
            CheckBox3.Checked = False
        ElseIf CheckBox1.Tag = 2 Then
            CheckBox2.Checked = True
            CheckBox1.Checked = False
            CheckBox3.Checked = False
        ElseIf CheckBox1.Tag = 3 Then
            CheckBox3.Checked = True
            CheckBox1.Checked = False
            CheckBox2.Checked = False
        End If

        TxtMoneda5.ReadOnly = False

        CargarDetalle()
        CargarDetallePanel()
        CargarDetallePrestamo()
        CargarDetalleCompras()
        CargarDetalleRetencion()

        TxtMoneda5.Text = ""
        LimpiarDatabinds()
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
    End Sub

    ''' <summary>
    ''' Empties the four entry fields of the panel editor without touching the panel grid.
    ''' </summary>
    Private Sub limpiarpanel()
        TextBox8.Text = ""
        TextBox9.Text = ""
        TxtMoneda7.Text = ""
        TxtMoneda8.Text = ""
    End Sub

    ''' <summary>
    ''' Empties the four entry fields of the loan editor.
    ''' </summary>
    Private Sub limpiarprestamo()
        TextBox11.Text = ""
        TextBox10.Text = ""
        TxtMoneda10.Text = ""
        TxtMoneda9.Text = ""
    End Sub

    ''' <summary>
    ''' Empties the three entry fields of the purchase editor.
    ''' </summary>
    Private Sub LimpiarCompras()
        TextBox12.Text = ""
        TextBox13.Text = ""
        TxtMoneda12.Text = ""
    End Sub

    ''' <summary>
    ''' Empties the three entry fields of the retention editor.
    ''' </summary>
    Private Sub LimpiarRetencion()
        TextBox14.Text = ""
        TextBox15.Text = ""
        TxtMoneda11.Text = ""
    End Sub

#End Region

#Region "TextBox"

    ''' <summary>
    ''' Lets through only digits, Enter and Backspace. Enter also moves the focus to TextBox2, and
    ''' every other key is marked handled so it never reaches the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim valor As Short = Asc(e.KeyChar)
        Dim cad As String = "0123456789" & Chr(13) & Chr(8)
        If InStr(cad, Chr(valor)) = 0 Then
            valor = 0
        Else
            If valor = 13 Then
                TextBox2.Focus()
            End If
        End If

        If valor = 0 Then
            e.Handled = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Accepts only the characters in StringCadena. Enter moves on to the date, and the asterisk
    ''' opens the movement-type search while the box is editable; the asterisk itself is always
    ''' swallowed.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim valor As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(valor)) = 0 Then
            valor = 0
        Else
            If valor = 13 Then
                Fecha1.Focus()
            End If
            If valor = 42 And TextBox2.ReadOnly = False Then  'Asterisco (buscar)
                MdBuscador.Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A pick fills the type's code, number and description together, so the tag and
                ' the visible text stay consistent.
                If Not MdBuscador.Campo_clave_tablas = 0 Then
                    TextBox2.Tag = MdBuscador.Campo_clave_tablas
                    TextBox2.Text = MdBuscador.Campo_numero_tablas
                    Label2.Text = MdBuscador.Campo_descripcion_tablas
                End If
                valor = 0
            End If
        End If
        If valor = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' No character filter applies here. Enter moves on to the currency field, and the asterisk
    ''' shows Fecha1's message in the popup without marking the key handled.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim valor As Short = Asc(e.KeyChar)
        If valor = 13 Then
            TextBox3.Focus()
        End If
        If valor = 42 Then  'Asterisco (buscar)
            Mensaje(Fecha1.Mensaje, WinPopup1)
        End If
    End Sub

    ''' <summary>
    ''' Within the StringCadena filter, Enter commits the panel line through ActualizaDetallePanel
    ''' and is then swallowed.
    ''' </summary>
    Private Sub txtmoneda8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda8.KeyPress
        Dim valor As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(valor)) = 0 Then
            valor = 0
        Else
            If valor = 13 Then
                ActualizaDetallePanel()
                valor = 0
            End If
        End If
        If valor = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the loan editor: Enter calls ActualizaDetallePrestamo and is swallowed.
    ''' </summary>
    Private Sub txtmoneda9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda9.KeyPress
        Dim valor As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(valor)) = 0 Then
            valor = 0
        Else
            If valor = 13 Then
                ActualizaDetallePrestamo()
                valor = 0
            End If
        End If
        If valor = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to the first exchange rate. The asterisk opens the currency search while the box
    ''' is editable, and a pick sets the currency's code, number and description.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim valor As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(valor)) = 0 Then
            valor = 0
        Else
            If valor = 13 Then
                TxtMoneda1.Focus()
            End If
            If valor = 42 And TextBox3.ReadOnly = False Then  'Asterisco (buscar)
                MdBuscador.Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not MdBuscador.Campo_clave_tablas = 0 Then
                    TextBox3.Tag = MdBuscador.Campo_clave_tablas
                    TextBox3.Text = MdBuscador.Campo_numero_tablas
                    Label6.Text = MdBuscador.Campo_descripcion_tablas
                End If
                valor = 0
            End If
        End If
        If valor = 0 Then
            e.Handled = True
        End If
    End Sub

End Class
