' Maintains the zone records of a company. It walks a list of zone keys, shows the detail of each
' zone, and lets the user create, edit, delete, search and print zones. The CargarDatos flag makes
' the next navigation reload the key list after a save, cancel or delete. Each record is copied
' into the controls by binding them to a detail table and then removing the bindings. On load,
' window state and gradient colours come from an XML file beside the assembly, and on closing they
' are written back.
Option Strict Off
Option Explicit On
Imports WinPopup
Imports vbWindowsUI
Imports SentZona
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports LaMarvin.Windows.Forms
Imports System.Drawing
''' <summary>
''' The form paints its own diagonal gradient background and repaints on resize, so the gradient
''' always spans the current client area.
''' </summary>
Public Class Zona
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' This is the data-access object for zones; every insert, update, delete and lookup on this
    ''' form goes through it.
    ''' </summary>
    Private SentZona As New SentZona.Zona
    ''' <summary>
    ''' When True, the next call to VerificarDatos reloads dtCodigo. It starts True so the first
    ''' navigation after load fills the list.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    Dim funcion As New Funcion.Funcion
    ''' <summary>
    ''' This is the list of zone keys (CODZONA) that the navigation buttons move through via the
    ''' form's BindingContext.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Holds the detail rows of the single zone being shown, fetched again by key each time a
    ''' record is displayed.
    ''' </summary>
    Dim dtDescripcion As DataTable
    ''' <summary>
    ''' This is the data source of FlatComboBox1; its CODIGO column is matched against a zone's
    ''' CODCIUDAD.
    ''' </summary>
    Dim dtCargarCiudad As DataTable
    ''' <summary>
    ''' Sort choice for the report: 1 when the user answers "2" (numeric order) on right-clicking
    ''' cmdReporte, otherwise 0.
    ''' </summary>
    Dim tipo As Integer
    Dim Color1 As String
    Dim Color2 As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' The names of the last change are kept.
        Me.Refresh()
        ' Color.Name gives a known colour's name, or the hexadecimal ARGB text of a custom colour.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As Brush
        Try
            ' The brush goes from TopLeftColor to BottomRightColor along the diagonal, so a colour
            ' change only shows after Refresh, as ColorChanged does.
            br = New LinearGradientBrush(Me.ClientRectangle, _
                TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' The Finally releases the brush even when filling fails; the empty Catch discards any
            ' painting error, so the background is simply left unpainted.
            If Not br Is Nothing Then
                br.Dispose()
            End If
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A gradient painted for the old size would otherwise stay stretched wrong, so the whole
        ' form is redrawn.
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads the settings file under configuration/Usuario. Among its add elements, key equal to
    ''' the form Name sets the window state ("1" maximizes, any other value leaves it normal), and
    ''' Name plus "Color1" or "Color2" sets the two gradient colours.
    ''' </summary>
    Private Sub Configuraciones()
        Dim a As Assembly = Assembly.GetExecutingAssembly()
        Dim ubicacion As String = a.Location
        Dim directorio As String = Path.GetDirectoryName(ubicacion)
        Dim f As FileInfo = New FileInfo(directorio + "\ElriVo.xml")
        Dim Documento As XmlDocument = New XmlDocument
        Dim xmlelemd As XmlNode
        ' With no resolver, the settings file cannot pull in external resources while loading.
        Documento.XmlResolver = Nothing
        Documento.Load(f.FullName)
        For Each xmlelemd In Documento("configuration")("Usuario")
            If xmlelemd.Name = "add" Then

                If xmlelemd.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then

                    If xmlelemd.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If xmlelemd.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' A name that is not a known colour is read by ColorDesdeNombre as the
                    ' hexadecimal ARGB value of a custom colour.
                    TopLeftColor.Color = ColorDesdeNombre(xmlelemd.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xmlelemd.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(xmlelemd.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones: it rewrites only add entries whose keys already exist for this form
    ''' and then saves the whole file. A key missing from the file is not created, so that setting
    ''' is not persisted.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim a As Assembly = Assembly.GetExecutingAssembly()
        Dim ubicacion As String = a.Location
        Dim directorio As String = Path.GetDirectoryName(ubicacion)
        Dim f As FileInfo = New FileInfo(directorio + "\ElriVo.xml")
        Dim Documento As XmlDocument = New XmlDocument
        Dim xmlelemd As XmlNode
        Documento.XmlResolver = Nothing
        Documento.Load(f.FullName)
        For Each xmlelemd In Documento("configuration")("Usuario")
            If xmlelemd.Name = "add" Then
                If xmlelemd.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        xmlelemd.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xmlelemd.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xmlelemd.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' Color.Name yields either a known name or a hex ARGB string, both of which
                    ' ColorDesdeNombre accepts on the next load.
                    xmlelemd.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If xmlelemd.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    xmlelemd.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        Documento.Save(f.FullName)
    End Sub
    ''' <summary>
    ''' The Escape key press has character code 27, the same value as Keys.Escape, so the comparison
    ''' closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim codigo As Short
        codigo = Asc(e.KeyChar)
        If codigo = System.Windows.Forms.Keys.Escape Then Me.Close()
    End Sub
    ''' <summary>
    ''' Browse mode: everything but Grabar and Cancelar is enabled. DeshabilitarBotones is the exact
    ''' opposite, so that only one mode is active at a time.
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
    ''' Reloads the key list only when CargarDatos is set, then shows the record at the current
    ''' position and clears the flag. Later navigation reuses the loaded list until a save, cancel
    ''' or delete sets the flag again.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            ' Clearing the old table's rows before replacing it empties whatever the previous
            ' BindingContext entry still points to.
            dtCodigo.Rows.Clear()
            dtCodigo = SentZona.DsRecorrerCodigo(EmpCodigo)
            Call AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' A Tag of 0 means no zone or branch is loaded; Eliminar and Cancelar test TextBox1.Tag
    ''' against 0 before acting on a record.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox3.Tag = 0
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        Label6.Text = ""

        ' Rebinding the city list and selecting its first item throws when the list is empty; the
        ' Catch then leaves the combo as it is.
        Try
            CargarCiudad()
            FlatComboBox1.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Besides captions, this creates the three tables that VerificarDatos, AsignarDataBinds and
    ''' CargarCiudad clear or count. It must therefore run before any of them.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        dtCargarCiudad = New DataTable("CIUDAD")
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Ciudad"
        Label4.Text = "Sucursal*"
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
        'Se asigna los botones del tool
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
        ' The Escape handler is attached here rather than with a Handles clause, so it exists only
        ' after Texto has run.
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: tables first, then the empty record with the city list loaded, then saved
    ''' settings, browse mode, and finally the first load of the zone list.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Texto()
        Call Limpiar()
        AsignarEventos(Me)
        Call Configuraciones()
        Call HabilitarBotones()
        Call VerificarDatos()
    End Sub
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
    ''' <summary>
    ''' Enters insert mode on an empty record. The Grabar caption stays "&amp;Grabar", which is how
    ''' Grabar knows to insert.
    ''' </summary>
    Private Sub Nuevo()
        DeshabilitarBotones()
        Call Limpiar()
        CheckBox2.Checked = False
        TextBox1.Focus()
    End Sub
    Private Sub Modificar()
        ' The code becomes read-only because an update keeps the zone identified by TextBox1.Tag;
        ' only the other fields change.
        TextBox1.ReadOnly = True
        DeshabilitarBotones()
        ' This caption is what switches Grabar and Cancelar into update mode.
        cmdGrabar.Text = "&Grabar Mod."
        TextBox2.Focus()
    End Sub
    Private Sub Grabar()
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un código")
            TextBox1.Focus()
            Exit Sub
        End If

        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una Descripción")
            TextBox2.Focus()
            Exit Sub
        End If

        ' The mode comes from the button caption rather than from a separate flag, so the caption
        ' strings here, in Modificar and in Cancelar must stay identical.
        If cmdGrabar.Text = "&Grabar" Then
            'Estamos ingresando
            If SentZona.Insertar(TextBox1.Text, TextBox2.Text, FlatComboBox1.SelectedValue, _
            UsuCodigo, EmpCodigo, CheckBox2.Checked, TextBox3.Tag) Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                ' On failure the form stays in edit mode with the entered data, so the user can
                ' correct it and save again.
                Exit Sub
            End If

        Else
            'estamos modificando
            If SentZona.Modificar(Val(TextBox1.Tag), TextBox1.Text, _
            TextBox2.Text, FlatComboBox1.SelectedValue, UsuCodigo, EmpCodigo, CheckBox2.Checked, TextBox3.Tag) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If

        End If
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        ' The list is marked stale so the next navigation picks up the saved change, even when the
        ' update branch below does not reload immediately.
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Call Limpiar()
            ' After an insert, the list is reloaded and the form jumps to its last row, showing
            ' the new zone if the list puts it last. VerificarDatos first displays position 0, and
            ' AsignarDataBinds then redisplays the last row.
            VerificarDatos()
            BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
            Call AsignarDataBinds()
        End If
    End Sub
    ''' <summary>
    ''' Undoes the edit. An update re-reads the record still named by TextBox1.Tag to discard edited
    ''' fields, and an insert clears the form and reloads the list from its first row.
    ''' </summary>
    Private Sub Cancelar()
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            If Val(TextBox1.Tag) <> 0 Then Call AsignarDataBindsBuscar(Val(TextBox1.Tag))
        Else
            Call Limpiar()
            VerificarDatos()
        End If
    End Sub
    Private Sub Eliminar()
        ' Nothing happens unless a record is loaded (TextBox1.Tag nonzero) and the user confirms.
        If Val(TextBox1.Tag) <> 0 Then
            If MsgBox("¿Está seguro de eliminar este registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Eliminar") = MsgBoxResult.Yes Then
                If SentZona.Eliminar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo) Then
                    Call Limpiar()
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
    ''' <summary>
    ''' Each move first ensures the list is loaded, changes the CurrencyManager position, then
    ''' copies the row at that position into the controls.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        BindingContext(dtCodigo).Position = 0
        Call AsignarDataBinds()

    End Sub
    Private Sub Anterior()
        VerificarDatos()
        ' CurrencyManager clamps Position to the row range, so pressing Anterior on row 0 stays on
        ' row 0, and Siguiente on the last row stays there.
        BindingContext(dtCodigo).Position -= 1
        Call AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        VerificarDatos()
        BindingContext(dtCodigo).Position += 1
        Call AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        VerificarDatos()
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        Call AsignarDataBinds()
    End Sub
    Private Sub Buscar()
        ' The search covers zones joined to DEPARTAMENTO on CODSUCURSAL and is filtered by
        ' company. Both the zone number and the DESSUCURSAL column are offered in the dialog.
        Buscar_Tabla("ZONA Z INNER JOIN DEPARTAMENTO C ON Z.CODSUCURSAL = C.CODSUCURSAL", "Z.DESZONA", _
        "Z.CODZONA", "Z.NUMZONA", _
        "Buscar Zona", "Z.CODEMPRESA = ", "", "", _
        "C.DESSUCURSAL", "Departamento", "", "", "", "", "", "", "")
        ' A nonzero Campo_clave_tablas after the dialog is taken as the chosen zone key. The list
        ' position is not moved, so the next navigation continues from where the list was.
        If Not Campo_clave_tablas = 0 Then
            TextBox1.Tag = Campo_clave_tablas
            Call AsignarDataBindsBuscar(Campo_clave_tablas)
        End If
    End Sub
    ''' <summary>
    ''' Adding a second binding to the same control property throws, so every display routine clears
    ''' all bindings first.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        Label6.DataBindings.Clear()
        CheckBox2.DataBindings.Clear()
        FlatComboBox1.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' TextBox1.Tag is first bound to dtCodigo to read the CODZONA at the current list position.
    ''' That key loads the zone's detail rows, and the fields are bound to those rows. The bindings
    ''' are then removed, so the controls keep plain copies that can be edited without writing back
    ''' to the tables.
    ''' </summary>
    Private Sub AsignarDataBinds()
        Call LimpiarDatabinds()

        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODZONA"))
        dtDescripcion.Rows.Clear()
        ' Reads TextBox1.Tag right after binding it, relying on the binding having already pushed
        ' the key at the current position. For example, a row with CODZONA 15 loads the detail of
        ' zone 15.
        dtDescripcion = SentZona.DsRecorrerDescripcion(Val(TextBox1.Tag))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMZONA"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESZONA"))
        TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
        Label6.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
        FlatComboBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCIUDAD"))
        CheckBox2.DataBindings.Add(New Binding("Checked", dtDescripcion, "MARCA"))
        ' The city is chosen through SelectedValue against the combo's CODIGO column. For example,
        ' CODCIUDAD 4 selects the city whose CODIGO is 4, while 0 leaves the combo with no
        ' selection.
        If Val(FlatComboBox1.Tag) <> 0 Then
            FlatComboBox1.SelectedValue = Val(FlatComboBox1.Tag)
        Else
            FlatComboBox1.SelectedIndex = -1
        End If
        ' Removing the bindings here keeps later typing and Limpiar from altering dtCodigo or
        ' dtDescripcion.
        Call LimpiarDatabinds()
    End Sub
    ''' <summary>
    ''' This is the same display as AsignarDataBinds, but for a key supplied by the caller.
    ''' TextBox1.Tag is not touched, so callers set it first, as Buscar does.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        Call LimpiarDatabinds()
        dtDescripcion.Clear()
        dtDescripcion = SentZona.DsRecorrerDescripcion(parametro)
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMZONA"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESZONA"))
        TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
        Label6.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))

        FlatComboBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCIUDAD"))
        CheckBox2.DataBindings.Add(New Binding("Checked", dtDescripcion, "MARCA"))
        If Val(FlatComboBox1.Tag) <> 0 Then
            FlatComboBox1.SelectedValue = Val(FlatComboBox1.Tag)
        Else
            FlatComboBox1.SelectedIndex = -1
        End If
        Call LimpiarDatabinds()
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim codigo As Short
        codigo = Asc(e.KeyChar())
        ' Characters missing from StringCadena are suppressed by setting Handled. Enter, when
        ' allowed there, moves focus on to the description.
        If InStr(StringCadena, Chr(codigo)) = 0 Then
            codigo = 0
        Else
            If codigo = 13 Then
                TextBox2.Focus()
            End If
        End If
        If codigo = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim codigo As Short
        codigo = Asc(e.KeyChar())
        If InStr(StringCadena, Chr(codigo)) = 0 Then
            codigo = 0
        Else
            If codigo = 13 Then
                TextBox3.Focus()
            End If
        End If
        If codigo = 0 Then e.Handled = True
    End Sub
    Private Sub FlatComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim codigo As Short
        codigo = Asc(e.KeyChar())
        If InStr(StringCadena, Chr(codigo)) = 0 Then
            codigo = 0
        Else
            If codigo = 13 Then TextBox1.Focus()
        End If
        If codigo = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Up and Down move focus around a ring of code, description and city combo, in both
    ''' directions. The KeyDown handlers of TextBox2 and FlatComboBox1 complete the ring.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                FlatComboBox1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                FlatComboBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub FlatComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Passes the save button, the code and description boxes, and the ZONA key, table and
        ' number column names with the company. Whatever text comes back is shown through Mensaje.
        Mensaje(funcion.crear_validated_codigo(cmdGrabar, TextBox1, TextBox2, "CODZONA", "ZONA", "NUMZONA", EmpCodigo))
    End Sub
    ''' <summary>
    ''' MouseDown fires before Click, so the order chosen here already applies to the report that
    ''' the same click opens.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        ' A right click asks for the report order, and
        ' the normal Click still runs the report.
        If e.Button = MouseButtons.Right Then
            Dim respuesta As String
            ' Any answer other than "2", including a cancelled prompt, selects alphabetical order
            ' (0).
            respuesta = InputBox("Ingrese el orden del reporte" & vbNewLine & "1 Orden Alfabético" & vbNewLine & "2 Orden Numerico")
            If respuesta = "2" Then

                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' The rows of the old table are cleared before it is replaced. The new table is bound with
    ''' CODIGO as the value, which is the column AsignarDataBinds matches CODCIUDAD against.
    ''' </summary>
    Private Sub CargarCiudad()
        If dtCargarCiudad.Rows.Count > 0 Then
            dtCargarCiudad.Rows.Clear()
        End If
        dtCargarCiudad = SentZona.Departamento(EmpCodigo)
        FlatComboBox1.DataSource = dtCargarCiudad
        FlatComboBox1.ValueMember = "CODIGO"
        FlatComboBox1.DisplayMember = "DESCRIPCION"

    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' Checks the branch number typed in TextBox3 against the SUCURSAL table for the company,
        ' passing Label6 for its description; any returned text is shown to the user.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox3, Label6, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo, 0))
    End Sub
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim codigo As Short
        codigo = Asc(e.KeyChar())
        If InStr(StringCadena, Chr(codigo)) = 0 Then
            codigo = 0
        Else
            If codigo = 13 Then cmdGrabar.Focus()
            ' Code 42 is the "*" character, the cue shown in the "Sucursal*" label. It opens a
            ' branch search instead of being typed, and is then suppressed by zeroing codigo.
            If codigo = 42 Then
                Buscar_Tabla("SUCURSAL", _
                "DESSUCURSAL", "CODSUCURSAL", _
                "NUMSUCURSAL", "Buscar SUCURSAL", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A chosen branch fills all three of its displays: key in the Tag, number in the
                ' text and description in Label6.
                If Not Campo_clave_tablas = 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label6.Text = Campo_descripcion_tablas
                End If
                codigo = 0
            End If
        End If

        If codigo = 0 Then e.Handled = True
    End Sub
    Private Sub infZona()
        Dim Sistema As New Funcion.Sistema
        Dim sentInformes As New SentInformesSueldos.Informes
        Dim Bus As New VerInformes
        Dim Aplicacion As String = Sistema.AppPath(False)
        Try
            ' When the application path ends in "bin", the last four characters are dropped to
            ' remove "\bin". For example, "X\bin" becomes "X".
            Dim ultimotres As String = Aplicacion.Substring(Aplicacion.Length - 3, 3)
            If ultimotres = "bin" Then
                Aplicacion = Aplicacion.Substring(0, Aplicacion.Length - 4)
            End If
        Finally
        End Try
        Aplicacion = Aplicacion & "\DsBalance.xsd"


        Dim rsReporte As New VerInformes
        Dim Reporte As New Reportes.infZona
        rsReporte.MyCrystalReportViewer1.DisplayGroupTree = rsReporte.MyCrystalReportViewer1.DisplayGroupTree
        ' The report gets its data from the company's zone query and opens maximized in a
        ' separate, non-modal viewer window.
        Reporte.SetDataSource(sentInformes.infZona(EmpCodigo))
        rsReporte.MyCrystalReportViewer1.ReportSource = Reporte
        rsReporte.WindowState = FormWindowState.Maximized
        rsReporte.Show()
    End Sub

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infZona()
    End Sub
End Class
