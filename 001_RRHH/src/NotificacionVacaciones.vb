' Windows form that records, browses, edits, deletes and prints employee vacation notifications.
' Grabar reads the employee's IPS service years and sets an entitlement of 12, 18 or 30 days. It
' checks the requested date range against that entitlement, then inserts or modifies through
' NotificacionVacaciones1 and shows the printed notification. The caption of cmdGrabar doubles as
' the mode flag: "&Grabar" means a new record and "&Grabar Mod." means an edit of the bound one.
' Browsing reloads dsRecorrer only when CargarDatos is set, and each move rebinds the detail
' fields from the code shown in TextBox1.
Imports Excel = Microsoft.Office.Interop.Excel
Imports SentNotificaciónVacaciones.calvetra
Imports SentInformes.Informes
Imports System.Data
Imports System.Math
Imports System.Decimal
Imports System.Data.SqlClient

Public Class NotificacionVacaciones

    ''' <summary>
    ''' Data object used for every load, insert, modify and delete on notifications; informe below
    ''' is a second instance used only to build the report dataset.
    ''' </summary>
    Private NotificacionVacaciones1 As New SentNotificaciónVacaciones.calvetra.NotificacionVacaciones
    Dim informe As New SentNotificaciónVacaciones.calvetra.NotificacionVacaciones
    ''' <summary>
    ''' Holds the notification codes walked by the navigation methods; its table is bound to
    ''' TextBox1, and VerificarDatos replaces it whenever CargarDatos is set.
    ''' </summary>
    Dim dsRecorrer As New DataSet
    Dim dsMoverVentas As New DataSet
    ''' <summary>
    ''' Detail row for the code in TextBox1, fetched again on each move; every input field except
    ''' TextBox1 is bound to it.
    ''' </summary>
    Dim dtDescripcion As New DataTable
    Dim dtCodigo As New DataTable
    Dim linea As Integer
    ''' <summary>
    ''' When True, the next VerificarDatos fetches dsRecorrer again; it starts True so the first
    ''' navigation loads data, and it is set back to True after deletes, inserts and cancels.
    ''' </summary>
    Dim CargarDatos As Boolean = True

    ''' <summary>
    ''' Opening the form goes straight into new-entry mode with empty fields.
    ''' </summary>
    Private Sub NotificacionVacaciones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Texto()
        Me.Limpiar()
        Me.Nuevo()
    End Sub

    Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        Label2.Text = "Empleado"
        Label3.Text = "Fecha Notificación"
        Label5.Text = "Periodo"
        Fecha1.Focus()
    End Sub

    ''' <summary>
    ''' Blanking TextBox1 matters beyond display: VerificarDatos treats an empty code as a request
    ''' to load from the latest notification.
    ''' </summary>
    Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        Fecha1.Text = ""
        Fecha2.Text = ""
        Fecha3.Text = ""
        Fecha4.Text = ""
        Label6.Text = ""

        Fecha1.Focus()
        linea = 0
    End Sub

    ''' <summary>
    ''' Entry mode for new or edited records: among the buttons handled here only Grabar and
    ''' Cancelar stay enabled, and the employee box is unlocked for typing.
    ''' </summary>
    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False
        TextBox2.Enabled = True
        cmdImprimir.Enabled = False
    End Sub
    ''' <summary>
    ''' Browse mode, the reverse of DeshabilitarBotones: the employee box is locked and the
    ''' record-level commands come back.
    ''' </summary>
    Private Sub HabilitarBotones()
        cmdNuevo.Enabled = True
        TextBox2.Enabled = False

        cmdImprimir.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Me.Grabar()
    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Me.Nuevo()

    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Cancelar()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click

        Me.Eliminar()
    End Sub

    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Primero()
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Anterior()
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Siguiente()
    End Sub

    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Ultimo()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Me.Buscar()
    End Sub

    ''' <summary>
    ''' Deletion is by the code in TextBox1; on success the form is cleared and CargarDatos is
    ''' forced, so VerificarDatos reloads from the highest remaining code.
    ''' </summary>
    Private Sub Eliminar()

        If MsgBox("¿Desea Eliminar la Notificacion?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Movimiento RRHH") = MsgBoxResult.Yes Then
            If NotificacionVacaciones1.Eliminar(TextBox1.Text) = True Then
                Limpiar()
                CargarDatos = True
                VerificarDatos()
                Principal.Mensaje("Registro Eliminado", Nothing)
            Else
                Principal.Mensaje("Registro no fue Eliminado", Nothing)
            End If
        End If

    End Sub

    Private Sub Nuevo()

        DeshabilitarBotones()
        Limpiar()
        Fecha1.Focus()
    End Sub

    ''' <summary>
    ''' Validation runs in a fixed order and each failure returns before anything is written: IPS
    ''' entry date (new records only), valid and ordered use dates, at least one full year of
    ''' service, then for new records the day balance and the one-notification-per-period rule.
    ''' </summary>
    Private Sub Grabar()
        Dim rstVerificar As String
        Dim fechaActual As DateTime = DateTime.Now

        ' Convertir la fecha de inicio a DateTime
        Dim fechaIngresoIPS As DateTime = funcion.ExecuteScalar("SELECT ISNULL(FECHAINGRESOIPS,'') AS FECHAINGRESOIPS " & _
                            " FROM EMPLEADO WHERE CODEMPLEADO = " & Val(TextBox2.Tag) & " ")
        ' ISNULL to '' makes a missing date come back as 1900-01-01, because SQL Server converts
        ' an empty string to that datetime; this Year <= 1900 test relies on that.
        If cmdGrabar.Text = "&Grabar" AndAlso fechaIngresoIPS.Year <= 1900 Then
            MsgBox("El empleado no tiene fecha de ingreso IPS registrada")
            Return
        End If
        Dim fechaIngreso As DateTime = funcion.ExecuteScalar("SELECT ISNULL(FECHAINGRESO,'') AS FECHAINGRESO " & _
                            " FROM EMPLEADO WHERE CODEMPLEADO = " & Val(TextBox2.Tag) & " ")

        Dim fechaIngresoDateTime As DateTime
        DateTime.TryParseExact(fechaIngresoIPS, "dd/MM/yyyy",
                       System.Globalization.CultureInfo.InvariantCulture,
                       Globalization.DateTimeStyles.None,
                       fechaIngresoDateTime)

        ' Service length is counted in full years from the IPS entry date. For example, an entry in
        ' December 2020 counts as 0 years in January 2021.
        Dim añosDesdeIngreso As Integer = fechaActual.Year - fechaIngresoIPS.Year
        If fechaActual < fechaIngresoIPS.AddYears(añosDesdeIngreso) Then
            añosDesdeIngreso = añosDesdeIngreso - 1
        End If
        Dim Vacaciones As Integer

        ' These use Visual Basic's implicit conversion in the current culture, so each date is
        ' checked with IsDate first.
        If Not IsDate(Fecha2.Text) OrElse Not IsDate(Fecha3.Text) Then
            MsgBox("Ingrese fechas de uso válidas")
            Return
        End If
        Dim DesdeFechaUso As Date = Fecha2.Text
        Dim HastaFechaUso As Date = Fecha3.Text
        If HastaFechaUso < DesdeFechaUso Then
            MsgBox("La fecha hasta no puede ser anterior a la fecha desde")
            Return
        End If

        ' Subtract gives the gap between the two dates, so adding one day below makes the count
        ' inclusive: 01/01 to 14/01 is 13 days apart and 14 days of use.
        Dim diasFecha As TimeSpan = HastaFechaUso.Subtract(DesdeFechaUso)
        Dim CantidadDias As Integer = diasFecha.Days

        Dim unDia As TimeSpan = TimeSpan.FromDays(1)
        Dim nuevaDuracion As TimeSpan = diasFecha.Add(unDia)
        Dim DiasConFeriados As Integer = nuevaDuracion.Days

        ' Longer ranges are reduced by band: 7 to 13 days lose 1, 14 to 20 lose 2, 21 to 28 lose 3
        ' and 29 or more lose 4, while 6 days or fewer are kept as they are. The 14-day example
        ' above becomes 12, which still fits a 12-day entitlement.
        If DiasConFeriados > 6 And DiasConFeriados <= 13 Then
            DiasConFeriados = DiasConFeriados - 1
        ElseIf DiasConFeriados > 13 And DiasConFeriados <= 20 Then
            DiasConFeriados = DiasConFeriados - 2
        ElseIf DiasConFeriados > 20 And DiasConFeriados <= 28 Then
            DiasConFeriados = DiasConFeriados - 3
        ElseIf DiasConFeriados >= 29 Then
            DiasConFeriados = DiasConFeriados - 4
        End If

        ' Entitlement tiers by full years of IPS service: 1 to 5 years give 12 days, 6 to 10 give
        ' 18, and 11 or more give 30. With under one year nothing is saved or printed, in either
        ' mode.
        If añosDesdeIngreso < 1 Then
            MsgBox("Este empleado aún no cumplió el periodo requerido")
        Else
            If añosDesdeIngreso >= 1 And añosDesdeIngreso <= 5 Then
                Vacaciones = 12
            ElseIf añosDesdeIngreso > 5 And añosDesdeIngreso <= 10 Then
                Vacaciones = 18
            Else
                Vacaciones = 30
            End If

            ' Employer number comes from the employee's branch and is passed to Insertar with the
            ' new notification.
            Dim NumPatronal = funcion.ExecuteScalar("SELECT S.NUMPATRONAL FROM EMPLEADO E" & _
                                    " INNER JOIN SUCURSAL S ON S.CODSUCURSAL = E.CODSUCURSAL" & _
                                    " WHERE CODEMPLEADO = " & Val(TextBox2.Tag) & " ")
            ' The button caption selects the path; the balance and duplicate checks apply only to
            ' new records, while edits go straight to Modificar.
            If cmdGrabar.Text = "&Grabar" Then
                If Vacaciones.Equals(0) Then
                    MsgBox("Al empleado " & Label6.Text & " ya NO le quedan días de vacaciones.")
                    Return
                ElseIf Vacaciones < DiasConFeriados Then
                    MsgBox("El empleado " & Label6.Text & " solo tiene " & Vacaciones & " días.")
                    Return
                Else
                    ' One notification per employee and period: any existing detail row for the
                    ' pair blocks the insert. Quotes in the period text are doubled so it stays
                    ' inside its SQL literal.
                    rstVerificar = funcion.ExecuteScalar("SELECT COUNT(*) AS total_registros FROM NOTIFICACIONVACACIONESDETALLE " & _
                                                        "WHERE PERIODO = '" & TextBox3.Text.Replace("'", "''") & "' AND CODEMPLEADO = " & Val(TextBox2.Tag) & "")
                    If rstVerificar > 0 Then
                        MsgBox("Este empleado ya ha sido Notificado")
                        Return
                    Else
                        ' Insertar returns the new notification code, which lands in TextBox1; a
                        ' result of 0 is treated below as a failed insert.
                        TextBox1.Text = NotificacionVacaciones1.Insertar(UsuCodigo, TextBox2.Tag, _
                             NumPatronal, Vacaciones, TextBox3.Text, Fecha1.FechaCadena, EmpCodigo, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena)
                    End If
                    If TextBox1.Text = 0 Then
                        Principal.Mensaje("El registro no se ha grabado, vuelva a intentarlo", Nothing)
                        Return
                    End If
                    Principal.Mensaje("Registro grabado correctamente", Nothing)
                End If

            Else
                ' Modificar updates the record in TextBox1 with the notification date, period and
                ' three use dates; the employee is not passed.
                If NotificacionVacaciones1.Modificar(Fecha1.FechaCadena, TextBox1.Text, TextBox3.Text, _
                                                    Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena) = True Then
                    Principal.Mensaje("Registro Modificado", WinPopup1)
                Else
                    Principal.Mensaje("Registro No se Modifico", WinPopup1)
                    Return
                End If
            End If
            HabilitarBotones()
            cmdNuevo.Focus()
            ' After an edit only the caption is reset and the bound record stays on screen. After
            ' an insert, Limpiar empties TextBox1, so VerificarDatos loads from the highest code,
            ' and the set is moved to its last position before rebinding.
            If cmdGrabar.Text = "&Grabar Mod." Then
                cmdGrabar.Text = "&Grabar"
            Else
                CargarDatos = True
                Limpiar()
                VerificarDatos()
                BindingContext(dsRecorrer).Position = BindingContext(dsRecorrer).Count - 1
                AsignarDataBinds(dsRecorrer)
            End If
            ' Both successful paths end by opening the printable notification for the code now in
            ' TextBox1.
            MostrarNotificacion()
        End If
    End Sub

    ''' <summary>
    ''' Builds the report from the notification date, period and code on screen plus the company
    ''' name looked up by EmpCodigo, and opens it in a maximized viewer without the group tree.
    ''' </summary>
    Private Sub MostrarNotificacion()
        Ver = New VerInformes
        reporte = New Reportes.NotificacionVacaciones

        Dim DsImp As New DataSet
        Dim nombre As String = funcion.ExecuteScalar("SELECT NOMCONTRIBUYENTE FROM EMPRESA WHERE CODEMPRESA  = " & EmpCodigo & _
                                      "")

        DsImp = informe.NotificacionVacacionesimps(Fecha1.FechaCadena, TextBox3.Text, TextBox1.Text, nombre)
        reporte.SetDataSource(DsImp)

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Cancelling an edit only restores the caption; the fields keep what is bound or typed until
    ''' the next navigation, which reloads because CargarDatos is now True. Cancelling a new entry
    ''' clears the form and reloads from the highest code.
    ''' </summary>
    Private Sub Cancelar()

        If MsgBox("¿Desea cancelar la operación?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Movimiento RRHH") = MsgBoxResult.Yes Then
            Principal.Mensaje("Operación Cancelada", WinPopup1)
            HabilitarBotones()
            cmdNuevo.Focus()
            CargarDatos = True
            If cmdGrabar.Text = "&Grabar Mod." Then
                cmdGrabar.Text = "&Grabar"
            Else
                Limpiar()
                VerificarDatos()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reloads at most once per CargarDatos request, so repeated navigation moves within the same
    ''' dsRecorrer instead of querying each time.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            If TextBox1.Text = "" Then
                ' An empty code means start from the latest notification; DsRecorrerCodigo then
                ' builds dsRecorrer from that code.
                TextBox1.Text = funcion.ExecuteScalar("SELECT MAX(CODNOTIFICACION) AS CODNOTIFICACION FROM NOTIFICACIONVACACIONES")
            End If
            dsRecorrer.Clear()
            dsRecorrer = NotificacionVacaciones1.DsRecorrerCodigo(TextBox1.Text)
            AsignarDataBinds(dsRecorrer)
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Bindings are cleared first because adding a second binding for the same control property
    ''' raises an error. TextBox1 is bound to the navigation set's current row, and its value, read
    ''' right after, selects which detail row the other fields show.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal dslocal As DataSet)

        LimpiarDataBinds()
        ' The member path expects dsRecorrer to hold a table named Table, the default name a
        ' DataSet gives an unnamed filled table.
        TextBox1.DataBindings.Add(New Binding("Text", dslocal, "Table.CODNOTIFICACION"))

        dtDescripcion.Rows.Clear()

        dtDescripcion = NotificacionVacaciones1.DsRecorrerMovimiento(Val(TextBox1.Text))

        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHANOTIFICACION"))
        Fecha2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESDEFECHAUSO"))
        Fecha3.DataBindings.Add(New Binding("Text", dtDescripcion, "HASTAFECHAUSO"))
        Fecha4.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHARETORNO"))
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
        Fecha4.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        Label6.DataBindings.Clear()
        TextBox3.DataBindings.Clear()

    End Sub

    ''' <summary>
    ''' Each move calls VerificarDatos first so the set is loaded, changes the position, then
    ''' rebinds so the detail fields follow the new code in TextBox1; the next three methods follow
    ''' the same steps.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        BindingContext(dsRecorrer).Position = 0
        AsignarDataBinds(dsRecorrer)
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        BindingContext(dsRecorrer).Position -= 1
        AsignarDataBinds(dsRecorrer)

    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        BindingContext(dsRecorrer).Position += 1
        AsignarDataBinds(dsRecorrer)
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        BindingContext(dsRecorrer).Position = BindingContext(dsRecorrer).Count - 1
        AsignarDataBinds(dsRecorrer)
    End Sub

    Private Sub Buscar()

        ' Search list joins notifications to employees and shows employee name and number; the
        ' last argument is a filter prefix on the notification's company.
        Buscar_Tabla("NOTIFICACIONVACACIONES NV" & _
                                    " INNER JOIN EMPLEADO E ON E.CODEMPLEADO = NV.CODEMPLEADO", _
                                    "ISNULL(E.NOMBRE,'')", "ISNULL(NV.CODNOTIFICACION,'')", _
                                    "ISNULL(E.NUMEMPLEADO,'')", "Buscar Empleado", "NV.CODEMPRESA = ")

        ' Campo_clave_tablas carries the chosen notification code back; a value of 0 leaves the
        ' form as it was.
        If Campo_clave_tablas <> 0 Then
            TextBox1.Text = Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If

    End Sub
    ''' <summary>
    ''' Same detail bindings as AsignarDataBinds but without binding TextBox1 to dsRecorrer, so the
    ''' searched code stays in TextBox1 while dsRecorrer and CargarDatos are left as they were.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()

        LimpiarDataBinds()

        dtDescripcion.Rows.Clear()

        dtDescripcion = NotificacionVacaciones1.DsRecorrerMovimiento(Val(TextBox1.Text))

        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHANOTIFICACION"))
        Fecha2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESDEFECHAUSO"))
        Fecha3.DataBindings.Add(New Binding("Text", dtDescripcion, "HASTAFECHAUSO"))
        Fecha4.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHARETORNO"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMEMPLEADO"))
        TextBox2.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODEMPLEADO"))
        Label6.DataBindings.Add(New Binding("Text", dtDescripcion, "EMPLEADO"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "PERIODO"))

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    ''' <summary>
    ''' Only characters found in StringCadena get through; any other key, and the asterisk once it
    ''' has opened the employee picker, is swallowed by setting tecla to 0. Enter, if StringCadena
    ''' allows it, moves on to Fecha2.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short

        tecla = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then Fecha2.Focus()
            If tecla = 42 Then

                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , _
                                              "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", _
                                                "NUMEROIPS", "Número IPS")
                If Campo_clave_tablas <> 0 Then
                    ' The picker returns the internal employee key, kept in Tag for the SQL and
                    ' Insertar call in Grabar, and the visible employee number for the text; the
                    ' label gets surname and name.
                    TextBox2.Tag = Campo_clave_tablas

                    TextBox2.Text = Campo_numero_tablas
                    Label6.Text = Principal.funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                tecla = 0
            End If
        End If

        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    ''' <summary>
    ''' Enter moves to the employee box and asterisk shows the field's own message. The period is
    ''' recomputed on every key from the date the field holds: a date in 2024 gives 2023/2024, and
    ''' text that doesn't parse leaves year 1 and gives 0/1.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then TextBox2.Focus()
        If tecla = 42 Then
            Principal.Mensaje(Fecha1.Mensaje, Nothing)
        End If
        Dim fechaUsuario As DateTime
        DateTime.TryParse(Fecha1.Text, fechaUsuario)

        Dim añoSeleccionado As Integer = fechaUsuario.Year
        Dim añoAnterior As Integer = añoSeleccionado - 1

        TextBox3.Text = añoAnterior.ToString() + "/" + añoSeleccionado.ToString()
    End Sub

    ''' <summary>
    ''' Recomputes the period from the final text once the field is left, with the same
    ''' previous-year/year rule.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Dim fechaUsuario As DateTime
        DateTime.TryParse(Fecha1.Text, fechaUsuario)
        Dim añoSeleccionado As Integer = fechaUsuario.Year
        TextBox3.Text = (añoSeleccionado - 1).ToString() + "/" + añoSeleccionado.ToString()
    End Sub

    ''' <summary>
    ''' Up and Down arrows move focus between fields in a fixed order; e.Handled stops the key from
    ''' also acting inside the control.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : cmdGrabar.Focus() : e.Handled = True
            Case Keys.Down : Fecha1.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox2.Focus() : e.Handled = True
            Case Keys.Down : TextBox2.Focus() : e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Edit mode keeps the bound record on screen and marks the mode through the caption that
    ''' Grabar and Cancelar test.
    ''' </summary>
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
    End Sub

    ''' <summary>
    ''' Clears employee, notification date and period, leaving the use dates, and puts focus in the
    ''' employee box.
    ''' </summary>
    Private Sub AgregarNuevoDetalle()

        TextBox2.Text = ""
        Fecha1.Text = ""
        Label6.Text = ""
        TextBox3.Text = ""
        TextBox2.Focus()
    End Sub

    Private Sub TextBox3_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Fecha2_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    ''' <summary>
    ''' Prints the notification whose code is in TextBox1.
    ''' </summary>
    Private Sub cmdImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimir.Click
        MostrarNotificacion()
    End Sub

    ''' <summary>
    ''' Enter moves to the next date field and asterisk shows that field's message, as in the other
    ''' date handlers.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then Fecha3.Focus()
        If tecla = 42 Then
            Principal.Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha3_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox2.Focus() : e.Handled = True
            Case Keys.Down : Fecha3.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then Fecha4.Focus()
        If tecla = 42 Then
            Principal.Mensaje(Fecha3.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha4.TextChanged

    End Sub

    Private Sub Fecha3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : Fecha2.Focus() : e.Handled = True
            Case Keys.Down : Fecha4.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then cmdGrabar.Focus()
        If tecla = 42 Then
            Principal.Mensaje(Fecha4.Mensaje, Nothing)

        End If
    End Sub

    ''' <summary>
    ''' Down from the last date wraps back to the first field.
    ''' </summary>
    Private Sub Fecha4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : Fecha3.Focus() : e.Handled = True
            Case Keys.Down : Fecha1.Focus() : e.Handled = True
        End Select
    End Sub

    Private Sub Label6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label6.Click

    End Sub

    ''' <summary>
    ''' Passes the employee box, its label and the EMPLEADO columns to a shared validation routine
    ''' for the current company and shows the text it returns.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Principal.Mensaje(Principal.funcion.validacion_codigo_tabla_dependiente(cmdGrabar, _
                    TextBox2, Label6, "CODEMPLEADO", "EMPLEADO", "(NOMBRE + ' ' + APELLIDO)", "NUMEMPLEADO", EmpCodigo, 0), WinPopup1)
    End Sub
End Class
