' Maintains salary categories (code, description, amount) for the current company in a Windows
' form, reaching the database through the SentCategoriaSalario object. Browsing keeps a list of
' keys in dtCodigo, and the first, previous, next and last buttons move its binding position.
' AsignarDataBinds then fetches that key's details into dtDescripcion and copies them into the
' three text boxes. The save button's caption doubles as state: Modificar renames it to "&Grabar
' Mod.", and Grabar and Cancelar read it to choose between update and insert. CargarDatos marks
' the key list stale after a save, cancel or delete, so the next VerificarDatos reloads it, while
' window state and gradient colours are read from ElriVo.xml on load and written back on close.
Imports System.Xml
Imports System.Reflection


Public Class CategoriaSueldo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Data-access object for salary categories; every insert, update, delete and lookup on this
    ''' form goes through it.
    ''' </summary>
    Dim SentCategoriaSalario As New SentCategoriaSalario.CategoriaSalario
    ''' <summary>
    ''' True when dtCodigo must be fetched again. It starts True so the first VerificarDatos loads
    ''' the list, and it is set again after each save, cancel or delete.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' List of category keys for the company; its binding position is the current record for
    ''' navigation.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Detail rows for a single key, fetched again each time a record is shown.
    ''' </summary>
    Dim dtDescripcion As DataTable
    ''' <summary>
    ''' Report order chosen by right-clicking the report button: 1 for numeric order, and 0
    ''' otherwise, including before any choice is made.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Names of the latest gradient colours, refreshed on every colour change.
    ''' </summary>
    Dim Color1 As String, Color2 As String
    ''' <summary>
    ''' Decimal places for amounts, set in Texto and used to format the amount column in the search
    ''' dialog.
    ''' </summary>
    Dim canDecimales As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Color"

    ''' <summary>
    ''' The names are kept here. _Closing writes the names of the colours shown, and LeerColor
    ''' reads them back in Configuraciones.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints so OnPaintBackground draws the gradient with the new colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from the top-left colour to the
    ''' bottom-right one instead of a plain background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As System.Drawing.Brush = Nothing
        Try
            ' Any failure while building or filling the brush is swallowed, leaving the background
            ' unpainted for that pass; LinearGradientBrush throws on an empty rectangle, such as a
            ' zero-sized client area.
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, ClientRectangle)
        Catch
        Finally
            ' The brush holds a GDI+ resource, so it is disposed whether or not painting
            ' succeeded.
            If Not brush Is Nothing Then
                brush.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Forces a full repaint so the gradient stretches to the new size rather than only the
        ' newly exposed strip being drawn.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml beside the executing assembly. Entries are &lt;add&gt; elements under
    ''' configuration/Usuario, keyed by the form name. A value of "1" means maximized, and the keys
    ''' with the "Color1" and "Color2" suffixes hold colour names. The file and that element must
    ''' exist, or Load or the lookup fails.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Ensamblado As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim rutaCompleta As String = Ensamblado.Location
        Dim rutaRelativa As String = System.IO.Path.GetDirectoryName(rutaCompleta)
        Dim archivo As New System.IO.FileInfo(rutaRelativa & "\ElriVo.xml")
        Dim documentoXml As New System.Xml.XmlDocument()
        ' With no resolver, external DTDs and entities referenced by the file are not fetched.
        documentoXml.XmlResolver = Nothing
        documentoXml.Load(archivo.FullName)
        Dim elemento As System.Xml.XmlNode
        Dim nodo As System.Xml.XmlNode
        ' Every add element must carry key and value attributes, or GetNamedItem returns Nothing
        ' and the comparison below throws.
        For Each nodo In documentoXml("configuration")("Usuario")
            If nodo.Name = "add" Then         'si el nombre es ADD
                elemento = nodo
                ' Keys must match exactly. For a form whose Name is "Frm", the entries "Frm",
                ' "FrmColor1" and "FrmColor2" are used and all others are skipped.
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If elemento.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = LeerColor(elemento.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = LeerColor(elemento.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Known colours are stored by name; custom ones by their hexadecimal ARGB name.
    ''' </summary>
    Private Function LeerColor(ByVal nombre As String) As System.Drawing.Color
        ' FromName does not throw. For a name it does not recognise, it returns a colour that is
        ' not a known colour, which sends control on to the hexadecimal parse.
        Dim c As System.Drawing.Color = System.Drawing.Color.FromName(nombre)
        If c.IsKnownColor Then Return c
        Try
            ' Example: "ff102030" parses to a negative Int32 whose top byte becomes alpha 255,
            ' giving an opaque colour with red 0x10, green 0x20 and blue 0x30.
            Return System.Drawing.Color.FromArgb(Convert.ToInt32(nombre, 16))
        Catch
            ' Text that is neither a known name nor valid hex within 32 bits falls back to the
            ' unmatched FromName result.
            Return c
        End Try
    End Function

    ''' <summary>
    ''' Writes the current window state and gradient colours back into the same entries
    ''' Configuraciones reads. Only add elements that already exist are updated, so a missing key is
    ''' not created and that setting is not kept.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Ensamblado As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim rutaCompleta As String = Ensamblado.Location
        Dim rutaRelativa As String = System.IO.Path.GetDirectoryName(rutaCompleta)
        Dim archivo As New System.IO.FileInfo(rutaRelativa & "\ElriVo.xml")
        Dim documentoXml As New System.Xml.XmlDocument()
        documentoXml.XmlResolver = Nothing
        documentoXml.Load(archivo.FullName)
        Dim elemento As System.Xml.XmlNode
        Dim nodo As System.Xml.XmlNode
        For Each nodo In documentoXml("configuration")("Usuario")
            If nodo.Name = "add" Then         'si el nombre es ADD
                elemento = nodo
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Minimized counts as not maximized and is stored as "0", so the form reopens
                    ' in normal state.
                    If Me.WindowState = FormWindowState.Maximized Then
                        elemento.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        elemento.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' Color.Name gives the known-colour name, or the hexadecimal ARGB text for
                    ' custom colours, which is the form LeerColor expects.
                    elemento.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    elemento.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The file is saved on every close, even when nothing changed.
        documentoXml.Save(archivo.FullName)
    End Sub
#End Region

    ''' <summary>
    ''' Wired to the form's KeyPress in Texto. The character code is compared with Keys.Escape,
    ''' whose value 27 equals the Escape character, so Escape closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim kc As Short
        kc = Asc(e.KeyChar)
        If kc = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Browse mode: every button except save and cancel is enabled.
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
    ''' Edit mode, the inverse of HabilitarBotones: only save and cancel stay enabled, so the user
    ''' cannot navigate, search, delete or report until the edit is saved or cancelled.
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
    ''' Reloads the key list only when CargarDatos is set, then shows the current row. Both tables
    ''' must already exist, which is why Texto runs before it in _Load.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            dtCodigo.Rows.Clear()
            ' A new table replaces the old one, so bindings on the old instance no longer apply;
            ' AsignarDataBinds binds again against the new one.
            dtCodigo = SentCategoriaSalario.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    Private Sub Limpiar()
        ' Tag holds the record key, and 0 means no stored record is shown; Eliminar and Cancelar
        ' check this before acting.
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Text = ""
        TxtMoneda1.Text = ""
    End Sub

    ''' <summary>
    ''' Sets captions, tooltips and the amount precision, and creates the two tables that
    ''' VerificarDatos and AsignarDataBinds clear and replace, so it must run before either of them.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Importe"
        ' A result of 0 from the currency lookup means amounts have no decimals; any other result
        ' uses CANDECIMALESIMPORTE.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        TxtMoneda1.Text = canDecimales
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
        ' Escape handling is attached here rather than with Handles, so Texto must run once per
        ' form instance or Salir would run twice per key.
        AddHandler KeyPress, AddressOf Me.Salir
    End Sub

    ''' <summary>
    ''' Order matters: fields are cleared, shared event wiring is applied, tables and captions are
    ''' set up, the saved layout is applied, and only then is the first record loaded.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Limpiar()
        AsignarEventos(Me)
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
        infCategoriaSalarial()
    End Sub

    ''' <summary>
    ''' Clears the fields but keeps the save caption "&amp;Grabar", which Grabar reads as insert
    ''' mode.
    ''' </summary>
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Focus()
    End Sub

    Private Sub Modificar()
        ' The code field is locked during an edit, because the record is identified by the key in
        ' Tag, not by the code text.
        TextBox1.ReadOnly = True
        DeshabilitarBotones()
        ' This caption is the edit-mode flag read by Grabar and Cancelar; changing the text here
        ' means changing it in all three places.
        cmdGrabar.Text = "&Grabar Mod."
        TextBox2.Focus()
    End Sub

    Private Sub Grabar()
        ' Code and amount are required; the description may be empty.
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un código", Nothing)
            TextBox1.Focus()
            Exit Sub
        End If
        If TxtMoneda1.Text.Trim = "" Then
            Mensaje("Ingrese un Importe", Nothing)
            TxtMoneda1.Focus()
            Exit Sub
        End If
        ' Chooses insert or update from the save button caption set in Modificar.
        If cmdGrabar.Text = "&Grabar" Then
            ' The amount is taken from TxtMonedaBase, not from Text.
            If SentCategoriaSalario.Insertar(TextBox1.Text, UsuCodigo, EmpCodigo, TextBox2.Text, TxtMoneda1.TxtMonedaBase) Then

                Mensaje("Registro guardado correctamente", Nothing)
            Else
                Mensaje("El registro no se ha guardado", Nothing)
                ' On failure the form stays in edit mode with the entered data, so the user can
                ' correct it and retry.
                Exit Sub
            End If
        Else '---MODIFICA---'
            ' Val of Tag gives 0 when Tag is empty or not numeric.
            If SentCategoriaSalario.Modificar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) Then
                Mensaje("Registro Modificado", Nothing)
            Else
                Mensaje("Registro No se Modifico", Nothing)
                Exit Sub
            End If
        End If
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        ' Marks the list stale so the next navigation picks up the inserted or changed row.
        CargarDatos = True
        ' After an update the edited values stay on screen and the caption returns to insert mode.
        ' After an insert the form reloads the list and moves to its last row, for example
        ' position 6 in a seven-row list.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub

    Private Sub Cancelar()
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' In modify mode the stored record is shown again. In new mode the form is cleared and
        ' the list reloaded.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            ' Reads the stored values again, discarding unsaved edits; if no record was loaded,
            ' the fields keep whatever was typed.
            If Val(TextBox1.Tag) <> 0 Then AsignarDataBindsBuscar(Val(TextBox1.Tag))
        Else

            Limpiar()
            ' VerificarDatos reloads here because CargarDatos was just set, and it shows the row
            ' at the current list position.
            VerificarDatos()
        End If
    End Sub

    Private Sub Eliminar()
        ' Does nothing unless a stored record is shown, that is, unless Tag is not 0.
        If Val(TextBox1.Tag) <> 0 Then
            Dim msgBox As New frmMensaje
            msgBox.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            ' frmMensaje is shown modally, and only a Yes result deletes the record.
            msgBox.ShowDialog()
            If msgBox.DialogResult = DialogResult.Yes Then
                If SentCategoriaSalario.Eliminar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo) Then
                    Limpiar()
                    CargarDatos = True
                    ' After a successful delete the list is reloaded and the row at the current
                    ' position is shown.
                    VerificarDatos()
                    Mensaje("Registro Eliminado", Nothing)
                Else
                    Mensaje("Registro no fue Eliminado", Nothing)
                End If
            End If
            ' Disposed whether or not the user confirmed.
            msgBox.Dispose()
        End If
        cmdNuevo.Focus()
    End Sub

    ''' <summary>
    ''' Each navigation first reloads the list if it is stale, then moves the form's currency
    ''' manager for dtCodigo and shows that row.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        ' The currency manager clamps the position to the table's range, so Previous on the first
        ' row, or Next on the last, leaves the position unchanged and shows the same record again.
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Position - 1
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Position + 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' Opens the shared search dialog on CATEGORIASALARIO. The chosen key comes back in
    ''' Campo_clave_tablas, and 0 means nothing was chosen.
    ''' </summary>
    Private Sub Buscar()
        ' The amount column is formatted in SQL to canDecimales places: with 2, the expression
        ' becomes " LTRIM(STR(IMPORTE, 18, 2))", a width-18 right-aligned string with its leading
        ' spaces trimmed.
        Buscar_Tabla("CATEGORIASALARIO", " LTRIM(STR(IMPORTE, 18, " & canDecimales & "))", "CODCATEGORIASALARIO", "NUMCATEGORIA", "Buscar Categoria Salario", "", "", "", "", "", "", "", "", "", "", "", "")
        If CDbl(Campo_clave_tablas) <> 0 Then
            ' The key is stored in Tag so that Modificar, Eliminar and Cancelar act on the found
            ' record.
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar(Campo_clave_tablas)
        End If
    End Sub

    ''' <summary>
    ''' Also clears the form's own bindings, not just those of the three fields.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Reads the key of the current dtCodigo row into Tag, fetches that key's details and copies
    ''' them into the fields.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        ' Adding the binding pushes the current row's key into Tag straight away, which the fetch
        ' two lines below relies on.
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODCATEGORIASALARIO"))
        dtDescripcion.Rows.Clear()
        dtDescripcion = SentCategoriaSalario.DsRecorrerDescripcion(Val(TextBox1.Tag))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMCATEGORIA"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCATEGORIA"))
        TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "IMPORTE"))
        ' The bindings are removed right after they fill the controls. The fields keep the loaded
        ' values but are no longer tied to either table, so typing does not change the tables.
        LimpiarDatabinds()
        ' Hands the loaded amount text to the currency control's TextoSQL once the bindings are
        ' gone.
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
    End Sub

    ''' <summary>
    ''' Same as AsignarDataBinds but for a given key, such as one from the search dialog or from
    ''' Tag, without touching the dtCodigo position; Tag is left as the caller set it.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()
        dtDescripcion.Clear()
        dtDescripcion = SentCategoriaSalario.DsRecorrerDescripcion(parametro)
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMCATEGORIA"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCATEGORIA"))
        TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "IMPORTE"))
        LimpiarDatabinds()
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
    End Sub

    ''' <summary>
    ''' Only characters listed in StringCadena are accepted, and the rest are discarded by setting
    ''' Handled. Enter moves to the description, but only if StringCadena includes the carriage
    ''' return.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then
                TextBox2.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as the code field; Enter moves to the amount.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then
                TxtMoneda1.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter; Enter moves focus to the save button.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then
                cmdGrabar.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down cycle focus through code, description and amount, wrapping at each end, so Up
    ''' from the code goes to the amount.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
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
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down from the amount wraps back to the code.
    ''' </summary>
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Runs each time the code field passes validation on leaving it. The shared check receives the
    ''' save button, both text boxes, and the table and column names, and any message it returns is
    ''' shown.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.crear_validated_codigo(cmdGrabar, TextBox1, TextBox2, "CODCATEGORIASALARIO ", "CATEGORIASALARIO", "NUMCATEGORIA", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Builds the salary category report in the order held in tipo and opens it maximized in a
    ''' viewer that is not modal, with the group tree hidden.
    ''' </summary>
    Private Sub infCategoriaSalarial()
        Ver = New VerInformes
        Reporte = New Reportes.infCategoriaSalario
        Reporte.SetDataSource(informe.infCategoriaSalario(tipo))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = Reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' A right-click only sets the order, and the report itself opens on a normal click. Only the
    ''' reply "2" selects numeric order; any other reply, including a cancelled prompt, selects
    ''' alphabetical.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el orden del reporte" & Chr(13) & Chr(10) & "1 Orden Alfabético" & Chr(13) & Chr(10) & "2 Orden Numerico")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub


End Class
