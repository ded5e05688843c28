' Fills the final-settlement detail grid with the month's movements, prints the settlement receipt
' and opens the payment-method dialog for that month. CargarMovimiento removes the non-salary
' lines from dtDetalle, appends each movement as a credit or a deduction, and then calls Total.
' Impresion picks a receipt report by the employee's settlement type and shows it in a viewer.
' cmdforma_Click works out the month's first and last day from Fecha4, looks for an existing
' payment record, and passes detFormaPago (built through CargarFormaDePago and MakeTableFormaPago)
' to LiquidacionFormaPago. Fecha4 sets both the movement period and the payment period.
Partial Public Class LiquidacionFinal
    Inherits System.Windows.Forms.Form




#Region " Código generado por el Diseñador de Windows Forms "



#End Region

    Private Sub CargarMovimiento()

        Dim movimientos As New DataTable
        Dim desde As String

        movimientos.Rows.Clear()
        ' Without a valid Fecha4 nothing is loaded and the grid is left as it was, but Total still
        ' runs at the end.
        If IsDate(Fecha4.Text) Then
            ' The first of the month of the date, e.g. "15/03/2024" gives "01/03/2024" (an empty
            ' date, as when the employee box is left empty, has no month).
            desde = "01/" + Fecha4.Text.Substring(3, 7)
            movimientos = SentLiquidacion.CargarMovimientos(EmpCodigo, Val(Me.TextBox1.Tag), desde, Fecha4.Text)

            If dtDetalle.Rows.Count > 0 Then

                Dim m As Integer
                Dim m2 As Integer
                ' The upper bound is taken once, so there is one pass per row that existed at the
                ' start. Each pass deletes at most the first row whose CODIGO is not SUELDO, so
                ' enough passes are made to clear all of them.
                For m = 0 To dtDetalle.Rows.Count - 1
                    For m2 = 0 To dtDetalle.Rows.Count - 1
                        If Not dtDetalle.Rows(m2)("CODIGO") = SUELDO Then
                            dtDetalle.Rows(m2).Delete()
                            Exit For
                        End If
                    Next
                    ' Renumbers the remaining rows from 1 so that appended movements continue the
                    ' sequence without gaps.
                    For m2 = 0 To dtDetalle.Rows.Count - 1
                        dtDetalle.Rows(m2)("Lin") = m2 + 1
                    Next

                Next

            End If
            For f As Integer = 0 To movimientos.Rows.Count - 1

                ' i and newRow1 are form-level fields. With two salary rows left, the first
                ' movement gets LIN 3 and is then addressed as row index 2.
                i = dtDetalle.Rows.Count + 1
                newRow1 = dtDetalle.NewRow()
                newRow1.Item("LIN") = i
                dtDetalle.Rows.Add(newRow1)

                dtDetalle.Rows(i - 1)("CODMOVI") = movimientos.Rows(f)("CODMOVI")
                dtDetalle.Rows(i - 1)("CODIGO") = movimientos.Rows(f)("CODTIPOMOV")
                dtDetalle.Rows(i - 1)("NUMERO") = movimientos.Rows(f)("NUMMOVIMIENTO")
                dtDetalle.Rows(i - 1)("DESCRIPCION") = movimientos.Rows(f)("DESTIPOMOV")
                dtDetalle.Rows(i - 1)("FECHADESDE") = ""
                dtDetalle.Rows(i - 1)("FECHAHASTA") = ""
                dtDetalle.Rows(i - 1)("DIAS") = 0
                dtDetalle.Rows(i - 1)("DIARIO") = 0
                dtDetalle.Rows(i - 1)("IMPONIBLE") = 0
                ' The amount passes through TxtMoneda5 and its TextoSQL call, and whatever text
                ' the box then holds is what is stored. The box is emptied again after each row.
                TxtMoneda5.Text = movimientos.Rows(f)("IMPORTE")
                TxtMoneda5.TextoSQL(TxtMoneda5.Text)
                ' SUMARESTA 0 marks a deduction. For example, an IMPORTE of 1500 with SUMARESTA 0
                ' gives RESTA 1500 and SUMA 0, and any other value puts the 1500 in SUMA.
                If movimientos.Rows(f)("SUMARESTA") = 0 Then
                    dtDetalle.Rows(i - 1)("SUMA") = 0
                    dtDetalle.Rows(i - 1)("RESTA") = TxtMoneda5.Text
                Else
                    dtDetalle.Rows(i - 1)("SUMA") = TxtMoneda5.Text
                    dtDetalle.Rows(i - 1)("RESTA") = 0
                End If
                TxtMoneda5.Text = ""
            Next

            If dtDetalle.Rows.Count <> 0 Then
                ' The grid is bound to a sorted copy, so edits made in the grid do not reach
                ' dtDetalle.
                Dim v As DataView = dtDetalle.Copy.DefaultView
                v.Sort = "LIN"

                If v.Count = 0 Then
                    Me.dgDetalle.DataSource = Nothing
                    Me.dgDetalle.TableStyles.Clear()
                Else

                    Call MakeStyleDetalle()
                    Me.dgDetalle.DataSource = v
                    Me.dgDetalle.CurrentRowIndex = 0

                End If
            Else
                Me.dgDetalle.TableStyles.Clear()
                Me.dgDetalle.DataSource = Nothing

            End If
            ' The grid is enabled only when a view was bound, which leaves it disabled when no
            ' detail rows remain.
            Me.dgDetalle.Enabled = Me.dgDetalle.DataSource IsNot Nothing
        End If

        Total()
    End Sub

    Private Sub cmdImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimir.Click
        If MsgBox("¿Desea Imprimir el Recibo de Liquidación", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Liquidación Final") = MsgBoxResult.Yes Then
            Impresion()

        End If
    End Sub


    Private Sub Impresion()
        Ver = New VerInformes

        ' Monthly employees get one receipt layout and everyone else gets the other. Both layouts
        ' are fed the same query below.
        If CodLiquidacionEmpleado = MENSUAL Then

            reporte = New Reportes.ReciboLiquidacionFinalTorvelix


        Else
            reporte = New Reportes.ReciboLiquidacionFinalComisionista


        End If

        ' The employee code for the report comes from TextBox6.Tag. Fecha1 and Fecha4 bound the
        ' settlement period.
        reporte.SetDataSource(informe.InfReciboLiquidacionFinalTorvelix(Val(Me.TextBox6.Tag), AGUINALDO, MONEDA1, MENSUAL, Me.Fecha1.Text, Me.Fecha4.Text))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized

        ' Show is non-modal, so the viewer stays open while this form remains usable.
        Ver.Show()


    End Sub
    Private Sub cmdforma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdforma.Click
        Dim foPago As New LiquidacionFormaPago
        Dim Desde, Hasta As String
        Dim CodPago As Long
        Dim Tipo As Integer


        ' For "15/03/2024", Substring(2, 8) is "/03/2024", so Desde becomes "01/03/2024".
        Desde = "01" + Fecha4.Text.Substring(2, 8)
        ' DaysInMonth gives 31 for March 2024, so Hasta becomes "31/03/2024". CDate throws here if
        ' Fecha4 does not hold a valid date, because this handler does not check it.
        Hasta = DateTime.DaysInMonth(Year(CDate(Fecha4.Text)), Month(CDate(Fecha4.Text))) & Fecha4.Text.Substring(2, 8)

        Tipo = 7
        CodPago = 0

        ' The lookup keys on the month's last day, the employee code and Tipo 7. A result of 0
        ' leaves CodPago at 0, and the dialog is then opened for a new record.
        CodPago = funcion.Validar_Tabla("CODPAGO", "LIQUIDACIONFORMAPAGO", "FECHAHASTA = '" & Hasta.Replace("'", "''") & "' AND CODEMPLEADO = " & Val(TextBox1.Tag) & " AND TIPOLIQUIDACION ", Tipo, EmpCodigo) 'Verifico si ya existe PRE

        Dim CodCierre As Long = funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL", "'" & Fecha5.Text.Replace("'", "''") & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE=7  AND P.CODEMPLEADO= " & Val(TextBox1.Tag) & "---", Fecha1.Text, EmpCodigo)
        foPago.canDecimales = canDecimales
        foPago.NumMoneda = CStr(MONEDA1)
        foPago.CodPago = CodPago


        'cargar la forma de pago , si es que existe
        foPago.tipo = Tipo
        ' CargarFormaDePago replaces detFormaPago with the rows stored for CodPago before the
        ' table is handed to the dialog.
        CargarFormaDePago(CodPago)
        foPago.detFormaPagoDatos = detFormaPago
        foPago.importeTotal = TxtMoneda6.Text
        foPago.Label75.Text = TxtMoneda6.Text
        foPago.Fecha1.Text = Fecha2.FechaCadena
        foPago.desde = Desde
        foPago.Hasta = Hasta
        foPago.CodEmpleado = Val(TextBox1.Tag)

        ' This repeats the lookup above with the same condition. A code above 0 means a payment
        ' already exists for this month, so the dialog opens in modify mode.
        If funcion.Validar_Tabla("CODPAGO", "LIQUIDACIONFORMAPAGO", "FECHAHASTA = '" & Hasta.Replace("'", "''") & "' AND CODEMPLEADO = " & Val(TextBox1.Tag) & " AND TIPOLIQUIDACION ", Tipo, EmpCodigo) > 0 Then ' hay que modificar
            'si ya hay una forma de pago se carga
            foPago.modificar = 1
            If foPago.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The edited payment lines and modificaPagos = 1 are kept only when the dialog
                ' returns OK. Cancelling leaves detFormaPago as it was loaded and sets
                ' modificaPagos to 0.
                detFormaPago = foPago.detFormaPago
                foPago.modificar = 1
                modificaPagos = 1
            Else
                modificaPagos = 0


            End If
            foPago.Dispose()
        Else
            modificaPagos = 0
            foPago.modificar = 0
            ' In the new-record branch the dialog result is not read, and detFormaPago is not
            ' taken back from the dialog.
            foPago.ShowDialog()
            foPago.Dispose()
        End If


    End Sub
    Private Sub CargarFormaDePago(ByVal codpago As String)


        MakeTableFormaPago()

        ' Val turns the code text back into a number, so a CodPago of 0 queries code 0.
        ' detFormaPago ends up as the table returned here, not the one MakeTableFormaPago just
        ' built.
        detFormaPago = SentFormaPago.DsRecorrerFormasPago(Val(codpago))
    End Sub
    Private Sub MakeTableFormaPago()
        ' LIN is the key column. Quotations and amounts are stored as text, so callers must
        ' convert them before doing arithmetic.
        detFormaPago = New DataTable("detFormaPago")

        Dim pk(1) As DataColumn

        Dim Lin As DataColumn = New DataColumn("LIN", GetType(Long))

        Dim codTipoPago As New DataColumn("CODTIPOPAGO", GetType(Long))

        Dim numTipoPago As New DataColumn("NUMTIPOPAGO", GetType(String))

        Dim codMoneda As New DataColumn("CODMONEDA", GetType(Long))
        Dim NumMoneda As New DataColumn("NUMMONEDA", GetType(String))
        Dim cotiz1 As New DataColumn("COTIZACION1", GetType(String))
        Dim cotiz2 As New DataColumn("COTIZACION2", GetType(String))
        Dim importe As New DataColumn("IMPORTE", GetType(String))
        Dim numCaja As New DataColumn("NUMCAJA", GetType(String))
        Dim numeroCaja As New DataColumn("NUMEROCAJA", GetType(String))
        Dim codConcepto As New DataColumn("CODCONCEPTO", GetType(String))
        Dim numConcepto As New DataColumn("NUMCONCEPTO", GetType(String))
        Dim desConcepto As New DataColumn("DESCONCEPTO", GetType(String))
        Dim numeroEgreso As New DataColumn("NUMEROEGRESO", GetType(String))
        Dim codBanco As New DataColumn("CODBANCO", GetType(String))
        Dim numBanco As New DataColumn("NUMBANCO", GetType(String))
        Dim desBanco As New DataColumn("DESBANCO", GetType(String))
        Dim numCuenta As New DataColumn("CUENTABANCARIA", GetType(String))
        Dim debito As New DataColumn("CODDEBITO", GetType(String))

        detFormaPago.Columns.Add(Lin)
        pk(0) = Lin

        ' The key is set after LIN is added and before the other columns, so two rows with the
        ' same LIN are rejected.
        detFormaPago.PrimaryKey = pk

        detFormaPago.Columns.Add(codTipoPago)
        detFormaPago.Columns.Add(numTipoPago)
        detFormaPago.Columns.Add(codMoneda)
        detFormaPago.Columns.Add(NumMoneda)
        detFormaPago.Columns.Add(cotiz1)
        detFormaPago.Columns.Add(cotiz2)
        detFormaPago.Columns.Add(importe)
        detFormaPago.Columns.Add(numCaja)
        detFormaPago.Columns.Add(numeroCaja)
        detFormaPago.Columns.Add(codConcepto)
        detFormaPago.Columns.Add(numConcepto)
        detFormaPago.Columns.Add(desConcepto)
        detFormaPago.Columns.Add(numeroEgreso)
        detFormaPago.Columns.Add(codBanco)
        detFormaPago.Columns.Add(numBanco)
        detFormaPago.Columns.Add(desBanco)
        detFormaPago.Columns.Add(numCuenta)
        detFormaPago.Columns.Add(debito)

    End Sub

    ''' <summary>
    ''' Like the three handlers after it, this one has an empty body, so editing these boxes or
    ''' clicking Borrar1 triggers no reload or total from this file.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

    End Sub

    Private Sub Borrar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar1.Click

    End Sub


    Private Sub TxtMoneda4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda4.TextChanged

    End Sub
End Class
