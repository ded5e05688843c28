Imports System.IO
Imports System.Xml
Imports System.Reflection

Imports Reportes
Imports System.Drawing.Text
Imports System.Data.SqlClient
Imports SentNumeroRecibo
Imports ClassLibrary1
Imports WinPopup
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports ReportesPDF
Imports CrystalDecisions.CrystalReports.Engine

Partial Class Movimiento
    Inherits System.Windows.Forms.Form

#Region "Private Sub ColorChanged "
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
#End Region

#Region "Protected Overrides sub OnPaint"
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Brush = Nothing
        Try
            Try
                brush = New LinearGradientBrush(ClientRectangle, _
                                       TopLeftColor.Color, _
                                       BottomRightColor.Color, _
                                       LinearGradientMode.ForwardDiagonal)

                e.Graphics.FillRectangle(brush, ClientRectangle)
            Catch
            End Try
        Finally
            If brush IsNot Nothing Then brush.Dispose()
        End Try
    End Sub
#End Region

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub

#Region " Metodo Configuraciones "
    Private Sub Configuraciones()
        Dim objXML As XmlDocument = New XmlDocument
        Dim objNode As XmlNode
        Dim objFileInfo As FileInfo

        Dim Ruta As String = Assembly.GetExecutingAssembly.Location
        Ruta = Path.GetDirectoryName(Ruta)
        objFileInfo = New FileInfo(Ruta & "\ElriVo.xml")
        objXML.Load(objFileInfo.FullName)
        For Each objNode In objXML.Item("configuration").Item("Usuario")
            If objNode.Name = "add" Then
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If objNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If

                End If
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(objNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(objNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
#End Region

#Region " Metodo Closing "
    Private Sub _Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Dim objXML As XmlDocument = New XmlDocument
        Dim objNode As XmlNode
        Dim objFileInfo As FileInfo

        Dim Ruta As String = Assembly.GetExecutingAssembly.Location
        Ruta = Path.GetDirectoryName(Ruta)
        objFileInfo = New FileInfo(Ruta & "\ElriVo.xml")
        objXML.Load(objFileInfo.FullName)
        For Each objNode In objXML.Item("configuration").Item("Usuario")
            If objNode.Name = "add" Then
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                        objNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        objNode.Attributes.GetNamedItem("value").Value = "0"
                    End If

                End If
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    objNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    objNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If
        Next

        objXML.Save(objFileInfo.FullName)
    End Sub
#End Region

#Region " Metodo HabilitarBotones"
    Private Sub HabilitarBotones()
        cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
    End Sub
#End Region

#Region " Metodo DeshabilitarBotones"
    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
    End Sub
#End Region

#Region " Metodo VerificarDatos "
    Private Sub VerificarDatos()
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = sentMovimiento.DsRecorrerCodigo(TextBox1.Tag)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
#End Region

    Private Sub Limpiar()
        actualizaDetalle = True
        BloquearCabecera(False)
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        TextBox3.Tag = 0
        TextBox3.Text = ""
        TextBox4.Tag = 0
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Tag = 0
        TextBox7.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda5.Text = ""
        TxtMoneda6.Text = ""
        Label2.Text = ""
        Label6.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        Label17.Text = ""
        Label18.Text = ""
        TxtMoneda7.Text = ""
        TxtMoneda8.Text = ""
        TextBox11.Text = ""
        TextBox10.Text = ""
        Label20.Text = ""
        Label19.Text = ""
        TxtMoneda10.Text = ""
        TxtMoneda9.Text = ""
        TextBox13.Text = ""
        TextBox12.Text = ""
        TxtMoneda12.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        CheckBox1.Checked = False
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        ' Mono's grid fails when the focus leaves it unbound: it takes no focus while it has no
        ' lines (the detail routines enable it again when they bind lines).
        dgDetalle.Enabled = False
        dgDetalle.TableStyles.Clear()
        dtpanel.Rows.Clear()
        dgpanel.DataSource = Nothing
        dgpanel.TableStyles.Clear()
        dtPrestamo.Rows.Clear()
        dgprestamo.DataSource = Nothing
        dgprestamo.TableStyles.Clear()
        dtCompras.Rows.Clear()
        dg.DataSource = Nothing
        dg.TableStyles.Clear()
        linea = 0
        estadoDetalle = 0
        lineapanel = 0
        estadopanel = 0
        lineaprestamo = 0
        estadoprestamo = 0

        LineaCompra = 0
        EstadoCompra = 0
        Try
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            dgpanel.UnSelect(dgpanel.CurrentRowIndex)
            dgprestamo.UnSelect(dgprestamo.CurrentRowIndex)
            dg.UnSelect(dg.CurrentRowIndex)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Limpiar1()
        actualizaDetalle = True
        BloquearCabecera(False)
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        TextBox3.Tag = 0
        TextBox3.Text = ""
        TextBox4.Tag = 0
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Tag = 0
        TextBox7.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda5.Text = ""
        TxtMoneda6.Text = ""
        Label2.Text = ""
        Label6.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        Label17.Text = ""
        Label18.Text = ""
        TxtMoneda7.Text = ""
        TxtMoneda8.Text = ""
        TextBox11.Text = ""
        TextBox10.Text = ""
        Label20.Text = ""
        Label19.Text = ""
        TxtMoneda10.Text = ""
        TxtMoneda9.Text = ""
        TextBox13.Text = ""
        TextBox12.Text = ""
        TxtMoneda12.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        CheckBox1.Checked = False
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        linea = 0
        estadoDetalle = 0
        lineapanel = 0
        estadopanel = 0
        lineaprestamo = 0
        estadoprestamo = 0
        LineaCompra = 0
        EstadoCompra = 0
    End Sub

#Region " Metodo Texto "
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        Call MakeTableDetalle()
        Call MakeTablePanel()
        Call MakeTablePrestamo()
        Call MakeTableCompras()
        Call MakeTableRetencion()
        Label1.Text = "Número"
        Label3.Text = "Movimiento*"
        Label4.Text = "Fecha"
        Label5.Text = "Moneda*"
        Label7.Text = "Cotización 1"
        Label8.Text = "Cotización 2"
        Label9.Text = "Empleado*"
        Label10.Text = "Días"
        Label11.Text = "Cant/Horas"
        Label12.Text = "Importe"
        Label13.Text = "Desde"
        Label14.Text = "Hasta"
        Label15.Text = "Total"
        Label16.Text = "Iva"
        Panel.Visible = False
        Panel2.Visible = False
        Panel1.Visible = False
        Panel3.Visible = False

        Label1.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        TextBox1.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        TextBox1.ForeColor = Color.IndianRed
        LinkLabel1.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        LinkLabel2.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        'Decimales en colones para las cantidades 
        TxtMoneda3.TxtMonedaDecimales = CANDECIMALESCANTIDAD
        TxtMoneda4.TxtMonedaDecimales = CANDECIMALESCANTIDAD
        If funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If
        'textos de botones
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"
        'Tooltips de botones
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        AddHandler Me.KeyDown, AddressOf Opciones

    End Sub
#End Region

    Private Sub Texto1()
        Label1.Text = "Número"
        Label3.Text = "Movimiento*"
        Label4.Text = "Fecha"
        Label5.Text = "Moneda*"
        Label7.Text = "Cotización 1"
        Label8.Text = "Cotización 2"
        Label9.Text = "Empleado*"
        Label10.Text = "Días"
        Label11.Text = "Cant/Horas"
        Label12.Text = "Importe"
        Label13.Text = "Desde"
        Label14.Text = "Hasta"
        Label15.Text = "Total"
        Label16.Text = "Iva"
        Panel.Visible = False
        Panel2.Visible = False
        Panel1.Visible = False
        Panel3.Visible = False

        Label1.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        TextBox1.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        TextBox1.ForeColor = Color.IndianRed
        LinkLabel1.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        LinkLabel2.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        'Decimales en colones para las cantidades 
        TxtMoneda3.TxtMonedaDecimales = CANDECIMALESCANTIDAD
        TxtMoneda4.TxtMonedaDecimales = CANDECIMALESCANTIDAD
        If funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If
        'textos de botones
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"
        'Tooltips de botones
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        AddHandler Me.KeyDown, AddressOf Opciones

    End Sub

#Region " Evento LOAD "
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)

        Call Texto()
        Call Limpiar()
        Call Configuraciones()
        Call HabilitarBotones()

        Call VerificarDatos()
    End Sub
#End Region

#Region " Evento CLICK NUEVO "
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub
#End Region

#Region " Evento CLICK MODIFICAR "
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub
#End Region

#Region " Evento CLICK GRABAR "
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub
#End Region

#Region " Evento CLICK CANCELAR "
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub
#End Region

#Region " Evento CLICK ELIMINAR "
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub
#End Region

#Region " Evento CLICK PRIMERO "
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub
#End Region

#Region " Evento CLICK ANTERIOR"
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub
#End Region

#Region " Evento CLICK SIGUIENTE"
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub
#End Region

#Region " Evento CLICK ULTIMO"
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub
#End Region

#Region " Evento CLICK BUSCAR "
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
#End Region

#Region " Botones para la Grilla "
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarDetalle()
    End Sub

    Private Sub Volcar4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles volcar4.Click
        ActualizaDetallePanel()
    End Sub

    Private Sub Volcar5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles volcar5.Click
        ActualizaDetallePrestamo()
    End Sub

    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDetalle()
    End Sub

    Private Sub Borrar4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles borrar4.Click
        EliminarPanel()
    End Sub

    Private Sub Borrar5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles borrar5.Click
        EliminarPrestamo()
    End Sub
#End Region

#Region " Metodo Nuevo "
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Text = CStr(funcion.Maximo("NUMMOVI", "MOVISUELDO WHERE CODEMPRESA = " & EmpCodigo & "") + 1)
        Fecha1.Text = Now.ToShortDateString
        Call MonedaPredeterminada()
        TxtMoneda5.ReadOnly = False
        TextBox2.Focus()
    End Sub
#End Region

#Region " Metodo Modificar "
    Private Sub Modificar()
        BloquearCabecera(True)
        If VACACIONES = TextBox2.Tag Then
        Else

            ' NO Permito Modificar si el Mes que se quiere modificar 
            ' ya esta cerrado 
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                MsgBox("Este movimiento es parte de una Liquidación que ya fue cerrada." & vbNewLine & " NO es posible Modificarla..", MsgBoxStyle.Information)
                Exit Sub
            End If
        End If


        ' no puedo modificar el movimiento si ya genero recibos 
        If dtpanel.Rows.Count > 0 Then
            If funcion.Validar_Tabla("GENERADO", "FACTURAAFECTADARRHH", "CODMOVI = " & Val(TextBox1.Tag) & " AND GENERADO", "2 ", EmpCodigo) > 0 Then
                MsgBox("Este movimiento ya Genero Recibo/s en Cta.Cte. NO es posible Modificarlo..", MsgBoxStyle.Information)
                Exit Sub
            Else
                DeshabilitarBotones()
                cmdGrabar.Text = "&Grabar Mod."
            End If
        ElseIf dtPrestamo.Rows.Count > 0 Then
            If funcion.Validar_Tabla("GENERADO", "PRESTAMOAFECTADO", "NUMMOVI = " & Val(TextBox1.Text) & " AND GENERADO", "2 ", EmpCodigo) > 0 Then
                MsgBox("Este movimiento ya Genero Descuentos. NO es posible Modificarlo..", MsgBoxStyle.Information)
                Exit Sub
            Else
                DeshabilitarBotones()
                cmdGrabar.Text = "&Grabar Mod."
            End If
        Else
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
        End If

        If cmdGrabar.Text = "&Grabar Mod." And funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Val(TextBox1.Tag), EmpCodigo) > 0.0 Then
            Mensaje("Presione el botón Modificar para continuar ", WinPopup1)
            TextBox4.Focus()
        Else

        End If
    End Sub
#End Region

#Region " Metodo Grabar "
    Private Sub Grabar()
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un Número", WinPopup1)
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese un Tipo de Movimiento", WinPopup1)
            TextBox2.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", WinPopup1)
            Fecha1.Focus()
            Exit Sub
        End If
        If TextBox3.Text.Trim = "" Then
            Mensaje("Ingrese una Moneda", WinPopup1)
            TextBox3.Focus()
            Exit Sub
        End If
        If Not IsNumeric(TxtMoneda1.Text) Then
            Mensaje("Ingrese una cotización", WinPopup1)
            TxtMoneda1.Focus()
            Exit Sub
        ElseIf CDec(TxtMoneda1.Text) = "0" Then
            Mensaje("Ingrese una cotización", WinPopup1)
            TxtMoneda1.Focus()
            Exit Sub
        End If
        If Not IsNumeric(TxtMoneda2.Text) Then
            Mensaje("Ingrese una cotización", WinPopup1)
            TxtMoneda2.Focus()
            Exit Sub
        ElseIf CDec(TxtMoneda2.Text) = "0" Then
            Mensaje("Ingrese una cotización", WinPopup1)
            TxtMoneda2.Focus()
            Exit Sub
        End If
        If dtDetalle.Rows.Count = 0 Then
            Mensaje("Ingrese el detalle de Movimientos", WinPopup1)
            AgregarNuevoDetalle()
            Exit Sub
        End If
        Dim iva As Integer = 0
        If CheckBox1.Checked = True Then
            iva = 1
        ElseIf CheckBox2.Checked = True Then
            iva = 2
        ElseIf CheckBox3.Checked Then
            iva = 3
        End If

        If cmdGrabar.Text = "&Grabar" Then
            'inserto
            If sentMovimiento.Insertar(Val(TextBox2.Tag), Fecha1.FechaCadena, Val(TextBox3.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, iva, UsuCodigo, EmpCodigo) Then
                Mensaje("Registro guardado correctamente", WinPopup1)
            Else
                Mensaje("El registro no se ha guardado", WinPopup1)
                Exit Sub
            End If
        Else
            'modifico

            Dim hora As Integer = funcion.Descripcion_Tabla("MAX(ISNULL(GENERADO,0))", "MOVISUELDODETALLE", "CODMOVI", Val(TextBox1.Tag), EmpCodigo)

            Dim sCodTipMov As String = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV", TextBox2.Text, EmpCodigo)

            If sentMovimiento.Modificar(Val(TextBox1.Tag), Val(TextBox2.Tag), TextBox1.Text, Fecha1.FechaCadena, Val(TextBox3.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, dtpanel, dtPrestamo, iva, UsuCodigo, EmpCodigo, CTACTE, ANTICIPO, PRESTAMOS, hora, dtCompras, dtRetencion, sCodTipMov) Then
                Mensaje("Registro Modificado", WinPopup1)
            Else
                Mensaje("Registro No se Modifico", WinPopup1)
                Exit Sub
            End If
        End If
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True

        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            BloquearCabecera(False)
        Else
            Limpiar()
            actualizaDetalle = False
            VerificarDatos()
            actualizaDetalle = True
            Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub
#End Region

End Class
