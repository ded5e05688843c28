' Handles the detail lines of the final-settlement form: entering, loading into the edit fields,
' deleting and totalling rows of dtDetalle shown in dgDetalle, plus the actions that generate
' movements or open a report for one employee. AgregarDetalle and EliminarDetalle both end by
' rebinding dgDetalle to a sorted copy of dtDetalle, clearing the entry fields through
' AgregarNuevoDetalle and recomputing the net through Total. The form-level fields linea and
' estadoDetalle are shared: a grid click sets linea to the clicked row and estadoDetalle to 2, and
' EliminarDetalle reads linea to pick the row to remove. Rows are copied into dtEliminar before
' they are deleted from dtDetalle.
Imports System.Data.SqlClient
Partial Public Class LiquidacionFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the entered movement before the line is built: a movement must be chosen, non-numeric
    ''' amount fields are reset, and the movement type's SUMARESTA value decides which amount must
    ''' be positive.
    ''' </summary>
    Private Sub AgregarDetalle()
        If TextBox7.Text = "" Then
            Mensaje(("Ingrese un Movimiento"), WinPopup1)
            TextBox7.Focus()
            Exit Sub
        End If

        ' Non-numeric amounts are reset through TextoSQL(0), so the CDec tests below end in a
        ' message rather than a conversion error when a field was left empty.
        If Not IsNumeric(TxtMoneda3.Text) Then TxtMoneda3.TextoSQL(0)
        If Not IsNumeric(TxtMoneda4.Text) Then TxtMoneda4.TextoSQL(0)
        If Not IsNumeric(TxtMoneda11.Text) Then TxtMoneda11.TextoSQL(0)
        If Not IsNumeric(TxtMoneda7.Text) Then TxtMoneda7.TextoSQL(0)
        If Not IsNumeric(TxtMoneda5.Text) Then TxtMoneda5.TextoSQL(0)

        ' SUMARESTA 0 requires TxtMoneda7, the field CargarLineaDetalle fills from RESTA, to be
        ' above zero, then jumps to resto without testing TxtMoneda5; 1 jumps to sumas, requiring
        ' TxtMoneda5 (filled from SUMA) above zero; any other value skips both checks.
        Select Case funcion.Validar_Tabla("SUMARESTA", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo)
            Case 0 'Ambos -conceptos- sumas y descuentos
                If CDec(TxtMoneda7.Text) <= 0 Then
                    TxtMoneda7.Focus()
                    Mensaje("Ingrese un importe", WinPopup1)
                    Exit Sub
                End If
            Case 1 'solo Sumas
                GoTo sumas
            Case Else
        End Select

        GoTo resto
sumas:
        If CDec(TxtMoneda5.Text) <= 0 Then
            TxtMoneda5.Focus()
            Mensaje("Ingrese un importe", WinPopup1)
            Exit Sub
        End If
resto:
        MakeDatasetDetalle()

        ' The grid is bound to a copy of dtDetalle sorted by LIN, not to the table itself, so the
        ' copy is rebuilt after every change; an empty table leaves the grid unbound and, through
        ' the next line, disabled.
        If Not dtDetalle.Rows.Count = 0 Then
            Dim dv As DataView = dtDetalle.Copy.DefaultView
            dv.Sort = "LIN"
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
        dgDetalle.Enabled = dgDetalle.DataSource IsNot Nothing
        ' Total runs before the fields are cleared; AgregarNuevoDetalle also sets TextBox7.Tag
        ' back to 0, which EliminarDetalle reads as no line being loaded.
        Call Total()
        Call AgregarNuevoDetalle()
    End Sub

    Private Sub AgregarNuevoDetalle()
        TextBox5.Text = ""
        TextBox7.Tag = 0
        TextBox7.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda5.Text = ""
        TxtMoneda7.Text = ""
        TxtMoneda11.Text = ""
        Fecha2.ResetText()
        Fecha3.ResetText()
        TxtMoneda5.ReadOnly = False
        TxtMoneda7.ReadOnly = False
        TextBox7.Focus()
    End Sub

    ''' <summary>
    ''' Loads row linea of dtDetalle into the entry fields, so linea must be a valid index; the Tag
    ''' keeps CODIGO while the text shows NUMERO, and the five amounts go through TextoSQL.
    ''' </summary>
    Private Sub CargarLineaDetalle()
        TextBox7.Tag = dtDetalle.Rows(linea)("CODIGO")
        TextBox7.Text = dtDetalle.Rows(linea)("NUMERO")
        TextBox5.Text = dtDetalle.Rows(linea)("DESCRIPCION")
        Fecha2.Text = dtDetalle.Rows(linea)("FECHADESDE")
        Fecha3.Text = dtDetalle.Rows(linea)("FECHAHASTA")
        Dim Dias As Decimal = dtDetalle.Rows(linea)("DIAS")
        Dim diario As Decimal = dtDetalle.Rows(linea)("DIARIO")
        Dim imponible As Decimal = dtDetalle.Rows(linea)("IMPONIBLE")
        Dim suma As Decimal = dtDetalle.Rows(linea)("SUMA")
        Dim resta As Decimal = dtDetalle.Rows(linea)("RESTA")
        TxtMoneda3.TextoSQL(Dias)
        TxtMoneda4.TextoSQL(diario)
        TxtMoneda11.TextoSQL(imponible)
        TxtMoneda5.TextoSQL(suma)
        TxtMoneda7.TextoSQL(resta)
        TextBox7.Focus()
    End Sub

    ''' <summary>
    ''' Removes the row at linea after confirmation. A negative linea jumps straight to the rebind,
    ''' and a TextBox7.Tag of 0 means no line is loaded, so only the grid pick is undone.
    ''' </summary>
    Private Sub EliminarDetalle()
        Dim cLineas As Integer = 0
        If linea < 0 Then GoTo salir

        If Val(TextBox7.Tag) = 0 Then
            Try
                ' Errors from UnSelect are ignored so the method still exits quietly.
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            Catch E As Exception
            Finally
            End Try
            Exit Sub
        End If

        If MsgBox("¿Desea eliminar este detalle? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Liquidación Final") = MsgBoxResult.Yes Then
            Dim ds As New DataSet
            Dim li As Integer
            ' The index is kept in li and linea is reset to 0, so later code no longer points at
            ' the row being removed.
            li = linea
            linea = 0
            Try
                ' The new dtEliminar row gets LIN one past the current count and is then addressed
                ' as the last row; with 2 rows already there, it gets LIN 3 and is filled at index
                ' 2.
                cLineas = dtEliminar.Rows.Count + 1
                newRow1 = dtEliminar.NewRow()
                newRow1("LIN") = cLineas
                dtEliminar.Rows.Add(newRow1)

                dtEliminar.Rows(cLineas - 1)("CODIGO") = dtDetalle.Rows(li)("CODIGO")
                dtEliminar.Rows(cLineas - 1)("NUMERO") = dtDetalle.Rows(li)("NUMERO")
                dtEliminar.Rows(cLineas - 1)("DESCRIPCION") = dtDetalle.Rows(li)("DESCRIPCION")
                dtEliminar.Rows(cLineas - 1)("FECHADESDE") = dtDetalle.Rows(li)("FECHADESDE")
                dtEliminar.Rows(cLineas - 1)("FECHAHASTA") = dtDetalle.Rows(li)("FECHAHASTA")
                dtEliminar.Rows(cLineas - 1)("DIAS") = dtDetalle.Rows(li)("DIAS")
                dtEliminar.Rows(cLineas - 1)("DIARIO") = dtDetalle.Rows(li)("DIARIO")
                dtEliminar.Rows(cLineas - 1)("IMPONIBLE") = dtDetalle.Rows(li)("IMPONIBLE")
                dtEliminar.Rows(cLineas - 1)("SUMA") = dtDetalle.Rows(li)("SUMA")
                dtEliminar.Rows(cLineas - 1)("RESTA") = dtDetalle.Rows(li)("RESTA")
                dtEliminar.Rows(cLineas - 1)("CODMOVI") = dtDetalle.Rows(li)("CODMOVI")

                ' The row is removed only after its values are copied into dtEliminar. Its pick is
                ' undone first: Mono's grid keeps a selected row across the new binding, and with
                ' one line fewer the next click on the grid would fail (index out of range).
                dgDetalle.UnSelect(li)
                dtDetalle.Rows(li).Delete()
            Catch E As Exception
                MsgBox(E.ToString)
            End Try
            ' LIN is renumbered from 1 so the sorted view has no gap; removing the second of three
            ' lines leaves LIN 1 and 2.
            For W As Integer = 0 To dtDetalle.Rows.Count - 1
                dtDetalle.Rows(W).Item("Lin") = W + 1
            Next
            estadoDetalle = 0
        Else
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        End If
salir:
        ' The rebind runs on every path, including a cancelled prompt and a negative linea, and is
        ' followed by clearing the fields and recomputing the total.
        If Not dtDetalle.Rows.Count = 0 Then
            Dim dv As DataView = dtDetalle.Copy.DefaultView
            dv.Sort = "LIN"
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
        dgDetalle.Enabled = dgDetalle.DataSource IsNot Nothing
        Call AgregarNuevoDetalle()
        Call Total()
    End Sub

    ''' <summary>
    ''' The net is the sum of SUMA minus the sum of RESTA over the rows of dtDetalle; rows (SUMA
    ''' 500, RESTA 0) and (SUMA 0, RESTA 120) put 380 in TxtMoneda6, and an empty table gives 0.
    ''' </summary>
    Private Sub Total()
        Dim vSuma As Decimal = 0
        Dim vResta As Decimal = 0

        For i = 0 To dtDetalle.Rows.Count - 1
            vSuma = vSuma + dtDetalle.Rows(i)("SUMA")
            vResta = vResta + dtDetalle.Rows(i)("RESTA")
        Next
        TxtMoneda6.TextoSQL(vSuma - vResta)
    End Sub

    ''' <summary>
    ''' Acts only while cmdGrabar is enabled and the current row is selected. The row under the
    ''' pointer becomes linea and is loaded for editing with estadoDetalle 2; if hit testing or
    ''' loading throws, linea returns to its previous value. Focus moves to TextBox4 in every case.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        If Not cmdGrabar.Enabled Then Exit Sub
        Dim linea1 As Integer
        If dgDetalle.IsSelected(dgDetalle.CurrentRowIndex) Then
            Try
                Dim myDataGrid As DataGrid = DirectCast(sender, DataGrid)
                Dim hti As DataGrid.HitTestInfo = myDataGrid.HitTest(e.X, e.Y)
                linea1 = linea
                linea = hti.Row
                dgDetalle.Select(hti.Row)
                estadoDetalle = 2
                Call CargarLineaDetalle()
            Catch ex As Exception
                linea = linea1
            Finally
                TextBox4.Focus()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Swaps Volcar1 for Volcar2 while the pointer is over it; Volcar2_MouseLeave swaps them back,
    ''' and Borrar1 and Borrar2 follow the same pattern.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    Private Sub Movimiento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape asks for confirmation before the form is closed.
        If e.KeyCode = Keys.Escape Then
            If MsgBox("¿Esta seguro que va cerrar?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Liquidación Final") = MsgBoxResult.Yes Then
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only once cmdGrabar is disabled, then checks the employee, both dates, the currency and
    ''' both exchange rates in that order, stopping at the first failure with focus on that field.
    ''' </summary>
    Private Sub cmdcuenta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcuenta.Click
        Dim Respuesta As String
        If cmdGrabar.Enabled = True Then
            Mensaje("Debe Modificar o Cargar una Liquidación para ver el Estado de Cuentas")
            TextBox1.Focus()
            Exit Sub
        End If
        If Val(TextBox1.Tag) = 0 Then
            Mensaje("Ingrese el Empleado")
            TextBox1.Focus()
            Exit Sub
        End If
        If Not IsDate(Fecha1.Text) Then
            Mensaje("Ingrese la Fecha de Ingreso del empleado")
            Fecha1.Focus()
            Exit Sub
        End If
        If Not IsDate(Fecha4.Text) Then
            Mensaje("Ingrese la Fecha de Salida del empleado")
            Fecha4.Focus()
            Exit Sub
        End If

        If TextBox3.Text.Trim = "" Then
            Mensaje(("Ingrese una Moneda"), WinPopup1)
            TextBox3.Focus()
            Exit Sub
        End If

        If Not IsNumeric(TxtMoneda1.Text) Then
            Mensaje(("Ingrese una cotización"), WinPopup1)
            TxtMoneda1.Focus()
            Exit Sub
        End If
        If Convert.ToDouble(CDec(TxtMoneda1.Text)) = "0" Then
            Mensaje(("Ingrese una cotización"), WinPopup1)
            TxtMoneda1.Focus()
            Exit Sub
        End If
        If Not IsNumeric(TxtMoneda2.Text) Then
            Mensaje(("Ingrese una cotización"), WinPopup1)
            TxtMoneda2.Focus()
            Exit Sub
        End If
        If Convert.ToDouble(CDec(TxtMoneda2.Text)) = "0" Then
            Mensaje(("Ingrese una cotización"), WinPopup1)
            TxtMoneda2.Focus()
            Exit Sub
        End If

        Dim Tipo As Integer = 0

        ' The typed option maps inversely to Tipo: 2 means generate movements (Tipo 1) and 1 means
        ' show the report (Tipo 2); any other answer leaves Tipo 0 and nothing happens.
        Respuesta = InputBox("Ingrese el tipo de Acción" & vbCrLf & "1 Visualizar Conceptos Fijos - Prestamos" & vbCrLf & "2 Generación de Movimientos")
        Select Case Val(Respuesta)
            Case 2
                Tipo = 1
            Case 1
                Tipo = 2
        End Select
        '------------generacion de movimientos-----------------
        If Tipo = 1 Then
            If MsgBox("¿Esta seguro que desea generar Movimientos?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Liquidación Final") = MsgBoxResult.Yes Then
                ' The form is disabled while the generators run so it takes no input meanwhile;
                ' CargarMovimiento runs only after it is enabled again.
                Me.Enabled = False
                Call GenerarMovimientos() 'conceptos fijos
                Me.Enabled = True
                Call CargarMovimiento()
            End If
            TextBox7.Focus()
            '------------visualizarmovimiento-----------------
        ElseIf Tipo = 2 Then
            ' The report is filled for the employee in TextBox1.Tag between the entry and exit
            ' dates and shown maximized without the group tree.
            Ver = New VerInformes
            reporte = New Reportes.InfLiquidacionFinalDescuentos
            reporte.SetDataSource(informe.InfLiquidacionFinalDescuentos(Val(TextBox1.Tag), Fecha1.Text, Fecha4.Text))
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        End If
    End Sub

    ''' <summary>
    ''' Runs four generators in order, each limited to one employee by the filter string built from
    ''' TextBox1.Tag, and shows each returned message before the next starts: fixed concepts, loan
    ''' and concept discounts at exit, family bonus, then IPS.
    ''' </summary>
    Private Sub GenerarMovimientos() 'conceptos fijos
        Dim msg As String

        msg = SentGenerar.OTROSCONCEPTOSFIJOS(1, Fecha1.Text, Fecha4.Text, UsuCodigo, EmpCodigo, Val(TextBox3.Tag), CDec(TxtMoneda1.Text), CDec(TxtMoneda2.Text), "AND E.CODEMPLEADO = " & Val(TextBox1.Tag), 0, 0, canDecimales, MDI.ProgressBar1)
        Mensaje(msg, WinPopup1)

        ' Unlike the first step, which spans Fecha1 to Fecha4, this one runs from a fixed early
        ' start up to the exit date and takes the exchange rates from TxtMonedaBase.
        msg = SentGenerar.DescuentosPrestamosConceptosPorSalida("01/01/1900", Fecha4.FechaCadena, UsuCodigo, EmpCodigo, SucCodigo, MENSUAL, DESTAJO, JORNAL, Val(TextBox3.Tag), CDec(TxtMoneda1.TxtMonedaBase), CDec(TxtMoneda2.TxtMonedaBase), "AND E.CODEMPLEADO = " & Val(TextBox1.Tag), 0, canDecimales, 0, MDI.ProgressBar1)
        Mensaje(msg, WinPopup1)

        '-- buscar porcentaje de bonificación familiar
        porcentaje = 0
        ' The family bonus and IPS steps each read their percentage from TIPOMOVIMIENTOSUELDO for
        ' their own movement code just before generating, so the shared porcentaje field holds the
        ' value of the step that is running.
        porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", BONIFICACIONFAMILIAR, EmpCodigo)
        msg = SentGenerar.BONIFICACION(BONIFICACIONFAMILIAR, Fecha4.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox3.Tag), TxtMoneda1.Text, TxtMoneda2.Text, "AND E.CODEMPLEADO = " & Val(TextBox1.Tag), porcentaje, 0, canDecimales, MDI.ProgressBar1)
        Mensaje(msg, WinPopup1)

        '-- buscar porcentaje de I.P.S.
        porcentaje = 0
        porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", IPS, EmpCodigo)
        msg = SentGenerar.IPS(IPS, Fecha4.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox3.Tag), CDec(TxtMoneda1.Text), CDec(TxtMoneda2.Text), "AND E.CODEMPLEADO = " & Val(TextBox1.Tag), porcentaje, canDecimales, HORASLABORALES, DIASLABORALES, VACACIONES, MENSUAL, DESTAJO, JORNAL, SUELDO, HORASEXTRAS30, 0, 0, Fecha4.FechaCadena, MDI.ProgressBar1)
        Mensaje(msg, WinPopup1)

    End Sub

End Class
