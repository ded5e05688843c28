Option Explicit On
Imports System.Xml
Imports System.Drawing.Drawing2D

''' <summary>
''' The rest of the loan screen: the controls that InitializeComponent builds and no other piece
''' declares, the form's start, the loan header with its navigation, saving and deleting, the
''' instalments that the capital, interest, number of instalments and period give, and the forms
''' in which the loan is paid out (Panel1, shown with "Forma de Pago").
''' </summary>
Partial Public Class Prestamo
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda7 As TxtMoneda.TxtMoneda
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Fecha1 As Fecha
    Friend WithEvents TxtMoneda6 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda5 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda3 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda2 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda1 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdEliminar As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdNuevo As System.Windows.Forms.Button
    Friend WithEvents cmdGrabar As System.Windows.Forms.Button
    Friend WithEvents cmdBuscar As System.Windows.Forms.Button
    Friend WithEvents cmdUltimo As System.Windows.Forms.Button
    Friend WithEvents cmdSiguiente As System.Windows.Forms.Button
    Friend WithEvents cmdAnterior As System.Windows.Forms.Button
    Friend WithEvents cmdPrimero As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TxtMoneda9 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda8 As TxtMoneda.TxtMoneda
    Friend WithEvents TopLeftColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents BottomRightColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents Tool1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents TxtMoneda10 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda11 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda12 As TxtMoneda.TxtMoneda
    Friend WithEvents Label22 As System.Windows.Forms.Label

#Region "Variables"
    Dim SentPrestamo As New SentPrestamoEmpleado.Prestamo
    Dim CargarDatos As Boolean = True
    Dim dtCodigo, dtDescripcion, dtFormaPago As DataTable
    Dim linea, estadoDetalle, i, canDecimales As Integer
    Dim Color1, Color2 As String
    ''' <summary>Height of the form without the payment forms' panel.</summary>
    Dim AltoSinPagos As Integer
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Procedimientos"
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As Brush = Nothing
        Try
            br = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            If Not br Is Nothing Then br.Dispose()
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    Private Sub Configuraciones()
        Dim RutaAlternativa As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim fi As New System.IO.FileInfo(RutaAlternativa & "\ElriVo.xml")
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(fi.FullName)
        Dim Nodo As XmlNode
        For Each Nodo In xmlDoc("configuration")("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim RutaAlternativa As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim fi As New System.IO.FileInfo(RutaAlternativa & "\ElriVo.xml")
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(fi.FullName)
        Dim Nodo As XmlNode
        For Each Nodo In xmlDoc("configuration")("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        xmlDoc.Save(fi.FullName)
    End Sub
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Escape Then Me.Close()
    End Sub
    Private Sub Texto()
        Label1.Text = "Préstamo Nº"
        Label19.Text = "Tipo Movimiento"
        Label5.Text = "Fecha Préstamo"
        Label9.Text = "Empleado"
        Label8.Text = "Moneda"
        Label18.Text = "Cotización 1"
        Label10.Text = "Cotización 2"
        Label6.Text = "Capital"
        Label2.Text = "Cant. Cuotas"
        Label17.Text = "1er. Vencimiento"
        Label4.Text = "Período"
        Label14.Text = "mes(es) entre cuotas"
        Label16.Text = "% Interés"
        Label15.Text = "Total Préstamo"
        Label12.Text = ""
        Label22.Text = "Total "
        TextBox1.ReadOnly = True
        TxtMoneda8.Visible = False
        TxtMoneda9.Visible = False
        TxtMoneda13.Visible = False
        ' The instalment being changed is typed over the grid's panel.
        TxtMoneda15.BringToFront()
        Fecha3.BringToFront()
        Label12.BringToFront()
        AltoSinPagos = Me.ClientSize.Height
        Tool1.SetToolTip(cmdNuevo, "Crea un préstamo nuevo")
        Tool1.SetToolTip(cmdGrabar, "Graba el préstamo con sus cuotas y formas de pago")
        Tool1.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool1.SetToolTip(cmdEliminar, "Elimina el préstamo")
        Tool1.SetToolTip(cmdcuotas, "Calcula las cuotas del préstamo")
        Tool1.SetToolTip(cmdpagos, "Muestra las formas de pago del préstamo")
        Tool1.SetToolTip(cmdimprimir, "Imprime el recibo del préstamo")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca préstamos")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dtCodigo = New DataTable("CODIGO")
        MakeTableDetalle()
        MakeTableFormaPago()
        Texto()
        Limpiar()
        AsignarEventos(Me)
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub
    Private Sub HabilitarBotones()
        cmdNuevo.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
        cmdcuotas.Enabled = False
        cmdimprimir.Visible = True
        cmdpagos.Visible = False
        MostrarPagos(False)
    End Sub
    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
        cmdcuotas.Enabled = True
        cmdimprimir.Visible = False
        cmdpagos.Visible = True
    End Sub
    ''' <summary>The payment forms' panel opens below the loan, and the form grows to hold it.</summary>
    Private Sub MostrarPagos(ByVal mostrar As Boolean)
        If mostrar Then
            Panel1.SetBounds(8, AltoSinPagos, 784, 236)
            dgformas.SetBounds(8, 100, 766, 100)
            Me.ClientSize = New Size(Me.ClientSize.Width, AltoSinPagos + 244)
        Else
            Me.ClientSize = New Size(Me.ClientSize.Width, AltoSinPagos)
        End If
        Panel1.Visible = mostrar
    End Sub
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox5.Tag = 0 : TextBox5.Text = "" : Label20.Text = ""
        Fecha1.ResetText()
        TextBox3.Tag = 0 : TextBox3.Text = "" : Label7.Text = ""
        TextBox7.Tag = 0 : TextBox7.Text = "" : Label11.Text = ""
        TxtMoneda5.Text = "" : TxtMoneda7.Text = ""
        TxtMoneda1.Text = ""
        TextBox2.Text = ""
        Fecha2.ResetText()
        TxtMoneda4.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda6.Text = ""
        TxtMoneda2.Text = ""
        dtDetalle.Rows.Clear()
        dgDetalle.TableStyles.Clear()
        dgDetalle.DataSource = Nothing
        dtFormaPago.Rows.Clear()
        dgformas.TableStyles.Clear()
        dgformas.DataSource = Nothing
        ' Mono's grids fail when the focus enters or leaves them unbound: empty, they take no focus.
        dgDetalle.Enabled = False
        dgformas.Enabled = False
        limpiarcuota()
        limpiarpago()
    End Sub
    Private Sub limpiarcuota()
        TxtMoneda13.Text = ""
        TxtMoneda13.ReadOnly = False
        TxtMoneda15.Text = ""
        Fecha3.ResetText()
    End Sub
    ''' <summary>
    ''' The list is reloaded only when CargarDatos is set; saving, cancelling and deleting set it.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            dtCodigo = SentPrestamo.DsRecorrerCodigo(EmpCodigo).Copy()
            CargarDatos = False
            AsignarDataBinds()
        End If
    End Sub
    ''' <summary>
    ''' The currency's decimals for every amount of the loan: none for a currency whose DECIMALES
    ''' is 0, CANDECIMALESIMPORTE for the others.
    ''' </summary>
    Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", CStr(Val(TextBox7.Tag)), EmpCodigo) = "0" Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        For Each importe As TxtMoneda.TxtMoneda In New TxtMoneda.TxtMoneda() {TxtMoneda1, TxtMoneda2, TxtMoneda6, TxtMoneda8, TxtMoneda9, TxtMoneda12, TxtMoneda14, TxtMoneda15}
            importe.TxtMonedaDecimales = canDecimales
        Next
        TxtMoneda3.TxtMonedaDecimales = 2
        TxtMoneda4.TxtMonedaDecimales = 0
        TxtMoneda13.TxtMonedaDecimales = 0
        TxtMoneda5.TxtMonedaDecimales = 4 : TxtMoneda7.TxtMonedaDecimales = 4
        TxtMoneda10.TxtMonedaDecimales = 4 : TxtMoneda11.TxtMonedaDecimales = 4
    End Sub
#End Region

#Region "Botones"
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        HabilitarBotones()
        CargarDatos = True
        Limpiar()
        VerificarDatos()
        cmdNuevo.Focus()
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        If Val(TextBox1.Tag) <> 0 Then
            If MsgBox("¿Está seguro de eliminar este préstamo?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Eliminar") = MsgBoxResult.Yes Then
                If SentPrestamo.Eliminar(Val(TextBox1.Tag), TextBox1.Text, UsuCodigo, EmpCodigo) Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
        End If
        cmdNuevo.Focus()
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        VerificarDatos()
        BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        VerificarDatos()
        BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        VerificarDatos()
        BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        VerificarDatos()
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar_Tabla("PRESTAMOEMPLEADO P INNER JOIN EMPLEADO E ON P.CODEMPLEADO = E.CODEMPLEADO", _
                     "LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE))", "P.CODPRESTAMO", "CAST(P.NUMPRESTAMO AS VARCHAR)", _
                     "Buscar Préstamo", "P.CODEMPRESA = ", "", "", "CONVERT(VARCHAR(10), P.FECHAPRESTAMO, 103)", "Fecha Préstamo", "", "", "", "", "", "", "")
        If Val(Campo_clave_tablas) <> 0 Then
            MostrarPrestamo(Val(Campo_clave_tablas))
        End If
    End Sub
    ''' <summary>"Cuotas" works out the instalments again from the loan's data and shows them.</summary>
    Private Sub cmdcuotas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcuotas.Click
        MostrarPagos(False)
        GenerarCuotas()
    End Sub
    ''' <summary>"Forma de Pago" opens or closes the panel of the forms in which the loan is paid out.</summary>
    Private Sub cmdpagos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdpagos.Click
        MostrarPagos(Not Panel1.Visible)
        If Panel1.Visible Then
            AgregarNuevoPago()
        End If
    End Sub
    ''' <summary>The "add" picture puts the payment line being typed into the grid.</summary>
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        detallepago()
        Total()
    End Sub
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Text = CStr(funcion.Validar_Tabla("NUMPRESTAMO", "PRESTAMOEMPLEADO", "CODEMPRESA", CStr(EmpCodigo), EmpCodigo) + 1)
        Fecha1.Text = Now.ToString("dd/MM/yyyy")
        ' The company's main currency is proposed, with its rates of today.
        TextBox7.Tag = MONEDA1
        TextBox7.Text = funcion.Descripcion_Tabla("RTRIM(NUMMONEDA)", "MONEDA", "CODMONEDA", CStr(MONEDA1), EmpCodigo)
        Label11.Text = funcion.Descripcion_Tabla("RTRIM(DESMONEDA)", "MONEDA", "CODMONEDA", CStr(MONEDA1), EmpCodigo)
        DecimalMoneda()
        Cotizaciones(MONEDA1, TxtMoneda5, TxtMoneda7)
        TxtMoneda4.TextoSQL(1)
        TxtMoneda3.TextoSQL(0)
        TextBox5.Focus()
    End Sub
    ''' <summary>The rates of the currency on the loan's date (1 for the main currency when none is loaded).</summary>
    Private Sub Cotizaciones(ByVal moneda As Long, ByVal cotizacion1 As TxtMoneda.TxtMoneda, ByVal cotizacion2 As TxtMoneda.TxtMoneda)
        Dim valor1 As Decimal = 0, valor2 As Decimal = 0
        Try
            Dim ds As DataSet = funcion.Moneda_Cotizacion(EmpCodigo, moneda, If(Fecha1.FechaCadena = "", Now.ToString("dd/MM/yyyy"), Fecha1.FechaCadena))
            If ds.Tables(0).Rows.Count > 0 Then
                valor1 = CDec(ds.Tables(0).Rows(0)("Cotizacion1Venta"))
                valor2 = CDec(ds.Tables(0).Rows(0)("Cotizacion2Venta"))
            End If
        Catch ex As Exception
        End Try
        If valor1 = 0 Then valor1 = 1
        If valor2 = 0 Then valor2 = 1
        cotizacion1.TextoSQL(valor1)
        cotizacion2.TextoSQL(valor2)
    End Sub
    ''' <summary>
    ''' Checks the loan's fields in screen order, works out the instalments when they were not
    ''' shown yet, and saves the loan with its instalments and payment forms.
    ''' </summary>
    Private Sub Grabar()
        If Val(TextBox5.Tag) = 0 Then
            Mensaje("Ingrese el Tipo de Movimiento")
            TextBox5.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha del Préstamo")
            Fecha1.Focus()
            Exit Sub
        End If
        If Val(TextBox3.Tag) = 0 Then
            Mensaje("Ingrese un Empleado")
            TextBox3.Focus()
            Exit Sub
        End If
        If Val(TextBox7.Tag) = 0 Then
            Mensaje("Ingrese la Moneda")
            TextBox7.Focus()
            Exit Sub
        End If
        If dtDetalle.Rows.Count = 0 Then
            If Not GenerarCuotas() Then Exit Sub
        End If
        Dim codSucursal As Long = funcion.Validar_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", CStr(Val(TextBox3.Tag)), EmpCodigo)
        Dim cuotas As DataTable = dtDetalle.Copy()
        For Each fila As DataRow In cuotas.Rows
            fila("CUOTA") = CStr(CDec(fila("CUOTA")))
        Next
        If SentPrestamo.Insertar(Val(TextBox3.Tag), Val(TextBox5.Tag), Fecha1.FechaCadena, Val(TextBox7.Tag), CDec(TxtMoneda5.TxtMonedaBase), CDec(TxtMoneda7.TxtMonedaBase), _
                                 CDec(TxtMoneda1.TxtMonedaBase), CInt(Val(TextBox2.Text)), Fecha2.FechaCadena, CInt(CDec(TxtMoneda4.TxtMonedaBase)), _
                                 CDec(TxtMoneda3.TxtMonedaBase), CDec(TxtMoneda6.TxtMonedaBase), CDec(TxtMoneda2.TxtMonedaBase), _
                                 cuotas, dtFormaPago, codSucursal, UsuCodigo, EmpCodigo) Then
            Mensaje("Registro guardado correctamente")
        Else
            Mensaje("El registro no se ha guardado")
            Exit Sub
        End If
        HabilitarBotones()
        CargarDatos = True
        Limpiar()
        VerificarDatos()
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
        cmdNuevo.Focus()
    End Sub
#End Region

#Region "Lectura del préstamo"
    Private Sub AsignarDataBinds()
        If dtCodigo.Rows.Count = 0 Then Exit Sub
        Dim posicion As Integer = BindingContext(dtCodigo).Position
        If posicion < 0 Then Exit Sub
        MostrarPrestamo(CLng(dtCodigo.Rows(posicion)("CODPRESTAMO")))
    End Sub
    ''' <summary>Shows loan codigo: its header, its instalments and its payment forms.</summary>
    Private Sub MostrarPrestamo(ByVal codigo As Long)
        dtDescripcion = SentPrestamo.DsRecorrerDescripcion(codigo).Copy()
        If dtDescripcion.Rows.Count = 0 Then Exit Sub
        Dim fila As DataRow = dtDescripcion.Rows(0)
        TextBox1.Tag = codigo
        TextBox1.Text = CStr(fila("NUMPRESTAMO"))
        TextBox5.Tag = fila("CODTIPOMOV")
        TextBox5.Text = CStr(fila("NUMTIPOMOV"))
        Label20.Text = CStr(fila("DESTIPOMOV"))
        Fecha1.Text = CStr(fila("FECHAPRESTAMO"))
        TextBox3.Tag = fila("CODEMPLEADO")
        TextBox3.Text = CStr(fila("NUMEMPLEADO"))
        Label7.Text = CStr(fila("EMPLEADO"))
        TextBox7.Tag = fila("CODMONEDA")
        TextBox7.Text = CStr(fila("NUMMONEDA"))
        Label11.Text = CStr(fila("DESMONEDA"))
        DecimalMoneda()
        TxtMoneda5.TextoSQL(fila("COTIZACION1"))
        TxtMoneda7.TextoSQL(fila("COTIZACION2"))
        TxtMoneda1.TextoSQL(fila("CAPITAL"))
        TextBox2.Text = CStr(fila("CANTIDADCUOTAS"))
        Fecha2.Text = CStr(fila("PRIMERVENCIMIENTO"))
        TxtMoneda4.TextoSQL(fila("PERIODO"))
        TxtMoneda3.TextoSQL(fila("PORINTERES"))
        TxtMoneda6.TextoSQL(fila("INTERES"))
        TxtMoneda2.TextoSQL(fila("TOTAL"))
        CargarDetalle()
        CargarDetallePago()
    End Sub
    ''' <summary>The loan's instalments with their balance, amounts in the currency's format.</summary>
    Private Sub CargarDetalle()
        Dim cuotas As DataTable = SentPrestamo.DsRecorrerDetalle(Val(TextBox1.Tag)).Copy()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is detached while the
        ' table is refilled (once emptied, which also drops its selection of lines that may no
        ' longer exist), and takes no focus while it has no lines.
        dgDetalle.Enabled = cuotas.Rows.Count <> 0
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        For Each cuota As DataRow In cuotas.Rows
            Dim nueva As DataRow = dtDetalle.NewRow
            TxtMoneda8.TextoSQL(cuota("CUOTA"))
            TxtMoneda9.TextoSQL(cuota("SALDO"))
            nueva("LIN") = cuota("LIN")
            nueva("VENCIMIENTO") = cuota("VENCIMIENTO")
            nueva("CUOTA") = TxtMoneda8.Text
            nueva("SALDO") = TxtMoneda9.Text
            dtDetalle.Rows.Add(nueva)
        Next
        MakeStyleDetalle()
        If dtDetalle.Rows.Count <> 0 Then
            dgDetalle.DataSource = dtDetalle
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
    End Sub
#End Region

#Region "Cuotas"
    ''' <summary>
    ''' The interest is the capital's rate (% of the capital, for the whole loan), the total is the
    ''' capital plus the interest, and it is paid in equal instalments rounded to the currency's
    ''' decimals; the last one takes what the rounding left. The first falls due on the first due
    ''' date and each next one the period's months later.
    ''' </summary>
    Private Function GenerarCuotas() As Boolean
        Dim capital As Decimal = CDec(TxtMoneda1.TxtMonedaBase)
        Dim cantidad As Integer = CInt(Val(TextBox2.Text))
        Dim periodo As Integer = CInt(CDec(TxtMoneda4.TxtMonedaBase))
        If capital <= 0 Then
            Mensaje("Ingrese el Capital del Préstamo")
            TxtMoneda1.Focus()
            Return False
        End If
        If cantidad < 1 Then
            Mensaje("Ingrese la Cantidad de Cuotas")
            TextBox2.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha del Primer Vencimiento")
            Fecha2.Focus()
            Return False
        End If
        If periodo < 1 Then
            Mensaje("El periodo no puede ser menor a 1")
            TxtMoneda4.Focus()
            Return False
        End If
        DecimalMoneda()
        Dim interes As Decimal = Math.Round(capital * CDec(TxtMoneda3.TxtMonedaBase) / 100, canDecimales, MidpointRounding.AwayFromZero)
        Dim total As Decimal = capital + interes
        Dim cuota As Decimal = Math.Round(total / cantidad, canDecimales, MidpointRounding.AwayFromZero)
        TxtMoneda6.TextoSQL(interes)
        TxtMoneda2.TextoSQL(total)
        ' Detached once emptied while refilled, as in CargarDetalle; it gets one line at least.
        dgDetalle.Enabled = True
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        For numero As Integer = 1 To cantidad
            Dim importe As Decimal = If(numero = cantidad, total - cuota * (cantidad - 1), cuota)
            Dim nueva As DataRow = dtDetalle.NewRow
            TxtMoneda8.TextoSQL(importe)
            nueva("LIN") = numero
            nueva("VENCIMIENTO") = Fecha2.FechaDate.AddMonths(periodo * (numero - 1)).ToString("dd/MM/yyyy")
            nueva("CUOTA") = TxtMoneda8.Text
            nueva("SALDO") = TxtMoneda8.Text
            dtDetalle.Rows.Add(nueva)
        Next
        MakeStyleDetalle()
        dgDetalle.DataSource = dtDetalle
        AgregarNuevaCuota()
        Return True
    End Function
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable("dtDetalle")
        dtDetalle.Columns.Add(New DataColumn("LIN", GetType(Long)))
        dtDetalle.Columns.Add(New DataColumn("VENCIMIENTO", GetType(String)))
        dtDetalle.Columns.Add(New DataColumn("CUOTA", GetType(String)))
        dtDetalle.Columns.Add(New DataColumn("SALDO", GetType(String)))
    End Sub
    Private Sub MakeStyleDetalle()
        Dim ts As New DataGridTableStyle
        ts.MappingName = "dtDetalle"
        ts.AlternatingBackColor = Color.LightGray
        ts.AllowSorting = False
        For Each columna As String() In New String()() {New String() {"LIN", "Nº", "30"}, New String() {"VENCIMIENTO", "Vencimiento", "80"}, _
                                                         New String() {"CUOTA", "Importe Cuota", "90"}, New String() {"SALDO", "Saldo", "90"}}
            Dim col As New DataGridTextBoxColumn
            col.MappingName = columna(0)
            col.HeaderText = columna(1)
            col.Width = CInt(columna(2))
            col.ReadOnly = True
            ts.GridColumnStyles.Add(col)
        Next
        ts.SelectionBackColor = Color.DarkSeaGreen
        ts.HeaderBackColor = BottomRightColor.Color
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(ts)
    End Sub
    ''' <summary>Writes the instalment being changed (TxtMoneda13) with its new amount and due date.</summary>
    Private Sub MakeDatasetDetalle()
        For Each fila As DataRow In dtDetalle.Rows
            If CLng(fila("LIN")) = CLng(Val(TxtMoneda13.TxtMonedaBase)) Then
                fila("CUOTA") = TxtMoneda15.Text
                fila("SALDO") = TxtMoneda15.Text
                fila("VENCIMIENTO") = Fecha3.FechaCadena
            End If
        Next
    End Sub
    ''' <summary>A click on an instalment, while the loan is being entered, loads it to be changed.</summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        If cmdGrabar.Enabled = False Then Exit Sub
        Dim hti As DataGrid.HitTestInfo = dgDetalle.HitTest(e.X, e.Y)
        If hti.Row < 0 OrElse hti.Row >= dtDetalle.Rows.Count Then Exit Sub
        linea = hti.Row
        CargarLineaCuotas()
    End Sub
#End Region

#Region "Formas de pago"
    Private Sub MakeTableFormaPago()
        dtFormaPago = New DataTable("dtFormaPago")
        dtFormaPago.Columns.Add(New DataColumn("Lin", GetType(Integer)))
        For Each columna As String In New String() {"TIPOPAGO", "CODTIPOPAGO", "DESPAGO", "CODMONEDA", "MONEDA", "DESMONEDA", "COTIZACION1", "COTIZACION2", _
                                                   "IMPORTE", "NUMBANCO", "NUMCUENTA", "NUMEROCHEQUE", "CODBANCO", "VENCIMIENTO", "BENEFICIARIO"}
            dtFormaPago.Columns.Add(New DataColumn(columna, GetType(String)))
        Next
    End Sub
    Private Sub MakeStyleFormaPago()
        Dim ts As New DataGridTableStyle
        ts.MappingName = "dtFormaPago"
        ts.AlternatingBackColor = Color.LightGray
        ts.AllowSorting = False
        For Each columna As String() In New String()() {New String() {"Lin", "Nº", "30"}, New String() {"TIPOPAGO", "F.Pago", "50"}, _
                                                         New String() {"DESPAGO", "Descripción", "140"}, New String() {"MONEDA", "Moneda", "50"}, _
                                                         New String() {"IMPORTE", "Importe", "100"}, New String() {"NUMBANCO", "Caja/Banco", "70"}, _
                                                         New String() {"NUMCUENTA", "Cuenta", "90"}, New String() {"NUMEROCHEQUE", "Cheque Nº", "80"}, _
                                                         New String() {"VENCIMIENTO", "Vencimiento", "80"}, New String() {"BENEFICIARIO", "Beneficiario", "140"}}
            Dim col As New DataGridTextBoxColumn
            col.MappingName = columna(0)
            col.HeaderText = columna(1)
            col.Width = CInt(columna(2))
            col.ReadOnly = True
            ts.GridColumnStyles.Add(col)
        Next
        ts.SelectionBackColor = Color.DarkSeaGreen
        ts.HeaderBackColor = BottomRightColor.Color
        dgformas.TableStyles.Clear()
        dgformas.TableStyles.Add(ts)
    End Sub
    ''' <summary>
    ''' Writes the payment line being typed into dtFormaPago: over line linea when one was taken
    ''' from the grid (estadoDetalle 2), else as a new last line.
    ''' </summary>
    Private Sub MakeDatasetPago()
        Dim fila As DataRow
        If estadoDetalle = 2 AndAlso linea >= 0 AndAlso linea < dtFormaPago.Rows.Count Then
            fila = dtFormaPago.Rows(linea)
        Else
            fila = dtFormaPago.NewRow
            fila("Lin") = dtFormaPago.Rows.Count + 1
            dtFormaPago.Rows.Add(fila)
        End If
        fila("TIPOPAGO") = TextBox51.Text.Trim
        fila("CODTIPOPAGO") = CStr(Val(TextBox51.Tag))
        fila("DESPAGO") = TextBox24.Text
        fila("CODMONEDA") = CStr(Val(TextBox50.Tag))
        fila("MONEDA") = TextBox50.Text
        fila("DESMONEDA") = TextBox25.Text
        fila("COTIZACION1") = CStr(CDec(TxtMoneda11.TxtMonedaBase))
        fila("COTIZACION2") = CStr(CDec(TxtMoneda10.TxtMonedaBase))
        fila("IMPORTE") = CStr(CDec(TxtMoneda14.TxtMonedaBase))
        fila("NUMBANCO") = TextBox4.Text
        fila("CODBANCO") = CStr(Val(TextBox4.Tag))
        fila("NUMCUENTA") = TextBox8.Text
        fila("NUMEROCHEQUE") = TextBox11.Text
        fila("VENCIMIENTO") = TextBox13.Text
        fila("BENEFICIARIO") = TextBox14.Text
    End Sub
    ''' <summary>Leaves the payment line empty for the next one, the payment type first.</summary>
    Private Sub AgregarNuevoPago()
        TextBox51.Text = "" : TextBox51.Tag = 0 : TextBox24.Text = ""
        TextBox50.Text = "" : TextBox50.Tag = 0 : TextBox25.Text = ""
        TxtMoneda11.Text = "" : TxtMoneda10.Text = "" : TxtMoneda14.Text = ""
        TextBox4.Text = "" : TextBox4.Tag = 0
        TextBox8.Text = "" : TextBox11.Text = "" : TextBox13.Text = "" : TextBox14.Text = ""
        linea = 0
        estadoDetalle = 0
        TextBox51.Focus()
    End Sub
    ''' <summary>
    ''' Puts the payment line into the grid when its payment type, currency, amount and cash box or
    ''' bank are given.
    ''' </summary>
    Private Sub detallepago()
        If Val(TextBox51.Tag) = 0 Then
            Mensaje("Ingrese la Forma de Pago")
            TextBox51.Focus()
            Exit Sub
        End If
        If Val(TextBox50.Tag) = 0 Then
            Mensaje("Ingrese la Moneda del Pago")
            TextBox50.Focus()
            Exit Sub
        End If
        If CDec(TxtMoneda14.TxtMonedaBase) <= 0 Then
            Mensaje("Ingrese el Importe del Pago")
            TxtMoneda14.Focus()
            Exit Sub
        End If
        If Val(TextBox4.Tag) = 0 Then
            Mensaje("Debe Ingresar el Banco/Caja correspondiente")
            TextBox4.Focus()
            Exit Sub
        End If
        MakeDatasetPago()
        MakeStyleFormaPago()
        dgformas.DataSource = dtFormaPago
        dgformas.Enabled = True
        AgregarNuevoPago()
    End Sub
    ''' <summary>A payment line without a currency takes the loan's currency and rates.</summary>
    Private Sub MonedaPago()
        If Val(TextBox50.Tag) = 0 AndAlso Val(TextBox7.Tag) <> 0 Then
            TextBox50.Tag = TextBox7.Tag
            TextBox50.Text = TextBox7.Text
            TextBox25.Text = Label11.Text
            TxtMoneda11.TextoSQL(TxtMoneda5.TxtMonedaBase)
            TxtMoneda10.TextoSQL(TxtMoneda7.TxtMonedaBase)
        End If
    End Sub
    ''' <summary>The currency typed for the payment line: its code, name and rates.</summary>
    Private Sub MonedaFormaPago()
        If TextBox50.Text.Trim = "" Then Exit Sub
        TextBox50.Tag = funcion.Validar_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", TextBox50.Text.Trim, EmpCodigo)
        If Val(TextBox50.Tag) = 0 Then
            TextBox25.Text = ""
            Exit Sub
        End If
        TextBox25.Text = funcion.Descripcion_Tabla("RTRIM(DESMONEDA)", "MONEDA", "CODMONEDA", CStr(Val(TextBox50.Tag)), EmpCodigo)
        If Val(TextBox50.Tag) = Val(TextBox7.Tag) Then
            TxtMoneda11.TextoSQL(TxtMoneda5.TxtMonedaBase)
            TxtMoneda10.TextoSQL(TxtMoneda7.TxtMonedaBase)
        Else
            Cotizaciones(Val(TextBox50.Tag), TxtMoneda11, TxtMoneda10)
        End If
    End Sub
    Private Sub TextBox50_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox50.Validated
        If TextBox50.Text.Trim = "" Then Exit Sub
        MonedaFormaPago()
        If Val(TextBox50.Tag) = 0 Then
            Mensaje("La Moneda no existe. Verifique.....")
            TextBox50.Focus()
        End If
    End Sub
    Private Sub TextBox51_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox51.Validated
        If TextBox51.Text.Trim = "" Then Exit Sub
        TextBox51.Tag = funcion.Validar_Tabla("CODTIPOPAGO", "TIPOPAGO", "NUMTIPOPAGO", TextBox51.Text.Trim, EmpCodigo)
        If Val(TextBox51.Tag) = 0 Then
            TextBox24.Text = ""
            Mensaje("La Forma de Pago no existe. Verifique.....")
            TextBox51.Focus()
        Else
            TextBox24.Text = funcion.Descripcion_Tabla("RTRIM(DESTIPOPAGO)", "TIPOPAGO", "CODTIPOPAGO", CStr(Val(TextBox51.Tag)), EmpCodigo)
            MonedaPago()
        End If
    End Sub
#End Region

#Region "Eventos de la cabecera"
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then Fecha1.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento")
                If Val(Campo_clave_tablas) <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label20.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox5, Label20, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo))
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox7.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "LTRIM(RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE))", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado")
                If Val(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox3, Label7, "CODEMPLEADO", "EMPLEADO", "LTRIM(RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE))", "NUMEMPLEADO", EmpCodigo))
    End Sub
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TxtMoneda5.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Monedas")
                If Val(Campo_clave_tablas) <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                    DecimalMoneda()
                    Cotizaciones(Val(TextBox7.Tag), TxtMoneda5, TxtMoneda7)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox7, Label11, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
        If Val(TextBox7.Tag) <> 0 AndAlso cmdGrabar.Enabled Then
            DecimalMoneda()
            Cotizaciones(Val(TextBox7.Tag), TxtMoneda5, TxtMoneda7)
        End If
    End Sub
    ''' <summary>Enter moves through the loan's fields in screen order.</summary>
    Private Sub Enter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress, TxtMoneda5.KeyPress, TxtMoneda7.KeyPress, TxtMoneda1.KeyPress, TextBox2.KeyPress, Fecha2.KeyPress, TxtMoneda4.KeyPress, TxtMoneda3.KeyPress
        If Asc(e.KeyChar) <> 13 Then Exit Sub
        Dim orden() As Control = {Fecha1, TextBox3, TxtMoneda5, TxtMoneda7, TxtMoneda1, TextBox2, Fecha2, TxtMoneda4, TxtMoneda3, cmdcuotas}
        Dim siguiente As Integer = Array.IndexOf(orden, sender) + 1
        If siguiente > 0 AndAlso siguiente < orden.Length Then orden(siguiente).Focus()
    End Sub
#End Region

End Class
