' Maintains blood-group records in a Windows form with a code box and a description box, browsing
' a code table row by row and showing one record at a time. On load the form builds its tables,
' reads window state and gradient colours from the XML file beside the assembly, then loads the
' codes. On closing it writes the state and colours back into that file. The caption of cmdGrabar
' doubles as the mode flag: "&Grabar" means insert, "&Grabar Mod." means modify and empty means
' browsing, and Grabar and Cancelar branch on it. Every navigation step first reloads the code
' table if CargarDatos is set, then fetches the current record by its key through sentGrupo.
Imports System.ComponentModel
Imports System.Xml
Imports System.Drawing.Drawing2D
Public Class GrupoSanguineo
    ''' <summary>
    ''' Data-access object that handles record reads, inserts, updates and deletes for this form.
    ''' </summary>
    Dim sentGrupo As New SentGrupoSanguineo.GrupoSanguineo
    ''' <summary>
    ''' When True, the next VerificarDatos reloads dtCodigo from sentGrupo. It starts True so the
    ''' first load happens, and saving, cancelling and deleting set it again so navigation sees
    ''' fresh data.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Code list used for navigation. Its CODGRUPOSAN column supplies the record key, and
    ''' BindingContext(dtCodigo).Position marks the current row.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Holds the single record fetched for the current key, supplying NUMGRUPOSAN and DESGRUPOSAN
    ''' to the text boxes.
    ''' </summary>
    Dim dtDescripcion As DataTable
    ''' <summary>
    ''' Report order passed to informe.infGrupoSanguineo: 1 after a right-click answer of "2",
    ''' otherwise 0.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Colour names kept from the last ColorChanged event; _Closing saves the colours directly from
    ''' the pickers instead.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Redraw window with new background colors.
        Refresh()
        ' Color.Name returns a name such as "Ivory" only for named colours; any other colour gives
        ' a hex string, which Configuraciones reads back through ColorDesdeNombre.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the plain background colour.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush

        ' A zero-size client area, as when minimized, makes LinearGradientBrush throw. The empty
        ' Catch skips that paint and b stays Nothing, which is why b is checked before Dispose.
        Try
            ' Paint Background color.
            b = New LinearGradientBrush( _
             ClientRectangle, TopLeftColor.Color, _
             BottomRightColor.Color, _
             LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, ClientRectangle)
        Catch
        Finally
            If Not (b Is Nothing) Then
                b.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is stretched over ClientRectangle, so any size change needs a full repaint
    ''' rather than a repaint of only the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

    ''' <summary>
    ''' Reads the add elements under configuration/Usuario in ElriVo.xml, next to the executing
    ''' assembly. If the form's Name is GrupoSanguineo, the keys are GrupoSanguineo (value "1"
    ''' maximizes, anything else restores normal), GrupoSanguineoColor1 and GrupoSanguineoColor2
    ''' (gradient colours).
    ''' </summary>
    Private Sub Configuraciones()

        ' si existe el archivo es porque se han guardado algunos controles
        Dim Asm As System.Reflection.Assembly
        Asm = System.Reflection.Assembly.GetExecutingAssembly

        Dim xmlconfigDir As System.IO.FileInfo
        Dim rutaEnsamblado As String

        rutaEnsamblado = Asm.Location

        Dim directorio As String
        directorio = System.IO.Path.GetDirectoryName(rutaEnsamblado)


        xmlconfigDir = New System.IO.FileInfo(directorio + "\ElriVo.xml")

        Dim xmlDoc As New XmlDocument
        ' With no resolver set, external DTD or entity references in the file are not fetched.
        xmlDoc.XmlResolver = Nothing
        ' The file must exist and contain configuration/Usuario; otherwise Load or the Item
        ' lookups fail and the exception reaches the Load handler.
        xmlDoc.Load(xmlconfigDir.FullName)
        Dim node As XmlNode

        For Each node In xmlDoc.Item("configuration").Item("Usuario")
            If node.Name = "add" Then
                ' Each add element needs both key and value attributes, because GetNamedItem
                ' returns Nothing for a missing one and .Value would then throw.
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones: it overwrites the value of matching keys in place and saves the
    ''' file. Keys absent from the file are not added, so a form with no entries still has none
    ''' after closing.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' si existe el archivo es porque se han guardado algunos controles
        Dim Asm As System.Reflection.Assembly
        Asm = System.Reflection.Assembly.GetExecutingAssembly

        Dim xmlconfigDir As System.IO.FileInfo
        Dim rutaEnsamblado As String

        rutaEnsamblado = Asm.Location

        Dim directorio As String
        directorio = System.IO.Path.GetDirectoryName(rutaEnsamblado)

        xmlconfigDir = New System.IO.FileInfo(directorio + "\ElriVo.xml")

        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(xmlconfigDir.FullName)
        Dim node As XmlNode

        For Each node In xmlDoc.Item("configuration").Item("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    node.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    node.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Save overwrites the file beside the assembly, so the process needs write access to that
        ' folder or closing raises an exception.
        xmlDoc.Save(xmlconfigDir.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character 27 is Escape, which closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short
        KeyAscii = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Browsing state: navigation, edit and report buttons on, save and cancel off.
    ''' DeshabilitarBotones sets the exact inverse for edit mode.
    ''' </summary>
    Private Sub HabilitarBotones()
        Me.cmdNuevo.Enabled = True
        Me.cmdModificar.Enabled = True
        Me.cmdGrabar.Enabled = False
        Me.cmdCancelar.Enabled = False
        Me.cmdEliminar.Enabled = True
        Me.cmdBuscarCodigo.Enabled = True
        Me.cmdPrimero.Enabled = True
        Me.cmdAnterior.Enabled = True
        Me.cmdSiguiente.Enabled = True
        Me.cmdUltimo.Enabled = True
        Me.cmdReporte.Enabled = True
    End Sub

    Private Sub DeshabilitarBotones()
        Me.cmdNuevo.Enabled = False
        Me.cmdModificar.Enabled = False
        Me.cmdGrabar.Enabled = True
        Me.cmdCancelar.Enabled = True
        Me.cmdEliminar.Enabled = False
        Me.cmdBuscarCodigo.Enabled = False
        Me.cmdPrimero.Enabled = False
        Me.cmdAnterior.Enabled = False
        Me.cmdSiguiente.Enabled = False
        Me.cmdUltimo.Enabled = False
        Me.cmdReporte.Enabled = False
    End Sub

    ''' <summary>
    ''' Reloads the code list and shows the record at the current position only when CargarDatos is
    ''' set, then clears the flag so repeated navigation clicks do not query again. dtCodigo must
    ''' already exist, since its rows are cleared before it is replaced.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then

            dtCodigo.Rows.Clear()
            dtCodigo = sentGrupo.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If

    End Sub

    ''' <summary>
    ''' Tag holds the record key. A value of 0 marks no record selected, which Eliminar checks
    ''' before deleting.
    ''' </summary>
    Private Sub Limpiar()
        Me.TextBox1.Tag = 0
        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""
    End Sub

    ''' <summary>
    ''' Besides setting captions and tooltips, this creates the empty DataTables that VerificarDatos
    ''' and AsignarDataBinds clear before reloading, so it must run before either of them.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        Me.Label1.Text = "Código"
        Me.Label2.Text = "Descripción"

        Me.Tool1.SetToolTip(Me.cmdNuevo, "Crea un registro nuevo")
        Me.Tool1.SetToolTip(Me.cmdModificar, "Modifica un registro")
        Me.Tool1.SetToolTip(Me.cmdGrabar, "Graba los datos introducidos")
        Me.Tool1.SetToolTip(Me.cmdCancelar, "Cancela la acción actual")
        Me.Tool1.SetToolTip(Me.cmdEliminar, "Elimina un registro")
        Me.Tool1.SetToolTip(Me.cmdPrimero, "Se ubica en el primer registro")
        Me.Tool1.SetToolTip(Me.cmdAnterior, "Se ubica en el registro anterior al actual")
        Me.Tool1.SetToolTip(Me.cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Me.Tool1.SetToolTip(Me.cmdUltimo, "Se ubica en el último registro")
        Me.Tool1.SetToolTip(Me.cmdBuscarCodigo, "Busca registros")
        Me.Tool1.SetToolTip(Me.cmdReporte, "Crea un reporte")

        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters: Texto creates the tables before VerificarDatos uses them, and
    ''' HabilitarBotones sets browsing state before the first record is shown. Clearing cmdGrabar's
    ''' caption at the end sets the mode flag to browsing.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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

    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infGrupoSanguineo()
    End Sub

    ''' <summary>
    ''' Enters insert mode; Grabar reads the "&amp;Grabar" caption to decide to call Insertar.
    ''' </summary>
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Focus()
        cmdGrabar.Text = "&Grabar"

    End Sub

    ''' <summary>
    ''' Enters modify mode. The code box is locked so only the description changes, and Grabar then
    ''' updates the record whose key is in TextBox1.Tag.
    ''' </summary>
    Private Sub Modificar()
        TextBox1.ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        TextBox2.Focus()
    End Sub

    Private Sub Grabar()
        '  Si es una inserción, verificamos primero si existe ese código
        '  en la base de datos, mediante la función Buscar_Codigo.
        '  Si ya existe, se informa y se cancela la operación de grabación...
        If TextBox1.Text.Trim = "" Then
            mensaje("Ingrese un código")
            TextBox1.Focus()
            Exit Sub
        End If

        If TextBox2.Text.Trim = "" Then
            mensaje("Ingrese una Descripción")
            TextBox2.Focus()
            Exit Sub
        End If

        ' Branches on the caption set by Nuevo or Modificar; any caption other than "&Grabar"
        ' takes the update path.
        If Me.cmdGrabar.Text = "&Grabar" Then
            If sentGrupo.Insertar(TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo) = False Then
                mensaje("El registro no se ha guardado")
                ' After a failed insert the caption stays "&Grabar", so the form remains in insert
                ' mode, with its buttons disabled, for another try.
                cmdGrabar.Text = "&Grabar"
                Exit Sub
            Else
                mensaje("Registro guardado correctamente")
                cmdGrabar.Text = ""
            End If

        Else
            ' Val on the Tag gives the numeric key; an empty or non-numeric Tag yields 0.
            If sentGrupo.Modificar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo) = False Then
                mensaje("Registro No se Modifico")
                cmdGrabar.Text = ""
                Exit Sub
            Else
                mensaje("Registro Modificado")
                cmdGrabar.Text = ""
            End If
        End If
        ' Returns to browsing: unlocks the code box, restores the buttons and flags the code list
        ' for reload.
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If Me.cmdGrabar.Text = "&Grabar Mod." Then
            Me.cmdGrabar.Text = "&Grabar"
        Else
            ' Clears the fields, reloads the codes, then moves to the last row (Count - 1) and
            ' shows that record.
            Limpiar()
            VerificarDatos()
            Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub

    ''' <summary>
    ''' Leaves edit mode without saving. In modify mode the original record is fetched again by the
    ''' key in TextBox1.Tag; otherwise the fields are cleared and the record at the current position
    ''' of the reloaded list is shown.
    ''' </summary>
    Private Sub Cancelar()
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If Me.cmdGrabar.Text = "&Grabar Mod." Then
            Me.cmdGrabar.Text = "&Grabar"
            AsignarDataBindsBuscar(CLng(Val(TextBox1.Tag)))
        Else
            Limpiar()
            VerificarDatos()
        End If
        ' The caption is cleared last, after the branch above has read it, which returns the mode
        ' flag to browsing.
        cmdGrabar.Text = ""

    End Sub

    ''' <summary>
    ''' Acts only when a key is loaded (Tag not 0). The frmMensaje dialog must return Yes before
    ''' sentGrupo.Eliminar runs; on success the fields are cleared and the code list is reloaded.
    ''' </summary>
    Private Sub Eliminar()
        If Not Val(TextBox1.Tag) = 0 Then
            Dim msg As New frmMensaje()

            msg.lblMensaje.Text = "¿Está seguro de eliminar este registro?"

            msg.ShowDialog()

            If msg.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentGrupo.Eliminar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo) Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    mensaje("Registro Eliminado")
                Else
                    mensaje("Registro no fue Eliminado")
                End If
            End If
            ' Disposed on every path after ShowDialog, because a dialog shown modally is only
            ' hidden, not disposed, when it closes.
            msg.Dispose()
        End If
        cmdNuevo.Focus()
    End Sub

    ''' <summary>
    ''' Each navigation method loads the code list if it is flagged, moves the CurrencyManager
    ''' position, then fetches the record for the new row.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        ' CurrencyManager keeps Position within 0 to Count - 1, so Anterior on the first row stays
        ' at 0 and Siguiente on the last row stays put.
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Position - 1
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Position + 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' Buscar_Tabla opens a lookup over GRUPOSANGUINEO, given the description, key and code column
    ''' names and a title. A nonzero Campo_clave_tablas afterward is taken as the chosen key, and
    ''' that record is shown.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("GRUPOSANGUINEO", "DESGRUPOSAN", "CODGRUPOSAN", "NUMGRUPOSAN", "Buscar GrupoSanguineo", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar(Campo_clave_tablas)
        End If
    End Sub

    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Binds TextBox1.Tag to CODGRUPOSAN of the current dtCodigo row, reads that key back with Val
    ''' to fetch the record, binds both boxes to it, then removes all bindings. Adding a binding
    ''' pushes the value in at once, so the boxes keep the shown values but edits are never written
    ''' back into the tables.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODGRUPOSAN"))
        dtDescripcion.Rows.Clear()
        dtDescripcion = sentGrupo.DsRecorrerDescripcion(Val(TextBox1.Tag))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMGRUPOSAN"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESGRUPOSAN"))
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Works like AsignarDataBinds but fetches by the key passed in, without using the dtCodigo
    ''' position or setting Tag.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()
        dtDescripcion.Clear()
        dtDescripcion = sentGrupo.DsRecorrerDescripcion(parametro)

        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMGRUPOSAN"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESGRUPOSAN"))
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Suppresses any character not found in StringCadena. Enter (13) moves focus to TextBox2 only
    ''' if StringCadena contains it, because an absent character is dropped first.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short
        KeyAscii = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short
        KeyAscii = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 13 Then
            cmdGrabar.Focus()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Either arrow key jumps to the other box; with only two fields, up and down both land on the
    ''' same box.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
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

    ''' <summary>
    ''' Runs when focus leaves the code box and shows the text returned by
    ''' funcion.crear_validated_codigo for this code, table and company.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        mensaje(funcion.crear_validated_codigo(cmdGrabar, TextBox1, TextBox2, "CODGRUPOSAN", "GRUPOSANGUINEO", "NUMGRUPOSAN", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Opens the report maximized in a non-modal viewer, filled with data for the current tipo
    ''' order. Each click creates a new viewer and report.
    ''' </summary>
    Private Sub infGrupoSanguineo()

        Ver = New VerInformes
        reporte = New Reportes.infGrupoSanguineo
        reporte.SetDataSource(informe.infGrupoSanguineo(tipo))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Right-click prompt for report order: "2" selects numeric order (tipo 1), and any other
    ''' answer, including cancel, selects alphabetical order (tipo 0).
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim orden As String
            orden = CStr(InputBox("Ingrese el orden del reporte" & vbCrLf & "1 Orden Alfabético" & vbCrLf & "2 Orden Numerico"))
            If orden = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If

    End Sub


End Class
