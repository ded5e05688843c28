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
        ' Payroll movements, clock imports and corrections
        ' Payroll generation and period closing
        ' Vacations
        ' Loans, advances and final settlement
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
        ' Payroll settlement reports, receipts and envelopes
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
