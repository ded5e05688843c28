' Maintains a per-company table of minimum wage periods, each with a start date, end date,
' currency and amount, through a browse-and-edit form. On load it clears the fields, sets captions
' and creates the two work tables, applies window state and gradient colours from the XML settings
' file beside the executable, and loads the list of record keys for the company. Navigation moves
' a binding position over that key list and, for each key, fetches the full record and copies it
' into the controls. New and Modify switch the buttons into edit mode, and the caption of
' cmdGrabar tells Grabar and Cancelar which of the two is in progress, while the CargarDatos flag
' marks when the key list must be fetched again.
Partial Public Class SalariosMinimos

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Data access object that carries the record reads, inserts, updates and deletes of this form.
    ''' </summary>
    Dim sentSalariosMinimos As New SentSalariosMinimos.SalariosMinimos
    ''' <summary>
    ''' True when the key list in dtCodigo is stale; VerificarDatos reloads it only then and resets
    ''' the flag, and saving, cancelling and deleting set it again. It starts True so the first load
    ''' fetches the list.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' One row per record key (CODSALARIO) of the company; its binding position decides which
    ''' record is current.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Holds the full row of the single record being shown, fetched again by key each time the
    ''' shown record changes.
    ''' </summary>
    Dim dtDescripcion As DataTable
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal places for the amount box, set by DecimalMoneda from the selected currency.
    ''' </summary>
    Dim canDecimales As Integer

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints at once so the background gradient uses the newly chosen colour.
        Me.Refresh()
        ' The colour names of the last change are kept.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Fills the whole client area with a diagonal gradient from the top-left picker colour to
        ' the bottom-right one instead of the plain back colour.
        Dim LGB As System.Drawing.Brush = Nothing
        ' The empty Catch drops any exception from creating or using the brush, for example for a
        ' zero-sized client area while minimised, so the background is then just left unfilled;
        ' the Finally disposes the brush either way.
        Try
            LGB = New System.Drawing.Drawing2D.LinearGradientBrush( _
              Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, _
              System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(LGB, Me.ClientRectangle)
        Catch
        Finally
            If Not LGB Is Nothing Then LGB.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' A repaint on every resize makes the gradient stretch over the new client rectangle.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly and applies the add entries under
    ''' configuration/Usuario whose key is built from this form's Name: for a form named
    ''' SalariosMinimos, key SalariosMinimos with value 1 maximises it (any other value gives
    ''' Normal), and keys SalariosMinimosColor1 and SalariosMinimosColor2 set the two gradient
    ''' colours. Every add element there needs a key attribute, and matching ones a value attribute,
    ''' or GetNamedItem returns Nothing and the loop fails.
    ''' </summary>
    Private Sub Configuraciones()
        Dim reader As System.Xml.XmlDocument
        Dim CurrentNode As System.Xml.XmlNode
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Location As String = assembly.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(Location)

        Dim fichero As New System.IO.FileInfo(directorio + "\ElriVo.xml")

        reader = New System.Xml.XmlDocument()
        ' With no resolver set, the document loads without fetching external resources such as a
        ' DTD.
        reader.XmlResolver = Nothing
        reader.Load(fichero.FullName)
        For Each CurrentNode In reader("configuration")("Usuario")

            If CurrentNode.Name = "add" Then
                If CurrentNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If CurrentNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If CurrentNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(CurrentNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If CurrentNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(CurrentNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes the current window state and picker colours back into the same entries that
    ''' Configuraciones reads, then saves the whole file. Only existing add elements are updated; a
    ''' key missing from the file is not created, so that setting is not stored.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim reader As System.Xml.XmlDocument
        Dim CurrentNode As System.Xml.XmlNode
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Location As String = assembly.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(Location)

        Dim fichero As New System.IO.FileInfo(directorio + "\ElriVo.xml")

        reader = New System.Xml.XmlDocument()
        reader.XmlResolver = Nothing
        reader.Load(fichero.FullName)
        For Each CurrentNode In reader("configuration")("Usuario")

            If CurrentNode.Name = "add" Then
                If CurrentNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimised form is stored as 0, so it reopens Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        CurrentNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        CurrentNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If CurrentNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    CurrentNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If CurrentNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    CurrentNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        reader.Save(fichero.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character 27 is Escape, which closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim b As Short
        b = Asc(e.KeyChar)
        If b = 27 Then Close()
    End Sub

    ''' <summary>
    ''' Browse state: navigation, search, report and the New, Modify and Delete actions are on,
    ''' while Save and Cancel are off.
    ''' </summary>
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
        cmdReporte.Enabled = True
    End Sub

    ''' <summary>
    ''' Edit state, the exact opposite of HabilitarBotones, so the user must finish with Save or
    ''' Cancel before moving to another record.
    ''' </summary>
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
        cmdReporte.Enabled = False
    End Sub

    ''' <summary>
    ''' Fetches the key list again only when CargarDatos is set, then shows the record at the
    ''' current binding position. Rows.Clear runs on the old table, so Texto must have created
    ''' dtCodigo before the first call.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            dtCodigo.Rows.Clear()
            dtCodigo = sentSalariosMinimos.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Empties the inputs and sets both Tags to 0; a Fecha1.Tag of 0 means no record is loaded,
    ''' which Eliminar and Cancelar test, and a TextBox1.Tag of 0 means no currency has been chosen.
    ''' </summary>
    Private Sub Limpiar()
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha1.Tag = 0
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TxtMoneda1.Text = ""
        Label4.Text = ""
    End Sub

    Private Sub Texto()
        ' Both work tables are created here, which is why _Load calls Texto before VerificarDatos.
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        Label1.Text = "Fecha desde"
        Label2.Text = "Fecha hasta"
        Label3.Text = "Moneda*"
        Label5.Text = "Importe"
        cmdNuevo.Text = "&Nuevo"
        cmdModificar.Text = "&Modificar"
        cmdGrabar.Text = "&Grabar"
        cmdCancelar.Text = "&Cancelar"
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"
        Tool1.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Tool1.SetToolTip(cmdModificar, "Modifica un registro")
        Tool1.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Tool1.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        ' Escape handling is hooked here rather than with Handles; Texto runs once per load, so
        ' the handler is added once.
        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Reads the DECIMALES column of the currency whose code is in TextBox1.Tag: 0 gives
    ''' whole-number amounts, any other value gives the shared CANDECIMALESIMPORTE places. With no
    ''' currency chosen the Tag is 0 and the lookup is made with code 0.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox1.Tag), EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        TxtMoneda1.TxtMonedaDecimales = canDecimales
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Le pasamos el formulario al procedimiento AsignarEventos que esta en el modulo Principal
        AsignarEventos(Me)
        ' The order matters: Limpiar sets the Tags to 0, Texto creates the tables that
        ' VerificarDatos clears, Configuraciones applies the saved window settings, and the
        ' buttons enter browse state before the first record is shown.
        Limpiar()
        Texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()

    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub

    Private Sub cmdPrimero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub

    Private Sub cmdUltimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub

    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infSalarioMinimo()
    End Sub

    ''' <summary>
    ''' Starts a new record in edit state, proposing a period from today to the same day one year
    ''' later; cmdGrabar keeps its plain caption, which Grabar reads as insert mode.
    ''' </summary>
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        Fecha1.Text = Now.ToShortDateString()
        Fecha2.Text = Now.Date.AddYears(1)
        Fecha1.Focus()

    End Sub

    ''' <summary>
    ''' Edits the shown record: the start date is locked so the record keeps it, and the changed
    ''' caption is the flag that Grabar and Cancelar test to tell an update from an insert.
    ''' </summary>
    Private Sub Modificar()
        Fecha1.Enabled = False
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        Fecha2.Focus()
    End Sub

    ''' <summary>
    ''' Checks the inputs in screen order and stops at the first failure, putting focus on the field
    ''' to correct while the form stays in edit state.
    ''' </summary>
    Private Sub Grabar()
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Exit Sub
        End If
        ' The duplicate start-date check runs only for inserts; an update keeps its start date
        ' because Modificar locks Fecha1.
        If cmdGrabar.Text = "&Grabar" Then
            If funcion.Validar_Tabla("CODSALARIO", "SALARIOSMINIMOS", "FECHADESDE", Fecha1.FechaCadena, EmpCodigo) <> 0 Then
                Mensaje("Ya existe un registro con esta fecha de vigencia")
                Fecha1.Focus()
                Exit Sub
            End If
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Exit Sub
        End If
        ' Rejects a period whose start is later than its end; equal dates pass.
        If Fecha1.FechaDate > Fecha2.FechaDate Then
            Mensaje("La fecha hasta debe ser menor")
            Fecha2.Focus()
            Exit Sub
        End If

        If TextBox1.Text.Trim() = "" Then
            Mensaje("Ingrese una Moneda")
            TextBox1.Focus()
            Exit Sub
        End If
        If TxtMoneda1.Text.Trim() = "" Then
            Mensaje("Ingrese un Importe")
            TxtMoneda1.Focus()
            Exit Sub
        End If
        If cmdGrabar.Text = "&Grabar" Then


            ' The insert sends the currency Tag as it is, while the update converts it with Val;
            ' the key for an update comes from Fecha1.Tag, filled when the record was shown or
            ' found by Buscar.
            If sentSalariosMinimos.Insertar(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox1.Tag, TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) = True Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                ' Leaving here keeps edit mode and the entered values so the save can be retried.
                Exit Sub
            End If
        Else
            If sentSalariosMinimos.Modificar(Val(Fecha1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, Val(TextBox1.Tag), TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) = True Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        Fecha1.Enabled = True
        HabilitarBotones()
        cmdNuevo.Focus()
        ' The key list is marked stale so the next reload picks up the saved row.
        CargarDatos = True
        ' After an update the caption is restored and the edited values stay on screen; after an
        ' insert the list is reloaded and its last row is shown.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            ' Moving the position after VerificarDatos needs a second AsignarDataBinds so the
            ' fields show the row at the new position.
            BindingContext.Item(dtCodigo).Position = BindingContext.Item(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub


    ''' <summary>
    ''' Leaves edit state without saving. For an update it fetches the record again by its key to
    ''' discard the typed changes; for an insert it clears the fields and, through VerificarDatos,
    ''' shows the record at the current position of the reloaded list.
    ''' </summary>
    Private Sub Cancelar()
        Fecha1.Enabled = True
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            If Val(Fecha1.Tag) <> 0 Then AsignarDataBindsBuscar(Val(Fecha1.Tag))
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the shown record only when Fecha1.Tag holds a key and the user answers Yes in the
    ''' confirmation dialog; the other field values are passed along with the key. After a deletion
    ''' the list is reloaded and the record at the current position is shown.
    ''' </summary>
    Private Sub Eliminar()
        If Val(Fecha1.Tag) <> 0 Then
            Dim confirmacion As New frmMensaje
            confirmacion.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            confirmacion.ShowDialog()
            If confirmacion.DialogResult = DialogResult.Yes Then
                If sentSalariosMinimos.Eliminar(Val(Fecha1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, Val(TextBox1.Tag), TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) = True Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
            ' The dialog is disposed whatever the answer, since a form shown with ShowDialog is
            ' not disposed when it closes.
            confirmacion.Dispose()
        End If
        cmdNuevo.Focus()
    End Sub

    ''' <summary>
    ''' Each move first reloads the key list if it is stale, then sets the binding position and
    ''' copies that row into the fields.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        BindingContext.Item(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        ' The currency manager keeps Position within the rows, so Anterior on the first row and
        ' Siguiente on the last leave the record unchanged.
        BindingContext.Item(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        BindingContext.Item(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        BindingContext.Item(dtCodigo).Position = BindingContext.Item(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' Opens the lookup over the salary periods joined with their currency, listing each as a start
    ''' and end range in dd/mm/yyyy form (style 103) with the amount rounded to the currency's
    ''' decimal count. A chosen key is stored in Fecha1.Tag before the record is loaded, because
    ''' AsignarDataBindsBuscar tests that Tag; a result of 0 means nothing was chosen and the fields
    ''' stay as they were.
    ''' </summary>
    Private Sub Buscar()
        MdBuscador.Buscar_Tabla("SALARIOSMINIMOS S INNER JOIN MONEDA M ON S.CODMONEDA = M.CODMONEDA", _
                                "CONVERT(VARCHAR(10), FECHADESDE, 103) +' - '+ CONVERT(VARCHAR(10), FECHAHASTA, 103)", "CODSALARIO", _
                                "CASE DECIMALES WHEN 0 THEN LTRIM(STR(IMPORTE, 18, 0)) ELSE LTRIM(STR(IMPORTE, 18, " & CANDECIMALESIMPORTE & ")) END", _
                                "Buscar Salario", "S.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
        If MdBuscador.Campo_clave_tablas <> 0 Then
            Fecha1.Tag = MdBuscador.Campo_clave_tablas
            AsignarDataBindsBuscar(MdBuscador.Campo_clave_tablas)
        End If
    End Sub

    ''' <summary>
    ''' Removes the bindings from the data fields so new ones can be added without duplicates; the
    ''' date controls are refreshed to redraw.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Fecha1.DataBindings.Clear()
        Fecha2.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        Label4.DataBindings.Clear()
        Fecha1.Refresh()
        Fecha2.Refresh()
    End Sub

    ''' <summary>
    ''' Shows the row at the current binding position. The Tag binding to dtCodigo reads that row's
    ''' CODSALARIO into Fecha1.Tag, which is then used to fetch the full record into dtDescripcion;
    ''' an empty list leaves the key 0 and the detail bindings are skipped. The bindings are cleared
    ''' again right after, so the controls keep the values they received but are no longer tied to
    ''' the tables. The amount is then shown again with the decimal count of the loaded currency, so
    ''' DecimalMoneda must come first.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        Fecha1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODSALARIO"))
        dtDescripcion.Rows.Clear()
        dtDescripcion = sentSalariosMinimos.DsRecorrerDescripcion(CLng(Val(Fecha1.Tag)))
        If Val(Fecha1.Tag) <> 0 Then
            Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHADESDE"))
            Fecha2.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAHASTA"))
            TextBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODMONEDA"))
            TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMONEDA"))
            Label4.DataBindings.Add(New Binding("Text", dtDescripcion, "DESMONEDA"))
            TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "IMPORTE"))
        End If
        LimpiarDatabinds()
        DecimalMoneda()
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
    End Sub

    ''' <summary>
    ''' Same as AsignarDataBinds but for a key given directly rather than a binding position, used
    ''' after a search and when cancelling an update. The guard reads Fecha1.Tag, not the parameter,
    ''' so callers set that Tag to the key first.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()
        dtDescripcion.Rows.Clear()

        dtDescripcion = sentSalariosMinimos.DsRecorrerDescripcion(parametro)
        If Val(Fecha1.Tag) <> 0 Then
            Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHADESDE"))
            Fecha2.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAHASTA"))
            TextBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODMONEDA"))
            TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMONEDA"))
            Label4.DataBindings.Add(New Binding("Text", dtDescripcion, "DESMONEDA"))
            TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "IMPORTE"))
        End If
        LimpiarDatabinds()
        DecimalMoneda()
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
    End Sub


    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles Fecha1.KeyPress
        ' Enter moves on to Fecha2; the control's own message is shown after each keystroke.
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 13 Then Fecha2.Focus()
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles Fecha2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 13 Then TextBox1.Focus()
        Mensaje(Fecha2.Mensaje)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles TextBox1.KeyPress

        ' Characters missing from StringCadena are dropped, so Enter only moves on when that
        ' string contains it. An asterisk (42) opens the currency lookup instead of being typed,
        ' and a chosen currency puts its code into the Tag, its number into the text and its name
        ' into Label4.
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then TxtMoneda1.Focus()

            If Keyascii = 42 Then
                MdBuscador.Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", _
                                              "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = MdBuscador.Campo_clave_tablas
                    TextBox1.Text = MdBuscador.Campo_numero_tablas
                    Label4.Text = MdBuscador.Campo_descripcion_tablas
                End If
                Keyascii = 0
            End If
        End If
        ' A code of 0 marks the key as consumed, and setting Handled keeps it out of the box.
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            ' Enter goes to Save while editing and to New while browsing, since only one of the
            ' two is enabled at a time.
            If Keyascii = 13 Then
                If cmdGrabar.Enabled = True Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If

            End If
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub


    ''' <summary>
    ''' Up and Down move through the four fields as a ring: Fecha1, Fecha2, TextBox1, TxtMoneda1 and
    ''' back to Fecha1. Handled stops the control from also acting on the arrow.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Once the typed currency number is accepted, its code and name are checked against MONEDA and
    ''' any message is shown; then the amount's decimal places follow the new currency.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles TextBox1.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox1, Label4, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo, 0))
        DecimalMoneda()
    End Sub

    ''' <summary>
    ''' Shows the date control's own message when focus leaves it.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' Opens the report in a separate maximised viewer without the group tree, filled with the data
    ''' that informe.infSalarioMinimo returns. Ver and reporte are not locals, so each call replaces
    ''' what they held before.
    ''' </summary>
    Private Sub infSalarioMinimo()
        Ver = New VerInformes
        reporte = New Reportes.infSalarioMinimo()
        reporte.SetDataSource(informe.infSalarioMinimo())
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

End Class
