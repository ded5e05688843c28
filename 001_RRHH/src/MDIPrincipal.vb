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
    ''' <summary>The progress bar's container, which the generation processes show and hide.</summary>
    Friend WithEvents PanelProgreso As New Panel

    Public Sub New()
        Text = "Recursos Humanos"
        IsMdiContainer = True
        WindowState = FormWindowState.Maximized
        Bounds = Screen.PrimaryScreen.WorkingArea
        lblMensaje.Spring = True
        lblMensaje.TextAlign = ContentAlignment.MiddleLeft
        BarraEstado.Items.Add(lblMensaje)
        ' The generation processes show the bar's parent while they run and hide it when done.
        PanelProgreso.Dock = DockStyle.Bottom
        PanelProgreso.Height = 14
        PanelProgreso.Visible = False
        ProgressBar1.Dock = DockStyle.Fill
        PanelProgreso.Controls.Add(ProgressBar1)
        Controls.Add(PanelProgreso)
        Controls.Add(BarraEstado)
        Controls.Add(MenuPrincipal)
        MainMenuStrip = MenuPrincipal
        ' Each current screen, under its job and the title it gives itself.
        ' Master data and simple listings
        Pantalla("Maestros", "Zona", Function() New Zona)
        Pantalla("Maestros", "Sucursal", Function() New Sucursal)
        Pantalla("Maestros", "Categoria Salarial", Function() New CategoriaSalario)
        Pantalla("Maestros", "Categoria Sueldo", Function() New CategoriaSueldo)
        Pantalla("Maestros", "Grupo Sanguíneo", Function() New GrupoSanguineo)
        Pantalla("Maestros", "Tipo de Analisis", Function() New TipoAnalisis)
        Pantalla("Maestros", "Analisis Clinico", Function() New AnalisisClinico)
        Pantalla("Maestros", "Feriados", Function() New Feriados)
        Pantalla("Maestros", "Escala de Vacaciones", Function() New EscalaVacaciones)
        Pantalla("Maestros", "Salarios Minimos", Function() New SalariosMinimos)
        Pantalla("Maestros", "Tipo de Forma de Pago", Function() New TipoPago)
        Pantalla("Maestros", "Dias Hábiles por Mes", Function() New DiasHabilesMes)
        Pantalla("Maestros", "Madre", Function() New DireccionReiwin)
        Pantalla("Maestros", "Rango de Monedas y Cotizaciones", Function() New RangoMonedaCotizacion)
        Pantalla("Maestros", "Listado de Cuenta Bancaria", Function() New RangoListadoCuenta)
        Pantalla("Maestros", "Listado de Empleado por Fecha de Nacimiento", Function() New RangoEmpleadoCumple)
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
        Pantalla("Legajos", "Documentos", Function() New Documentos)
        Pantalla("Legajos", "Salario - Detalle", Function() New detalleSalario)
        ' Payroll movements, clock imports and corrections
        Pantalla("Movimientos", "Carga de Movimientos", Function() New Movimiento)
        Pantalla("Movimientos", "Importar Movimientos", Function() New ImportarMovimientos)
        Pantalla("Movimientos", "Obtener Marcación de Horario", Function() New InterfazMarcacionReloj)
        Pantalla("Movimientos", "CorreccionRewin", Function() New CorreccionRewin)
        Pantalla("Movimientos", "CorreccionRewinDetalle", Function() New CorreccionRewinDetalle)
        Pantalla("Movimientos", "Importar Datos de Excel Productos", Function() New productosplanilla)
        ' Payroll generation and period closing
        Pantalla("Generación", "Proceso Cierre", Function() New GeneracionProcesoCierre)
        Pantalla("Generación", "Generación de Anticipo de Salarios", Function() New AnticipoSalario)
        Pantalla("Generación", "Generación de Cuotas Social", Function() New CuotaSocial)
        Pantalla("Generación", "Generación - Movimientos", Function() New GeneracionMovimientosFijosVital)
        Pantalla("Generación", "Generación Conceptos Fijos", Function() New GeneracionMovimientosFijos2)
        Pantalla("Generación", "Generación de Aguinaldo", Function() New NUEVOGeneracionAguinaldo)
        Pantalla("Generación", "Generación de Aguinaldo por Comisión", Function() New GeneracionAguinaldoComision)
        Pantalla("Generación", "Generación de Descuentos: Cta Cte - Adelantos - Prestamos", Function() New GeneracionDescuentoCtaCte2)
        Pantalla("Generación", "Generación de Descuentos: Cta Cte Clientes", Function() New GeneracionDescuentoCtaCtedeEmpleados)
        Pantalla("Generación", "Informe Cierre Mensual", Function() New InformeCierre)
        Pantalla("Generación", "Generación - Facturas Compras, Retenciones", Function() New GeneracionCtaCteProveedores2)
        ' Vacations
        Pantalla("Vacaciones", "CARGA DE VACACIONES DE EMPLEADOS", Function() New CargaVacaciones)
        Pantalla("Vacaciones", "Generación de Vacaciones", Function() New GenerarVacaciones)
        Pantalla("Vacaciones", "Generación de Vacaciones Anticipadas", Function() New GenerarVacacionesAnticipadas)
        Pantalla("Vacaciones", "Solicitud de Vacaciones", Function() New SolicitudDeVacaciones)
        Pantalla("Vacaciones", "Notificacion de Vacaciones", Function() New NotificacionVacaciones)
        Pantalla("Vacaciones", "DíasPendientesVacaciones", Function() New DíasPendientesVacaciones)
        Pantalla("Vacaciones", "Vacaciones Anuales", Function() New RegistroVacacionesAnuales)
        ' Loans, advances and final settlement
        Pantalla("Préstamos y liquidación final", "Cuotas", Function() New Prestamo)
        Pantalla("Préstamos y liquidación final", "Cambio de Vencimiento", Function() New CambioVencimientoPrestamo)
        Pantalla("Préstamos y liquidación final", "Listado de Movimientos - Emitidos en Cuotas", Function() New RangoPrestamos)
        Pantalla("Préstamos y liquidación final", "Control de Liquidaciones Finales", Function() New RangoCargaSueldoFinal)
        Pantalla("Préstamos y liquidación final", "Liquidación Final", Function() New LiquidacionFinal)
        ' Bank payments
        ' (the titles that several of these screens share get their bank after them)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Anticipos - Continental", Function() New RangoPagoAdelanto)
        Pantalla("Pagos bancarios", "Acreditación Adelanto por Bco Continental", Function() New RangoPagoAdelantoContinental)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Anticipos - Banco Familiar", Function() New RANGOPAGOADELANTOBANCOFAMILIAR)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Anticipos - Banco Regional", Function() New RangoPagoAdelantoBancoRegional)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Anticipos - ITAU", Function() New RangoPagoAdelantoITAU)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Anticipos - IXBEVO", Function() New RangoPagoAdelantoIXBEVO)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Anticipos - Sudameris", Function() New RangoPagoAdelantoSUDAMERIS)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Aguinaldo - Continental", Function() New RangoPagoAguinaldo)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Aguinaldo - Banco Familiar", Function() New RangoPagoAguinaldoCOPIA)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Aguinaldo - Banco Regional", Function() New RangoPagoAguinaldoRegional)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Aguinaldo - ITAU", Function() New RangoPagoAguinaldoItau)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Aguinaldo - IXBEVO", Function() New RangoPagoAguinaldoIXBEVO)
        Pantalla("Pagos bancarios", "Proceso - Acreditación de Aguinaldo - Sudameris", Function() New RangoPagoAguinaldoSudameris)
        Pantalla("Pagos bancarios", "Proceso - Pago Salario - Continental", Function() New RangoPagoSalario)
        Pantalla("Pagos bancarios", "Proceso - Pago Salario - Banco Regional", Function() New RangoPagoSalarioRegional)
        Pantalla("Pagos bancarios", "Proceso - Pago Salario - ITAU", Function() New RangoPagoSalarioITAU)
        Pantalla("Pagos bancarios", "Proceso - Pago Salario - IXBEVO", Function() New RangoPagoSalarioIXBEVO)
        Pantalla("Pagos bancarios", "Proceso - Pago Salario - Sudameris", Function() New RangoPagoSalarioSudameris)
        Pantalla("Pagos bancarios", "Proceso - Pago Complemento Mensual - Continental", Function() New RangoPagoComplemento)
        Pantalla("Pagos bancarios", "Proceso - Pago Complemento ITAU", Function() New RangoPagoComplementoItau)
        Pantalla("Pagos bancarios", "Proceso - Pago Complemento Mensual - Banco Familiar", Function() New RangoPagoComplementoBancoFamiliar)
        Pantalla("Pagos bancarios", "Proceso - Pago Complemento Mensual - Sudameris", Function() New RangoPagoComplementoSudameris)
        Pantalla("Pagos bancarios", "Acreditación Vacaciones por Bco Continental", Function() New RangoPagoVacacionesContinental)
        Pantalla("Pagos bancarios", "Proceso - Pago Vacaciones - IXBEVO", Function() New RangoVacacionesIXBEVO)
        ' Payroll settlement reports, receipts and envelopes
        Pantalla("Liquidación de sueldos", "Liquidacion de Sueldos Mensuales", Function() New RangoLiquidacionSueldo)
        Pantalla("Liquidación de sueldos", "Liquidacion de Sueldos Jornales y Destajo", Function() New RangoLiquidacionSueldo With {.Tag = 1})
        Pantalla("Liquidación de sueldos", "Liquidación de Salarios", Function() New RangoLiquidacionSalarios)
        Pantalla("Liquidación de sueldos", "Planilla Liquidación - Comision", Function() New RangoLiquidacionComision)
        Pantalla("Liquidación de sueldos", "Planilla de Comisiones", Function() New RangoComisiones)
        Pantalla("Liquidación de sueldos", "Informe de Liquidación", Function() New InformeLiquidacion)
        Pantalla("Liquidación de sueldos", "Informe de Liquidación Sueldo-Tesoreria", Function() New InformeLiquidacionSueldoTesoreria)
        Pantalla("Liquidación de sueldos", "Resumen - Liquidación de Salario Control", Function() New RangoPlanillaSueldoDetalle)
        Pantalla("Liquidación de sueldos", "Resumen - Liquidación de Salario - Cuenta Contable", Function() New RangoPlanillaSueldoCuentadetalladoresumido)
        Pantalla("Liquidación de sueldos", "Resumen - Liquidación de Salario - Cuenta Contable - Por Tipo de Salario", Function() New RangoPlanillaSueldoCuentaPorTipoSalario)
        Pantalla("Liquidación de sueldos", "Planilla de Cuota Social", Function() New RangoPlanillaCuotaSocial)
        Pantalla("Liquidación de sueldos", "Planilla - Aguinaldo", Function() New RangoPlanillaAguinaldo1TXT)
        Pantalla("Liquidación de sueldos", "Planilla de Premios-Adelantos", Function() New PlanillaPremiosAdelantos)
        Pantalla("Liquidación de sueldos", "PLANILLA DE PREMIOS E INCENTIVOS", Function() New PlanillaPremiosIncentivos)
        Pantalla("Liquidación de sueldos", "Impresión de Recibos", Function() New RangoImpresion)
        Pantalla("Liquidación de sueldos", "Impresión de Recibos Comision - Adelanto", Function() New RangoImpresionAnticipo)
        Pantalla("Liquidación de sueldos", "Recibo de Aguinaldo", Function() New RangoReciboAguinaldo2)
        Pantalla("Liquidación de sueldos", "Recibo - Comisiones", Function() New RangoReciboComision)
        Pantalla("Liquidación de sueldos", "Recibo - Premios e Incentivos", Function() New RangoReciboPremios)
        Pantalla("Liquidación de sueldos", "Recibo -Vacaciones", Function() New RangoReciboVacaciones)
        Pantalla("Liquidación de sueldos", "Imprimir Sobres Premios y Adelantos", Function() New RangoReciboSobre)
        Pantalla("Liquidación de sueldos", "Imprimir Sobres Aguinaldo", Function() New RangoReciboSobreAguinaldo)
        Pantalla("Liquidación de sueldos", "Imprimir Sobres para Premios-Incentivos-Comisiones", Function() New RangoReciboSobreComision)
        Pantalla("Liquidación de sueldos", "Imprimir Sobres para Vacaciones", Function() New RangoReciboSobreVacaciones)
        ' Legal registers, staff summaries and Excel exports
        Pantalla("Registros e informes", "Registro de Empleados y Obreros", Function() New RegistroEmpleados)
        Pantalla("Registros e informes", "Registro de Empleados y Obreros - Excel", Function() New RegistroEmpleadosyObrerosNuevo)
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
