Partial Public Class Movimiento
    Inherits System.Windows.Forms.Form

    Private Sub TextBox4_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim Lbl1 As New Label
        Dim decCotizRef, decCotizMonMov As Decimal
        If cmdGrabar.Text = "&Grabar" And funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Val(TextBox1.Tag), EmpCodigo) > 0 Then
            Mensaje("Presione el botón Modificar para continuar ", WinPopup1)
            cmdModificar.Focus()
            Exit Sub
        End If
        Lbl1.Text = ""
        If Fecha1.FechaCadena <> "" Then
            Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox4, Lbl1, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "ISNULL(FECHASALIDA,'" & Fecha1.FechaCadena() & "') >= CAST( '" & Fecha1.FechaCadena & "' AS DATETIME) AND NUMEMPLEADO", EmpCodigo, 0), WinPopup1)
        Else
            Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox4, Lbl1, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo, 0), WinPopup1)
        End If
        If cmdGrabar.Enabled = True And Val(TextBox4.Tag) <> 0 Then
            For i As Integer = 0 To dtDetalle.Rows.Count - 1
                If estadoDetalle = 2 And i <> linea Then
                    If dtDetalle.Rows(i)!CODIGO = Val(TextBox4.Tag) Then
                        Mensaje("Ya existe este Empleado en el detalle...!", WinPopup1)
                        TextBox4.Focus()
                        Exit Sub
                    End If
                ElseIf estadoDetalle = 0 Then
                    If dtDetalle.Rows(i)!CODIGO = Val(TextBox4.Tag) Then
                        Mensaje("Ya existe este Empleado en el detalle...!", WinPopup1)
                        TextBox4.Focus()
                        Exit Sub
                    End If
                End If
            Next
            Dim fechasalida As String
            fechasalida = funcion.Descripcion_Tabla("ISNULL(FECHASALIDA,' " & Fecha1.FechaDate & " ')", "EMPLEADO", "CODEMPLEADO", Val(TextBox4.Tag), EmpCodigo)
            If Fecha1.FechaDate > CDate(fechasalida) Then
                Mensaje("Este empleado tiene Fecha de Salida menor a la Fecha del Movimiento", WinPopup1)
                TextBox4.Tag = 0
                TextBox4.Text = ""
                TextBox5.Text = ""
                TextBox4.Focus()
                Exit Sub
            End If
            TextBox5.Text = Lbl1.Text
            If TextBox7.Text = "" Then
                TextBox7.Tag = funcion.Validar_Tabla("CODIVA", "SALARIO", "CODEMPLEADO", Val(TextBox4.Tag), EmpCodigo)
                If TextBox7.Tag = 0 Then TextBox7.Tag = funcion.Validar_Tabla("CODIVA", "IVA", "NUMIVA", 0, EmpCodigo)
                TextBox7.Text = funcion.Validar_Tabla("NUMIVA", "IVA", "CODIVA", Val(TextBox7.Tag), EmpCodigo)
            End If
            If Val(TextBox2.Tag) = BONIFICACIONFAMILIAR Then
                importe = sentMovimiento.RecuperaImporteBonificacion(Val(TextBox4.Tag), Val(TextBox2.Tag), Fecha1.FechaCadena, porcentaje, HORASLABORALES, DIASLABORALES, canDecimales, EmpCodigo)
                If importe = 0 Then
                    Mensaje("Este Empleado no tiene hijos o su salario sobrepaso al limite legal. Verifique....", WinPopup1)
                    TextBox4.Tag = 0
                    TextBox4.Text = ""
                    TextBox5.Text = ""
                    TextBox4.Focus()
                    Exit Sub
                End If
            ElseIf Val(TextBox2.Tag) = IPS Then
                Dim fechaips As String = funcion.Descripcion_Tabla("CONVERT(VARCHAR(10),FECHAINGRESOIPS,103)", "EMPLEADO", "CODEMPLEADO", Val(TextBox4.Tag), EmpCodigo)
                If fechaips = "0" Then
                    Mensaje("El empleado no tiene fecha de ingreso a IPS", WinPopup1)
                    TextBox4.Tag = 0
                    TextBox4.Text = ""
                    TextBox5.Text = ""
                    TextBox4.Focus()
                    Exit Sub
                End If

                importe = sentMovimiento.RecuperaImporteIPS(Val(TextBox2.Tag), Val(TextBox4.Tag), Fecha1.FechaCadena, fechaips, fechasalida)
            ElseIf Val(TextBox2.Tag) = FAENA Then
                importe = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(T.IMPORTE,0", "TIPOMOVIMIENTOSUELDO T", "T.CODTIPOMOV = " & FAENA & " AND T.CODEMPRESA = " & EmpCodigo & " --------", "CALTAVEL", 1)
                If importe = 0 Then
                    Mensaje("Este movimiento no tiene ningun importe asignado. Verifique", WinPopup1)
                    TextBox4.Focus()
                    Exit Sub
                End If
            Else
                importe = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(T.IMPORTE,0", "TIPOMOVIMIENTOSUELDO T", "T.CODTIPOMOV = " & Val(TextBox2.Tag) & " AND T.CODEMPRESA = " & EmpCodigo & " --------", "CALTAVEL", 1)
                control = 1
                If importe = 0 Then
                    importe = sentMovimiento.RecuperaImporte(Val(TextBox4.Tag), Val(TextBox2.Tag), Fecha1.FechaCadena)
                    control = 0
                    tipoliquidacion = funcion.Descripcion_Tabla("CODLIQUIDACION", "EMPLEADO", "CODEMPLEADO", TextBox4.Tag, EmpCodigo)
                    If tipoliquidacion = JORNAL Then
                        Dim imporjornal As Decimal
                        imporjornal = sentMovimiento.RecuperaImportejornal(Val(TextBox4.Tag), Fecha1.FechaCadena)
                        If imporjornal = 12 Then
                            horasempl = 12
                        Else
                            horasempl = HORASLABORALES
                        End If
                    ElseIf tipoliquidacion = SEMANAL Then
                        horasempl = HORASLABORALES
                        importe = importe / (7 * HORASLABORALES)
                    Else
                        If HORASLABORALES = 0 Then
                            horasempl = 0
                            importe = 0
                        Else
                            horasempl = HORASLABORALES
                            importe = importe / (DIASLABORALES * HORASLABORALES)
                        End If
                    End If
                End If
                If importe = 0 Then
                    Mensaje("Este Empleado no tiene asignado un Salario", WinPopup1)
                End If
            End If

            Dim codMonedaBase As Long
            codMonedaBase = funcion.Validar_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)
            If codMonedaBase <> Val(TextBox3.Tag) Then
                Dim dt As New DataTable
                Try
                    dt = funcion.Moneda_Cotizacion(EmpCodigo, codMonedaBase, Fecha1.FechaCadena).Tables("Table")
                    If dt.Rows.Count <> 0 Then
                        decCotizRef = dt.Rows(0)("COTIZACION1VENTA")
                    Else
                        Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text, WinPopup1)
                        decCotizRef = 0
                    End If
                    decCotizMonMov = TxtMoneda1.Text
                    importe = importe * decCotizRef / decCotizMonMov
                Catch ex As Exception
                    importe = 0
                    Mensaje("No se pudo convertir el importe a la moneda del movimiento. Verifique la cotización: " & ex.Message, WinPopup1)
                Finally
                    dt.Dispose()
                End Try
            Else
                importe = importe
            End If
        End If
    End Sub

    Private Sub TxtMoneda3_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda3.Validated
        If cmdGrabar.Enabled = True Then

            If IsNumeric(TxtMoneda3.Text) Then
                dias = TxtMoneda3.Text
                TxtMoneda4.TextoSQL(Math.Round(dias * horasempl, CANDECIMALESCANTIDAD))
            Else
                TxtMoneda3.TextoSQL(0)
                TxtMoneda4.TextoSQL(0)
            End If

        End If
    End Sub

    Private Sub TxtMoneda4_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda4.Validated
        If cmdGrabar.Enabled = True Then
            Dim decProcent As Decimal
            If IsNumeric(TxtMoneda4.Text) Then
                If control <> 1 Then
                    If horas > 0 Then
                        TxtMoneda3.TextoSQL(Math.Round((TxtMoneda4.Text) / horas, CANDECIMALESCANTIDAD))
                    Else
                        TxtMoneda3.TextoSQL(Math.Round((TxtMoneda4.Text) / HORASLABORALES, CANDECIMALESCANTIDAD))
                    End If
                Else
                    TxtMoneda3.TextoSQL(0)
                End If
                Dim porcentajeent As Decimal
                porcentajeent = 0
                Select Case (Val(TextBox2.Tag))

                    Case AUSENCIAS
                        TxtMoneda5.TextoSQL(Math.Round(importe * TxtMoneda4.Text, canDecimales))
                    Case HORASEXTRASNORMALES
                        If porcentaje > 0 Then
                            porcentajeent = Math.Round((importe * porcentaje / 100), 0)
                            TxtMoneda5.TextoSQL(Math.Round((Math.Round(importe, 0) + porcentajeent) * TxtMoneda4.Text, canDecimales))
                        Else
                            TxtMoneda5.TextoSQL(Math.Round((Math.Round(importe, 0)) * TxtMoneda4.Text, canDecimales))
                        End If
                    Case HORASEXTRASNOCTURNAS
                        If porcentaje > 0 Then
                            porcentajeent = Math.Round((importe * porcentaje / 100), 0)
                            TxtMoneda5.TextoSQL(Math.Round((Math.Round(importe, 0) + porcentajeent) * TxtMoneda4.Text, canDecimales))
                        Else
                            TxtMoneda5.TextoSQL(Math.Round((Math.Round(importe, 0)) * TxtMoneda4.Text, canDecimales))
                        End If
                    Case HORASEXTRAS30
                        porcentajeent = Math.Round((importe * porcentaje / 100), 0)
                        TxtMoneda5.TextoSQL(Math.Round(porcentajeent * TxtMoneda4.Text, canDecimales))
                    Case BONIFICACIONFAMILIAR
                        Dim nrocodempleado As String = TextBox4.Tag
                        Dim sql As String
                        Dim hijos As Decimal
                        sql = " AND ((DATEDIFF(YEAR, FECHANACIMIENTO, '" & Fecha1.FechaCadena & "') < 17) " & _
                              " OR  (DATEDIFF(YEAR, FECHANACIMIENTO, '" & Fecha1.FechaCadena & "') = 17 " & _
                              " AND MONTH(FECHANACIMIENTO) > MONTH('" & Fecha1.FechaCadena & "')))" & _
                              " AND CODEMPRESA = " & EmpCodigo & " --------"
                        hijos = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(COUNT(*),0", "HIJOS", "CODEMPLEADO = " & nrocodempleado & sql, "CALTAVEL", 1)
                        TxtMoneda4.TextoSQL(hijos)
                        TxtMoneda5.TextoSQL(Math.Round(importe, canDecimales))
                    Case VACACIONES
                        TxtMoneda5.TextoSQL(Math.Round(importe * TxtMoneda4.Text, canDecimales))
                    Case SUELDO
                        TxtMoneda5.TextoSQL(Math.Round(importe * TxtMoneda4.Text, canDecimales))
                    Case IPS
                        TxtMoneda5.TextoSQL(Math.Round(importe * porcentaje / 100, canDecimales))
                    Case FAENA
                        If impor > 0 Then
                            TxtMoneda5.TextoSQL(Math.Round((TxtMoneda4.Text) * impor, 2))
                        End If

                    Case LLEGADASTARDIAS
                        TxtMoneda5.TextoSQL(Math.Round(importe * TxtMoneda4.Text, canDecimales))
                    Case REPOSO
                        TxtMoneda5.TextoSQL(Math.Round(importe * TxtMoneda4.Text, canDecimales))
                    Case PERMISOS
                        TxtMoneda5.TextoSQL(Math.Round(importe * TxtMoneda4.Text, canDecimales))
                    Case Else
                        If porcentaje > 0 Then
                            If salariominimo > 0 Then
                                decProcent = Math.Round((Math.Round((salariominimo / (26 * HORASLABORALES)), 0) * (26 * HORASLABORALES) * porcentaje / 100), 0)
                                TxtMoneda3.TextoSQL(0)
                                TxtMoneda5.TextoSQL(Math.Round(decProcent * TxtMoneda4.Text, canDecimales))
                            End If
                        Else
                            ' Meto else a propósito para cuando se hacen manualmente las licencias, deben ser sin porcentaje
                            If control = 1 Then
                                TxtMoneda3.TextoSQL(0)
                                TxtMoneda5.TextoSQL(Math.Round(importe * TxtMoneda4.Text, canDecimales))
                            End If
                        End If
                End Select
            Else
                TxtMoneda3.TextoSQL(0)
                TxtMoneda4.TextoSQL(0)
            End If
        End If
    End Sub

    Private Sub TextBox7_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Dim Lbl1 As New Label
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox7, Lbl1, "CODIVA", "IVA", "DESIVA", "NUMIVA", EmpCodigo, 0), WinPopup1)
    End Sub

    Private Sub CargarDetalle()
        Dim dt As New DataTable
        dt = sentMovimiento.DsRecorrerDetalle(Val(TextBox1.Tag))
        AgregarNuevoDetalle()
        dtDetalle.Rows.Clear()
        Dim i As Integer
        Try
            For i = 0 To dt.Rows.Count - 1
                TextBox4.Tag = dt.Rows(i)!CODEMPLEADO
                TextBox4.Text = dt.Rows(i)!NUMEMPLEADO
                TextBox5.Text = dt.Rows(i)!EMPLEADO
                TextBox7.Tag = dt.Rows(i)!CODIVA
                TextBox7.Text = dt.Rows(i)!IVA
                TxtMoneda3.TextoSQL(CDec(dt.Rows(i)!DIAS))
                TxtMoneda4.TextoSQL(CDec(dt.Rows(i)!HORAS))
                TxtMoneda5.TextoSQL(CDec(dt.Rows(i)!IMPORTE))
                Fecha2.Text = dt.Rows(i)!FECHADESDE
                Fecha3.Text = dt.Rows(i)!FECHAHASTA
                TextBox6.Text = dt.Rows(i)!OBSERVACION
                MakeDatasetDetalle()
                AgregarNuevoDetalle()
            Next i
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dt.Dispose()
            MakeStyleDetalle()
            If dtDetalle.Rows.Count <> 0 Then
                Dim dv As DataView = dtDetalle.Copy.DefaultView
                dv.Sort = "DESCRIPCION"
                If dv.Count = 0 Then
                    dgDetalle.DataSource = Nothing
                    dgDetalle.TableStyles.Clear()
                Else
                    MakeStyleDetalle()
                    dgDetalle.DataSource = dv
                    dgDetalle.CurrentRowIndex = 0
                End If
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
            ' Mono's grid fails when the focus leaves it unbound: no focus while it has no lines.
            dgDetalle.Enabled = dgDetalle.DataSource IsNot Nothing
            AgregarNuevoDetalle()
        End Try
        Total()
    End Sub
    
End Class
