' Runs the final-settlement form: it loads the record list, switches the toolbar between browse
' and edit modes, checks and saves or deletes a settlement with its lines, moves through records,
' and paints a gradient background. Window state and the two gradient colours are read from
' ElriVo.xml when the form loads and written back when it closes. _Load calls Texto, Limpiar,
' Configuraciones, VerificarDatos and HabilitarBotones in that order. Nuevo and Modificar enter
' edit mode, and Grabar and Cancelar return to browse mode, setting CargarDatos so that the next
' navigation reloads dtCodigo. The caption of cmdGrabar records the mode: "&Grabar" means insert
' and "&Grabar Mod." means update.
Option Strict Off
Option Explicit On

Partial Public Class LiquidacionFinal
    Inherits System.Windows.Forms.Form
#Region "Variables Locales"
    ''' <summary>
    ''' Repaints so the new gradient shows, then keeps both colour names in Color1 and Color2.
    ''' Color.Name gives the known name for a named colour and a hex ARGB string for any other
    ''' colour.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
     BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the base background. LinearGradientBrush throws when the rectangle has zero width
    ''' or height, as it does for a minimized form, so the empty Catch lets that paint draw nothing
    ''' and the form does not fail.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim brocha As System.Drawing.Brush
        Try
            brocha = New Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brocha, ClientRectangle)
        Catch
        Finally
            ' The brush is a GDI+ resource, so it is released on both the success path and the
            ' failure path.
            If Not brocha Is Nothing Then brocha.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A full refresh is needed because the gradient spans the whole client area. Without it, only
    ''' the newly exposed strips would repaint, and the old and new gradients would not line up.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Reads user settings from the "add" nodes under configuration/Usuario and matches each key
    ''' against this form's Name. For a form named F, key "F" with value "1" maximizes the window
    ''' and any other value restores it. Keys "F" + "Color1" and "F" + "Color2" set the two gradient
    ''' colours through ColorDesdeNombre. Keys that are not present leave the designer defaults.
    ''' </summary>
    Private Sub Configuraciones()
        Dim CurrentAssembly As System.Reflection.Assembly
        Dim CurrentPath As String
        Dim CurrentFile As String
        Dim _Directorio As String
        CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly
        CurrentPath = CurrentAssembly.Location
        _Directorio = System.IO.Path.GetDirectoryName(CurrentPath)
        CurrentFile = _Directorio + "\ElriVo.xml"
        Dim ArchivoConfig As New System.IO.FileInfo(CurrentFile)
        Dim xmlDocument As New System.Xml.XmlDocument
        ' With no resolver, the loader does not fetch external DTDs or entities named in the file.
        xmlDocument.XmlResolver = Nothing

        ' ElriVo.xml must sit beside the executing assembly. A missing file, or a missing
        ' configuration/Usuario section, throws here.
        xmlDocument.Load(ArchivoConfig.FullName)

        ' Every "add" node is expected to carry both a key and a value attribute, because
        ' GetNamedItem(...).Value is read without a check.
        For Each Nodo As System.Xml.XmlNode In xmlDocument.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones when the form closes. It overwrites the values of existing keys
    ''' only, so a setting whose "add" node is not already in the file is never stored.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim CurrentAssembly As System.Reflection.Assembly
        Dim CurrentPath As String
        Dim CurrentFile As String
        Dim _Directorio As String
        CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly
        CurrentPath = CurrentAssembly.Location
        _Directorio = System.IO.Path.GetDirectoryName(CurrentPath)
        CurrentFile = _Directorio + "\ElriVo.xml"
        Dim ArchivoConfig As New System.IO.FileInfo(CurrentFile)
        Dim xmlDocument As New System.Xml.XmlDocument
        xmlDocument.XmlResolver = Nothing

        xmlDocument.Load(ArchivoConfig.FullName)

        For Each Nodo As System.Xml.XmlNode In xmlDocument.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Minimized and normal windows are both stored as "0", so the form reopens
                    ' normal in either case.
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    Nodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Nodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Save rewrites the whole file, including the settings of every other form held in it.
        xmlDocument.Save(ArchivoConfig.FullName)
    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Browse mode: navigation, new, modify and delete are enabled, and save and cancel are
    ''' disabled. The employee and currency boxes become editable again.
    ''' </summary>
    Private Sub HabilitarBotones()
        Me.cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
        TextBox1.ReadOnly = False
        TextBox3.ReadOnly = False

        ' TextBox6.Tag holds the code of the loaded settlement. cmdcuenta and cmdforma are enabled
        ' only when a record is loaded, because an empty tag gives Val = 0.
        If Val(TextBox6.Tag) > 0 Then
            cmdcuenta.Enabled = True
            cmdforma.Enabled = True
        Else
            cmdcuenta.Enabled = False
            cmdforma.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Edit mode, the reverse of HabilitarBotones. The employee and currency boxes are locked here.
    ''' Nuevo unlocks them again through Limpiar, but Modificar leaves them locked, so an update
    ''' cannot change the employee or the currency.
    ''' </summary>
    Private Sub DeshabilitarBotones()
        Me.cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
        TextBox1.ReadOnly = True
        TextBox3.ReadOnly = True
        cmdforma.Enabled = False
        cmdcuenta.Enabled = False
    End Sub

    ''' <summary>
    ''' Loads the list lazily. The record-code list for the company is fetched only when CargarDatos
    ''' is set, and the flag is then cleared so that repeated navigation does not query again until
    ''' a save, cancel or delete sets it.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            dtCodigo.Rows.Clear()
            dtCodigo = SentLiquidacion.DsRecorrerCodigo(Principal.EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Resets the header, the line entry fields and all in-memory state to "no record". Tags are
    ''' set to 0, meaning no employee or currency is chosen. Both line tables are emptied, the grid
    ''' is unbound, and linea and estadoDetalle are reset to 0.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        Label2.Text = ""
        Label35.Text = ""
        Label36.Text = ""
        Label37.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox15.Text = ""
        TextBox16.Text = ""
        TextBox17.Text = ""
        TextBox3.Tag = 0
        TextBox3.Text = ""
        Label6.Text = ""
        TextBox4.Text = ""
        TextBox2.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda6.Text = ""
        TxtMoneda8.Text = ""
        TxtMoneda9.Text = ""
        TxtMoneda10.Text = ""
        Fecha1.ResetText()
        Fecha4.ResetText()
        Fecha5.ResetText()
        LimpiarDetalle()
        CodLiquidacionEmpleado = 0
        TextBox1.ReadOnly = False
        TextBox3.ReadOnly = False
        dtDetalle.Rows.Clear()
        dtEliminar.Rows.Clear()
        dgDetalle.DataSource = Nothing
        ' Mono's grid fails when the focus leaves it unbound: it takes no focus while it has no
        ' lines (bound again with lines, it is enabled again).
        dgDetalle.Enabled = False
        dgDetalle.TableStyles.Clear()


        linea = 0

        estadoDetalle = 0


        ' With no rows, CurrentRowIndex may not be a valid row, and UnSelect can throw. The
        ' failure is ignored because there is nothing to unselect.
        Try
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears only the fields used to enter one detail line. The header and the lines already in
    ''' dtDetalle are left as they are.
    ''' </summary>
    Private Sub LimpiarDetalle()
        TextBox7.Text = ""
        TextBox5.Text = ""
        Fecha2.ResetText()
        Fecha3.ResetText()
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda5.Text = ""
        TxtMoneda7.Text = ""
        TxtMoneda11.Text = ""
    End Sub

    ''' <summary>
    ''' One-time setup. It creates the list tables and the detail and removal tables, sets number
    ''' precision, and sets button fonts and tooltips. It has to run before Limpiar, which clears
    ''' the rows of dtDetalle and dtEliminar.
    ''' </summary>
    Private Sub Texto()

        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")

        Call MakeTableDetalle()
        Call MakeTableEliminar()

        Label9.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

        ' The quantity fields always use the quantity precision.
        TxtMoneda3.TxtMonedaDecimales = Principal.CANDECIMALESCANTIDAD
        TxtMoneda4.TxtMonedaDecimales = Principal.CANDECIMALESCANTIDAD

        ' The two rate fields show the amount precision only when the company's decimal flag is
        ' set. Otherwise they take whole numbers.
        If Principal.funcion.DecimalPrincipal(Principal.EmpCodigo) = True Then
            TxtMoneda1.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If

        Me.cmdNuevo.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        Me.cmdNuevo.ForeColor = Color.SteelBlue
        cmdModificar.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdModificar.ForeColor = Color.SteelBlue
        cmdGrabar.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdGrabar.ForeColor = Color.SteelBlue
        cmdCancelar.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdCancelar.ForeColor = Color.SteelBlue
        cmdEliminar.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdEliminar.ForeColor = Color.SteelBlue
        cmdPrimero.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdPrimero.ForeColor = Color.SteelBlue
        cmdAnterior.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdAnterior.ForeColor = Color.SteelBlue
        cmdSiguiente.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdSiguiente.ForeColor = Color.SteelBlue
        cmdUltimo.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdUltimo.ForeColor = Color.SteelBlue
        cmdBuscar.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdBuscar.ForeColor = Color.SteelBlue
        cmdImprimir.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdImprimir.ForeColor = Color.SteelBlue
        cmdcuenta.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdcuenta.ForeColor = Color.SteelBlue
        cmdforma.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        cmdforma.ForeColor = Color.SteelBlue

        Tool1.SetToolTip(Me.cmdNuevo, "Nuevo registro")
        Tool1.SetToolTip(cmdModificar, "Modifica un registro")
        Tool1.SetToolTip(cmdGrabar, "Graba el registro ingresado")
        Tool1.SetToolTip(cmdCancelar, "Cancela el registro actual")
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")

    End Sub
#End Region

#Region "Eventos"
    ''' <summary>
    ''' AsignarEventos runs before any field is filled. If Configuraciones throws, for example
    ''' because ElriVo.xml is missing, the list is not loaded and the toolbar is left as designed.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)

        Call Texto()
        Call Limpiar()
        Call Configuraciones()
        Call VerificarDatos()
        Call HabilitarBotones()

    End Sub

#End Region

#Region "Botones"
    '***Botones****
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Call Nuevo()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Call Modificar()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Call Grabar()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Call Cancelar()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Call Eliminar()
    End Sub

    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Call Primero()
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Call Anterior()
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Call Siguiente()
    End Sub

    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Call Ultimo()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Call Buscar()
    End Sub

#End Region

    ''' <summary>
    ''' Limpiar runs after DeshabilitarBotones, so its ReadOnly = False wins and a new record can
    ''' take an employee and a currency.
    ''' </summary>
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        MonedaPredeterminada()
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Only the caption changes here. Grabar and Cancelar read it to choose update behaviour.
    ''' </summary>
    Private Sub Modificar()
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
    End Sub

    ''' <summary>
    ''' Checks the header in a fixed order. At the first failure it shows a message, focuses that
    ''' field and exits, leaving the form in edit mode. When the checks pass, it inserts or updates
    ''' according to the cmdGrabar caption.
    ''' </summary>
    Private Sub Grabar()

        If TextBox1.Text = "" Then
            Mensaje("Ingrese un Empleado", WinPopup1)
            TextBox1.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", WinPopup1)
            Fecha1.Focus()
            Exit Sub
        End If
        If Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Salida", WinPopup1)
            Fecha4.Focus()
            Exit Sub
        End If
        If Fecha5.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Liquidación", WinPopup1)
            Fecha5.Focus()
            Exit Sub
        End If
        If TextBox3.Text.Trim = "" Then
            Mensaje("Ingrese una Moneda", WinPopup1)
            TextBox3.Focus()
            Exit Sub
        End If

        ' IsNumeric runs first so that CDec never sees empty or non-numeric text. The next test
        ' then rejects a rate of zero.
        If IsNumeric(TxtMoneda1.Text) = False Then
            Mensaje("Ingrese una cotización", WinPopup1)
            TxtMoneda1.Focus()
            Exit Sub
        End If
        If CDec(TxtMoneda1.Text) = "0" Then
            Mensaje("Ingrese una cotización", WinPopup1)
            TxtMoneda1.Focus()
            Exit Sub
        End If

        If IsNumeric(TxtMoneda2.Text) = False Then
            Mensaje("Ingrese una cotización", WinPopup1)
            TxtMoneda2.Focus()
            Exit Sub
        End If
        If CDec(TxtMoneda2.Text) = "0" Then
            Mensaje("Ingrese una cotización", WinPopup1)
            TxtMoneda2.Focus()
            Exit Sub
        End If

        ' A settlement needs at least one line. Instead of just failing, the form opens entry of a
        ' new line.
        If dtDetalle.Rows.Count = 0 Then
            Mensaje("Ingrese el detalle de Movimientos", WinPopup1)
            AgregarNuevoDetalle()
            Exit Sub
        End If

        If cmdGrabar.Text = "&Grabar" Then

            ' Insert sends the header fields, both line tables, the user, the company and SUELDO
            ' as one call. On failure the form stays in edit mode.
            If SentLiquidacion.Insertar(Val(TextBox1.Tag), Fecha1.FechaCadena, Fecha4.FechaCadena, Fecha5.FechaCadena, TextBox8.Text, TxtMoneda8.TxtMonedaBase, Label37.Text, TextBox16.Text, TextBox15.Text, TextBox17.Text, TextBox4.Text, TextBox2.Text, Val(TextBox3.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, TxtMoneda6.TxtMonedaBase, dtDetalle, dtEliminar, Principal.UsuCodigo, Principal.EmpCodigo, SUELDO) = True Then
                Mensaje("Registro guardado correctamente", WinPopup1)
            Else
                Mensaje("El registro no se ha guardado", WinPopup1)
                Exit Sub
            End If
        Else

            ' On update, looks up a type-7 closing process for this employee whose date range
            ' covers the settlement date in Fecha5. Single quotes in the date text are doubled
            ' before it goes into the condition.
            Dim CODCIERRE As Long = funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL", "'" & Replace(Fecha5.Text, "'", "''") & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE=7  AND P.CODEMPLEADO= " & TextBox1.Tag & "---", Fecha1.Text, Principal.EmpCodigo)
            'esto es para ver si esta en un cierre de sueldo o liquidacion final de acuerdo a la fecha de pago

            If CODCIERRE > 0 Then
                MsgBox("La Liquidación ya se Encuentra en un Cierre en Fecha:" & Fecha5.Text & " ", MsgBoxStyle.Information, "Recursos Humanos")
                TextBox1.Focus()
                Exit Sub
            End If

            ' These two checks look for accounting entry lines that reference the closing code,
            ' either as a salary closing or as a settlement closing.
            If funcion.Validar_Tabla_Sin_Empresa("CODCIERRESUELDO", "MOVIASIENTOMOVI", "CODCIERRESUELDO", CODCIERRE) > 0 Then
                MsgBox("Este periodo ya fue Integrado", MsgBoxStyle.Information, "Recursos Humanos")
                TextBox1.Focus()
                Exit Sub
            End If

            If funcion.Validar_Tabla_Sin_Empresa("CODCIERRESUELDOLIQ", "MOVIASIENTOMOVI", "CODCIERRESUELDOLIQ", CODCIERRE) > 0 Then
                MsgBox("Este periodo ya fue Integrado", MsgBoxStyle.Information, "Recursos Humanos")
                TextBox1.Focus()
                Exit Sub
            End If


            ' Update takes the same arguments as insert plus the settlement code from
            ' TextBox6.Tag.
            If SentLiquidacion.Modificar(Val(TextBox6.Tag), Val(TextBox1.Tag), Fecha1.FechaCadena, Fecha4.FechaCadena, Fecha5.FechaCadena, TextBox8.Text, TxtMoneda8.TxtMonedaBase, Label37.Text, TextBox16.Text, TextBox15.Text, TextBox17.Text, TextBox4.Text, TextBox2.Text, Val(TextBox3.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, TxtMoneda6.TxtMonedaBase, dtDetalle, dtEliminar, Principal.UsuCodigo, Principal.EmpCodigo, SUELDO) = True Then
                Mensaje("Registro Modificado", WinPopup1)
            Else
                Mensaje("Registro No se Modifico", WinPopup1)
                Exit Sub
            End If
        End If
        HabilitarBotones()
        Me.cmdNuevo.Focus()
        ' Setting CargarDatos here makes the next VerificarDatos, including the one in the insert
        ' branch below, fetch the list again.
        CargarDatos = True

        ' After an update the loaded record stays on screen, its saved lines read again (the
        ' save writes their movements anew, under new numbers) and no removal left pending. After
        ' an insert the form is cleared, the code list reloads and the view moves to its last row.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            dtEliminar.Rows.Clear()
            AsignarDataBindsBuscar()
        Else
            Call Limpiar()
            actualizaDetalle = False
            ' actualizaDetalle is held False only while the list reloads and is set back to True
            ' afterwards.
            VerificarDatos()
            actualizaDetalle = True
            ' CurrencyManager limits Position to the valid range, so with N rows this selects row
            ' N - 1, the last one.
            BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub

    Private Sub Cancelar()
        ' Answering No does nothing, and the form stays in edit mode with its data.
        If MsgBox("¿Desea cancelar la operación?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Liquidación Final") = MsgBoxResult.Yes Then
            Mensaje("Operación Cancelada", WinPopup1)
            HabilitarBotones()
            Me.cmdNuevo.Focus()
            CargarDatos = True
            ' Cancelling an edit keeps the loaded record (the one in TextBox6.Tag, even when it was
            ' found with Buscar), discards pending line removals and reloads its stored lines.
            ' Cancelling a new record clears the form and reloads the list.
            If Me.cmdGrabar.Text = "&Grabar Mod." Then
                cmdGrabar.Text = "&Grabar"
                ' Resets the line editing state that Limpiar would otherwise reset, because the
                ' update branch keeps the record loaded.
                linea = 0
                estadoDetalle = 0
                dtEliminar.Rows.Clear()
                AsignarDataBindsBuscar()
                Try
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                Catch ex As Exception

                End Try
            Else
                Call Limpiar()
                VerificarDatos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the same closing lookups as an update, but before asking for confirmation. Any hit
    ''' stops the delete. After a confirmed, successful delete, the form is cleared and the list
    ''' reloaded.
    ''' </summary>
    Private Sub Eliminar()
        Dim CODCIERRE As Long
        CODCIERRE = funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL", "'" & Replace(Fecha5.Text, "'", "''") & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE=7  AND P.CODEMPLEADO= " & TextBox1.Tag & "---", Fecha1.Text, Principal.EmpCodigo)

        'esto es para ver si esta en un cierre de sueldo o liquidacion final de acuerdo a la fecha de pago
        If funcion.Validar_Tabla_Sin_Empresa("CODCIERRESUELDO", "MOVIASIENTOMOVI", "CODCIERRESUELDO", CODCIERRE) > 0 Then
            MsgBox("Este periodo ya fue Integrado", MsgBoxStyle.Information, "Recursos Humanos")
            TextBox1.Focus()
            Exit Sub
        End If

        If funcion.Validar_Tabla_Sin_Empresa("CODCIERRESUELDOLIQ", "MOVIASIENTOMOVI", "CODCIERRESUELDOLIQ", CODCIERRE) > 0 Then
            MsgBox("Este periodo ya fue Integrado", MsgBoxStyle.Information, "Recursos Humanos")
            TextBox1.Focus()
            Exit Sub
        End If

        If CODCIERRE > 0 Then
            MsgBox("La Liquidación ya se Encuentra en  Cierre N° : " & CODCIERRE & "- en Fecha: " & Fecha5.Text & "", MsgBoxStyle.Information, "Recursos Humanos")
            TextBox1.Focus()
            Exit Sub
        End If

        If MsgBox("¿Está seguro de eliminar este registro? ", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Liquidación Final") = MsgBoxResult.Yes Then


            ' The settlement date, amount, currency, rates and lines go to the delete call along
            ' with the two codes.
            If SentLiquidacion.Eliminar(Val(TextBox6.Tag), Val(TextBox1.Tag), Fecha5.FechaCadena, TxtMoneda6.TxtMonedaBase, CStr(Val(TextBox3.Tag)), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, Principal.UsuCodigo, Principal.EmpCodigo) = True Then
                Call Limpiar()
                CargarDatos = True
                VerificarDatos()
                Mensaje("Registro Eliminado", WinPopup1)
            Else
                Mensaje("Registro no fue Eliminado", WinPopup1)
            End If
        Else
            ' When the delete is declined, the method exits early and focus stays where it was.
            Exit Sub
        End If
        Me.cmdNuevo.Focus()
    End Sub


    ''' <summary>
    ''' Each move calls VerificarDatos first, so a list flagged as stale is reloaded before the
    ''' position is set. The form then rebinds to the new row.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        With Me.BindingContext(dtCodigo)
            ' Position is clamped at 0, so on the first record Anterior stays where it is.
            .Position = .Position - 1
        End With
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        With Me.BindingContext(dtCodigo)
            ' Position is clamped at Count - 1, so on the last record Siguiente stays where it is.
            .Position = .Position + 1
        End With
        AsignarDataBinds()
    End Sub

#Region "Detalle"

    ''' <summary>
    ''' Adds the line entered in the detail fields to the current settlement through AgregarDetalle.
    ''' </summary>
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarDetalle()
    End Sub

    ''' <summary>
    ''' Removes a line from the settlement through EliminarDetalle.
    ''' </summary>
    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDetalle()
    End Sub

#End Region

End Class
