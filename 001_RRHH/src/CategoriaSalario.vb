' Maintains salary categories, each with a code, a description and a minimum-salary amount, in a
' Windows form where the user can browse, create, edit, delete and search them and print a report.
' All data goes through a SentCategoriaSalarial object: DsRecorrerCodigo fills dtCodigo with the
' category keys, and the BindingContext position on that table marks the current record.
' DsRecorrerDescripcion then fetches that single record into dtDescripcion, and its fields are
' copied into the text boxes. CargarDatos marks the key list as stale; VerificarDatos reloads it
' only while the flag is set, so cancels and successful saves and deletes set the flag before any
' navigation runs. HabilitarBotones and DeshabilitarBotones switch between browse and edit mode,
' the save button's caption tells Grabar whether to insert or update, and window state and
' gradient colours round-trip through an XML settings file.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.IO
Imports System.Xml

Public Class CategoriaSalario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Single data-access object used for every read, insert, update and delete on this form; the
    ''' company code EmpCodigo is passed to each call.
    ''' </summary>
    Dim SentCategoriaSalarial As New SentCategoriaSalarial.CategoriaSalarial()
    ''' <summary>
    ''' Starts True so the first VerificarDatos call from Load fills dtCodigo, and is set back to
    ''' True after any change so the next navigation reloads the list.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' dtCodigo holds only the keys (CODCATEGORIASA), and its binding position is the current
    ''' record; dtDescripcion holds just the one record on screen.
    ''' </summary>
    Dim dtCodigo As DataTable
    Dim dtDescripcion As DataTable
    ''' <summary>
    ''' Report order passed to informe.infCategoriaSalarial: 0 by default, and 1 after the user
    ''' answers "2" to the right-click prompt on the report button.
    ''' </summary>
    Dim tipo As Integer

    ''' <summary>
    ''' Colour names kept in step by ColorChanged; _Closing reads the names straight from the colour
    ''' controls instead.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Decimal places used for amounts, both in TxtMoneda1 and in the search list's formatted
    ''' salary.
    ''' </summary>
    Dim canDecimales As Integer
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Refresh repaints the whole form so the background gradient takes the new colour at once.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the client area with a diagonal gradient from the top-left colour to the bottom-right
    ''' colour. Any exception is swallowed, for instance when a zero-sized client area makes the
    ''' brush constructor throw, and the brush is disposed in Finally whether or not painting
    ''' succeeded.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim Brocha As Brush
        Try
            Brocha = New LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(Brocha, ClientRectangle)

        Catch

        Finally
            If Not Brocha Is Nothing Then
                Brocha.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Repaints everything on resize so the gradient is stretched over the new size instead of
        ' only being drawn in the newly exposed strip.
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads the window state and colours from ElriVo.xml in the assembly's folder. Nothing is
    ''' caught, so a missing file or a missing configuration/Usuario node makes Load fail.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Reflection.Assembly
        Dim Fi As FileInfo
        Dim Dc As XmlDocument
        Dim Nombre As XmlNode
        Dim directorio As String

        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        directorio = System.IO.Path.GetDirectoryName(ensamblado.Location)
        Fi = New FileInfo(directorio & "\ElriVo.xml")
        Dc = New XmlDocument
        Dc.XmlResolver = Nothing
        Dc.Load(Fi.FullName)

        ' Walks the children of configuration/Usuario and skips any node that is not an add
        ' element. The entry keyed with the form's Name holds "1" for maximized; any other value
        ' gives a normal window.
        For Each Nombre In Dc("configuration")("Usuario")
            If Nombre.Name = "add" Then
                If Nombre.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Nombre.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                End If
                ' Colours are stored by name and rebuilt from the name, or from the ARGB hex name
                ' of a custom colour.
                If Nombre.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(Nombre.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nombre.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(Nombre.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the window state and colours back to ElriVo.xml. Only add entries that already exist
    ''' are updated, so if a key is missing, that setting is not saved.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As Reflection.Assembly
        Dim Fi As FileInfo
        Dim Dc As XmlDocument
        Dim Nombre As XmlNode
        Dim directorio As String

        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        directorio = System.IO.Path.GetDirectoryName(ensamblado.Location)
        Fi = New FileInfo(directorio & "\ElriVo.xml")
        Dc = New XmlDocument
        Dc.XmlResolver = Nothing
        Dc.Load(Fi.FullName)

        ' Same walk as Configuraciones, in the other direction: "1" is written for a maximized
        ' window and "0" for any other state, including minimized.
        For Each Nombre In Dc("configuration")("Usuario")
            If Nombre.Name = "add" Then
                If Nombre.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nombre.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nombre.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nombre.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Nombre.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If Nombre.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Nombre.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saves the whole document back over the same file.
        Dc.Save(Fi.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; Esc (character 27) closes the form, which then
    ''' runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If (KeyAscii = 27) Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Browse mode: save and cancel are off and every other command is on.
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
    ''' Edit mode: only save and cancel stay on, so the user must finish or abandon the edit before
    ''' navigating, deleting, searching or printing.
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
    ''' Reloads the key list only when it is stale and then shows the record at the current
    ''' position. A freshly loaded table gets its own binding manager, so after a reload the first
    ''' row is shown.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            ' Empties the old table's rows before the reference is replaced by the freshly loaded
            ' table.
            dtCodigo.Rows.Clear()
            dtCodigo = SentCategoriaSalarial.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    Private Sub Limpiar()
        ' A Tag of 0 means no record is loaded; Eliminar checks for this and does nothing.
        Me.TextBox1.Tag = 0
        Me.TextBox1.Text = ""

        Me.TextBox2.Text = ""
        Me.TxtMoneda1.Text = ""
    End Sub
    ''' <summary>
    ''' Creates the two empty tables here so that the first VerificarDatos and AsignarDataBinds
    ''' calls have objects to clear. For that reason this must run before VerificarDatos, as it does
    ''' in _Load.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")

        Me.Label1.Text = "Código"
        Me.Label2.Text = "Descripción"
        Me.Label3.Text = "Importe"

        ' Amounts get no decimals when the currency's DECIMALES value is 0 and CANDECIMALESIMPORTE
        ' decimals otherwise, so any nonzero DECIMALES value such as 2 selects
        ' CANDECIMALESIMPORTE.
        If CType(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo), Double) = 0 Then canDecimales = 0 Else canDecimales = CANDECIMALESIMPORTE
        Me.TxtMoneda1.TxtMonedaDecimales = CStr(canDecimales)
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
        Me.Tool1.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Me.Tool1.SetToolTip(cmdModificar, "Modifica un registro")
        Me.Tool1.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Me.Tool1.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Me.Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Me.Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Me.Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Me.Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Me.Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Me.Tool1.SetToolTip(cmdBuscar, "Busca registros")

        AddHandler Me.KeyPress, AddressOf Salir


    End Sub
    ''' <summary>
    ''' Texto must run before VerificarDatos because it creates the tables that VerificarDatos
    ''' clears. Configuraciones comes after the control setup so the saved window state and colours
    ''' are applied last.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Limpiar()
        AsignarEventos(Me)
        Me.Texto()
        Call Configuraciones()
        HabilitarBotones()

        VerificarDatos()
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

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infCategoriaSalarial()
    End Sub

    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' The code box is locked so the key of the record being edited cannot change, and the
    ''' "&amp;Grabar Mod." caption is the flag that Grabar and Cancelar test to know they are in
    ''' update mode.
    ''' </summary>
    Private Sub Modificar()
        TextBox1.ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        TextBox2.Focus()
    End Sub
    ''' <summary>
    ''' Checks code, description and amount in that order and stops at the first empty one. If the
    ''' insert or update call returns False, it exits before HabilitarBotones, so the form stays in
    ''' edit mode with the user's input intact.
    ''' </summary>
    Private Sub Grabar()
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un código")
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una descripción")
            TextBox2.Focus()
            Exit Sub
        End If
        If TxtMoneda1.Text.Trim = "" Then
            Mensaje("Ingrese un Importe")
            TxtMoneda1.Focus()
            Exit Sub
        End If
        If cmdGrabar.Text = "&Grabar" Then
            If SentCategoriaSalarial.Insertar(TextBox1.Text, UsuCodigo, EmpCodigo, TextBox2.Text, CType(TxtMoneda1.TxtMonedaBase, Long)) Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        Else
            ' Updates use the key kept in TextBox1.Tag, which AsignarDataBinds or Buscar set when
            ' the record was shown.
            If SentCategoriaSalarial.Modificar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, CType(TxtMoneda1.TxtMonedaBase, Long), UsuCodigo, EmpCodigo) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' After an update the edited values stay on screen and only the caption is restored. After
        ' an insert the fields are cleared and the list is reloaded, which shows the first row;
        ' the form then jumps to the last row of the reloaded list and shows it.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub

    ''' <summary>
    ''' Leaving an update re-fetches the record by the key in Tag, throwing away the unsaved edits.
    ''' Leaving a new entry clears the fields and reloads the list, so the first record is shown.
    ''' </summary>
    Private Sub Cancelar()
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            AsignarDataBindsBuscar(CLng(Val(TextBox1.Tag)))
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub
    ''' <summary>
    ''' Acts only when a record is loaded (Tag not 0) and the confirmation dialog returns Yes. After
    ''' a successful delete the list is reloaded, so the first remaining record is shown.
    ''' </summary>
    Private Sub Eliminar()
        If Val(TextBox1.Tag) <> 0 Then
            Dim Pregunta As New frmMensaje
            Pregunta.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            Pregunta.ShowDialog()
            If Pregunta.DialogResult = System.Windows.Forms.DialogResult.Yes Then
                If SentCategoriaSalarial.Eliminar(Val(TextBox1.Tag()), TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo) = True Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Call Mensaje("Registro Eliminado")
                Else
                    Call Mensaje("Registro no fue Eliminado")
                End If
            End If
            Pregunta.Dispose()
        End If
        cmdNuevo.Focus()
    End Sub
    ''' <summary>
    ''' Each navigation command calls VerificarDatos first so a stale list is reloaded before the
    ''' position changes. Positions beyond the ends are clamped by the binding manager, so Anterior
    ''' on the first row stays on row 0.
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
    ''' Opens the generic lookup on CATEGORIASALARIAL, showing each description together with its
    ''' salary, formatted with canDecimales places: with 2, STR(SALARIOMINIMO, 18, 2). The chosen
    ''' key comes back in Campo_clave_tablas, where 0 means nothing was picked. The position in
    ''' dtCodigo is left unchanged, so the next Siguiente moves from the previously browsed row.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("CATEGORIASALARIAL", "DESCATEGORIA +' - '+ LTRIM(STR(SALARIOMINIMO, 18, " & canDecimales & "))", "CODCATEGORIASA", "NUMCATEGORIA", "Buscar Categoria Salaril", "", "", "", "", "", "", "", "", "", "", "", "")
        If CDbl(Campo_clave_tablas) <> 0 Then
            Me.TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar(CLng(Campo_clave_tablas))
        End If
    End Sub
    Private Sub LimpiarDatabinds()
        ' Clears the form's bindings as well as those of all three fields, so no earlier binding
        ' is still attached when new ones are added.
        Me.DataBindings.Clear()
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TxtMoneda1.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Adding each binding pushes the current value into the control. Binding Tag to dtCodigo
    ''' therefore copies the current key, the record for that key is fetched, its fields are copied
    ''' in the same way, and all bindings are then removed. The boxes keep the values as plain text,
    ''' and edits are never written back into either table.
    ''' </summary>
    Private Sub AsignarDataBinds()
        Call LimpiarDatabinds()

        Me.TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODCATEGORIASA"))
        dtDescripcion.Rows.Clear()
        dtDescripcion = SentCategoriaSalarial.DsRecorrerDescripcion(Val(TextBox1.Tag))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMCATEGORIA"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCATEGORIA"))
        TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "SALARIOMINIMO"))
        LimpiarDatabinds()
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)

    End Sub

    ''' <summary>
    ''' Same one-shot copy as AsignarDataBinds, but for an explicit key; it leaves Tag and the
    ''' dtCodigo position alone, because Buscar has already set Tag and Cancelar reuses the Tag it
    ''' already holds.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        Call LimpiarDatabinds()

        dtDescripcion.Clear()
        dtDescripcion = SentCategoriaSalarial.DsRecorrerDescripcion(parametro)

        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMCATEGORIA"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCATEGORIA"))
        TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "SALARIOMINIMO"))
        Call LimpiarDatabinds()
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
    End Sub

    ''' <summary>
    ''' Discards any character not found in StringCadena by marking it handled. Enter moves on to
    ''' the description only if Chr(13) itself is in StringCadena, because the check sits in the
    ''' Else branch.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox2.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as TextBox1_KeyPress; an accepted Enter moves to the amount.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TxtMoneda1.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter; an accepted Enter moves to the save button.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.cmdGrabar.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Up and Down arrows cycle through the three fields in a loop: Up from the code goes to the
    ''' amount, and Down from the amount (TxtMoneda1_KeyDown) wraps back to the code.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox2.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.crear_validated_codigo(Me.cmdGrabar, Me.TextBox1, Me.TextBox2, "CODCATEGORIASA", "CATEGORIASALARIAL", "NUMCATEGORIA", CStr(EmpCodigo)))
    End Sub
    ''' <summary>
    ''' Builds a new viewer and report each time, so several reports can be open at once. The data
    ''' comes from informe.infCategoriaSalarial using the order last chosen in tipo.
    ''' </summary>
    Private Sub infCategoriaSalarial()
        Ver = New VerInformes()

        reporte = New Reportes.infCategoriaSalarial()
        reporte.SetDataSource(informe.infCategoriaSalarial(tipo))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String
            ' Answering "2" selects tipo 1. Any other answer, including the empty string InputBox
            ' returns on Cancel, resets tipo to 0.
            respuesta = InputBox("Ingrese el orden del reporte" & vbCrLf & "1 Orden Alfabético" & vbCrLf & "2 Orden Numerico", "", "", -1, -1)
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
