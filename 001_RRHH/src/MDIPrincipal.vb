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
        PanelProgreso.Dock = DockStyle.Bottom
        PanelProgreso.Height = 14
        ProgressBar1.Dock = DockStyle.Fill
        PanelProgreso.Controls.Add(ProgressBar1)
        Controls.Add(PanelProgreso)
        Controls.Add(BarraEstado)
        Controls.Add(MenuPrincipal)
        MainMenuStrip = MenuPrincipal
        ' Each current screen, under its job and the title it gives itself.
        ' Master data and simple listings
        Pantalla("Maestros", "Zona", Function() New Zona)
        ' Employee records, salaries and schedules
        ' Payroll movements, clock imports and corrections
        ' Payroll generation and period closing
        ' Vacations
        ' Loans, advances and final settlement
        ' Bank payments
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
