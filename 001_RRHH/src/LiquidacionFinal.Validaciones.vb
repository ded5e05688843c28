' Handles validation events for the entry controls of one settlement detail line and keeps a
' DataTable of those lines bound to the dgDetalle grid. The movement-type box (TextBox7) looks up
' its description and SUMARESTA flag. That flag decides whether the line amount goes into
' TxtMoneda5 (SUMA, shown as Importe Haber) or TxtMoneda7 (RESTA, shown as Importe Descuento), and
' the days, daily and imponible handlers fill the chosen box. MakeDatasetDetalle copies the entry
' controls into dtDetalle, either overwriting row linea when estadoDetalle is 2 or appending a new
' numbered row. CargarDetalle replays stored lines through the same controls and
' MakeDatasetDetalle, so MakeTableDetalle must already have created dtDetalle, and it then rebinds
' the grid through MakeStyleDetalle.
Imports SentLiquidacionFinal
Imports SentMovimiento

Partial Public Class LiquidacionFinal

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the movement-type code against TIPOMOVIMIENTOSUELDO, then prepares the amount
    ''' boxes and, for the SUELDO type, the period and day count.
    ''' </summary>
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Dim lblTitulo As New System.Windows.Forms.Label
        Principal.Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox7, lblTitulo, "CODTIPOmov", "TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo, 0), WinPopup1)
        ' Proceeds only when the Tag holds a non-zero code; an empty or non-numeric Tag gives 0
        ' through Val, so nothing below runs.
        If Val(Me.TextBox7.Tag) <> 0 Then
            TextBox5.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(Me.TextBox7.Tag), EmpCodigo)
            ' SUMARESTA 0 opens the RESTA box and 1 opens the SUMA box; any other value leaves
            ' both ReadOnly states as they were.
            Select Case funcion.Validar_Tabla("SUMARESTA", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(Me.TextBox7.Tag), EmpCodigo)
                Case 0
                    TxtMoneda7.ReadOnly = False
                    TxtMoneda5.ReadOnly = True
                Case 1
                    TxtMoneda5.ReadOnly = False
                    TxtMoneda7.ReadOnly = True

            End Select
            ' Seeds the daily amount from TxtMoneda9, which TxtMoneda8_Validated sets to importe
            ' divided by 30.
            TxtMoneda4.Text = TxtMoneda9.Text
            Select Case Val(Me.TextBox7.Tag)
                Case Principal.SUELDO
                    Dim sdesde As String
                    ' Substring(3, 7) takes the "MM/yyyy" part of a "dd/MM/yyyy" text, so the
                    ' period starts on day 1 of Fecha4's month; a text shorter than ten characters
                    ' throws here.
                    sdesde = "01/" & Fecha4.Text.Substring(3, 7)
                    Fecha2.Text = sdesde
                    Fecha3.Text = Fecha4.Text
                    ' The count is inclusive of both ends: with Fecha4 on day 15, the range from
                    ' day 1 gives 14 + 1 = 15 days.
                    TxtMoneda3.Text = DateDiff(DateInterval.Day, CDate(Fecha2.Text), CDate(Fecha3.Text)) + 1
                    TxtMoneda3.TextoSQL(TxtMoneda3.Text)
            End Select
        End If
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Principal.Mensaje(Fecha2.Mensaje, WinPopup1)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Principal.Mensaje(Fecha3.Mensaje, WinPopup1)
    End Sub

    ''' <summary>
    ''' Resets a non-numeric day count to 0, which lets the CDec(TxtMoneda3.Text) in
    ''' TxtMoneda4_Validated convert a number.
    ''' </summary>
    Private Sub TxtMoneda3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.Validated
        If IsNumeric(TxtMoneda3.Text) = False Then
            TxtMoneda3.TextoSQL(0)
        End If
    End Sub

    ''' <summary>
    ''' Computes the line amount once the daily amount is entered, but only while cmdGrabar is
    ''' enabled.
    ''' </summary>
    Private Sub TxtMoneda4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda4.Validated
        If cmdGrabar.Enabled = True Then
            If IsNumeric(TxtMoneda4.Text) = True Then
                Select Case Val(Me.TextBox7.Tag)
                    Case Principal.SUELDO
                        ' For SUELDO the earning comes from RecuperaImporteSueldo for the employee
                        ' in TextBox1.Tag and the end date, not from days times daily amount, and
                        ' the discount side is zeroed.
                        TxtMoneda5.Text = SentMovimiento.RecuperaImporteSueldo(Val(TextBox1.Tag), Fecha3.Text, Principal.HORASLABORALES, Principal.DIASLABORALES, canDecimales)
                        TxtMoneda5.TextoSQL(TxtMoneda5.Text)
                        TxtMoneda7.TextoSQL(0)
                    Case Else
                        ' For other types, days times daily amount goes to the side picked by
                        ' SUMARESTA. For example, 15 days at 100.50 gives 1507.50, rounded to
                        ' canDecimales, and the opposite side is set to 0.
                        Select Case funcion.Validar_Tabla("SUMARESTA", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(Me.TextBox7.Tag), EmpCodigo)
                            Case 0
                                TxtMoneda5.TextoSQL(0)
                                TxtMoneda7.TextoSQL(Math.Round((CDec(TxtMoneda3.Text) * CDec(TxtMoneda4.Text)), canDecimales))
                            Case 1
                                TxtMoneda5.TextoSQL(Math.Round((CDec(TxtMoneda3.Text) * CDec(TxtMoneda4.Text)), canDecimales))
                                TxtMoneda7.TextoSQL(0)
                        End Select
                End Select
            Else
                ' A non-numeric daily amount clears both the daily amount and the day count.
                TxtMoneda3.TextoSQL(0)
                TxtMoneda4.TextoSQL(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns an imponible amount into a twelfth: 12000 gives 1000, rounded to canDecimales.
    ''' </summary>
    Private Sub TxtMoneda11_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda11.Validated
        If cmdGrabar.Enabled = True Then
            If IsNumeric(TxtMoneda11.Text) = False Then
                Exit Sub
            End If
            ' A non-numeric, zero or negative imponible leaves both amount boxes untouched. Only
            ' the side chosen by SUMARESTA is written here, and the other box keeps whatever it
            ' held.
            If CDec(TxtMoneda11.Text) > 0 Then
                Select Case funcion.Validar_Tabla("SUMARESTA", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(Me.TextBox7.Tag), EmpCodigo)
                    Case 0
                        TxtMoneda7.TextoSQL(Math.Round(CDec(TxtMoneda11.Text) / 12, canDecimales))
                    Case 1
                        TxtMoneda5.TextoSQL(Math.Round(CDec(TxtMoneda11.Text) / 12, canDecimales))
                End Select
            End If
        End If
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Principal.Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox3, Label6, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo, 0), WinPopup1)
        ' The branch depends on whether the box has text, not on whether the currency code was
        ' found.
        If TextBox3.Text.Trim <> "" Then
            DecimalMoneda()
            MonedaCotizacion()
        Else
            MonedaPredeterminada()
        End If
    End Sub
    Private Sub TxtMoneda8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda8.Validated
        ' Reads the importe field rather than TxtMoneda8.Text: an importe of 3000 gives a daily
        ' value of 100. A zero importe leaves TxtMoneda9 unchanged.
        If cmdGrabar.Enabled = True And importe > 0 Then
            TxtMoneda9.Text = importe / 30
            TxtMoneda9.TextoSQL(TxtMoneda9.Text)
        End If
    End Sub

    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        ' Only for the MENSUAL settlement kind. TextBox10 gets the inclusive day count from Fecha1
        ' to Fecha4, and TextBox9 gets that count scaled to months: 183 days gives 183 / 365 * 12
        ' = 6.016, shown as 6.02.
        If CodLiquidacionEmpleado = Principal.MENSUAL Then
            TextBox9.Text = Math.Round((DateDiff(DateInterval.Day, CDate(Fecha1.Text), CDate(Fecha4.Text)) + 1) / 365 * 12, 2)
            TextBox10.Text = DateDiff(DateInterval.Day, CDate(Fecha1.Text), CDate(Fecha4.Text)) + 1
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the detail lines stored for the settlement in TextBox6.Tag. Each
    ''' stored line is pushed through the entry controls and MakeDatasetDetalle, so it goes through
    ''' the same path as a line typed by hand.
    ''' </summary>
    Private Sub CargarDetalle()
        Dim dtDatos As New DataTable
        dtDatos = SentLiquidacion.DsRecorrerDetalle(Val(TextBox6.Tag))
        AgregarNuevoDetalle()
        ' Emptying dtDetalle first keeps a reload from duplicating lines already in the table.
        dtDetalle.Rows.Clear()
        Try
            'de la tabla al grid y al dataset
            Dim i As Integer
            For i = 0 To dtDatos.Rows.Count - 1
                Me.TextBox7.Tag = dtDatos.Rows(i)("CODTIPOMOV")
                Me.TextBox7.Text = dtDatos.Rows(i)("NUMTIPOMOV")
                Me.TextBox5.Text = dtDatos.Rows(i)("DESCRIPCION")
                TxtMoneda3.TextoSQL(CDec(dtDatos.Rows(i)("DIAS")))
                TxtMoneda4.TextoSQL(CDec(dtDatos.Rows(i)("IMPORTEDIARIO")))
                TxtMoneda11.TextoSQL(CDec(dtDatos.Rows(i)("IMPONIBLE")))
                'preguntar por cada linea si es suma o resta
                If dtDatos.Rows(i)("TIPO") = 1 Then
                    TxtMoneda5.TextoSQL(CDec(dtDatos.Rows(i)("IMPORTE")))
                    TxtMoneda7.TextoSQL(0)
                Else
                    TxtMoneda5.TextoSQL(0)
                    TxtMoneda7.TextoSQL(CDec(dtDatos.Rows(i)("IMPORTE")))
                End If
                Fecha2.Text = dtDatos.Rows(i)("FECHADESDE")
                Fecha3.Text = dtDatos.Rows(i)("FECHAHASTA")
                ' Appends a row only while estadoDetalle is not 2. Otherwise it overwrites row
                ' linea.
                MakeDatasetDetalle()
                AgregarNuevoDetalle()
            Next
        Catch ex As Exception
            ' An exception ends the loop, and the rows added before it stay in dtDetalle and are
            ' still bound below.
            MsgBox(ex.ToString)
        Finally
            dtDatos.Dispose()
            MakeStyleDetalle()
            If dtDetalle.Rows.Count <> 0 Then
                Dim dv As DataView
                ' The grid shows a LIN-sorted view of a copy of dtDetalle. Later changes to
                ' dtDetalle therefore appear only after the grid is rebound, as this method does.
                dv = dtDetalle.Copy.DefaultView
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
            ' Leaves the grid disabled whenever there is nothing bound to it.
            dgDetalle.Enabled = dgDetalle.DataSource IsNot Nothing
            AgregarNuevoDetalle()
        End Try

        ' Runs Total and moves focus only after the grid has been rebound.
        Total()
        TextBox7.Focus()
    End Sub
    ''' <summary>
    ''' Builds the in-memory line table. LIN and CODIGO are typed Long, and every other column is a
    ''' String that holds the text of the matching control, amounts included.
    ''' </summary>
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable("dtDetalle")
        dtDetalle.Clear()
        Dim dtcLin As New DataColumn("LIN", GetType(Long))
        Dim dtcCod As New DataColumn("CODIGO", GetType(Long))
        Dim dtcNumero As New DataColumn("NUMERO", GetType(String))
        Dim dtcDescripcion As New DataColumn("DESCRIPCION", GetType(String))
        Dim dtcDesde As New DataColumn("FECHADESDE", GetType(String))
        Dim dtcHasta As New DataColumn("FECHAHASTA", GetType(String))
        Dim dtcDias As New DataColumn("DIAS", GetType(String))
        Dim dtcdiario As New DataColumn("DIARIO", GetType(String))
        Dim dtcimponible As New DataColumn("IMPONIBLE", GetType(String))
        Dim dtcSumar As New DataColumn("SUMA", GetType(String))
        Dim dtcRestar As New DataColumn("RESTA", GetType(String))
        Dim dtccodMovi As New DataColumn("CODMOVI", GetType(String))

        dtDetalle.Columns.Add(dtcLin)
        dtDetalle.Columns.Add(dtcCod)
        dtDetalle.Columns.Add(dtcNumero)
        dtDetalle.Columns.Add(dtcDescripcion)
        dtDetalle.Columns.Add(dtcDesde)
        dtDetalle.Columns.Add(dtcHasta)
        dtDetalle.Columns.Add(dtcDias)
        dtDetalle.Columns.Add(dtcdiario)
        dtDetalle.Columns.Add(dtcimponible)
        dtDetalle.Columns.Add(dtcSumar)
        dtDetalle.Columns.Add(dtcRestar)
        dtDetalle.Columns.Add(dtccodMovi)
    End Sub
    ''' <summary>
    ''' Creates dtEliminar with the same twelve columns, in the same order and with the same types,
    ''' as dtDetalle.
    ''' </summary>
    Private Sub MakeTableEliminar()
        dtEliminar = New DataTable("dtEliminar")
        dtEliminar.Clear()
        Dim dtcLin As New DataColumn("LIN", GetType(Long))
        Dim dtcCod As New DataColumn("CODIGO", GetType(Long))
        Dim dtcNumero As New DataColumn("NUMERO", GetType(String))
        Dim dtcDescripcion As New DataColumn("DESCRIPCION", GetType(String))
        Dim dtcDesde As New DataColumn("FECHADESDE", GetType(String))
        Dim dtcHasta As New DataColumn("FECHAHASTA", GetType(String))
        Dim dtcDias As New DataColumn("DIAS", GetType(String))
        Dim dtcdiario As New DataColumn("DIARIO", GetType(String))
        Dim dtcimponible As New DataColumn("IMPONIBLE", GetType(String))
        Dim dtcSumar As New DataColumn("SUMA", GetType(String))
        Dim dtcRestar As New DataColumn("RESTA", GetType(String))
        Dim dtccodMovi As New DataColumn("CODMOVI", GetType(String))

        dtEliminar.Columns.Add(dtcLin)
        dtEliminar.Columns.Add(dtcCod)
        dtEliminar.Columns.Add(dtcNumero)
        dtEliminar.Columns.Add(dtcDescripcion)
        dtEliminar.Columns.Add(dtcDesde)
        dtEliminar.Columns.Add(dtcHasta)
        dtEliminar.Columns.Add(dtcDias)
        dtEliminar.Columns.Add(dtcdiario)
        dtEliminar.Columns.Add(dtcimponible)
        dtEliminar.Columns.Add(dtcSumar)
        dtEliminar.Columns.Add(dtcRestar)
        dtEliminar.Columns.Add(dtccodMovi)
    End Sub
    Private Sub MakeDatasetDetalle()
        ' estadoDetalle 2 means an edit of the row at index linea.
        If estadoDetalle = 2 Then
            dtDetalle.Rows(linea).Item("CODIGO") = Me.TextBox7.Tag
            dtDetalle.Rows(linea).Item("NUMERO") = Me.TextBox7.Text
            dtDetalle.Rows(linea).Item("DESCRIPCION") = Me.TextBox5.Text
            dtDetalle.Rows(linea).Item("FECHADESDE") = Fecha2.FechaCadena
            dtDetalle.Rows(linea).Item("FECHAHASTA") = Fecha3.FechaCadena
            dtDetalle.Rows(linea).Item("DIAS") = TxtMoneda3.Text
            dtDetalle.Rows(linea).Item("DIARIO") = TxtMoneda4.Text
            dtDetalle.Rows(linea).Item("IMPONIBLE") = TxtMoneda11.Text
            dtDetalle.Rows(linea).Item("SUMA") = TxtMoneda5.Text
            dtDetalle.Rows(linea).Item("RESTA") = TxtMoneda7.Text
            ' CODMOVI is looked up from the company, the employee in TextBox1.Tag, the
            ' first-to-last range of Fecha4's month and the movement type.
            dtDetalle.Rows(linea).Item("CODMOVI") = SentLiquidacion.RetornaCodMovimiento(EmpCodigo, Val(Me.TextBox1.Tag), "01/" & Me.Fecha4.Text.Substring(3, 7), Me.Fecha4.Text, Val(Me.TextBox7.Tag))
            ' Resets the edit state, so the next save appends a row instead of overwriting one.
            linea = 0 : estadoDetalle = 0
        Else
            'agregando nuevo registro
            i = dtDetalle.Rows.Count + 1  'numerador
            ' LIN is the row count plus one, and the new row is addressed as index i - 1 because
            ' it was added last. i and newRow1 are class-level fields that this method reuses.
            newRow1 = dtDetalle.NewRow
            newRow1("LIN") = i
            dtDetalle.Rows.Add(newRow1)
            dtDetalle.Rows(i - 1).Item("CODIGO") = Me.TextBox7.Tag
            dtDetalle.Rows(i - 1).Item("NUMERO") = Me.TextBox7.Text
            dtDetalle.Rows(i - 1).Item("DESCRIPCION") = Me.TextBox5.Text
            dtDetalle.Rows(i - 1).Item("FECHADESDE") = Fecha2.FechaCadena
            dtDetalle.Rows(i - 1).Item("FECHAHASTA") = Fecha3.FechaCadena
            dtDetalle.Rows(i - 1).Item("DIAS") = TxtMoneda3.Text
            dtDetalle.Rows(i - 1).Item("DIARIO") = TxtMoneda4.Text
            dtDetalle.Rows(i - 1).Item("IMPONIBLE") = TxtMoneda11.Text
            dtDetalle.Rows(i - 1).Item("SUMA") = TxtMoneda5.Text
            dtDetalle.Rows(i - 1).Item("RESTA") = TxtMoneda7.Text
            dtDetalle.Rows(i - 1).Item("CODMOVI") = SentLiquidacion.RetornaCodMovimiento(EmpCodigo, Val(Me.TextBox1.Tag), "01/" & Me.Fecha4.Text.Substring(3, 7), Me.Fecha4.Text, Val(Me.TextBox7.Tag))
        End If
    End Sub
    ''' <summary>
    ''' Builds the grid's table style and replaces any existing one.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim TS As New DataGridTableStyle
        ' The style applies only while this name matches the bound table's name, and the copy
        ' bound in CargarDetalle keeps "dtDetalle".
        TS.MappingName = "dtDetalle"
        TS.AlternatingBackColor = Color.LightGray
        TS.AllowSorting = True

        Dim ts1 As New DataGridTextBoxColumn
        ts1.MappingName = "LIN"
        ts1.HeaderText = "Nº"
        ts1.Width = 40

        Dim ts2 As New DataGridTextBoxColumn
        ts2.MappingName = "NUMERO"
        ts2.HeaderText = "Movimiento"
        ts2.Width = 70

        Dim ts3 As New DataGridTextMultiColumn
        ts3.MappingName = "DESCRIPCION"
        ts3.HeaderText = ""
        ts3.Width = 150
        ts3.ReadOnly = True

        Dim ts4 As New DataGridTextBoxColumn
        ts4.MappingName = "FECHADESDE"
        ts4.HeaderText = "Desde"
        ts4.Width = 100
        ts4.Alignment = HorizontalAlignment.Center

        Dim ts5 As New DataGridTextBoxColumn
        ts5.MappingName = "FECHAHASTA"
        ts5.HeaderText = "Hasta"
        ts5.Alignment = HorizontalAlignment.Center
        ts5.Width = 100

        Dim ts6 As New DataGridTextBoxColumn
        ts6.MappingName = "DIAS"
        ts6.HeaderText = "Dias"
        ts6.Width = 80
        ts6.Alignment = HorizontalAlignment.Center

        Dim ts7 As New DataGridTextBoxColumn
        ts7.MappingName = "DIARIO"
        ts7.HeaderText = "Diario"
        ts7.Width = 80
        ts7.Alignment = HorizontalAlignment.Center

        Dim ts8 As New DataGridTextBoxColumn
        ts8.MappingName = "IMPONIBLE"
        ts8.HeaderText = "Imponible"
        ts8.Width = 100
        ts8.Alignment = HorizontalAlignment.Right

        Dim ts9 As New DataGridTextBoxColumn
        ts9.MappingName = "SUMA"
        ts9.HeaderText = "Importe Haber"
        ts9.Width = 100
        ts9.Alignment = HorizontalAlignment.Right

        Dim tsA As New DataGridTextBoxColumn
        tsA.MappingName = "RESTA"
        tsA.HeaderText = "Importe Descuento"
        tsA.Width = 100
        tsA.Alignment = HorizontalAlignment.Right

        ' CODIGO and CODMOVI get no column style, so they stay in the table but do not appear in
        ' the grid.
        TS.GridColumnStyles.Add(ts1)
        TS.GridColumnStyles.Add(ts2)
        TS.GridColumnStyles.Add(ts3)
        TS.GridColumnStyles.Add(ts4)
        TS.GridColumnStyles.Add(ts5)
        TS.GridColumnStyles.Add(ts6)
        TS.GridColumnStyles.Add(ts7)
        TS.GridColumnStyles.Add(ts8)
        TS.GridColumnStyles.Add(ts9)
        TS.GridColumnStyles.Add(tsA)

        ' Definiendo colores de fondos al tablestyles
        TS.SelectionBackColor = Color.LightSteelBlue

        TS.PreferredRowHeight = 30
        ' dgDetalle
        dgDetalle.ReadOnly = True
        ' Clearing first lets repeated calls, as in CargarDetalle, replace the style instead of
        ' adding a second one for the same table.
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(TS)
    End Sub

End Class
