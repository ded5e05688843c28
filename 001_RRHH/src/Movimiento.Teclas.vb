Partial Public Class Movimiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accepts only characters found in StringCadena. Any other key becomes 0 and is swallowed
    ''' through e.Handled. An accepted Enter (code 13) moves focus to TxtMoneda2, matching where the
    ''' Down arrow goes from this box.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' InStr returns 0 when the character is absent from StringCadena, so this is the
        ' allow-list test that opens most KeyPress handlers below.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda2.Focus()
            End If
        End If
        ' KeyAscii 0 is the shared signal to eat the key. It is set either by the allow-list test
        ' or by a branch that already acted on the key itself.
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same allow-list filter; an accepted Enter moves on to the employee box TextBox4.
    ''' </summary>
    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' In the employee box, Enter moves on to TxtMoneda3. When the box is empty, Enter skips the
    ''' rest of the row and goes to cmdGrabar if it is enabled, otherwise to cmdNuevo. An asterisk
    ''' (code 42) opens the employee search instead of being typed.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If TextBox4.Text = "" Then
                    If cmdGrabar.Enabled = True Then
                        cmdGrabar.Focus()
                    Else
                        cmdNuevo.Focus()
                    End If

                Else
                    TxtMoneda3.Focus()
                End If
            End If
            If KeyAscii = 42 Then
                ' With a date in Fecha1, the search keeps only employees still present on that
                ' date. ISNULL replaces a missing FECHASALIDA with the date itself. For date D, an
                ' employee without an exit date passes (D >= D), one who left after D passes, and
                ' one who left before D is excluded. Without a date, no such condition is passed.
                If Fecha1.FechaCadena <> "" Then
                    Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", " ISNULL(FECHASALIDA,'" & Fecha1.FechaCadena & "') >= CAST( '" & Fecha1.FechaCadena & "' AS DATETIME) AND CODEMPRESA =", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                Else
                    Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                End If
                ' A non-zero Campo_clave_tablas after the search is treated as a chosen row. The
                ' key goes to Tag, the visible number to Text, and the left-trimmed APELLIDO plus
                ' NOMBRE to TextBox5. Zero leaves all three boxes unchanged.
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    TextBox5.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Campo_clave_tablas, EmpCodigo)
                End If
                ' The asterisk is consumed whether or not a row was picked, so it never lands in
                ' the text.
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter; Enter moves to TxtMoneda4.
    ''' </summary>
    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda4.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter; Enter moves to TextBox7.
    ''' </summary>
    Private Sub TxtMoneda4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox7.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to TxtMoneda5. An asterisk opens the IVA search; when a row is chosen, its key
    ''' is stored in Tag and its number in Text, and the asterisk is always swallowed.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda5.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("IVA", "DESIVA", "CODIVA", "NUMIVA", "Buscar Iva", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An asterisk here opens one detail panel for the employee whose key is in TextBox4.Tag. The
    ''' other keys are filtered as usual, and Enter moves to Fecha2.
    ''' </summary>
    Private Sub TxtMoneda5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda5.KeyPress
        Dim Nombre As String
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' The name is looked up by the visible number in TextBox4 before the key is filtered, so
        ' the lookup runs on every key press in this box, including rejected keys.
        Nombre = funcion.Descripcion_Tabla("RTRIM(APELLIDO) +  ' ' + RTRIM(NOMBRE)", "EMPLEADO", "NUMEMPLEADO", TextBox4.Text, EmpCodigo)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha2.Focus()
            End If
            ' The ElseIf chain opens only the panel of the first table that holds rows, checked in
            ' the order dtpanel, dtPrestamo, dtCompras, dtRetencion. For example, with dtpanel
            ' empty and dtPrestamo holding 3 rows, Panel2 opens even if dtCompras also has rows.
            If KeyAscii = 42 And dtpanel.Rows.Count > 0 Then
                Panel.Visible = True


                Label17.Text = Nombre

                Label17.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                Label17.ForeColor = Color.ForestGreen
                TextBox8.ReadOnly = True
                TextBox9.ReadOnly = True
                TxtMoneda7.ReadOnly = True
                ' Each branch repeats the same steps for its own controls. It puts the name in the
                ' heading, makes three entry boxes read-only, resets its state variable to 0,
                ' filters its table to the employee, binds the grid, applies styling and totals,
                ' then clears the entry boxes.
                estadopanel = 0
                ' The filter uses TextBox4.Tag, the key set by the employee search, not the typed
                ' number; with Tag 15 it reads "CODEMPLEADO = 15 ".
                dtpanel.DefaultView.RowFilter = "CODEMPLEADO = " & TextBox4.Tag & " "
                If dtpanel.DefaultView.Count < 0 Then
                    dgpanel.DataSource = Nothing
                Else
                    dgpanel.DataSource = dtpanel.DefaultView
                    ' MakeStylePanel and TotalPanel run after the grid is bound to the filtered
                    ' view, so they act on this employee's rows.
                    MakeStylePanel()
                    TotalPanel()

                End If
                limpiarpanel()
                TxtMoneda8.Focus()
                KeyAscii = 0
            ElseIf KeyAscii = 42 And dtPrestamo.Rows.Count > 0 Then
                Panel2.Visible = True

                Label20.Text = Nombre

                Label20.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                Label20.ForeColor = Color.ForestGreen
                TextBox11.ReadOnly = True
                TextBox10.ReadOnly = True
                TxtMoneda10.ReadOnly = True
                estadoprestamo = 0
                dtPrestamo.DefaultView.RowFilter = "CODEMPLEADO = " & TextBox4.Tag & " "
                If dtPrestamo.DefaultView.Count < 0 Then
                    dgprestamo.DataSource = Nothing
                Else
                    dgprestamo.DataSource = dtPrestamo.DefaultView
                    MakeStylePrestamo()
                    TotalPrestamo()

                End If
                limpiarprestamo()
                TxtMoneda9.Focus()
                KeyAscii = 0
            ElseIf KeyAscii = 42 And dtCompras.Rows.Count > 0 Then
                Panel1.Visible = True

                Label22.Text = Nombre

                Label22.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                ' The purchases and retention headings use IndianRed, while the first two panels
                ' use ForestGreen.
                Label22.ForeColor = Color.IndianRed
                TextBox13.ReadOnly = True
                TextBox12.ReadOnly = True
                TxtMoneda12.ReadOnly = True
                EstadoCompra = 0
                dtCompras.DefaultView.RowFilter = "CODEMPLEADO = " & TextBox4.Tag & " "
                If dtCompras.DefaultView.Count < 0 Then
                    dg.DataSource = Nothing
                Else
                    dg.DataSource = dtCompras.DefaultView
                    MakeStyleCompras()
                    TotalCompra()

                End If
                ' Unlike the first two branches, the purchases and retention branches move no
                ' focus after clearing their boxes.
                LimpiarCompras()
                KeyAscii = 0
            ElseIf KeyAscii = 42 And dtRetencion.Rows.Count > 0 Then
                Panel3.Visible = True

                Label21.Text = Nombre

                Label21.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                Label21.ForeColor = Color.IndianRed
                TextBox15.ReadOnly = True
                TextBox14.ReadOnly = True
                TxtMoneda11.ReadOnly = True
                EstadoRetencion = 0
                dtRetencion.DefaultView.RowFilter = "CODEMPLEADO = " & TextBox4.Tag & " "
                If dtRetencion.DefaultView.Count < 0 Then
                    dgRetencion.DataSource = Nothing
                Else
                    dgRetencion.DataSource = dtRetencion.DefaultView
                    MakeStyleRetencion()
                    TotalRetencion()

                End If
                LimpiarRetencion()
                KeyAscii = 0
            End If

        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to Fecha3, and an asterisk shows Fecha2.Mensaje through WinPopup1. There is no
    ''' allow-list here and e.Handled is never set, so every key still reaches the date control.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha3.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje, WinPopup1)
        End If
    End Sub

    ''' <summary>
    ''' Same as Fecha2, with Enter moving to TextBox6 and the asterisk showing Fecha3.Mensaje.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox6.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha3.Mensaje, WinPopup1)
        End If
    End Sub

    ''' <summary>
    ''' This is the last box of the entry sequence. An accepted Enter calls AgregarDetalle and is
    ''' then swallowed rather than passed to the box.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                AgregarDetalle()
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The KeyDown handlers form an Up/Down ring: TextBox2, Fecha1, TextBox3, TxtMoneda1,
    ''' TxtMoneda2, TextBox4, TxtMoneda3, TxtMoneda4, TextBox7, TxtMoneda5, Fecha2, Fecha3,
    ''' TextBox6, then back to TextBox2. TextBox1 sits outside the ring and enters it with Up to
    ''' TextBox6 or Down to TextBox2. Each handler marks the arrow as handled after moving focus.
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

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub


    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' From TxtMoneda1 to TextBox6, Down follows the same order as the Enter key in the KeyPress
    ''' handlers. Keeping both in step matters when fields are added or moved.
    ''' </summary>
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda2.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda3.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda4.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TxtMoneda4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda4.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda5.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub TxtMoneda5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda5.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub


    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Down from TextBox6 wraps to TextBox2, the top of the ring, never back to TextBox1.
    ''' </summary>
    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
    End Sub
    ''' <summary>
    ''' The movement type is first checked through validacion_codigo_tabla_dependiente, and its
    ''' message is shown in WinPopup1. Three form fields are then loaded: the type's percentage and
    ''' amount, each defaulting to 0 when null, and the minimum wage for the date in Fecha1.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label2, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo, 0), WinPopup1)
        ' Val turns an empty or non-numeric Tag into 0, so the lookup then uses code 0 instead of
        ' failing.
        porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox2.Tag), EmpCodigo)
        impor = funcion.Descripcion_Tabla("''), ISNULL(IMPORTE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox2.Tag), EmpCodigo)
        ' The minimum wage is taken from the SALARIOSMINIMOS row whose FECHADESDE to FECHAHASTA
        ' range contains the Fecha1 date. It is loaded only when TextBox2 is validated, so a later
        ' change of Fecha1 does not refresh it here.
        salariominimo = funcion.Descripcion_Tabla("''), ISNULL(IMPORTE, 0", "SALARIOSMINIMOS", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA ", EmpCodigo, EmpCodigo)


    End Sub

    ''' <summary>
    ''' Fecha1's message is shown first. The date is then rejected if it falls inside a
    ''' PROCESOCIERRE period with TIPOCIERRE 1 for this company: the user is told, the date is
    ''' reset, and focus returns to Fecha1.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje, WinPopup1)
        ' A result above 0 from Validar_Tabla is taken as a matching closed period.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique... la Fecha Ingresada es parte de un " & vbCrLf & "   Periodo de Liquidación que ya fue cerrado..", MsgBoxStyle.Information)
            Fecha1.ResetText()
            Fecha1.Focus()
            Exit Sub
        Else

        End If
    End Sub

    ''' <summary>
    ''' The currency code is validated first. A filled box then calls DecimalMoneda and, after it,
    ''' MonedaCotizacion. A box that is empty or holds only spaces (because of Trim) calls
    ''' MonedaPredeterminada instead.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox3, Label6, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo, 0), WinPopup1)
        If TextBox3.Text.Trim <> "" Then
            DecimalMoneda()
            MonedaCotizacion()
        Else
            MonedaPredeterminada()
        End If
    End Sub

End Class
