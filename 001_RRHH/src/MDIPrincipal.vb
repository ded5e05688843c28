''' <summary>
''' The main window: an MDI parent whose menu opens each screen, grouped by job, with the progress
''' bar that the generation processes move and the status line where Mensaje writes.
''' </summary>
Public Class MDIPrincipal
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuPrincipal As New MenuStrip
    Friend WithEvents BarraEstado As New StatusStrip
    Friend WithEvents lblMensaje As New ToolStripStatusLabel
    Friend WithEvents ProgressBar1 As New ProgressBar

    Public Sub New()
        Text = "Recursos Humanos"
        IsMdiContainer = True
        WindowState = FormWindowState.Maximized
        Bounds = Screen.PrimaryScreen.WorkingArea
        lblMensaje.Spring = True
        lblMensaje.TextAlign = ContentAlignment.MiddleLeft
        BarraEstado.Items.Add(lblMensaje)
        ProgressBar1.Dock = DockStyle.Bottom
        ProgressBar1.Height = 14
        Controls.Add(ProgressBar1)
        Controls.Add(BarraEstado)
        Controls.Add(MenuPrincipal)
        MainMenuStrip = MenuPrincipal
        ' Each current screen, under its job and the title it gives itself.
        ' Master data and simple listings
        Pantalla("Maestros", "Zona", Function() New Zona)
        ' Employee records, salaries and schedules
        Pantalla("Legajos", "Legajo", Function() New Legajo)
        Pantalla("Legajos", "DivisiónEmpleado", Function() New HistoricoDivision)
        Pantalla("Legajos", "SucursalEmpleado", Function() New HistoricoSucursal)
        Pantalla("Legajos", "Movimientos Fijos por Empleado", Function() New MovimientosFijos)
        Pantalla("Legajos", "Salarios", Function() New Salarios)
        Pantalla("Legajos", "Horario de Entrada/Salida", Function() New Horario)
        Pantalla("Legajos", "Dias Libres", Function() New Horario1)
        Pantalla("Legajos", "Horas Compensadas", Function() New HorasCompensadas)
        Pantalla("Legajos", "Asignación de Nomenclaturas por Día", Function() New VariablePorDia)
        Pantalla("Legajos", "Carga de Conceptos Fijos", Function() New ConceptosFijos)
        Pantalla("Legajos", "Actualizar Salario", Function() New ActualizaSalario)
        Pantalla("Legajos", "Actualizar Sucursal Empleado", Function() New ActualizaSucursal)
        Pantalla("Legajos", "Proceso Sueldo", Function() New ProcesoSueldo)
        ' Payroll movements, clock imports and corrections
        ' Payroll generation and period closing
        ' Vacations
        ' Loans, advances and final settlement
        ' Bank payments
        ' Payroll settlement reports, receipts and envelopes
        ' Legal registers, staff summaries and Excel exports
        Pantalla("Registros e informes", "Registro de Empleados y Obreros", Function() New RegistroEmpleados)
        Pantalla("Registros e informes", "Registro de Empleados y Obreros", Function() New RegistroEmpleadosyObrerosNuevo)
        Pantalla("Registros e informes", "Datos de la Empresa", Function() New RegistroEmpresaExcel)
        Pantalla("Registros e informes", "Registro de Sueldos y Jornales", Function() New RegistroSueldosJornales)
        Pantalla("Registros e informes", "Sueldos y Jornales - Anual", Function() New RegistroSueldoJornalesSemestrales)
        Pantalla("Registros e informes", "Registro de Sueldos y Jornales - Excel", Function() New RegistroSueldoJornalesExcel)
        Pantalla("Registros e informes", "Sueldos y Jornales - Semestral - Excel", Function() New RegistroSueldoJornalesSemestralesNuevo2014Excel)
        Pantalla("Registros e informes", "Resumen General", Function() New ResumenGeneral)
        Pantalla("Registros e informes", "Resumen de Personas Ocupadas", Function() New ResumenPersonasOcupadas)
        Pantalla("Registros e informes", "Resumen de Personas Ocupadas Excel", Function() New ResumenPersonasOcupadasExcel)
        Pantalla("Registros e informes", "Resumen de Personas Ocupadas para Excell", Function() New ResumenPersonasOcupadas_Excell)
        Pantalla("Registros e informes", "Planilla de IPS", Function() New CopiaRangoPlanillaIPSREIWIN)
        Dim salir As New ToolStripMenuItem("Salir")
        AddHandler salir.Click, Sub() Close()
        MenuPrincipal.Items.Add(salir)
    End Sub

    ''' <summary>Adds a menu item that opens a new instance of the screen inside this window.</summary>
    Public Sub Pantalla(ByVal grupo As String, ByVal titulo As String, ByVal crear As Func(Of Form))
        Dim menu As ToolStripMenuItem = Nothing
        For Each item As ToolStripItem In MenuPrincipal.Items
            If item.Text = grupo Then menu = CType(item, ToolStripMenuItem)
        Next
        If menu Is Nothing Then
            menu = New ToolStripMenuItem(grupo)
            MenuPrincipal.Items.Add(menu)
        End If
        Dim opcion As New ToolStripMenuItem(titulo)
        AddHandler opcion.Click, Sub() Abrir(crear())
        menu.DropDownItems.Add(opcion)
    End Sub

    Public Sub Abrir(ByVal pantalla As Form)
        pantalla.MdiParent = Me
        pantalla.Show()
    End Sub

End Class
