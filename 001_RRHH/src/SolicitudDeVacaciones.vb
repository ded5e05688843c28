Imports System.Data.SqlClient
Imports SentNotificaciónVacaciones.calvetra
Imports TalnoTec
Imports System.Globalization
Imports System.Linq
Imports SentNumeroRecibo
Imports Reportes
Public Class SolicitudDeVacaciones
    ''' <summary>
    ''' Gateway for every insert, modify, delete and read of vacation requests on this form; its
    ''' results feed TextBox1 and the detail bindings.
    ''' </summary>
    Dim NotificacionVacaciones1 As New SentNotificaciónVacaciones.calvetra.NotificacionVacaciones
    Dim informe As New SentInformesSueldos.Informes
    ''' <summary>
    ''' Request list walked by the navigation methods through Me.BindingContext(dsRecorrer);
    ''' replaced, not refilled, by each VerificarDatos reload.
    ''' </summary>
    Dim dsRecorrer As New DataSet
    Dim dsMoverVentas As New DataSet
    ''' <summary>
    ''' Detail row of the request shown, replaced in AsignarDataBinds and AsignarDataBindsBuscar and
    ''' bound to the date, employee and period controls.
    ''' </summary>
    Dim dtDescripcion As New DataTable
    Dim dtCodigo As New DataTable
    Dim linea As Integer
    ''' <summary>
    ''' Reload flag: VerificarDatos queries the database only while this is True and then clears it,
    ''' so navigation reuses dsRecorrer until a save, delete or cancel sets it again.
    ''' </summary>
    Dim CargarDatos As Boolean = True


    ''' <summary>
    ''' Labels are set first, then the fields are cleared, and Nuevo leaves the form in entry mode,
    ''' so the first thing the user sees is an empty request ready to fill.
    ''' </summary>
    Private Sub NotificacionVacaciones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Texto()
        Limpiar()
        Nuevo()

    End Sub

    Sub Texto()
        ' Rebuilding the tables here means each load starts with empty tables, whatever a previous
        ' open of the form left behind.
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")

        Label2.Text = "Empleado"
        Label3.Text = "Desde Fecha Vacaciones"
        Label4.Text = "Hasta Fecha Vacaciones"

        Label5.Text = "Periodo"

        Label1.Text = "Fecha Retorno"

        TextBox2.Focus()

    End Sub
    Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""

        Fecha1.Text = ""
        Fecha2.Text = ""
        Fecha3.Text = ""


        Label6.Text = ""

        TextBox2.Focus()
        linea = 0

    End Sub
    ''' <summary>
    ''' Entry or edit state: only Grabar and Cancelar stay usable until the operation ends, so
    ''' navigation and search cannot swap the record underneath the edit.
    ''' </summary>
    Private Sub DeshabilitarBotones()
        Me.cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False

    End Sub
    Private Sub HabilitarBotones()
        Me.cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
    End Sub


    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Primero()
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Anterior()
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Siguiente()
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Ultimo()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        BuscarSoli()
    End Sub

    ''' <summary>
    ''' The span is recomputed with the same rules as Grabar so EliminarSolicitud gets the day count
    ''' that was charged when the request was saved, provided Fecha1 and Fecha2 still show the saved
    ''' dates.
    ''' </summary>
    Private Sub Eliminar()
        If MsgBox("¿Desea Eliminar la solicitud?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Movimiento RRHH") = MsgBoxResult.Yes Then

            Dim fechaInicio As Date = CDate(Me.Fecha1.Text)

            Dim fechaFin As Date = CDate(Me.Fecha2.Text)

            Dim fechaResta As TimeSpan = fechaFin.Subtract(fechaInicio)

            Dim cantidadDias As Integer = fechaResta.Days

            Dim unDia As TimeSpan = TimeSpan.FromDays(1)

            ' Adding one day makes the count inclusive: from the 1st to the 15th gives 14 days of
            ' difference and 15 calendar days.
            Dim cantidadDiasTotal = fechaResta.Add(unDia)
            Dim cantidaDiasLaborales = cantidadDiasTotal.Days


            ' A span of 1 to 6 days is kept whole; longer spans lose one day per band. Example: 15
            ' days falls in 14 To 20 and becomes 13. If the end comes before the start the count
            ' is zero or negative and no band applies.
            Select Case cantidaDiasLaborales
                Case 7 To 13
                    cantidaDiasLaborales = cantidaDiasLaborales - 1
                Case 14 To 20
                    cantidaDiasLaborales = cantidaDiasLaborales - 2
                Case 21 To 28
                    cantidaDiasLaborales = cantidaDiasLaborales - 3
                Case Is >= 29
                    cantidaDiasLaborales = cantidaDiasLaborales - 4
            End Select


            ' The employee code of the stored request (0 when null) is passed to EliminarSolicitud
            ' along with the request code and the day count.
            Dim CORREO As Long = funcion.ExecuteScalar("SELECT ISNULL(CODEMPLEADO, 0) FROM SOLICITUDVACACION WHERE CODSOLICITUD = " + Me.TextBox1.Text + " ")

            If NotificacionVacaciones1.EliminarSolicitud(Me.TextBox1.Text, cantidaDiasLaborales, CORREO) = True Then
                Limpiar()
                ' Limpiar empties TextBox1, so with the flag set VerificarDatos reloads starting
                ' from the highest remaining request code.
                CargarDatos = True
                VerificarDatos()

                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If

        End If

    End Sub

    Private Sub Nuevo()
        Me.TextBox2.Enabled = True


        DeshabilitarBotones()


        Limpiar()

        TextBox2.Focus()

    End Sub

    ''' <summary>
    ''' The caption of cmdGrabar is the mode flag: "&amp;Grabar" inserts a new request, and
    ''' "&amp;Grabar Mod." (set by cmdModificar_Click) modifies the shown one. Both paths share the
    ''' seniority and day calculations. On success both restore the buttons and open the printed
    ''' request.
    ''' </summary>
    Private Sub Grabar()

        Dim ss As DateTime
        Dim FechaActual As DateTime = DateTime.Now
        Dim CantidadDias As Integer


        Dim FechaPatronalEmpleado As Date = funcion.ExecuteScalar("SELECT ISNULL(FECHAINGRESOIPS,'') AS FECHAINGRESOIPS  FROM EMPLEADO WHERE CODEMPLEADO = " & TextBox2.Tag & " ")
        ' SQL Server turns the empty-string fallback of a null date into Jan 1, 1900, so that
        ' value marks a missing IPS start date. The check only blocks inserts; modifications go
        ' on.
        If Me.cmdGrabar.Text = "&Grabar" AndAlso FechaPatronalEmpleado = New Date(1900, 1, 1) Then
            MsgBox("Este empleado no tiene cargada la fecha de ingreso IPS")
            Exit Sub
        End If
        Dim FechaIngresoEmpleado As Date = funcion.ExecuteScalar("SELECT ISNULL(FECHAINGRESO,'') AS FECHAINGRESO  FROM EMPLEADO WHERE CODEMPLEADO = " & TextBox2.Tag & " ")

        DateTime.TryParseExact(FechaPatronalEmpleado, "dd/MM/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, ss)

        ' Full years of seniority from the IPS start date. The difference in years drops by one if
        ' this year's anniversary has not come yet. Example: a start in month 10 of year Y,
        ' checked in month 5 of Y+6, gives 6 and then 5.
        Dim Antiguedad As Integer = FechaActual.Year - FechaPatronalEmpleado.Year
        If FechaActual < FechaPatronalEmpleado.AddYears(Antiguedad) Then
            Antiguedad = Antiguedad - 1
        End If

        If Antiguedad < 1 Then
            MsgBox("Este empleado aún no cumplió el periodo requerido")
            Exit Sub
        End If

        ' Entitlement by seniority: 1 to 5 years gives 12 days, 6 to 10 gives 18, and anything
        ' above 10 gives 30. Under 1 year has already left the method.
        If Antiguedad >= 1 And Antiguedad <= 5 Then
            CantidadDias = 12
        ElseIf Antiguedad > 5 And Antiguedad <= 10 Then
            CantidadDias = 18
        Else
            CantidadDias = 30
        End If


        Dim fechaInicio As Date = CDate(Me.Fecha1.Text)

        Dim fechaFin As Date = CDate(Me.Fecha2.Text)

        Dim fechaResta As TimeSpan = fechaFin.Subtract(fechaInicio)

        Dim diasDiferencia As Integer = fechaResta.Days

        Dim unDia As TimeSpan = TimeSpan.FromDays(1)

        Dim cantidadDiasTotal = fechaResta.Add(unDia)
        Dim cantidaDiasLaborales = cantidadDiasTotal.Days


        ' Same inclusive span and banding as in Eliminar. The result is both the days charged
        ' against the balance and the multiplier for the payment.
        Select Case cantidaDiasLaborales
            Case 7 To 13
                cantidaDiasLaborales = cantidaDiasLaborales - 1
            Case 14 To 20
                cantidaDiasLaborales = cantidaDiasLaborales - 2
            Case 21 To 28
                cantidaDiasLaborales = cantidaDiasLaborales - 3
            Case Is >= 29
                cantidaDiasLaborales = cantidaDiasLaborales - 4
        End Select

        Dim NumRecibo As String = funcion.ExecuteScalar("SELECT S.NUMPATRONAL FROM EMPLEADO E INNER JOIN SUCURSAL S ON S.CODSUCURSAL = E.CODSUCURSAL WHERE CODEMPLEADO = " & TextBox2.Tag & " ")

        Dim importe As String = funcion.ExecuteScalar("SELECT IMPORTE FROM SALARIO WHERE CODEMPLEADO = " & TextBox2.Tag & " AND TIPOSALARIO = 1")

        ' Daily rate is the salary of type 1 over 30, times the charged days. Example: 3,000,000 /
        ' 30 × 13 = 1,300,000. The rounded value is kept as text.
        Dim Monto As String = importe / 30 * cantidaDiasLaborales

        Monto = Math.Round(CDbl(Monto))

        If Me.cmdGrabar.Text = "&Grabar" Then

            ' The pending balance is looked up by employee and the period text that
            ' Fecha1_KeyPress derives. No row returns Nothing, which counts the same as a zero
            ' balance.
            Dim DiasRestantes As String = funcion.ExecuteScalar("SELECT diaspendientes FROM NOTIFICACIONVACACIONESDETALLE WHERE CODEMPLEADO = " & TextBox2.Tag & " AND PERIODO = '" & Replace(Me.TextBox3.Text, "'", "''") & "'")

            If DiasRestantes Is Nothing OrElse DiasRestantes.Equals("0") Then
                MsgBox("Al empleado " & Label6.Text & " ya NO le quedan días de vacaciones.")
                Exit Sub
            ElseIf DiasRestantes < cantidaDiasLaborales Then
                MsgBox("Al empleado " & Label6.Text & " solo le queda " & DiasRestantes & " días.")
                Exit Sub
            Else

                ' InsertarSolicitud returns the new request code into TextBox1, and 0 signals that
                ' nothing was stored.
                TextBox1.Text = NotificacionVacaciones1.InsertarSolicitud(UsuCodigo, TextBox2.Tag, NumRecibo, CantidadDias, TextBox3.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, EmpCodigo, cantidaDiasLaborales, Monto)

                If TextBox1.Text = 0 Then
                    Mensaje("El registro no se ha grabado, vuelva a intentarlo")
                    Exit Sub
                Else
                    Mensaje("Registro grabado correctamente")
                End If
            End If

        Else
            ' Modification keeps the employee and period: only the three dates and the recomputed
            ' day count are sent with the request code. On failure the method exits with the
            ' buttons still in edit state.
            If NotificacionVacaciones1.ModificarSolicitud(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.Fecha3.FechaCadena, TextBox1.Text, cantidaDiasLaborales, TextBox2.Tag) = True Then
                Mensaje("Registro Modificado", WinPopup1)
            Else
                Mensaje("Registro No se Modifico", WinPopup1)
                Exit Sub
            End If
        End If
        HabilitarBotones()

        Me.cmdNuevo.Focus()

        ' After a modification the form stays on the same record and only the caption goes back to
        ' insert mode. After an insert the list is reloaded and positioned on its last row, so the
        ' new request is shown.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            CargarDatos = True
            Limpiar()

            VerificarDatos()
            Dim x As System.Windows.Forms.BindingManagerBase = Me.BindingContext(dsRecorrer)
            x.Position = x.Count - 1

            AsignarDataBinds(dsRecorrer)
        End If

        ' The report is built from the controls as they stand after the rebind above, so it prints
        ' the request now on screen.
        MostrarNotificacion()
    End Sub

    ''' <summary>
    ''' The company name is fetched per call, and the dates, period and request code are read from
    ''' the form controls. The report always reflects what is displayed, whether called after a save
    ''' or from cmdImprimir.
    ''' </summary>
    Private Sub MostrarNotificacion()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicituddeVacaciones

        Dim ds As New DataSet

        Dim EmpresaN As String = funcion.ExecuteScalar("SELECT NOMCONTRIBUYENTE FROM EMPRESA WHERE CODEMPRESA  = " & EmpCodigo & "")

        ds = informe.SolicitudDeVacaciones(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Me.TextBox3.Text, Me.TextBox1.Text, EmpresaN)

        reporte.SetDataSource(ds)

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Cancelling an edit only restores the buttons and caption, keeping the displayed record.
    ''' Cancelling a new entry clears the form and reloads the list.
    ''' </summary>
    Private Sub Cancelar()
        If MsgBox("¿Desea cancelar la operación?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Movimiento RRHH") = MsgBoxResult.Yes Then
            Mensaje("Operación Cancelada", WinPopup1)
            HabilitarBotones()
            Me.cmdNuevo.Focus()
            CargarDatos = True
            If cmdGrabar.Text = "&Grabar Mod." Then
                cmdGrabar.Text = "&Grabar"
                Exit Sub
            End If
            Limpiar()
            VerificarDatos()
        End If
    End Sub
    ''' <summary>
    ''' With TextBox1 empty, the highest request code is used as the starting key for
    ''' DsRecorrerCodigoSolicitud. Otherwise the code on screen is used.
    ''' </summary>
    Private Sub VerificarDatos()

        If CargarDatos = True Then
            If TextBox1.Text = "" Then
                TextBox1.Text = funcion.ExecuteScalar("SELECT MAX(CODSOLICITUD) AS CODNOTIFICACION FROM SOLICITUDVACACION")
            End If

            dsRecorrer.Clear()

            dsRecorrer = NotificacionVacaciones1.DsRecorrerCodigoSolicitud(TextBox1.Text)
            AsignarDataBinds(dsRecorrer)
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Every binding is removed first because WinForms refuses a second binding on the same
    ''' property. TextBox1 is bound before being read, so Val(TextBox1.Text) picks up the code of
    ''' the current row of dslocal (0 if empty). That code selects the detail row shown in the other
    ''' controls.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal dslocal As DataSet)
        LimpiarDataBinds()

        TextBox1.DataBindings.Add(New Binding("Text", dslocal, "Table.CODNOTIFICACION"))

        dtDescripcion.Rows.Clear()
        dtDescripcion = NotificacionVacaciones1.DsRecorrerMovimientoSolicitud(Val(TextBox1.Text))

        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "DESDEFECHAUSO"))
        Fecha2.DataBindings.Add(New Binding("Text", dtDescripcion, "HASTAFECHAUSO"))
        Fecha3.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHARETORNO"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMEMPLEADO"))
        TextBox2.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODEMPLEADO"))
        Label6.DataBindings.Add(New Binding("Text", dtDescripcion, "EMPLEADO"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "PERIODO"))


    End Sub
    Private Sub LimpiarDataBinds()
        TextBox1.DataBindings.Clear()
        Fecha1.DataBindings.Clear()
        Fecha2.DataBindings.Clear()
        Fecha3.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        Label6.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Each navigation method first makes sure dsRecorrer is loaded, then moves the binding
    ''' position. It then rebinds so the detail controls follow the new current code.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext(dsRecorrer).Position = 0
        AsignarDataBinds(dsRecorrer)
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        Me.BindingContext(dsRecorrer).Position -= 1
        AsignarDataBinds(dsRecorrer)
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(dsRecorrer).Position += 1
        AsignarDataBinds(dsRecorrer)
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(dsRecorrer).Position = Me.BindingContext(dsRecorrer).Count - 1
        AsignarDataBinds(dsRecorrer)
    End Sub

    ''' <summary>
    ''' Campo_clave_tablas holds the code picked in the search dialog, and 0 means nothing was
    ''' chosen. The picked code is written to TextBox1 before the detail rebind reads it.
    ''' </summary>
    Private Sub BuscarSoli()
        Buscar_Tabla("SOLICITUDVACACION NV INNER JOIN EMPLEADO E ON E.CODEMPLEADO = NV.CODEMPLEADO", "ISNULL(E.NOMBRE,'')", "ISNULL(NV.CODSOLICITUD,'')", "ISNULL(E.NUMEMPLEADO,'')", "Buscar Empleado", "NV.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")

        If Campo_clave_tablas = 0 Then
            Exit Sub
        End If

        TextBox1.Text = Campo_clave_tablas

        AsignarDataBindsBuscar()

    End Sub
    ''' <summary>
    ''' Same detail bindings as AsignarDataBinds but without binding TextBox1 to dsRecorrer, so the
    ''' code chosen in the search stays in TextBox1 instead of being overwritten by the list's
    ''' current row.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()

        LimpiarDataBinds()

        dtDescripcion.Rows.Clear()
        dtDescripcion = NotificacionVacaciones1.DsRecorrerMovimientoSolicitud(Val(TextBox1.Text))

        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "DESDEFECHAUSO"))
        Fecha2.DataBindings.Add(New Binding("Text", dtDescripcion, "HASTAFECHAUSO"))
        Fecha3.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHARETORNO"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMEMPLEADO"))
        TextBox2.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODEMPLEADO"))
        Label6.DataBindings.Add(New Binding("Text", dtDescripcion, "EMPLEADO"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "PERIODO"))


    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    ''' <summary>
    ''' Any character not found in StringCadena is turned into 0 and swallowed. Enter (13) moves on
    ''' to Fecha1. Asterisk (42) opens the employee search and fills the code in Tag, the number in
    ''' Text and the full name in Label6, then is swallowed itself.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim n As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(n)) = 0 Then
            n = 0
        End If
        If n = 13 Then
            Fecha1.Focus()
        End If
        If n = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Campo_clave_tablas = 0 Then
            Else
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = Campo_numero_tablas
                Label6.Text = Principal.funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            End If
            n = 0
        End If

        If n = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    ''' <summary>
    ''' Enter (13) moves to Fecha2 and asterisk (42) shows the control's help message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim n As Short = Asc(e.KeyChar)

        If n = 13 Then
            Fecha2.Focus()
        End If

        If n = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If


        Dim diaDeComienzoExcedencia As Date
        Dim AnioComienzoExcedencia As Integer
        Dim añoDePeriodo As Integer
        Dim añoDeFin As Integer


        ' The period is rebuilt on every key press from the text before that keystroke is added. A
        ' start in year Y gives "Y-1/Y". If the text does not parse, the date stays at its default
        ' and the period becomes "0/1".
        DateTime.TryParse(Fecha1.Text, diaDeComienzoExcedencia)
        AnioComienzoExcedencia = diaDeComienzoExcedencia.Year
        añoDeFin = AnioComienzoExcedencia
        añoDePeriodo = AnioComienzoExcedencia - 1
        TextBox3.Text = añoDePeriodo.ToString() & "/" & añoDeFin.ToString()

    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim n As Short = Asc(e.KeyChar)

        If n = 13 Then
            Fecha3.Focus()
        End If

        If n = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If


    End Sub


    ''' <summary>
    ''' Up and Down cycle focus through TextBox2, Fecha1 and Fecha2 in a loop, and Fecha3 is left
    ''' out of the cycle.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Switches to edit mode by changing the caption Grabar checks. The employee field is locked
    ''' because ModificarSolicitud never changes the employee.
    ''' </summary>
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        DeshabilitarBotones()
        Me.cmdGrabar.Text = "&Grabar Mod."
        Me.TextBox2.Enabled = False
    End Sub
    Private Sub AgregarNuevoDetalle()
        TextBox2.Text = ""
        Fecha1.Text = ""
        Fecha2.Text = ""
        Label6.Text = ""
        TextBox3.Text = ""
        TextBox2.Focus()

    End Sub

    Private Sub TextBox3_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    ''' <summary>
    ''' Enter (13) jumps straight to cmdGrabar, ending the keyboard path through the fields.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim n As Short = Asc(e.KeyChar)


        If n = 13 Then
            cmdGrabar.Focus()
        End If

        If n = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If


    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    Private Sub cmdImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimir.Click

        MostrarNotificacion()

    End Sub

    ''' <summary>
    ''' When focus leaves the employee field, the entered number is checked against EMPLEADO for
    ''' this company. The resulting message is shown, and the call also receives cmdGrabar and
    ''' Label6.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label6, "CODEMPLEADO", "EMPLEADO", "(NOMBRE + ' ' + APELLIDO)", "NUMEMPLEADO", (EmpCodigo), 0))

    End Sub

End Class
