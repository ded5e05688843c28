' A Windows Forms screen for browsing and editing records of the SUCURSAL table for the company in
' EmpCodigo, with zone, locality and district values chosen from combo boxes. A list of record
' keys in dtCodigo is the browsing cursor through the form's BindingContext. For the key under the
' cursor, AsignarDataBinds loads that record into dtDescripcion, copies its columns into the
' controls through temporary bindings and then removes them, so the controls hold plain values and
' TextBox1.Tag holds the current key. The buttons switch between a browse state and an edit state,
' and the caption of cmdGrabar tells Grabar whether to insert or update. Window state and gradient
' colours are read from an XML file beside the executable on load and written back on closing.
Imports System.Reflection
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports System.ComponentModel
Imports SentSucursal.Sucursal
Imports Funcion.Funcion
Imports BD.AccesoDatos
Imports BD.MotorBDConexion
Imports VelneLin.Auditoria
Public Class Sucursal
    Inherits System.Windows.Forms.Form

#Region " Variable "
    ''' <summary>
    ''' Record reads, inserts, updates, deletes and the three combo lists all go through this
    ''' object.
    ''' </summary>
    Dim SentSucursal As New SentSucursal.Sucursal
    ''' <summary>
    ''' Starts True so the first VerificarDatos loads the key list. It is set back to True after
    ''' each save, cancel or delete so the list is fetched again at the next navigation.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Key list returned by DsRecorrerCodigo. Only its CODSUCURSAL column is read, and the position
    ''' of its CurrencyManager in the form's BindingContext marks the current record.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Detail of one record, fetched by DsRecorrerDescripcion for a single key and replaced on
    ''' every display.
    ''' </summary>
    Dim dtDescripcion As DataTable
    ''' <summary>
    ''' Data sources of the three combo boxes, replaced each time Limpiar reloads them.
    ''' </summary>
    Dim dtZona As DataTable
    Dim dtLocalidad As New DataTable
    Dim dtDistrito As New DataTable
    ''' <summary>
    ''' Report order passed to informe.infSucursal: 1 after the user answers "2" to the right-click
    ''' prompt on cmdReporte, otherwise 0. Grabar declares a local of the same name, so saving
    ''' leaves this field as it is.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Colour names recorded on each colour change; they stay Nothing
    ''' until a ColorChanged event fires.
    ''' </summary>
    Dim Color1, Color2 As String

#End Region

#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints with the new gradient. The names of the last change are kept.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' in place of the default background. A minimized window has a 0 × 0 client rectangle, for
    ''' which the LinearGradientBrush constructor throws; any such exception is dropped, and Finally
    ''' disposes the brush only if it was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim LinearBrush As Drawing.Brush
        Try
            LinearBrush = New Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(LinearBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not LinearBrush Is Nothing Then LinearBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the whole form on each resize, because the gradient is computed from the full
    ''' client rectangle and must be redrawn at the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads the add entries under configuration/Usuario in the XML file next to the executable. An
    ''' entry whose key equals the form's Name sets the window state ("1" maximized, anything else
    ''' normal). Keys Name &amp; "Color1" and Name &amp; "Color2" set the two gradient colours
    ''' through ColorDesdeNombre. Other keys are ignored. A missing file or a missing element raises
    ''' an exception that propagates to _Load.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Ejecutable As Assembly = Assembly.GetExecutingAssembly
        Dim Ruta As String = Ejecutable.Location()
        Dim strDirectorio As String  'Carpeta del archivo XML de configuración.
        Dim info As FileInfo      'Información del archivo.
        strDirectorio = Path.GetDirectoryName(Ruta)
        info = New FileInfo(strDirectorio & "\ElriVo.xml")
        Dim xmlUsuarios As XmlDocument = New XmlDocument
        xmlUsuarios.Load(info.FullName)
        Dim xmlNode As XmlNode
        ' The ! operator uses XmlNode's default Item property, so this walks the children of the
        ' first Usuario element inside the first configuration element.
        For Each xmlNode In xmlUsuarios!configuration!Usuario
            If xmlNode.Name = "add" Then
                ' Every add node needs both key and value attributes; GetNamedItem returns Nothing
                ' for a missing one, and reading Value then throws.
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If xmlNode.Attributes.GetNamedItem("value").Value = "1" Then Me.WindowState = Windows.Forms.FormWindowState.Maximized Else Me.WindowState = Windows.Forms.FormWindowState.Normal
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reverses Configuraciones on closing. It writes "1" or "0" for the maximized state and the
    ''' current colour names into the matching entries. Only entries that already exist are updated
    ''' and none is added, so a form with no entries in the file keeps no settings.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Ejecutable As Assembly = Assembly.GetExecutingAssembly
        Dim Ruta As String = Ejecutable.Location()
        Dim strDirectorio As String  'Carpeta del archivo XML de configuración.
        Dim info As FileInfo      'Información del archivo.
        strDirectorio = Path.GetDirectoryName(Ruta)
        info = New FileInfo(strDirectorio & "\ElriVo.xml")
        Dim xmlUsuarios As XmlDocument = New XmlDocument
        xmlUsuarios.Load(info.FullName)
        Dim xmlNode As XmlNode
        For Each xmlNode In xmlUsuarios!configuration!Usuario
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = Windows.Forms.FormWindowState.Maximized Then xmlNode.Attributes.GetNamedItem("value").Value = "1" Else xmlNode.Attributes.GetNamedItem("value").Value = "0"
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then xmlNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then xmlNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
            End If
        Next
        ' Save rewrites the whole file, and entries for other keys are kept as they were loaded.
        xmlUsuarios.Save(info.FullName)

    End Sub

    ''' <summary>
    ''' Hooked to the form's KeyPress in Texto; character code 27 (Esc) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim nKeyAscii As Short = Asc(e.KeyChar)

        If nKeyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Browse state: every button except Grabar and Cancelar is enabled.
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
    ''' Edit state: only Grabar and Cancelar stay enabled, so navigation, search and delete cannot
    ''' replace the values being typed until the edit ends.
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
    ''' Reloads the key list only when CargarDatos is set, then shows a record and clears the flag.
    ''' The new DataTable gets a fresh CurrencyManager from the BindingContext, and its position
    ''' starts at 0. After a reload the first key is shown unless the caller moves the position
    ''' afterwards, as Grabar does.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            dtCodigo.Rows.Clear()
            dtCodigo = SentSucursal.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Puts the form in the no-record state. A TextBox1.Tag of 0 is the marker that Eliminar and
    ''' Cancelar check before they use a key, and the checked first radio button means type 0.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox3.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        RadioButton1.Checked = True
        RadioButton2.Checked = False
        ' The combos are reloaded from the database on every clear. An empty list is left with no
        ' selection, and a load error is shown to the user.
        Try
            CargarZona()
            ' Each combo starts on its first item when the list has any, so a new record begins
            ' with a value chosen.
            If FlatComboBox1.Items.Count > 0 Then FlatComboBox1.SelectedIndex = 0
            CargarLocalidad()
            If FlatComboBox2.Items.Count > 0 Then FlatComboBox2.SelectedIndex = 0
            CargarDistrito()
            If FlatComboBox3.Items.Count > 0 Then FlatComboBox3.SelectedIndex = 0
        Catch ex As Exception
            Mensaje(ex.Message)

        End Try
        
    End Sub

    ''' <summary>
    ''' Creates the DataTables before anything else uses them, sets captions and tooltips, and hooks
    ''' Salir to the form's KeyPress. _Load calls it first because Limpiar and VerificarDatos clear
    ''' these tables.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        dtZona = New DataTable("ZONA")
        dtLocalidad = New DataTable("LOCALIDAD")
        dtDistrito = New DataTable("DISTRITO")
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Zona"
        Label4.Text = "Direccion"
        Label5.Text = "Telefono"
        Label6.Text = "Nº Patronal MJT"
        Label7.Text = "Nº Patronal IPS"
        Label8.Text = "Localidad Patronal*"
        Label9.Text = "Distrito Patronal*"
        Label10.Text = "Código de Actividad"
        Label11.Text = "Código de Dpto."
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
        AddHandler KeyPress, AddressOf Salir 'Cerrar la ventana
    End Sub

    ''' <summary>
    ''' The order matters. Texto creates the tables, and Limpiar fills the combos so records shown
    ''' later can select their values. The saved window settings are then applied. Last,
    ''' VerificarDatos loads the key list and shows the first record, because CargarDatos starts
    ''' True.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Texto()
        Limpiar()
        AsignarEventos(Me)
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
        infSucursal()
    End Sub

    ''' <summary>
    ''' Starts an insert. The cleared form and the unchanged "&amp;Grabar" caption make Grabar call
    ''' Insertar.
    ''' </summary>
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Starts an update of the shown record. The code box is locked and TextBox1.Tag keeps the key.
    ''' The caption "&amp;Grabar Mod." makes Grabar call Modificar and makes Cancelar reload the
    ''' record.
    ''' </summary>
    Private Sub Modificar()
        TextBox1.ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        TextBox2.Focus()
    End Sub

    ''' <summary>
    ''' Saves in the mode chosen by cmdGrabar's caption after checking that code and description are
    ''' not blank; text of spaces only counts as blank. A failed insert or update shows a message
    ''' and leaves the edit state on, so the user can retry or cancel. On success the browse state
    ''' returns and the key list is marked for reload. After an update the typed values stay on
    ''' screen; after an insert the list is reloaded and its last row is shown.
    ''' </summary>
    Private Sub Grabar()
        If TextBox1.Text.Trim = "" Then Mensaje("Ingrese un código") : TextBox1.Focus() : Exit Sub
        If TextBox2.Text.Trim = "" Then Mensaje("Ingrese una Descripción") : TextBox2.Focus() : Exit Sub
        Dim tipo As Integer = 0
        ' The type is 1 when the second radio button is checked, else 0. The display routines map
        ' a stored TIPO of 0 back to the first button and any other value to the second.
        If RadioButton2.Checked = True Then tipo = 1
        If cmdGrabar.Text = "&Grabar" Then
            If SentSucursal.Insertar(TextBox1.Text, TextBox2.Text, FlatComboBox1.SelectedValue, TextBox4.Text, TextBox5.Text, TextBox3.Text, TextBox6.Text, tipo, FlatComboBox2.SelectedValue, FlatComboBox3.SelectedValue, TextBox7.Text, TextBox8.Text, UsuCodigo, EmpCodigo) = True Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        Else
            ' In this single-line If, both Mensaje and Exit Sub belong to the Else part, so only a
            ' failed update leaves the method here.
            If SentSucursal.Modificar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, FlatComboBox1.SelectedValue, TextBox4.Text, TextBox5.Text, TextBox3.Text, TextBox6.Text, tipo, FlatComboBox2.SelectedValue, FlatComboBox3.SelectedValue, TextBox7.Text, TextBox8.Text, UsuCodigo, EmpCodigo) = True Then Mensaje("Registro Modificado") Else Mensaje("Registro No se Modifico") : Exit Sub
        End If
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' The caption still holds the mode at this point, because it is reset only after a
        ' successful save.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            ' The reload left the cursor at 0. Count - 1 moves it to the last key in the order
            ' DsRecorrerCodigo returns.
            Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub

    Private Sub Cancelar()
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        ' After a cancelled modification the record is shown again as it is stored.
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            ' A Tag of 0 means no record was on screen, so nothing is reloaded and the typed
            ' values stay.
            If Val(TextBox1.Tag) <> 0 Then AsignarDataBindsBuscar(Val(TextBox1.Tag))
        Else
            ' A cancelled insert clears the form. VerificarDatos then reloads the list and shows
            ' its first record.
            Limpiar()
            VerificarDatos()
        End If
    End Sub

    ''' <summary>
    ''' Deletes only when a record is shown (Tag not 0) and the user answers Yes in frmMensaje. The
    ''' code, description, user and company are passed to SentSucursal.Eliminar along with the key.
    ''' On success the form is cleared and the reloaded list shows its first record. On failure the
    ''' record stays on screen.
    ''' </summary>
    Private Sub Eliminar()
        If Val(TextBox1.Tag) <> 0 Then
            Dim ventana As New frmMensaje
            ventana.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            ventana.ShowDialog()
            If ventana.DialogResult() = Windows.Forms.DialogResult.Yes Then
                If SentSucursal.Eliminar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo) Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
            ' Disposed after either answer, because a form shown with ShowDialog is not disposed
            ' when it closes.
            ventana.Dispose()
        End If
        cmdNuevo.Focus()
    End Sub

    ''' <summary>
    ''' Each navigation method first reloads the list if needed, then sets the CurrencyManager
    ''' position and shows that key. The manager clamps the position to the valid range. With 3
    ''' rows, for example, position 2 + 1 stays 2, and position 0 - 1 stays 0.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' After an update or a cancel, CargarDatos is True, so this reload restarts the cursor at 0
    ''' and the move shows the second row, not the one after the edited record.
    ''' </summary>
    Private Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' Opens the MdBuscador lookup over SUCURSAL joined with ZONA. A Campo_clave_tablas of 0 is
    ''' treated as nothing chosen. Otherwise that key becomes TextBox1.Tag and its record is shown.
    ''' The cursor in dtCodigo is not moved, so the next navigation continues from the row that was
    ''' current before the search.
    ''' </summary>
    Private Sub Buscar()
        MdBuscador.Buscar_Tabla("SUCURSAL S LEFT OUTER JOIN ZONA Z ON S.CODZONA = Z.CODZONA", "S.DESSUCURSAL", "S.CODSUCURSAL", "S.NUMSUCURSAL", "Buscar Sucursal", "S.CODEMPRESA = ", "", "", "ISNULL(RTRIM(Z.DESZONA),' ')", "Zona", "", "", "", "", "", "", "")
        If MdBuscador.Campo_clave_tablas <> 0 Then
            TextBox1.Tag = MdBuscador.Campo_clave_tablas
            AsignarDataBindsBuscar(MdBuscador.Campo_clave_tablas)
        End If
    End Sub

    ''' <summary>
    ''' Removes every binding the display routines add, including any on the form itself.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox6.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        FlatComboBox1.DataBindings.Clear()
        FlatComboBox2.DataBindings.Clear()
        FlatComboBox3.DataBindings.Clear()
        RadioButton1.DataBindings.Clear()
        RadioButton2.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Shows the record under the cursor. The Tag binding reads CODSUCURSAL from dtCodigo, and the
    ''' key is read right after the binding is added, so each binding must fill its property as soon
    ''' as it is added. The detail for that key is then fetched and its row copied into the
    ''' controls. All bindings are removed at the end, so later edits in the controls never write
    ''' back into either table.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODSUCURSAL"))
        dtDescripcion.Rows.Clear()
        dtDescripcion = SentSucursal.DsRecorrerDescripcion(Val(TextBox1.Tag))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
        TextBox4.DataBindings.Add(New Binding("Text", dtDescripcion, "DIRECCION"))
        TextBox5.DataBindings.Add(New Binding("Text", dtDescripcion, "TELEFONO"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "PATRONAL"))
        TextBox6.DataBindings.Add(New Binding("Text", dtDescripcion, "PATRONALIPS"))
        TextBox7.DataBindings.Add(New Binding("Text", dtDescripcion, "CODIGOACTIVIDAD"))
        TextBox8.DataBindings.Add(New Binding("Text", dtDescripcion, "CODIGODPTO"))
        FlatComboBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODZONA"))
        FlatComboBox2.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODLOCALIDAD"))
        FlatComboBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODDISTRITO"))
        ' A code of 0 leaves the combo without a selection. Otherwise the item whose CODIGO equals
        ' the code is selected; for example, CODZONA 5 selects the entry with CODIGO 5.
        If Val(FlatComboBox1.Tag) <> 0 Then FlatComboBox1.SelectedValue = Val(FlatComboBox1.Tag) Else FlatComboBox1.SelectedIndex = -1
        If Val(FlatComboBox2.Tag) <> 0 Then FlatComboBox2.SelectedValue = Val(FlatComboBox2.Tag) Else FlatComboBox2.SelectedIndex = -1
        If Val(FlatComboBox3.Tag) <> 0 Then FlatComboBox3.SelectedValue = Val(FlatComboBox3.Tag) Else FlatComboBox3.SelectedIndex = -1
        RadioButton1.DataBindings.Add(New Binding("Tag", dtDescripcion, "TIPO"))
        ' A TIPO of 0 checks the first radio button; any other value checks the second.
        If Val(RadioButton1.Tag) = 0 Then RadioButton1.Checked = True : RadioButton2.Checked = False Else RadioButton1.Checked = False : RadioButton2.Checked = True
        LimpiarDatabinds()
    End Sub
  
    ''' <summary>
    ''' Same copy as AsignarDataBinds, but for a key given by the caller, without touching dtCodigo
    ''' or TextBox1.Tag. Buscar sets the Tag before calling, and Cancelar already holds it.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()
        dtDescripcion.Clear()
        dtDescripcion = SentSucursal.DsRecorrerDescripcion(parametro)
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
        TextBox4.DataBindings.Add(New Binding("Text", dtDescripcion, "DIRECCION"))
        TextBox5.DataBindings.Add(New Binding("Text", dtDescripcion, "TELEFONO"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "PATRONAL"))
        TextBox6.DataBindings.Add(New Binding("Text", dtDescripcion, "PATRONALIPS"))
        TextBox7.DataBindings.Add(New Binding("Text", dtDescripcion, "CODIGOACTIVIDAD"))
        TextBox8.DataBindings.Add(New Binding("Text", dtDescripcion, "CODIGODPTO"))
        FlatComboBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODZONA"))
        FlatComboBox2.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODLOCALIDAD"))
        FlatComboBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODDISTRITO"))
        If Val(FlatComboBox1.Tag) <> 0 Then FlatComboBox1.SelectedValue = Val(FlatComboBox1.Tag) Else FlatComboBox1.SelectedIndex = -1
        If Val(FlatComboBox2.Tag) <> 0 Then FlatComboBox2.SelectedValue = Val(FlatComboBox2.Tag) Else FlatComboBox2.SelectedIndex = -1
        If Val(FlatComboBox3.Tag) <> 0 Then FlatComboBox3.SelectedValue = Val(FlatComboBox3.Tag) Else FlatComboBox3.SelectedIndex = -1
        RadioButton1.DataBindings.Add(New Binding("Tag", dtDescripcion, "TIPO"))
        If Val(RadioButton1.Tag) = 0 Then RadioButton1.Checked = True : RadioButton2.Checked = False Else RadioButton1.Checked = False : RadioButton2.Checked = True
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Each field's KeyPress drops any character not found in StringCadena by setting Handled. On
    ''' Enter (13) it moves focus to the next field: TextBox1, TextBox2, FlatComboBox1, TextBox4,
    ''' TextBox5, TextBox3, TextBox6, FlatComboBox2, FlatComboBox3, TextBox7, TextBox8, then
    ''' cmdGrabar. The filter runs first, so Enter advances, and Backspace deletes, only if
    ''' StringCadena contains them.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                TextBox2.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                FlatComboBox1.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The same filter applies to the combos, so characters outside StringCadena never reach the
    ''' combo text.
    ''' </summary>
    Private Sub FlatComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                TextBox4.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                TextBox5.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                TextBox3.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                TextBox6.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                FlatComboBox2.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub
    Private Sub FlatComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox2.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                FlatComboBox3.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    Private Sub FlatComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox3.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                TextBox7.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                TextBox8.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The last field sends Enter to cmdGrabar. Once that button has focus, another Enter presses
    ''' it.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim nKeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nKeyAscii)) = 0 Then
            nKeyAscii = 0
        Else
            If nKeyAscii = 13 Then
                cmdGrabar.Focus()
            End If
        End If
        If (nKeyAscii = 0) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down move along the same chain as Enter, and Handled marks the key as consumed.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                FlatComboBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub FlatComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                FlatComboBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                FlatComboBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Flatcombobox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                FlatComboBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Flatcombobox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                FlatComboBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                FlatComboBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down from TextBox8 wraps to TextBox1, and Up from TextBox1 wraps to TextBox8, so the arrows
    ''' stay among the fields and never reach the buttons, unlike Enter.
    ''' </summary>
    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Runs each time TextBox1 passes validation on leaving it, in browse or edit state. It passes
    ''' whatever funcion.crear_validated_codigo returns to Mensaje, after giving it cmdGrabar, both
    ''' boxes, the table and column names and the company.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.crear_validated_codigo(cmdGrabar, TextBox1, TextBox2, "CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Fills the report with the data informe.infSucursal returns for the order in the field tipo.
    ''' A new maximized viewer opens on each click, without blocking this form.
    ''' </summary>
    Private Sub infSucursal()
        Ver = New VerInformes
        reporte = New Reportes.infSucursal
        reporte.SetDataSource(informe.infSucursal(tipo))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' A right click on the report button asks for the order. "2" sets tipo to 1, and any other
    ''' answer, including the empty string from Cancel, sets 0. A right click does not raise Click,
    ''' so the report still needs a left click.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim ordenn As String = InputBox("Ingrese el orden del reporte" & vbCrLf & "1 Orden Alfabético" & vbCrLf & "2 Orden Numerico")
            If ordenn = "2" Then tipo = 1 Else tipo = 0
        End If
    End Sub
    ''' <summary>
    ''' Each loader empties the combo's previous table, fetches a new one for the company and binds
    ''' it with CODIGO as the value and DESCRIPCION as the text. Clearing the old rows first also
    ''' empties the combo that is still bound to them.
    ''' </summary>
    Private Sub CargarZona()
        If (dtZona.Rows.Count > 0) Then dtZona.Rows.Clear()
        dtZona = SentSucursal.Zona(EmpCodigo, 0)
        FlatComboBox1.DataSource = dtZona
        FlatComboBox1.ValueMember = "CODIGO"
        FlatComboBox1.DisplayMember = "DESCRIPCION"
    End Sub
    ''' <summary>
    ''' Locality list, bound the same way; its CODIGO values are matched against a record's
    ''' CODLOCALIDAD.
    ''' </summary>
    Private Sub CargarLocalidad()
        If (dtLocalidad.Rows.Count > 0) Then dtLocalidad.Rows.Clear()
        dtLocalidad = SentSucursal.Zona1(EmpCodigo)
        FlatComboBox2.DataSource = dtLocalidad
        FlatComboBox2.ValueMember = "CODIGO"
        FlatComboBox2.DisplayMember = "DESCRIPCION"
    End Sub
    ''' <summary>
    ''' District list, bound the same way; its CODIGO values are matched against a record's
    ''' CODDISTRITO.
    ''' </summary>
    Private Sub CargarDistrito()
        If (dtDistrito.Rows.Count > 0) Then dtDistrito.Rows.Clear()
        dtDistrito = SentSucursal.Zona2(EmpCodigo)
        FlatComboBox3.DataSource = dtDistrito
        FlatComboBox3.ValueMember = "CODIGO"
        FlatComboBox3.DisplayMember = "DESCRIPCION"
    End Sub
    Private Sub FlatComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlatComboBox3.SelectedIndexChanged

    End Sub
    Private Sub FlatComboBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlatComboBox3.TextChanged

    End Sub
    Private Sub FlatComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlatComboBox1.SelectedIndexChanged

    End Sub
End Class
