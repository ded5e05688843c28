' Handles keyboard input and employee loading for a final settlement form. KeyPress handlers
' swallow any character not found in StringCadena and use Enter to step focus through TextBox3,
' TxtMoneda1, TxtMoneda2, TextBox4 and TextBox2 to cmdGrabar. Enter in TxtMoneda7 goes to
' AgregarDetalle instead, and an asterisk in TextBox3 opens a currency lookup. KeyDown handlers
' link the fields into Up/Down arrow chains. Validating the employee box clears dtDetalle and
' fills the branch, department and position labels, and for monthly-paid employees it computes
' service time and seeds a salary row, otherwise handing off to CargarOtro; CargarMovimiento runs
' last unless the modify-mode exit is taken.
Partial Public Class LiquidacionFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' StringCadena acts as the list of accepted characters: InStr returns 0 when the typed
    ''' character is absent from it, and the key is then zeroed and marked handled so it never
    ''' reaches the box. Enter (13) can only reach the branch below if StringCadena itself contains
    ''' a carriage return.
    ''' </summary>
    Private Sub TxtMoneda7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda7.KeyPress


        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                ' In this box Enter commits the entry through AgregarDetalle instead of moving
                ' focus, unlike the other amount boxes.
                AgregarDetalle()
            End If
        End If
        ' Only zeroed keys are suppressed; every accepted key, Enter included, goes on to the
        ' control's default handling.
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same character filter as the other boxes, plus an asterisk (42) that opens a lookup on the
    ''' MONEDA table while the box is editable.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda1.Focus()
            End If

            ' The asterisk is consumed whether or not a currency is picked, so it never lands in
            ' the text; when the box is read-only this branch is skipped.
            If KeyAscii = 42 And TextBox3.ReadOnly = False Then
                Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
                ' The lookup's result is read back from the shared Campo_clave_tablas,
                ' Campo_numero_tablas and Campo_descripcion_tablas fields; a key of 0 counts as no
                ' selection and the box keeps its previous values.
                If CDbl(Campo_clave_tablas) <> 0 Then
                    ' The internal key is kept in Tag, apart from the visible number in Text and
                    ' the description in Label6.
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label6.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If


        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Enter advances focus one step along TextBox3, TxtMoneda1, TxtMoneda2, TextBox4, TextBox2 and
    ''' cmdGrabar; this handler and the next three repeat the same filter with a different target.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda2.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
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

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' The last field in the Enter chain hands focus to cmdGrabar, so a further Enter
            ' presses the focused save button.
            If KeyAscii = 13 Then
                cmdGrabar.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' The KeyDown handlers form the arrow chain TextBox1, Fecha1, Fecha4, Fecha5, TextBox16,
    ''' TextBox8, TextBox9, TextBox10, TextBox15, TxtMoneda8, TxtMoneda9, TxtMoneda10, TextBox17,
    ''' TextBox7, Fecha2, Fecha3, TxtMoneda3, TxtMoneda4, TxtMoneda11, TxtMoneda5, TxtMoneda7. Each
    ''' one sets e.Handled so the control does not also act on the arrow.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            ' TextBox1 is the top of the chain, so Up keeps focus here.
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox16.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox16_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox16.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox16.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox15.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox15.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda8.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox15.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda8.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox17.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox17_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox17.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda10.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox17.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' No arrow handler here moves focus into TextBox5; from it the arrows rejoin the chain at
    ''' TextBox7 and Fecha2.
    ''' </summary>
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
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
                TextBox7.Focus()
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
                TxtMoneda3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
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
                TxtMoneda11.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TxtMoneda11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda11.KeyDown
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
                TxtMoneda11.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda7.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' The currency block has its own chain, TextBox3, TxtMoneda1, TxtMoneda2, TextBox4, TextBox2,
    ''' matching the Enter order of the KeyPress handlers; Up from TextBox3 jumps back to TextBox7
    ''' in the first chain.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub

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
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' TextBox2 ends the chain, so Down keeps focus here.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the employee box and rebuilds everything that depends on the chosen
    ''' employee.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated

        ' While a record is edited the employee box is read-only: the employee cannot change, and
        ' the lines being edited are kept.
        If cmdGrabar.Text = "&Grabar Mod." Then Exit Sub
        ' The detail lines are emptied on every other validation, so lines from a previously
        ' chosen employee never carry over.
        dtDetalle.Rows.Clear()
        ' The filter text passed requires FECHASALIDA to be set, so only employees with a recorded
        ' exit date are meant to pass; whatever message the check returns is shown through
        ' WinPopup1.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox1, Label2, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "FECHASALIDA IS NOT NULL AND NUMEMPLEADO", EmpCodigo, 0), WinPopup1)

        ' A Tag that Val reads as 0 counts as False, so every employee lookup below is skipped
        ' while CargarMovimiento still runs.
        If Val(TextBox1.Tag) Then

            ' The three labels show the employee's branch, department and position by joining
            ' EMPLEADO to SUCURSAL, DEPARTAMENTOEMPRESA and CARGO; ISNULL with RTRIM turns a
            ' missing or padded name into a trimmed or empty string.
            Label35.Text = funcion.Descripcion_Tabla( _
               "ISNULL(RTRIM(S.DESSUCURSAL),'')", _
               "EMPLEADO E INNER JOIN SUCURSAL S ON E.CODSUCURSAL = S.CODSUCURSAL", _
               " E.CODEMPRESA =  " & _
               EmpCodigo & _
               " AND E.CODEMPLEADO =  " & _
               Val(TextBox1.Tag) & _
               " ------ '", EmpCodigo, EmpCodigo)

            Label36.Text = funcion.Descripcion_Tabla( _
                "ISNULL(RTRIM(D.DESDEPARTAMENTO),'')", _
               "EMPLEADO E INNER JOIN DEPARTAMENTOEMPRESA D ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO ", _
               "E.CODEMPLEADO = " & _
               Val(TextBox1.Tag) & _
               " AND E.CODEMPRESA= " & _
               EmpCodigo & " ----- '", EmpCodigo, EmpCodigo)
            Label37.Text = funcion.Descripcion_Tabla( _
               "ISNULL(RTRIM(C.DESCARGO),'')", _
               "EMPLEADO E INNER JOIN CARGO C ON E.CODCARGO = C.CODCARGO ", "E.CODEMPLEADO = " & Val(TextBox1.Tag) & " AND E.CODEMPRESA = " & EmpCodigo & " ----- ' ", EmpCodigo, EmpCodigo)

            ' The employee's CODLIQUIDACION picks the path: the MENSUAL value gets the in-place
            ' calculation below, and any other value is handed to CargarOtro.
            CodLiquidacionEmpleado = funcion.Validar_Tabla("CODLIQUIDACION", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)

            Select Case CodLiquidacionEmpleado


                Case MENSUAL  'FORMA DE LIQUIDACION MENSUAL

                    ' Service time and the salary row are only recalculated while the save button
                    ' is enabled; otherwise the fields keep their contents and only the scratch
                    ' boxes are cleared.
                    If cmdGrabar.Text <> "&Grabar Mod." And cmdGrabar.Enabled Then


                        ' Style 103 renders the dates as dd/mm/yyyy, and ISNULL gives an empty
                        ' string when a date is missing. The code below depends on that layout:
                        ' CDate parses these texts, and Substring(3, 7) takes the month/year part
                        ' of the exit date.
                        Fecha1.Text = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHAINGRESO,103),'')", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
                        Fecha4.Text = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHASALIDA,103),'')", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)

                        ' Service is counted inclusively as the DateDiff days plus 1, divided by a
                        ' 365-day year. A DateDiff of 182 gives 183 days, and 183 / 365 = 0.5014,
                        ' so TextBox8 shows 0.50 years, TextBox9 shows 6.02 months and TextBox10
                        ' shows 183.
                        TextBox8.Text = Math.Round(((DateDiff(DateInterval.Day, CDate(Fecha1.Text), CDate(Fecha4.Text)) + 1) / 365), 2)
                        TextBox9.Text = Math.Round(((DateDiff(DateInterval.Day, CDate(Fecha1.Text), CDate(Fecha4.Text)) + 1) / 365) * 12, 2)
                        TextBox10.Text = DateDiff(DateInterval.Day, CDate(Fecha1.Text), CDate(Fecha4.Text)) + 1

                        'Sueldos y salarios-----------------------------------------
                        importe = SentMovimiento.RecuperaImporte(Val(TextBox1.Tag), SUELDO, Fecha4.FechaCadena)
                        ' importe is the amount fetched for this employee with the SUELDO code and
                        ' the exit date's FechaCadena.
                        TxtMoneda8.Text = importe
                        TxtMoneda8.TextoSQL(TxtMoneda8.Text)
                        ' The daily rate assumes a 30-day month: an importe of 1500 gives 50.
                        TxtMoneda9.Text = importe / 30
                        TxtMoneda9.TextoSQL(TxtMoneda9.Text)
                        TxtMoneda10.TextoSQL(0)

                        i = dtDetalle.Rows.Count + 1

                        newRow1 = dtDetalle.NewRow
                        newRow1("LIN") = i

                        dtDetalle.Rows.Add(newRow1)
                        dtDetalle.Rows(i - 1)("CODMOVI") = 0
                        ' The row is tagged with the SUELDO movement type, and its number and
                        ' description are looked up from TIPOMOVIMIENTOSUELDO by that same code.
                        dtDetalle.Rows(i - 1)("CODIGO") = SUELDO
                        dtDetalle.Rows(i - 1)("NUMERO") = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", SUELDO, EmpCodigo)
                        dtDetalle.Rows(i - 1)("DESCRIPCION") = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", SUELDO, EmpCodigo)
                        ' The period runs from the first of the exit month to the exit date:
                        ' Substring(3, 7) of a dd/mm/yyyy text is mm/yyyy, which is prefixed with
                        ' 01/. A Fecha4 text shorter than ten characters makes Substring throw.
                        dtDetalle.Rows(i - 1)("FECHADESDE") = "01/" & Fecha4.Text.Substring(3, 7)
                        dtDetalle.Rows(i - 1)("FECHAHASTA") = Fecha4.Text

                        ' Days in the exit month are counted inclusively: an exit on the 15th
                        ' gives a DateDiff of 14, plus 1 = 15, and that figure is also copied into
                        ' DIAS.
                        TxtMoneda3.Text = DateDiff(DateInterval.Day, CDate("01/" & Fecha4.Text.Substring(3, 7)), CDate(Fecha4.Text)) + 1

                        dtDetalle.Rows(i - 1)("DIAS") = TxtMoneda3.Text

                        dtDetalle.Rows(i - 1)("DIARIO") = 0
                        dtDetalle.Rows(i - 1)("IMPONIBLE") = 0
                        ' The row's SUMA comes from RecuperaImporteSueldo, given the exit date,
                        ' HORASLABORALES, DIASLABORALES and canDecimales; DIARIO, IMPONIBLE and
                        ' RESTA stay 0.
                        TxtMoneda5.Text = SentMovimiento.RecuperaImporteSueldo(Val(TextBox1.Tag), Fecha4.Text, HORASLABORALES, DIASLABORALES, canDecimales)
                        TxtMoneda5.TextoSQL(TxtMoneda5.Text)
                        dtDetalle.Rows(i - 1)("SUMA") = TxtMoneda5.Text
                        dtDetalle.Rows(i - 1)("RESTA") = 0

                    End If
                    ' TxtMoneda3 and TxtMoneda5 only serve as scratch for the row above, so they
                    ' are emptied whether or not the row was built, before focus moves to Fecha5.
                    TxtMoneda3.Text = ""
                    TxtMoneda5.Text = ""
                    Fecha5.Focus()

                ' Any other settlement type reloads the entry and exit dates without the
                ' enabled-button check and leaves the rest to CargarOtro with a zero amount.
                Case Else


                    Fecha1.Text = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHAINGRESO,103),'')", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
                    Fecha4.Text = funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10),FECHASALIDA,103),'')", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)

                    CargarOtro(0)
                    Fecha1.Focus()
            End Select
        End If

        ' Called last, after dtDetalle has been cleared and possibly seeded, and also when the
        ' employee key is 0.
        CargarMovimiento()

    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje, WinPopup1)
        ' Leaving the entry date reruns CargarOtro with the text of TxtMoneda8, but only once that
        ' box holds something.
        If TxtMoneda8.Text <> "" Then
            CargarOtro(TxtMoneda8.Text)
        End If
    End Sub

    ''' <summary>
    ''' Fecha4 and Fecha5 only report their control's message; unlike Fecha1 they trigger no
    ''' recalculation, so an edited exit date does not refresh the values TextBox1_Validated
    ''' computed from it.
    ''' </summary>
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje, WinPopup1)
    End Sub

    Private Sub Fecha5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha5.Validated
        Mensaje(Fecha5.Mensaje, WinPopup1)
    End Sub
End Class
