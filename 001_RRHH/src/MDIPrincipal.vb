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
        Pantalla("Préstamos y liquidación final", "Cuotas", Function() New Prestamo)
        Pantalla("Préstamos y liquidación final", "Cambio de Vencimiento", Function() New CambioVencimientoPrestamo)
        Pantalla("Préstamos y liquidación final", "Listado de Movimientos - Emitidos en Cuotas", Function() New RangoPrestamos)
        Pantalla("Préstamos y liquidación final", "Control de Liquidaciones Finales", Function() New RangoCargaSueldoFinal)
        ' Bank payments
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
