''' <summary>The vacation screens, opened from the menu: leave calculation, generation, notice and request, reports.</summary>
Public Class VacacionesTests
    Inherits Prueba

    ''' <summary>
    ''' An employee of the vacation tests (codes 12001 on), monthly paid (3.000.000, the seeded salary type MEN), with a
    ''' department, division and post, in since ingreso, and the six closed months before mes that
    ''' the leave average reads.
    ''' </summary>
    Private Sub EmpleadoConCierres(ByVal codigo As Long, ByVal ingreso As Date, ByVal mes As Date)
        If CInt(Ejecutar("SELECT COUNT(*) FROM DEPARTAMENTOEMPRESA WHERE CODDEPARTAMENTO = 12000")) = 0 Then
            Ejecutar("INSERT INTO DEPARTAMENTOEMPRESA(CODDEPARTAMENTO, NUMDEPARTAMENTO, DESDEPARTAMENTO, CODEMPRESA) VALUES (12000, '12000', 'VENTAS', 1)")
            Ejecutar("INSERT INTO DIVISIONEMPRESA(CODDIVISION, NUMDIVISION, DESDIVISION, CODEMPRESA) VALUES (12000, '12000', 'SALON', 1)")
            Ejecutar("INSERT INTO CARGO(CODCARGO, NUMCARGO, DESCARGO, CODEMPRESA) VALUES (12000, '12000', 'VENDEDOR', 1)")
            Ejecutar("INSERT INTO ESCALAVACACIONES(CODVACACION, DESDE, HASTA, CANTIDADDIAS, CODEMPRESA) VALUES (12001, 1, 5, 12, 1)")
            Ejecutar("INSERT INTO ESCALAVACACIONES(CODVACACION, DESDE, HASTA, CANTIDADDIAS, CODEMPRESA) VALUES (12002, 6, 10, 18, 1)")
        End If
        Empleado(codigo, "VACACIONES " & codigo, ingreso, 3000000D)
        Ejecutar("UPDATE EMPLEADO SET CODDEPARTAMENTO = 12000, CODDIVISION = 12000, CODCARGO = 12000 WHERE CODEMPLEADO = @p0", codigo)
        For m As Integer = 1 To 6
            Dim desde As Date = mes.AddMonths(-m)
            Ejecutar("INSERT INTO PROCESOCIERRE(CODCIERRE, FECHADESDE, FECHAHASTA, CODEMPLEADO, CODEMPRESA, CODTIPOMOV, TIPOCIERRE, IMPORTEMOV, COTIZACION1, " &
                     "CODSUCURSAL, SUMARESTA, CODLIQUIDACION, CODTIPOSALARIO) VALUES (@p0, @p1, @p2, @p3, 1, 1, 1, 3000000, 1, 1, 1, 1, 1)",
                     codigo * 10 + m, desde, desde.AddMonths(1).AddDays(-1), codigo)
        Next
    End Sub

    ''' <summary>
    ''' The first Wednesday of a month years ahead, one year apart for each test, so that the six
    ''' months each test closes before it never hold another test's generation.
    ''' </summary>
    Private Function InicioVacaciones(ByVal prueba As Integer) As Date
        Dim d As Date = New Date(Today.Year, Today.Month, 1).AddYears(prueba)
        While d.DayOfWeek <> DayOfWeek.Wednesday
            d = d.AddDays(1)
        End While
        Return d
    End Function

    ''' <summary>Works out and saves the employee's leave in CargaVacaciones from the given day, as a user does.</summary>
    Private Function CalcularVacaciones(ByVal codigo As Long, ByVal inicio As Date) As CargaVacaciones
        Dim f As CargaVacaciones = Abrir(Of CargaVacaciones)("Vacaciones", "CARGA DE VACACIONES DE EMPLEADOS")
        f.cmdPrimero.PerformClick()
        For n As Integer = 0 To 500
            If f.TextBox1.Text = CStr(codigo) Then Exit For
            f.cmdSiguiente.PerformClick()
        Next
        Assert.Equal(CStr(codigo), f.TextBox1.Text)
        f.Fecha3.Text = inicio.ToString("dd/MM/yyyy")
        f.Button4.PerformClick()
        Assert.True(f.cmdGrabar.Enabled, MDI.lblMensaje.Text)
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Return f
    End Function

    ''' <summary>The report that the screen just opened, exported and read back: one dictionary per row, by column name.</summary>
    Private Function LeerInforme() As List(Of Dictionary(Of String, String))
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).Last()
        Dim documento As CrystalDecisions.CrystalReports.Engine.ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "vacaciones_" & Guid.NewGuid.ToString("N") & ".xls")
        documento.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        ver.Close()
        Dim filas As New List(Of Dictionary(Of String, String))
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Dim hoja As NPOI.SS.UserModel.ISheet = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheetAt(0)
            Dim titulos As NPOI.SS.UserModel.IRow = hoja.GetRow(0)
            For r As Integer = 1 To hoja.LastRowNum
                Dim fila As New Dictionary(Of String, String)
                For c As Integer = 0 To titulos.LastCellNum - 1
                    Dim celda As NPOI.SS.UserModel.ICell = hoja.GetRow(r).GetCell(c)
                    fila(titulos.GetCell(c).StringCellValue) = If(celda Is Nothing, "", celda.ToString())
                Next
                filas.Add(fila)
            Next
        End Using
        Return filas
    End Function

    ''' <summary>Runs accion while a timer closes the message boxes it opens; returns their texts.</summary>
    Private Function ConDialogos(ByVal accion As Action) As List(Of String)
        Dim textos As New List(Of String)
        Dim reloj As Timer = NuevoReloj(300)
        AddHandler reloj.Tick, Sub()
                                   For Each dialogo As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If dialogo.Modal Then
                                           textos.Add(TextoDialogo(dialogo))
                                           dialogo.Close()
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Try
            accion()
        Finally
            reloj.Stop()
        End Try
        Return textos
    End Function

    ''' <summary>The title and message of a message box: its labels, or the text fields Mono's message box paints.</summary>
    Private Function TextoDialogo(ByVal dialogo As Form) As String
        Dim texto As String = dialogo.Text
        For Each campo As Reflection.FieldInfo In dialogo.GetType.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If campo.FieldType Is GetType(String) Then texto &= " | " & CStr(campo.GetValue(dialogo))
        Next
        For Each control As Control In dialogo.Controls
            texto &= " | " & control.Text
        Next
        Return texto
    End Function

    <Fact>
    Public Sub CargaVacacionesGuardaLosDiasDeLaAntiguedadYLosResume()
        Dim inicio As Date = InicioVacaciones(1)
        EmpleadoConCierres(12001, Today.AddYears(-3).AddDays(-20), New Date(inicio.Year, inicio.Month, 1))
        Dim f As CargaVacaciones = CalcularVacaciones(12001, inicio)
        Dim guardadas As DataTable = New SentCargaVacaciones.CargaVacaciones().DsRecorrerCargaVacaciones(12001)
        Assert.Equal(12D, guardadas.Rows.Cast(Of DataRow)().Sum(Function(r) CDec(r("TOTALDIA"))))
        ' A monthly employee (the seeded type MEN): six months of 3.000.000 over 180, not over 156 as a
        ' day-worker's, is 100.000 a day, the salary over 30.
        Assert.All(guardadas.Rows.Cast(Of DataRow)(), Sub(r) Assert.Equal(100000D, CDec(r("MONTOPROMEDIOSEIS"))))
        Assert.Equal(1200000D, guardadas.Rows.Cast(Of DataRow)().Sum(Function(r) CDec(r("MONTOPORMES"))))
        f.cmdReporte.PerformClick()
        Dim filas As List(Of Dictionary(Of String, String)) = LeerInforme()
        Assert.Equal(12D, filas.Sum(Function(r) CDec(r("TOTALDIA"))))
        Assert.All(filas, Sub(r) Assert.Equal("12001", r("NUMEMPLEADO")))
        f.Close()
    End Sub

    ''' <summary>
    ''' An employee with three years of closes and vacations calculated from the vacation numero,
    ''' generated over that month and the next for the employees desde to codigo, which pays them
    ''' 1.200.000; the screen stays open.
    ''' </summary>
    Private Function Generadas(ByVal codigo As Long, ByVal numero As Integer, ByVal desde As String) As GenerarVacaciones
        Dim inicio As Date = InicioVacaciones(numero)
        EmpleadoConCierres(codigo, Today.AddYears(-3).AddDays(-20), New Date(inicio.Year, inicio.Month, 1))
        CalcularVacaciones(codigo, inicio).Close()
        Dim g As GenerarVacaciones = Abrir(Of GenerarVacaciones)("Vacaciones", "Generación de Vacaciones")
        g.Fecha1.Text = New Date(inicio.Year, inicio.Month, 1).ToString("dd/MM/yyyy")
        g.Fecha3.Text = New Date(inicio.Year, inicio.Month, 1).AddMonths(2).AddDays(-1).ToString("dd/MM/yyyy")
        g.TextBox3.Text = desde
        g.TextBox4.Text = CStr(codigo)
        g.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Assert.Equal(1200000D, CDec(Principal.funcion.ExecuteScalar("SELECT SUM(D.IMPORTE) FROM MOVISUELDODETALLE D INNER JOIN MOVISUELDO M ON M.CODMOVI = D.CODMOVI " &
                                                          "WHERE D.CODEMPLEADO = " & codigo & " AND M.CODTIPOMOV = " & VACACIONES)))
        Return g
    End Function

    <Fact>
    Public Sub GenerarVacacionesPagaLaCargaYLaMarcaGenerada()
        Dim g As GenerarVacaciones = Generadas(12002, 2, "12002")
        Dim cargas As DataTable = New SentCargaVacaciones.CargaVacaciones().DsRecorrerCargaVacaciones(12002)
        Assert.All(cargas.Rows.Cast(Of DataRow)(), Sub(r) Assert.Equal("Generado en Carga de Movimiento", r("MARCA")))
        g.Close()
    End Sub

    <Fact>
    Public Sub GenerarVacacionesAnticipadasPideLosDiasYPagaElSalarioDiario()
        Dim inicio As Date = InicioVacaciones(3)
        EmpleadoConCierres(12003, Today.AddYears(-2), New Date(inicio.Year, inicio.Month, 1))
        Dim g As GenerarVacacionesAnticipadas = Abrir(Of GenerarVacacionesAnticipadas)("Vacaciones", "Generación de Vacaciones Anticipadas")
        g.Fecha1.Text = New Date(inicio.Year, inicio.Month, 1).ToString("dd/MM/yyyy")
        g.Fecha3.Text = New Date(inicio.Year, inicio.Month, 1).AddMonths(1).AddDays(-1).ToString("dd/MM/yyyy")
        g.TextBox3.Text = "12003"
        g.TextBox4.Text = "12003"
        g.TextBox9.Text = ""
        g.cmdGenerar.PerformClick()
        Assert.Equal("El campo Días de Vacaciones no puede estar Vacío", MDI.lblMensaje.Text)
        g.TextBox9.Text = "6"
        g.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Assert.Equal(600000D, CDec(Principal.funcion.ExecuteScalar("SELECT SUM(IMPORTE) FROM MOVISUELDODETALLE WHERE CODEMPLEADO = 12003")))
        g.Close()
    End Sub

    <Fact>
    Public Sub NotificacionYSolicitudDeVacacionesDescuentanLosDiasPendientes()
        Dim inicio As Date = InicioVacaciones(4)
        Dim periodo As String = (inicio.Year - 1) & "/" & inicio.Year
        EmpleadoConCierres(12004, Today.AddYears(-3), New Date(inicio.Year, inicio.Month, 1))
        Dim n As NotificacionVacaciones = Abrir(Of NotificacionVacaciones)("Vacaciones", "Notificacion de Vacaciones")
        n.TextBox2.Tag = 12004
        n.TextBox2.Text = "12004"
        n.Fecha1.Text = Today.ToString("dd/MM/yyyy")
        n.TextBox3.Text = periodo
        n.Fecha2.Text = inicio.ToString("dd/MM/yyyy")
        n.Fecha3.Text = inicio.AddDays(13).ToString("dd/MM/yyyy")
        n.Fecha4.Text = inicio.AddDays(14).ToString("dd/MM/yyyy")
        n.cmdGrabar.PerformClick()
        Assert.Equal("Registro grabado correctamente", MDI.lblMensaje.Text)
        Dim aviso As Dictionary(Of String, String) = LeerInforme().Single()
        Assert.Equal("VACACIONES 12004 PRUEBA", aviso("Campo2"))
        Assert.Equal(inicio.ToString("dd/MM/yyyy"), aviso("Campo7"))
        n.Close()

        Dim s As SolicitudDeVacaciones = Abrir(Of SolicitudDeVacaciones)("Vacaciones", "Solicitud de Vacaciones")
        s.TextBox2.Tag = 12004
        s.TextBox2.Text = "12004"
        s.Label6.Text = "VACACIONES 12004"
        s.TextBox3.Text = periodo
        s.Fecha1.Text = inicio.ToString("dd/MM/yyyy")
        s.Fecha2.Text = inicio.AddDays(29).ToString("dd/MM/yyyy")
        s.Fecha3.Text = inicio.AddDays(30).ToString("dd/MM/yyyy")
        Dim textos As List(Of String) = ConDialogos(Sub() s.cmdGrabar.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("solo le queda 12 días"))
        s.Fecha2.Text = inicio.AddDays(6).ToString("dd/MM/yyyy")
        s.Fecha3.Text = inicio.AddDays(7).ToString("dd/MM/yyyy")
        s.cmdGrabar.PerformClick()
        Assert.Equal("Registro grabado correctamente", MDI.lblMensaje.Text)
        Dim solicitud As Dictionary(Of String, String) = LeerInforme().Single()
        Assert.Equal("12004", solicitud("NUMEMPLEADO"))
        Assert.Equal("6", solicitud("CANTIDADUSUFRU"))
        Assert.Equal("6", CStr(Principal.funcion.ExecuteScalar("SELECT DIASPENDIENTES FROM NOTIFICACIONVACACIONESDETALLE WHERE CODEMPLEADO = 12004")))
        s.Close()
    End Sub

    <Fact>
    Public Sub NotificacionConHastaAnteriorAlDesdeNoSeGraba()
        Dim inicio As Date = InicioVacaciones(7)
        EmpleadoConCierres(12007, Today.AddYears(-3), New Date(inicio.Year, inicio.Month, 1))
        Dim n As NotificacionVacaciones = Abrir(Of NotificacionVacaciones)("Vacaciones", "Notificacion de Vacaciones")
        n.TextBox2.Tag = 12007
        n.TextBox2.Text = "12007"
        n.Fecha1.Text = Today.ToString("dd/MM/yyyy")
        n.TextBox3.Text = (inicio.Year - 1) & "/" & inicio.Year
        n.Fecha2.Text = inicio.AddDays(13).ToString("dd/MM/yyyy")
        n.Fecha3.Text = inicio.ToString("dd/MM/yyyy")
        n.Fecha4.Text = inicio.AddDays(14).ToString("dd/MM/yyyy")
        Dim textos As List(Of String) = ConDialogos(Sub() n.cmdGrabar.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("no puede ser anterior"))
        Assert.Equal(0, CInt(Principal.funcion.ExecuteScalar("SELECT COUNT(*) FROM NOTIFICACIONVACACIONESDETALLE WHERE CODEMPLEADO = 12007")))
        n.Close()
    End Sub

    <Fact>
    Public Sub SolicitudAntesDeCumplirElAnioNoSeGraba()
        Dim inicio As Date = InicioVacaciones(8)
        Empleado(12101, "VACACIONES 12101", Today.AddYears(-1).AddDays(1), 3000000D)
        Dim s As SolicitudDeVacaciones = Abrir(Of SolicitudDeVacaciones)("Vacaciones", "Solicitud de Vacaciones")
        s.TextBox2.Tag = 12101
        s.TextBox2.Text = "12101"
        s.TextBox3.Text = (inicio.Year - 1) & "/" & inicio.Year
        s.Fecha1.Text = inicio.ToString("dd/MM/yyyy")
        s.Fecha2.Text = inicio.AddDays(6).ToString("dd/MM/yyyy")
        s.Fecha3.Text = inicio.AddDays(7).ToString("dd/MM/yyyy")
        Dim textos As List(Of String) = ConDialogos(Sub() s.cmdGrabar.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("aún no cumplió el periodo requerido"))
        Assert.Equal(0, CInt(Principal.funcion.ExecuteScalar("SELECT COUNT(*) FROM SOLICITUDVACACION WHERE CODEMPLEADO = 12101")))
        s.Close()
    End Sub

    <Fact>
    Public Sub SolicitudSinNotificacionDelPeriodoNoSeGraba()
        Dim inicio As Date = InicioVacaciones(9)
        Empleado(12102, "VACACIONES 12102", Today.AddYears(-3), 3000000D)
        Dim s As SolicitudDeVacaciones = Abrir(Of SolicitudDeVacaciones)("Vacaciones", "Solicitud de Vacaciones")
        s.TextBox2.Tag = 12102
        s.TextBox2.Text = "12102"
        s.Label6.Text = "VACACIONES 12102"
        s.TextBox3.Text = (inicio.Year - 1) & "/" & inicio.Year
        s.Fecha1.Text = inicio.ToString("dd/MM/yyyy")
        s.Fecha2.Text = inicio.AddDays(6).ToString("dd/MM/yyyy")
        s.Fecha3.Text = inicio.AddDays(7).ToString("dd/MM/yyyy")
        Dim textos As List(Of String) = ConDialogos(Sub() s.cmdGrabar.PerformClick())
        Assert.Contains(textos, Function(t) t.Contains("ya NO le quedan días"))
        Assert.Equal(0, CInt(Principal.funcion.ExecuteScalar("SELECT COUNT(*) FROM SOLICITUDVACACION WHERE CODEMPLEADO = 12102")))
        s.Close()
    End Sub

    <Fact>
    Public Sub DiasPendientesSiguenLaEscalaDeVacaciones()
        EmpleadoConCierres(12005, Today.AddYears(-7).AddDays(-10), New Date(Today.Year + 5, 1, 1))
        Dim f As DíasPendientesVacaciones = Abrir(Of DíasPendientesVacaciones)("Vacaciones", "DíasPendientesVacaciones")
        f.TextBox1.Text = "12005"
        f.TextBox2.Text = "12005"
        f.cmdMostrar.PerformClick()
        Dim fila As Dictionary(Of String, String) = LeerInforme().Single()
        Assert.Equal("7", fila("ANTIGUEDAD"))
        Assert.Equal("18", fila("DIASCORRESPONDE"))
        Assert.Equal("18", fila("DIASPENDIENTES"))
        f.Close()
    End Sub

    <Fact>
    Public Sub RegistroVacacionesAnualesMuestraLasVacacionesPagadasDelAnio()
        Dim inicio As Date = InicioVacaciones(6)
        EmpleadoConCierres(12006, Today.AddYears(-3).AddDays(-20), New Date(inicio.Year, inicio.Month, 1))
        CalcularVacaciones(12006, inicio).Close()
        Dim g As GenerarVacaciones = Abrir(Of GenerarVacaciones)("Vacaciones", "Generación de Vacaciones")
        g.Fecha1.Text = New Date(inicio.Year, inicio.Month, 1).ToString("dd/MM/yyyy")
        g.Fecha3.Text = New Date(inicio.Year, inicio.Month, 1).AddMonths(2).AddDays(-1).ToString("dd/MM/yyyy")
        g.TextBox3.Text = "12006"
        g.TextBox4.Text = "12006"
        g.cmdGenerar.PerformClick()
        g.Close()
        Dim r As RegistroVacacionesAnuales = Abrir(Of RegistroVacacionesAnuales)("Vacaciones", "Vacaciones Anuales")
        r.cmdMostrar.PerformClick()
        Assert.Equal("Especifique el Año...", MDI.lblMensaje.Text)
        r.TextBox1.Text = CStr(inicio.Year)
        r.TextBox3.Text = "12006"
        r.TextBox4.Text = "12006"
        r.cmdMostrar.PerformClick()
        Dim fila As Dictionary(Of String, String) = LeerInforme().Single()
        Assert.Equal("12", fila("DIAS"))
        Assert.Equal("1200000", fila("IMPORTE"))
        r.Close()
    End Sub

    <Fact>
    Public Sub GenerarVacacionesAceptaUnRangoDeEmpleadosDeDistintoLargo()
        ' 9999 to 12010 is a valid range, though as text "12010" sorts before "9999".
        Generadas(12010, 10, "9999").Close()
    End Sub

End Class
