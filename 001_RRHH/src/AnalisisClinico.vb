''' <summary>
''' A Windows Forms screen for browsing, creating, changing and deleting clinical-analysis records
''' for employees, filling its text boxes from DataTables returned by the SentAnalisisClinico data
''' object. On load it reads the window state and the two gradient colours for this form from
''' ElriVo.xml, loads the list of analysis codes for the current company into dtCodigo, and shows
''' the first record; on closing it writes those settings back. Navigation moves the BindingContext
''' position over dtCodigo, then fetches that record's details into dtDescripcion and copies them
''' into the controls. The caption of cmdGrabar acts as the mode flag: empty while browsing,
''' "&amp;Grabar" for a new record and "&amp;Grabar Mod." for an edit, and Grabar picks insert or
''' update from it. CargarDatos marks dtCodigo as stale, so the next VerificarDatos call reloads it.
''' </summary>
Public Class AnalisisClinico
    Inherits System.Windows.Forms.Form

    Dim objProfesion As New SentProfesion.Profesion
    Dim sentAnalisiClinico As New SentAnalisisClinico.AnalisisClinico
    Dim objTipoAnalisis As New SentTipoAnalisis.tipoanalisis
    Private CargarDatos As Boolean = True
    Private funciones As New Funcion.Funcion
    Private dtCodigo As DataTable
    Private dtDescripcion As DataTable
    Private tipo As Integer
    Dim Cod_analisis As Integer
    Dim codigo_main As Integer
    ''' <summary>
    ''' Colour names of the last change; set only in ColorChanged.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String

    ''' <summary>
    ''' The gradient reads the pickers directly, and _Closing writes the names of the colours
    ''' shown.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh repaints at once, so OnPaintBackground draws with the picker colours that were
        ' just chosen.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' br starts as Nothing so the Finally block can tell whether the brush was created before
        ' it calls Dispose.
        Dim br As Brush = Nothing
        Try
            ' ForwardDiagonal blends from TopLeftColor in the top-left corner to BottomRightColor
            ' in the bottom-right corner across the whole client area.
            br = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            If Not br Is Nothing Then
                br.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles MyBase.Resize
        Me.Refresh()

    End Sub

    Private Sub Configuraciones()

        Dim CurrentAssembly As System.Reflection.Assembly = _
       System.Reflection.Assembly.GetExecutingAssembly()
        Dim strFName As String = CurrentAssembly.Location
        Dim strPath As String = System.IO.Path.GetDirectoryName(strFName)
        ' Settings come from ElriVo.xml in the assembly's folder. The file must have
        ' configuration/Usuario with "add" nodes carrying key and value attributes, or loading and
        ' lookups throw.
        Dim fi As New IO.FileInfo(strPath & "\ElriVo.xml")
        Dim DocXML As New Xml.XmlDocument
        ' With no resolver, the document does not fetch external DTDs or entities while it loads.
        DocXML.XmlResolver = Nothing
        DocXML.Load(fi.FullName)
        Dim child As Xml.XmlNode
        ' Each "add" node is tested against three keys: the form's Name for the window state ("1"
        ' means maximized, anything else means normal), and Name plus "Color1" or "Color2" for the
        ' two gradient colours.
        For Each child In DocXML("configuration")("Usuario")
            If child.Name = "add" Then
                If child.Attributes.GetNamedItem("key").Value = _
               Me.Name.ToString Then
                    If child.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If child.Attributes.GetNamedItem("key").Value = _
                Me.Name.ToString & "Color1" Then
                    ' Colours are stored as Color.Name and read back with ColorDesdeNombre, which
                    ' also reads the hexadecimal name of a custom colour.
                    TopLeftColor.Color = ColorDesdeNombre(child.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If child.Attributes.GetNamedItem("key").Value = _
               Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = _
                   ColorDesdeNombre(child.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only values whose keys already exist in the file are rewritten; no new "add" nodes are
    ''' created, so a form without entries saves nothing. As in Configuraciones, a missing file or
    ''' section throws here.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim CurrentAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim strFName As String = CurrentAssembly.Location
        Dim strPath As String = System.IO.Path.GetDirectoryName(strFName)
        Dim fi As New IO.FileInfo(strPath & "\ElriVo.xml")
        Dim DocXML As New Xml.XmlDocument
        DocXML.XmlResolver = Nothing
        DocXML.Load(fi.FullName)
        Dim child As Xml.XmlNode
        For Each child In DocXML("configuration")("Usuario")
            If child.Name = "add" Then
                If child.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        child.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        child.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If child.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    child.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString

                End If
                If child.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    child.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Save rewrites the whole file in place, so every edited value persists in one write.
        DocXML.Save(fi.FullName)
    End Sub
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Character code 27 is Escape. Texto attaches this handler to the form's KeyPress event.
        If Asc(e.KeyChar) = 27 Then
            Me.Close()
        End If
    End Sub

    Private Sub HabilitarBotones()
        ' Browse mode enables creating, editing, deleting, searching and navigating, and disables
        ' Grabar and Cancelar; DeshabilitarBotones sets exactly the reverse for edit mode.
        cmdNuevo.Enabled = True
        Me.cmdModificar.Enabled = True
        Me.cmdGrabar.Enabled = False
        Me.cmdCancelar.Enabled = False
        Me.cmdEliminar.Enabled = True
        Me.cmdBuscarCodigo.Enabled = True
        Me.cmdPrimero.Enabled = True
        Me.cmdAnterior.Enabled = True
        Me.cmdSiguiente.Enabled = True
        Me.cmdUltimo.Enabled = True
    End Sub

    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        Me.cmdModificar.Enabled = False
        Me.cmdGrabar.Enabled = True
        Me.cmdCancelar.Enabled = True
        Me.cmdEliminar.Enabled = False
        Me.cmdBuscarCodigo.Enabled = False
        Me.cmdPrimero.Enabled = False
        Me.cmdAnterior.Enabled = False
        Me.cmdSiguiente.Enabled = False
        Me.cmdUltimo.Enabled = False

    End Sub

    Private Sub VerificarDatos()

        ' dtCodigo is reloaded only while CargarDatos is True. It starts True so the first call
        ' loads it, and Grabar, Cancelar and Eliminar set it again after a change. The reload
        ' gives a new table, so its BindingContext position starts again at the first row.
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            ' The table is replaced rather than refilled, so the Rows.Clear above only needs the
            ' table that Texto created to exist.
            dtCodigo = sentAnalisiClinico.DsRecorrerCodigo(Principal.EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False

        End If

    End Sub

    Private Sub Limpiar()
        ' Limpiar resets TextBox1.Tag, the selected employee code, to 0 but leaves TextBox3.Tag
        ' untouched.
        Me.TextBox1.Tag = 0
        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""
        Me.Fecha1.Text = ""
        Me.TextBox3.Text = ""
        Me.Label4.Text = ""
        Me.Label5.Text = ""
    End Sub

    Private Sub Texto()
        ' Both tables are created empty here so that the Rows.Clear calls in VerificarDatos and
        ' AsignarDataBinds have an object to work on; _Load must call Texto before VerificarDatos.
        dtCodigo = New DataTable("CODIGO")

        dtDescripcion = New DataTable("DESCRIPCION")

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
        Tool1.SetToolTip(Me.cmdReporte, "Crea un reporte")
        AddHandler KeyPress, AddressOf Me.Salir
    End Sub


    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Limpiar()

        ' The call order matters: Texto creates the tables and Configuraciones restores the
        ' window, then VerificarDatos loads and shows the first record. Clearing the cmdGrabar
        ' caption at the end puts the form in browse mode.
        AsignarEventos(Me)
        Call Texto()
        Call Configuraciones()
        Call HabilitarBotones()
        Call VerificarDatos()
        cmdGrabar.Text = ""
    End Sub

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

    Private Sub cmdBuscarCodigo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscarCodigo.Click
        Call Buscar()
    End Sub

    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Focus()

        ' The caption marks insert mode for Grabar. TextBox3 shows the code that
        ' CodigoAnalisisClinico returns for the company as the new record's code.
        cmdGrabar.Text = "&Grabar"
        TextBox3.Text = sentAnalisiClinico.CodigoAnalisisClinico(Principal.EmpCodigo)
    End Sub

    Private Sub Modificar()
        ' Edit mode locks the analysis code and sets the caption that makes Grabar take the update
        ' branch.
        TextBox3.ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."

        TextBox2.Focus()

    End Sub

    Private Sub Grabar()
        Dim Resultado As Boolean
        Dim codigo As Integer
        Dim codigo_empleado As Integer
        ' The employee number and the analysis type are required, and focus goes to the first
        ' empty one. The date is not checked here.
        If TextBox1.Text.Trim() = "" Then
            mensaje("Ingrese un código")
            TextBox1.Focus()
        ElseIf TextBox2.Text.Trim() = "" Then
            mensaje("Ingrese una Descripción")
            TextBox2.Focus()

        Else

            ' The typed analysis-type number and employee number are turned into their internal
            ' codes before the insert or update.
            codigo = sentAnalisiClinico.CodigoTipoAnalisis(Principal.EmpCodigo, TextBox2.Text)

            codigo_empleado = sentAnalisiClinico.CodigoEmpleado(Principal.EmpCodigo, TextBox1.Text)

            If cmdGrabar.Text = "&Grabar" Then
                Resultado = sentAnalisiClinico.Insertar_Analisis(codigo, TextBox2.Text, Fecha1.Text, Principal.UsuCodigo, Principal.EmpCodigo, codigo_empleado)
                If Resultado Then
                    mensaje("Registro guardado correctamente")
                    cmdGrabar.Text = ""
                Else
                    mensaje("El registro no se ha guardado")
                    cmdGrabar.Text = "&Grabar"
                    Exit Sub
                End If

            Else
                Resultado = sentAnalisiClinico.Modificar_TipoAnalisis(codigo, TextBox1.Text, Fecha1.Text, Principal.UsuCodigo, Principal.EmpCodigo, codigo_empleado, TextBox3.Text)

                If Resultado Then
                    mensaje("Registro Modificado")
                    cmdGrabar.Text = ""
                Else
                    mensaje("Registro No se Modifico")
                    cmdGrabar.Text = ""
                    Exit Sub
                End If

            End If

            ' Back in browse mode; CargarDatos is set so the reload below fetches the list again
            ' with the change included.
            TextBox1.ReadOnly = False
            Call HabilitarBotones()
            Me.cmdNuevo.Focus()
            CargarDatos = True

            If cmdGrabar.Text = "&Grabar Mod." Then
                cmdGrabar.Text = "&Grabar"
            Else
                ' After clearing the fields the list is reloaded and the view moves to the last
                ' row. For example, with 5 rows Count - 1 gives position 4.
                Limpiar()
                Call VerificarDatos()
                Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
                Call AsignarDataBinds()
            End If


        End If
    End Sub

    Private Sub Cancelar()
        ' Cancel goes back to browse mode and sets CargarDatos, so the reload below discards any
        ' unsaved values and shows the first record again.
        TextBox1.ReadOnly = False
        Call HabilitarBotones()

        Me.cmdNuevo.Focus()
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            Call VerificarDatos()
        End If
        cmdGrabar.Text = ""
    End Sub

    Private Sub Eliminar()
        Dim fMensaje As frmMensaje

        ' TextBox3.Tag holds the CODANALISISCLINICO of the record on screen, set by the binding
        ' methods; a value of 0 skips deletion and the confirmation dialog.
        If Val(TextBox3.Tag) <> 0 Then
            fMensaje = New frmMensaje
            fMensaje.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            fMensaje.ShowDialog()
            ' Only the Yes result of frmMensaje deletes. On success the fields are cleared and the
            ' list is reloaded from the first row.
            If fMensaje.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentAnalisiClinico.Eliminar(Val(TextBox3.Tag), TextBox1.Text, TextBox2.Text, Principal.UsuCodigo, Principal.EmpCodigo) Then
                    Call Limpiar()
                    CargarDatos = True
                    Call VerificarDatos()
                    mensaje("Registro Eliminado")
                Else
                    mensaje("Registro no fue Eliminado")

                End If
            End If
            ' The dialog is disposed whatever the answer, once it has been shown.
            fMensaje.Dispose()

        End If
        Me.cmdNuevo.Focus()
    End Sub

    Private Sub Primero()
        Call VerificarDatos()
        ' Each navigation method calls VerificarDatos first so a stale list is reloaded, then
        ' moves the CurrencyManager and redraws the fields through AsignarDataBinds.
        Me.BindingContext(dtCodigo).Position = 0
        Call AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        Call VerificarDatos()
        With Me.BindingContext(dtCodigo)
            ' The CurrencyManager keeps Position within 0 to Count - 1, so pressing Anterior on
            ' the first row leaves it at 0.
            .Position = .Position - 1
        End With
        Call AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        Call VerificarDatos()
        With Me.BindingContext(dtCodigo)
            ' At the last row the increment is clamped, so the same record is shown again.
            .Position = .Position + 1
        End With
        With Me.BindingContext(dtDescripcion)
            ' dtDescripcion is advanced as well, but AsignarDataBinds replaces that table right
            ' after, so the position that counts is the one on dtCodigo.
            .Position = .Position + 1
        End With
        Call AsignarDataBinds()

    End Sub

    Private Sub Ultimo()
        Call VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        Call AsignarDataBinds()
    End Sub

    Private Sub Buscar()

        ' The search lists analyses joined to their employees and types, showing the type number
        ' followed by the employee's name, and returns E.CODEMPLEADO as the key; 0 means nothing
        ' was chosen.
        Call MdBuscador_analisis.Buscar_Tabla1("EMPLEADO E INNER JOIN ANALISISCLINICO AC ON E.CODEMPLEADO = AC.CODEMPLEADO INNER JOIN TIPOANALISIS TA ON TA.CODTIPOANALISIS = AC.CODTIPOANALISIS", "RTRIM(TA.NUMTIPOANALISIS)+ '     ' + APELLIDO + ' ' + NOMBRE", "E.CODEMPLEADO", "NUMEMPLEADO", "Buscar EMPLEADOS", "", "", "", "", "", "", "", "", "", "", "", "")
        If MdBuscador_analisis.Campo_clave_tablas1 <> 0 Then
            TextBox1.Tag = MdBuscador_analisis.Campo_clave_tablas1
            ' The key passed on is the employee code, so the detail query looks up records by
            ' employee, not by analysis code.
            Call AsignarDataBindsBuscar(MdBuscador_analisis.Campo_clave_tablas1)
        End If

    End Sub


    Private Sub LimpiarDatabinds()
        ' Every control binding is removed so that bindings are never added twice to the same
        ' property, which would throw.
        Me.DataBindings.Clear()
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox3.DataBindings.Clear()
        Me.Label4.DataBindings.Clear()
        Me.Fecha1.DataBindings.Clear()
        Me.Label5.DataBindings.Clear()
    End Sub


    Private Sub AsignarDataBinds()

        LimpiarDatabinds()

        Try
            ' Binding the Tag to dtCodigo copies the CODANALISISCLINICO of the current row into
            ' TextBox3.Tag, which the query below uses as its key. An error is shown and the
            ' method continues.
            TextBox3.DataBindings.Add(New Binding("Tag", dtCodigo, "CODANALISISCLINICO"))

        Catch ex As Exception
            MsgBox(ex.ToString)


        End Try

        dtDescripcion.Rows.Clear()
        ' The detail row for the current code replaces dtDescripcion, and each binding below
        ' copies one column of that row into its control as soon as it is added.
        dtDescripcion = sentAnalisiClinico.DsRecorrerDescripcion1(Val(TextBox3.Tag))
        ' DESCRIPCION
        TextBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODEMPLEADO"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "CODANALISISCLINICO"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOANALISIS"))
        Label5.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCRIPCION"))
        Label4.DataBindings.Add(New Binding("Text", dtDescripcion, "NOMBRE"))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMEMPLEADO"))
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAANALISIS"))
        ' The bindings are removed right after the values are copied, so the controls keep the
        ' displayed values but are no longer tied to the tables and can be edited freely in Nuevo
        ' or Modificar.
        Call LimpiarDatabinds()
    End Sub

    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()

        dtDescripcion.Clear()
        ' The search result replaces dtDescripcion, and its first row is copied into the controls
        ' in the same way as in AsignarDataBinds, then the bindings are removed.
        dtDescripcion = sentAnalisiClinico.DsRecorrerBuscar(parametro)
        ' DESCRIPCION

        TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODANALISISCLINICO"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "CODANALISISCLINICO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMEMPLEADO"))
        Label4.DataBindings.Add(New Binding("Text", dtDescripcion, "NOMBRE"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOANALISIS"))
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAANALISIS"))
        Label5.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCRIPCION"))

        Call LimpiarDatabinds()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim pres As parametros
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        ' Any character not found in Principal.StringCadena is swallowed. Enter and "*" are
        ' handled only if that string contains them, since otherwise they are zeroed here first.
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        'Enter (intro)
        If KeyAscii = 13 Then

            TextBox2.Focus()
        End If


        'asterisco
        If KeyAscii = 42 Then

            ' "*" opens the generic BuscarCodigo dialog over EMPLEADO, using the column names
            ' written to the shared Principal fields, which each lookup overwrites before opening
            ' the dialog.
            Dim f As New BuscarCodigo
            Principal.CodigoBus = "CODEMPLEADO"
            Principal.DescripcionBus = "LTRIM(APELLIDO +' '+ NOMBRE)"
            Principal.NumCodigoBus = "NUMEMPLEADO"
            Principal.NombretablaBus = "EMPLEADO"
            f.ShowDialog()
            If f.DialogResult = Windows.Forms.DialogResult.OK Then
                pres = f.ResultadoBusqueda

                ' The chosen code goes to the Tag, and the employee number and full name are read
                ' back from EMPLEADO for the current company.
                TextBox1.Tag = pres.CodBuscar
                TextBox1.Text = funciones.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", pres.CodBuscar, Principal.EmpCodigo)
                Label4.Text = funciones.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", pres.CodBuscar, Principal.EmpCodigo)

                ' A nonzero key left in MdBuscador overrides the values just read.
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = MdBuscador.Campo_clave_tablas
                    TextBox1.Text = MdBuscador.Campo_numero_tablas
                    Label4.Text = MdBuscador.Campo_descripcion_tablas
                End If
                ' The "*" is swallowed only after an accepted lookup; if the dialog is cancelled
                ' the character is typed into the box.
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If


    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim pres As parametros
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        If KeyAscii = 13 Then
            Fecha1.Focus()
        End If
        'asterisco
        If KeyAscii = 42 Then

            Dim f As New BuscarCodigo
            Principal.CodigoBus = "CODTIPOANALISIS"
            Principal.DescripcionBus = "DESCRIPCION"
            Principal.NumCodigoBus = "NUMTIPOANALISIS"
            Principal.NombretablaBus = "TIPOANALISIS"
            f.ShowDialog()
            If f.DialogResult = Windows.Forms.DialogResult.OK Then
                pres = f.ResultadoBusqueda

                TextBox2.Tag = pres.CodBuscar
                TextBox2.Text = funciones.Descripcion_Tabla("NUMTIPOANALISIS", "TIPOANALISIS", "CODTIPOANALISIS", pres.CodBuscar, Principal.EmpCodigo)
                Label5.Text = funciones.Descripcion_Tabla("DESCRIPCION", "TIPOANALISIS", "CODTIPOANALISIS", pres.CodBuscar, Principal.EmpCodigo)
                ' Cod_analisis keeps the code chosen in the dialog, taken before any override from
                ' MdBuscador below.
                Cod_analisis = TextBox2.Tag

                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = MdBuscador.Campo_clave_tablas
                    TextBox2.Text = MdBuscador.Campo_numero_tablas
                    Label5.Text = MdBuscador.Campo_descripcion_tablas


                End If
                KeyAscii = 0
            End If

        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            ' Up and Down switch focus between the two code boxes, and the key is marked handled.
            Case Keys.Up, Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up, Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' The validation receives the save button, the box and its label together with the
        ' EMPLEADO column names, and whatever text it returns is passed to mensaje.
        mensaje(funciones.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox1, Label4, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", Principal.EmpCodigo))
    End Sub

    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim seleccion As String
        If e.Button = MouseButtons.Right Then
            seleccion = InputBox("Ingrese el orden del reporte" & vbCrLf & "1 Orden Alfabético" & vbCrLf & "2 Orden Numerico", "")
            If seleccion = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short

        KeyAscii = Asc(e.KeyChar)
        ' The same character filter as the other boxes; Enter moves focus on to TextBox2.
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        'Enter (intro)
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress

        Dim KeyAscii As Short

        KeyAscii = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        'Enter (intro)
        If KeyAscii = 13 Then
            ' Enter in the date field moves focus to the save button, completing the Enter chain
            ' TextBox1, TextBox2, Fecha1, cmdGrabar.
            cmdGrabar.Focus()
        End If

        'asterisco
        If KeyAscii = 42 Then
            ' "*" shows the text of the date control's own Mensaje property.
            mensaje(Fecha1.Mensaje)
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub infAnalisis()
        Ver = New VerInformes
        reporte = New Reportes.infAnalisis
        ' tipo chooses the report scope and TextBox1.Tag supplies the employee code; for example,
        ' tipo 1 with Tag 15 asks for the analyses of employee 15 only.
        reporte.SetDataSource(informe.infAnalisis(tipo, Val(TextBox1.Tag)))
        ' The viewer opens maximized without its group tree and is shown without blocking this
        ' form.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated

    End Sub

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        Call infAnalisis()

    End Sub
    Private Sub cmdReporte_MouseDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        Dim selecrep As String
        ' A right click asks for the report scope: "2" sets tipo to 1 (this employee only), and
        ' any other answer, including an empty one, sets it to 0 (all employees). The value is
        ' kept for later reports until changed.
        If e.Button = MouseButtons.Right Then
            selecrep = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados" & vbCrLf & "2 Sólo de este Empleado", "")
            If selecrep = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
End Class
