' Windows Forms maintenance screen for analysis types, each a code and a description, fetched and
' saved through objTipoAnalisis for the current EmpCodigo. The code list in dtCodigo is browsed by
' moving its BindingContext position, and each move looks up the matching record into
' dtDescripcion and copies it into the two text boxes. The caption of cmdGrabar doubles as the
' edit mode: "" for idle, "&Grabar" for insert, and "&Grabar Mod." for update. CargarDatos marks
' when the list must be refetched before the next move. Window state and gradient colours are read
' from ElriVo.xml beside the executable on load and written back on close.
Imports System.Xml
Imports System.IO
Imports System.Reflection
Public Class TipoAnalisis
    Dim objProfesion As New SentProfesion.Profesion
    ''' <summary>
    ''' Starts True so the first VerificarDatos fetches the list. It is set True again after a
    ''' successful save, a cancel or a successful delete, so the next navigation refetches.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    Dim objFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Holds one row per code, browsed by position; only CODTIPOANALISIS is read from it. It is
    ''' replaced on every reload, so the new table gets its own BindingContext entry starting at
    ''' position 0.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Holds the record found for one key; its first row feeds both text boxes.
    ''' </summary>
    Dim dtDescripcion As DataTable
    Dim objTipoAnalisis As New SentTipoAnalisis.tipoanalisis
    ''' <summary>
    ''' Report order chosen by the right-click prompt: 1 for numeric, 0 for alphabetic.
    ''' </summary>
    Dim tipo As Integer
    Dim Color1 As String
    Dim Color2 As String

    ''' <summary>
    ''' Repaints with the new colours and keeps their names.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from the top-left picker colour to the
    ''' bottom-right one, in place of the default background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim pincel As Brush = Nothing
        Try
            ' A zero-size client area, as when minimised, makes the brush constructor throw. The
            ' empty Catch then skips painting, and Finally disposes the brush only if it was
            ' created.
            pincel = New  _
                System.Drawing.Drawing2D.LinearGradientBrush( _
                Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, _
                System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(pincel, Me.ClientRectangle)
        Catch
        Finally
            If pincel IsNot Nothing Then pincel.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is stretched over ClientRectangle, so any size change needs a full repaint.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Reads ElriVo.xml beside the executable. Under configuration/Usuario, "add" nodes are keyed
    ''' by the form name (value "1" means maximised, anything else normal), the form name plus
    ''' "Color1" and the form name plus "Color2" (colour names). Missing keys leave the designer
    ''' colours.
    ''' </summary>
    Private Sub Configuraciones()
        ' Primero buscar la ubicación de la Aplicación
        Dim MiEnsamblado As Assembly
        MiEnsamblado = Assembly.GetExecutingAssembly
        Dim Fi As FileInfo
        Dim ubicacion As String

        ubicacion = MiEnsamblado.Location()

        Dim Directorio As String = Path.GetDirectoryName(ubicacion)
        ' The path comes from the folder of the running assembly, not from the working directory.
        Fi = New FileInfo(Directorio & "\ElriVo.xml")

        ' Ahora abrir el archivo y buscar si el Form está grabado
        Dim xmlAccess As New XmlDocument
        ' Without a resolver, external entities or DTDs named in the file are not fetched.
        xmlAccess.XmlResolver = Nothing
        ' A missing or malformed file throws here, and nothing in this method or in _Load catches
        ' it.
        xmlAccess.Load(Fi.FullName)
        For Each Nodo As XmlNode In xmlAccess.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                ' Each node is tested against all three keys, so one pass sets the state and both
                ' colours in any order; if a key is repeated, the later node wins.
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the window state and colour names back to ElriVo.xml. Only keys already in the file
    ''' are updated; a missing key is never created. The pickers' current colours are written.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Primero buscar la ubicación de la Aplicación
        Dim MiEnsamblado As Assembly
        MiEnsamblado = Assembly.GetExecutingAssembly
        Dim Fi As FileInfo
        Dim ubicacion As String

        ubicacion = MiEnsamblado.Location()

        Dim Directorio As String = Path.GetDirectoryName(ubicacion)
        Fi = New FileInfo(Directorio & "\ElriVo.xml")

        ' Ahora abrir el archivo y a buscar si el Form está grabado
        Dim xmlAccess As New XmlDocument
        xmlAccess.XmlResolver = Nothing
        xmlAccess.Load(Fi.FullName)
        For Each Nodo As XmlNode In xmlAccess.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Minimised is written as "0", the same as normal, so a form closed while
                    ' minimised reopens as a normal window.
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives a known-colour name or, for a custom colour, a hex ARGB
                    ' string; Configuraciones reads it back through ColorDesdeNombre.
                    Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is rewritten, even when no key matched.
        xmlAccess.Save(Fi.FullName)
    End Sub


    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Escape (character 27) closes the form, which
    ''' raises Closing and so saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Car As Short
        Car = CShort(Asc(e.KeyChar))
        If Car = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Browsing state: navigation, search, new, modify and delete are on; save and cancel are off.
    ''' </summary>
    Private Sub HabilitarBotones()
        cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscarCodigo.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
    End Sub

    ''' <summary>
    ''' The exact opposite of HabilitarBotones. It marks an edit in progress, so navigation cannot
    ''' move away from the record being typed.
    ''' </summary>
    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscarCodigo.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
    End Sub

    ''' <summary>
    ''' Refetches the list only when CargarDatos is set, then shows the row at the new table's
    ''' position 0, which is the first row.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            ' The old table is emptied before the reference is replaced; this needs dtCodigo to be
            ' non-Nothing, which Texto provides.
            dtCodigo.Rows.Clear()
            dtCodigo = objTipoAnalisis.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Tag holds the database key of the shown record, and 0 means none; Eliminar and Cancelar
    ''' check this before using it.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Text = ""
    End Sub

    Private Sub Texto()
        ' The tables are created here, so Texto must run before VerificarDatos in _Load.
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Tool1.SetToolTip(Me.cmdNuevo, "Crea un registro nuevo")
        Tool1.SetToolTip(Me.cmdModificar, "Modifica un registro")
        Tool1.SetToolTip(Me.cmdGrabar, "Graba los datos introducidos")
        Tool1.SetToolTip(Me.cmdCancelar, "Cancela la acción actual")
        Tool1.SetToolTip(Me.cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(Me.cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(Me.cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(Me.cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(Me.cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(Me.cmdBuscarCodigo, "Busca registros")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters: the key is zeroed, the tables are built and Escape is hooked, the layout is
    ''' restored, and then the first record loads in browsing state. The empty caption leaves
    ''' cmdGrabar in idle mode.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Limpiar()
        AsignarEventos(Me)
        Texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
        cmdGrabar.Text = ""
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

    Private Sub cmdBuscarCodigo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscarCodigo.Click
        Buscar()
    End Sub

    ''' <summary>
    ''' Enters insert mode. Grabar checks for the caption "&amp;Grabar" before calling
    ''' Insertar_Analisis.
    ''' </summary>
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Focus()
        cmdGrabar.Text = "&Grabar"
    End Sub

    ''' <summary>
    ''' Enters update mode on the shown record. The code box becomes read-only while Grabar sends
    ''' Tag as the key of the record to change.
    ''' </summary>
    Private Sub Modificar()
        TextBox1.ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        TextBox2.Focus()
    End Sub

    Private Sub Grabar()
        Dim Ok As Boolean
        ' Both fields must be non-blank after trimming. Otherwise focus returns to the empty field
        ' and nothing is sent.
        If TextBox1.Text.Trim = "" Then
            mensaje("Ingrese un código", Nothing)
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            mensaje("Ingrese una Descripción", Nothing)
            TextBox2.Focus()
            Exit Sub
        End If
        ' Any caption other than "&Grabar" is treated as an update.
        If cmdGrabar.Text = "&Grabar" Then
            Ok = objTipoAnalisis.Insertar_Analisis(TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo)
            If Ok Then
                mensaje("Registro guardado correctamente", Nothing)
                cmdGrabar.Text = ""
            Else
                mensaje("El registro no se ha guardado", Nothing)
                cmdGrabar.Text = "&Grabar"
                ' On failure the method exits with the edit buttons still active, so the user can
                ' correct the input and retry. After a failed update the caption is "", which the
                ' next try again treats as an update.
                Exit Sub
            End If
        Else
            Ok = objTipoAnalisis.Modificar_TipoAnalisis(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo)
            If Ok Then
                mensaje("Registro Modificado", Nothing)
                cmdGrabar.Text = ""
            Else
                mensaje("Registro No se Modifico", Nothing)
                cmdGrabar.Text = ""
                Exit Sub
            End If
        End If
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        ' Only successful saves reach this point: the list is marked stale and browsing resumes.
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            ' Selects and shows the last row of the freshly fetched list; with 5 rows, Count - 1
            ' gives position 4.
            BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub

    Private Sub Cancelar()
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' After an update is cancelled, the record is shown again as it is stored.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            ' Tag still holds the key of the record being edited, because Modificar does not clear
            ' it.
            If Val(TextBox1.Tag) <> 0 Then AsignarDataBindsBuscar(Val(TextBox1.Tag))
        Else
            ' Otherwise the half-typed new record is discarded and the list is reloaded, which
            ' shows its first row.
            Limpiar()
            VerificarDatos()
        End If
        ' Returns to idle mode, whichever branch ran.
        cmdGrabar.Text = ""
    End Sub

    Private Sub Eliminar()
        ' Acts only when a record is shown (non-zero key) and the dialog returns Yes. The code and
        ' description are sent along with the key.
        If Val(TextBox1.Tag) <> 0 Then
            Dim Borrar As New frmMensaje
            Borrar.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            Borrar.ShowDialog()
            If Borrar.DialogResult = Windows.Forms.DialogResult.Yes Then
                If objTipoAnalisis.Eliminar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo) Then
                    ' After a delete the boxes are cleared and the list is refetched, which shows
                    ' the first remaining row.
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    mensaje("Registro Eliminado", Nothing)
                Else
                    mensaje("Registro no fue Eliminado", Nothing)
                End If
            End If
            Borrar.Dispose()
        End If
        cmdNuevo.Focus()
    End Sub

    Private Sub Primero()
        ' Each move first refetches the list if it is stale, then shows the row at the new
        ' position.
        VerificarDatos()
        BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        ' CurrencyManager clamps Position to the row range, so Anterior on the first row and
        ' Siguiente on the last leave the position unchanged.
        BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    Private Sub Buscar()
        ' Opens the shared search over TIPOANALISIS. The chosen key comes back in
        ' Campo_clave_tablas, where 0 means nothing was chosen; the record is then shown without
        ' moving the list position.
        MdBuscador.Buscar_Tabla("TIPOANALISIS", "DESCRIPCION", "CODTIPOANALISIS", "NUMTIPOANALISIS", "Buscar TIPO DE ANALISIS", "", "", "", "", "", "", "", "", "", "", "", "")
        If Not Campo_clave_tablas = 0 Then
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar(Campo_clave_tablas)
        End If
    End Sub

    Private Sub LimpiarDatabinds()
        ' Also clears any bindings on the form itself.
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Uses bindings as a one-shot copy. The Tag binding takes the key from the current dtCodigo
    ''' row, that key fetches dtDescripcion, and its first row fills both boxes. All bindings are
    ''' then removed, so the values stay but later typing is not written into either table.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        Try
            Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtCodigo, "CODTIPOANALISIS"))
        Catch ex As Exception
            ' A binding failure is shown in a message box, and the lookup goes on with whatever
            ' Tag already holds.
            MsgBox(ex.ToString())
        End Try
        dtDescripcion.Rows.Clear()
        dtDescripcion = objTipoAnalisis.DsRecorrerDescripcion(Val(TextBox1.Tag))
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMTIPOANALISIS"))
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESCRIPCION"))
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Does the same copy as AsignarDataBinds, but for a given key, leaving Tag and the dtCodigo
    ''' position as they are.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()
        dtDescripcion.Clear()
        dtDescripcion = objTipoAnalisis.DsRecorrerDescripcion(parametro)
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMTIPOANALISIS"))
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESCRIPCION"))
        LimpiarDatabinds()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Car As Short
        Car = CShort(Asc(e.KeyChar))
        ' Only characters found in StringCadena get through; any other is zeroed and swallowed.
        ' Enter moves focus to TextBox2 only when StringCadena contains Chr(13); otherwise it is
        ' swallowed like any other rejected key.
        If InStr(StringCadena, Chr(Car)) = 0 Then Car = 0
        If Car = 13 Then
            TextBox2.Focus()
        End If
        ' Pone en blanco
        If Car = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Car As Short
        Car = CShort(Asc(e.KeyChar))
        ' Applies the same filter as TextBox1; an accepted Enter moves focus to the save button.
        If InStr(StringCadena, Chr(Car)) = 0 Then Car = 0
        If Car = 13 Then
            cmdGrabar.Focus()
        End If
        ' Pone en blanco
        If Car = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' With only two boxes, both Up and Down jump to the other box; Handled stops the key's
        ' default handling.
        Select Case e.KeyCode
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Up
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
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Leaving the code box passes the save button, both boxes, and the table and column names
        ' to crear_validated_codigo; whatever text it returns goes to mensaje.
        Dim msg As String = objFuncion.crear_validated_codigo(cmdGrabar, TextBox1, TextBox2, "CODTIPOANALISIS", "TIPOANALISIS", "NUMTIPOANALISIS", EmpCodigo)
        mensaje(msg, Nothing)
    End Sub

    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A right click asks for the order. "2" sets tipo to 1, and any other answer, including an
        ' empty one from Cancel, sets 0.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim resp As String = InputBox("Ingrese el orden del reporte" & vbCrLf & "1 Orden Alfabético" & vbCrLf & "2 Orden Numerico")
            If resp = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

   
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
