''' <summary>
''' Maintains one employee's days off at a time. The employee is chosen by stepping through the
''' company's employee list, by the search window, or by typing a code. That employee's days off are
''' listed in a read-only grid, where a line can be picked, changed, added or deleted through the
''' DiasLibres object. CargarHorario is the hub: it reads the employee code held in TextBox1.Tag,
''' rebuilds dtHorario, rebinds dgHorario, and runs again after each successful save or delete.
''' Fecha1 serves as both the edit box and a scratch field; its Tag holds the code of the picked day
''' off (0 for a new one) and decides between insert and update. Window state and gradient colours
''' are read from ElriVo.xml on load and written back on close.
''' </summary>
Public Class Horario1
    ''' <summary>
    ''' Data object for the days-off records; every read, insert, update and delete in this form
    ''' goes through it.
    ''' </summary>
    Dim sentHorario As New SentDiasLibres.DiasLibres
    ''' <summary>
    ''' True until VerificarDatos has loaded the employee list once.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Company employee list; its BindingContext currency manager is the record pointer moved by
    ''' Primero, Anterior, Siguiente and Ultimo.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Days off of the current employee as shown in dgHorario; built once by MakeTableHorario and
    ''' refilled by CargarHorario.
    ''' </summary>
    Dim dtHorario As DataTable
    Dim Color1 As String
    Dim Color2 As String
    Dim estadoDetalle As Integer
    ''' <summary>
    ''' Index in dtHorario of the line last picked in the grid; MakeDatasetHorario resets it to 0,
    ''' and a click away from any line puts back its previous value.
    ''' </summary>
    Dim linea As Integer
    Dim newRow1 As DataRow
    Dim i As Integer
    ''' <summary>
    ''' Branch, division and department of the current employee, looked up from EMPLEADO and sent
    ''' with every insert, update and delete.
    ''' </summary>
    Dim codsucursal, coddivision, coddepartamento As Long
    Dim salidaPM As String
    ''' <summary>
    ''' Report kind chosen with a right click on cmdReporte: 1 for this employee only, 0 for all.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' 1 while MonthCalendar1 is open from PictureBox1; the calendar copies a picked date into
    ''' Fecha1 only in that state, and Limpiar resets it.
    ''' </summary>
    Dim f1 As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Reasignar los Controles con las Clases Asignadas 
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints at once so the gradient drawn in OnPaintBackground follows the new colour.
        Me.Refresh()
        ' Keeps the names of the last change.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the client area with a diagonal gradient from TopLeftColor to BottomRightColor. Any
    ''' error, such as the one LinearGradientBrush raises for a zero-sized rectangle, is swallowed
    ''' so the paint is simply skipped, and the brush is disposed whenever one was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As System.Drawing.Brush
        Try
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is stretched over the whole client rectangle, so a resize must repaint the
    ''' entire form.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the assembly's folder. Under configuration/Usuario, add entries keyed
    ''' by the form Name hold the window state ("1" means maximized, anything else normal). Name
    ''' &amp; "Color1" and Name &amp; "Color2" hold colour names for ColorDesdeNombre. Renaming the
    ''' form changes every key.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim rutaConfig As String = System.IO.Path.GetDirectoryName(ensamblado.Location)
        Dim f As New System.IO.FileInfo(rutaConfig & "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.Load(f.FullName)
        For Each nodo As System.Xml.XmlNode In doc.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the window state ("1" maximised, "0" otherwise) and the names of both gradient
    ''' colours back into ElriVo.xml. Only add entries that already exist are updated; none are
    ''' created, so a key missing from the file is never saved.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim rutaConfig As String = System.IO.Path.GetDirectoryName(ensamblado.Location)
        Dim f As New System.IO.FileInfo(rutaConfig & "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.Load(f.FullName)
        For Each nodo As System.Xml.XmlNode In doc.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saves over the same file the settings were read from, in the assembly's folder.
        doc.Save(f.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; Escape (character 27) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim code As Short = Asc(e.KeyChar)
        If code = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Loads the employee list only on the first call; later calls leave dtCodigo and its position
    ''' untouched. Texto must have run first, because the placeholder dtCodigo is cleared before it
    ''' is replaced by the table DsRecorrerCodigo returns.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            dtCodigo.Rows.Clear()
            dtCodigo = sentHorario.DsRecorrerCodigo(Principal.EmpCodigo)
            ' Binds the controls to the first employee, which also loads that employee's days off.
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Empties the employee and date fields; Tag 0 in TextBox1 and Fecha1 means "no employee" and
    ''' "no existing day off" to the save and delete methods.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        Fecha1.Tag = 0
        Fecha1.ResetText()
        Label2.Text = ""
        MonthCalendar1.Visible = False
        f1 = 0
    End Sub
    ''' <summary>
    ''' Creates both tables before any loading, sets captions and tooltips, and hooks Escape to
    ''' close the form.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        MakeTableHorario()
        Label1.Text = "Empleado"
        Label5.Text = "Dia Libre"
        Fecha1.Focus()
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        Tool1.SetToolTip(cmdReporte, "Haga clik derecho para seleccionar el tipo de informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: Texto creates dtCodigo and dtHorario, which VerificarDatos and CargarHorario
    ''' then fill, and Configuraciones restores window state and colours before the first load.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        VerificarDatos()
    End Sub
#Region "Movimientos"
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
        infHorario()
    End Sub
    ''' <summary>
    ''' An answer of "2" gives 1 (this employee only); any other answer, including a cancelled box
    ''' that returns an empty string, gives 0.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim respuesta As String
            respuesta = InputBox("Ingrese el tipo de reporte" & Chr(13) & Chr(10) & "1 De todos los Empleados" _
                                        & Chr(13) & Chr(10) & "2 Sólo de este Empleado")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' volcar2 is the save button, shown only while the pointer is over volcar1.
    ''' </summary>
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles volcar2.Click
        AgregarHorario()
    End Sub
    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles borrar2.Click
        EliminarHorario()
    End Sub
    ''' <summary>
    ''' Deletes the day off picked in the grid, identified by Fecha1.Tag, for the employee in
    ''' TextBox1.Tag. Nothing happens when the grid is empty; in every other case, including a "no"
    ''' answer or no employee chosen, the date field is reset at the end.
    ''' </summary>
    Private Sub Eliminar()
        If dtHorario.Rows.Count = 0 Then
            Exit Sub
        End If
        If Val(TextBox1.Tag) <> 0 Then
            Dim frm As New frmMensaje
            frm.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            frm.ShowDialog()
            If frm.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentHorario.Eliminar(Val(TextBox1.Tag), Val(Fecha1.Tag), coddepartamento, coddivision, codsucursal, Principal.UsuCodigo, Principal.EmpCodigo) Then
                    Principal.mensaje("Registros Eliminados")
                    CargarHorario()
                Else
                    Principal.mensaje("Registro no fue Eliminado")
                End If
            End If
            frm.Dispose()
        End If
        AgregarNuevosHorarios()
    End Sub
    ''' <summary>
    ''' Each move first makes sure the list is loaded, then binds the controls to the new position,
    ''' which also reloads that employee's days off.
    ''' </summary>
    Private Sub Primero()
        Me.VerificarDatos()

        BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        Me.VerificarDatos()

        ' The currency manager keeps the position inside the list, so stepping before the first
        ' row or past the last leaves it on that end row.
        BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        Me.VerificarDatos()

        BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        Me.VerificarDatos()

        ' Count - 1 is the last row; with 5 employees the position becomes 4.
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1

        AsignarDataBinds()
    End Sub
    ''' <summary>
    ''' Opens the generic search on EMPLEADO, which leaves the chosen code in Campo_clave_tablas (0
    ''' when nothing is chosen). The found employee is shown through lookups rather than bindings,
    ''' then the list position is moved to the matching row so the arrow buttons continue from it.
    ''' </summary>
    Private Sub Buscar()
        MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
        Dim counter As Long
        If Not Campo_clave_tablas = 0 Then
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar(Campo_clave_tablas)
            ' The loop is 1-based: a match in the third row stops with counter 3, giving position
            ' 2.
            For counter = 1 To dtCodigo.Rows.Count
                If dtCodigo.Rows(counter - 1)("CODEMPLEADO") = Campo_clave_tablas Then Exit For
            Next
            BindingContext(dtCodigo).Position = counter - 1
        End If
    End Sub
#End Region

#Region "Cargar y Consultar tablas Relacionadas con el formulario"
    ''' <summary>
    ''' Drops every binding so the controls keep their current values but neither follow nor write
    ''' into dtCodigo.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        TextBox1.DataBindings.Clear()
        Label2.DataBindings.Clear()
        Fecha1.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Binds to dtCodigo so the controls take the current employee's code, number and name, loads
    ''' that employee's days off from the code now in TextBox1.Tag, then unbinds. The binding source
    ''' must be the same dtCodigo object used as the BindingContext key in the navigation methods,
    ''' or the controls would not follow the position.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODEMPLEADO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMEMPLEADO"))
        Label2.DataBindings.Add(New Binding("Text", dtCodigo, "EMPLEADO"))
        CargarHorario()
        LimpiarDatabinds()
    End Sub
    ''' <summary>
    ''' Fills the controls for the employee whose code is already in TextBox1.Tag, looking up the
    ''' number and the full name (surname, blank, name, with leading blanks trimmed), then loads the
    ''' days off.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()
        TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), Principal.EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), Principal.EmpCodigo)
        CargarHorario()
        LimpiarDatabinds()
    End Sub
#End Region


#Region "Asignar Evento Validación de Codigo de Tablas Relacionadas y Ayudas"
    ''' <summary>
    ''' Characters not found in Principal.StringCadena become 0 and are swallowed. Enter moves to
    ''' the date; '*' (character 42) opens BuscarCodigo, configured through the shared Principal
    ''' search fields, and on OK shows the chosen employee, reads its branch, division and
    ''' department, and loads its days off.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim code As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(code), CompareMethod.Binary) = 0 Then
            code = 0
        End If
        If code = Keys.Enter Then
            Fecha1.Focus()
        End If

        If code = 42 Then
            Dim frmbuscar As New BuscarCodigo
            Principal.CodigoBus = "CODEMPLEADO"
            Principal.DescripcionBus = "LTRIM(APELLIDO +' '+ NOMBRE)"
            Principal.NumCodigoBus = "NUMEMPLEADO"
            Principal.NombretablaBus = "EMPLEADO"
            frmbuscar.ShowDialog()
            If frmbuscar.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim Resultado As parametros = frmbuscar.ResultadoBusqueda
                TextBox1.Tag = Resultado.CodBuscar
                TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Resultado.CodBuscar, Principal.EmpCodigo)
                Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Resultado.CodBuscar, Principal.EmpCodigo)
                coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
                coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
                codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
                CargarHorario()
            End If
            frmbuscar.Dispose()
            ' Setting the code to 0 keeps the '*' itself from being typed into the box.
            code = 0
        End If
        If code = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' '*' shows Fecha1's own help message; other keys pass through unchanged.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim code As Short = Asc(e.KeyChar)
        If code = Keys.Enter Then
        End If
        If code = 42 Then
            Principal.mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim code As Short = Asc(e.KeyChar)
        If code = Keys.Enter Then
        End If
        If code = 42 Then
            Principal.mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Txtmoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim code As Short = Asc(e.KeyChar)
        If code = Keys.Enter Then
        End If
        If code = 42 Then
            Principal.mensaje(Fecha1.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Up stays on the employee box; Down moves to the date.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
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
    ''' Up goes back to the employee box and Down to the save button volcar1.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                volcar1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Checks the typed employee number through validacion_codigo_tabla_dependiente, which receives
    ''' the box, the name label and cmdEliminar, and shows the message it returns. It then refreshes
    ''' branch, division and department from the code in TextBox1.Tag.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Principal.mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox1, Label2, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", Principal.EmpCodigo))
        coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
        coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
        codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
    End Sub
#End Region
#Region "Tabla Dias Libres"
    ''' <summary>
    ''' Rebuilds the grid for the employee in TextBox1.Tag. Each stored row is passed through Fecha1
    ''' (code in Tag, date in Text) so MakeDatasetHorario can read the date back as FechaCadena and
    ''' look up its weekday. The final AgregarNuevosHorarios resets Fecha1 so the last loaded row is
    ''' not left as the record to modify.
    ''' </summary>
    Private Sub CargarHorario()
        Dim dtHorarioTemp As New DataTable
        ' The stored rows arrive in a temporary table; dtHorario keeps its own columns and name,
        ' and is only emptied and refilled.
        dtHorarioTemp = sentHorario.DsRecorrerDiasLibres(Val(TextBox1.Tag))
        AgregarNuevosHorarios()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is detached while the
        ' table is refilled (once emptied, which also drops its selection of lines that may no
        ' longer exist), and takes no focus while it has no lines.
        dgHorario.Enabled = dtHorarioTemp.Rows.Count <> 0
        dtHorario.Rows.Clear()
        dgHorario.DataSource = Nothing
        Try
            For index As Integer = 0 To dtHorarioTemp.Rows.Count - 1
                Fecha1.Tag = dtHorarioTemp.Rows(index)("CODIGO")
                Fecha1.Text = dtHorarioTemp.Rows(index)("FECHADESDE")
                MakeDatasetHorario()
                AgregarNuevosHorarios()
            Next
            ' Leaves the Try at once; the Finally block still styles and rebinds the grid.
            Exit Try
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dtHorarioTemp.Dispose()
            MakeStyleHorario()
            ' Only a non-empty table is bound, and the current cell is placed on its last line;
            ' with 3 lines the cell becomes (2, 0).
            If dtHorario.Rows.Count <> 0 Then
                dgHorario.DataSource = dtHorario
                Dim y As Integer = dtHorario.Rows.Count - 1
                Dim myDataGridCell As New DataGridCell(y, 0)
                dgHorario.CurrentCell = myDataGridCell
            Else
                dgHorario.TableStyles.Clear()
                dgHorario.DataSource = Nothing
            End If
            AgregarNuevosHorarios()
        End Try

    End Sub
    ''' <summary>
    ''' The table name "dtHorario" must stay equal to the MappingName in MakeStyleHorario, or the
    ''' grid falls back to its default columns. Only LIN, CODIGO, FECHADESDE and DIAS are filled in
    ''' this form.
    ''' </summary>
    Private Sub MakeTableHorario()
        dtHorario = New DataTable("dtHorario")
        dtHorario.Clear()

        Dim column1 As New DataColumn("LIN", GetType(Long))
        Dim column2 As New DataColumn("CODIGO", GetType(Long))
        Dim column3 As New DataColumn("FECHADESDE", GetType(String))
        Dim column4 As DataColumn
        Dim column5 As DataColumn
        Dim column6 As DataColumn
        Dim column7 As DataColumn
        Dim column8 As DataColumn
        Dim column9 As DataColumn
        Dim column10 As DataColumn
        Dim column11 As DataColumn
        Dim column12 As DataColumn
        column4 = New DataColumn("DIAS", GetType(String))
        column5 = New DataColumn("HORAS", GetType(String))
        column6 = New DataColumn("ENTRADAAM", GetType(String))
        column7 = New DataColumn("SALIDAAM", GetType(String))
        column8 = New DataColumn("ENTRADAPM", GetType(String))
        column9 = New DataColumn("SALIDAPM", GetType(String))
        column10 = New DataColumn("DESDEDIA", GetType(String))
        column11 = New DataColumn("HASTADIA", GetType(String))
        column12 = New DataColumn("TIPO", GetType(Boolean))


        dtHorario.Columns.Add(column1)
        dtHorario.Columns.Add(column2)
        dtHorario.Columns.Add(column3)
        dtHorario.Columns.Add(column4)
        dtHorario.Columns.Add(column5)
        dtHorario.Columns.Add(column6)
        dtHorario.Columns.Add(column7)
        dtHorario.Columns.Add(column8)
        dtHorario.Columns.Add(column9)
        dtHorario.Columns.Add(column10)
        dtHorario.Columns.Add(column11)
        dtHorario.Columns.Add(column12)
    End Sub
    ''' <summary>
    ''' Appends one line to dtHorario from the values in Fecha1 and clears the picked-line state.
    ''' LIN is 1-based: with 2 lines already present, i is 3 and the new row sits at index 2.
    ''' </summary>
    Private Sub MakeDatasetHorario()
        linea = 0
        estadoDetalle = 0
        i = dtHorario.Rows.Count + 1
        newRow1 = dtHorario.NewRow()
        newRow1("LIN") = i
        dtHorario.Rows.Add(newRow1)
        dtHorario.Rows(i - 1)("CODIGO") = Fecha1.Tag
        dtHorario.Rows(i - 1)("FECHADESDE") = Fecha1.FechaCadena
        ' The database computes the weekday name with DATENAME on the date string; single quotes
        ' are doubled so the date stays one SQL literal.
        dtHorario.Rows(i - 1)("DIAS") = funcion.Descripcion_NOMBREDIA("DATENAME(DW, CAST( '" & Replace(Fecha1.FechaCadena, "'", "''") & "' AS DATETIME))")
    End Sub
    ''' <summary>
    ''' Shows only the date and its weekday, read-only and unsortable. This keeps each grid line at
    ''' the index of its dtHorario row, which the hit-test row in dgHorario_MouseUp relies on.
    ''' </summary>
    Private Sub MakeStyleHorario()
        Dim textCol As DataGridTextBoxColumn


        Dim tableStylehorario1 As New DataGridTableStyle()
        tableStylehorario1.MappingName = "dtHorario"
        'Fondo Alternado
        tableStylehorario1.AlternatingBackColor = Color.LightGray
        tableStylehorario1.AllowSorting = False
        tableStylehorario1.ReadOnly = True
        textCol = New DataGridTextBoxColumn()
        textCol.MappingName = "FECHADESDE"
        textCol.HeaderText = "Dia Libre"
        textCol.Width = 90
        tableStylehorario1.GridColumnStyles.Add(textCol)

        textCol = New DataGridTextBoxColumn()
        textCol.MappingName = "DIAS"
        textCol.HeaderText = "DIA"
        textCol.Width = 90
        tableStylehorario1.GridColumnStyles.Add(textCol)
        tableStylehorario1.SelectionBackColor = Color.PaleGreen
        dgHorario.ReadOnly = True
        dgHorario.TableStyles.Clear()
        dgHorario.TableStyles.Add(tableStylehorario1)
    End Sub
    ''' <summary>
    ''' Saves the date in Fecha1 for the employee in TextBox1. With Fecha1.Tag 0 a new day off is
    ''' inserted; otherwise the picked record with that code is updated to the new date. A failed
    ''' write stops with the fields unchanged so the entry can be retried; a successful one resets
    ''' the field and reloads the grid.
    ''' </summary>
    Private Sub AgregarHorario()
        If TextBox1.Text.Trim = "" Then
            Principal.mensaje("Ingrese un Empleado")
            TextBox1.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena = "" Then
            Principal.mensaje("Ingrese una Fecha del dia libre")
            Fecha1.Focus()
            Exit Sub
        End If
        If Val(Fecha1.Tag) = 0 Then
            ' The organisation codes are read again right before the write so they match the
            ' employee now in the box.
            If TextBox1.Tag <> 0 Then
                coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
                coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
                codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)

            End If
            If sentHorario.Insertar(Val(TextBox1.Tag), Fecha1.FechaCadena, coddepartamento, coddivision, codsucursal, Principal.UsuCodigo, Principal.EmpCodigo) = True Then
                Principal.mensaje("Registro guardado correctamente")
            Else
                Principal.mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        Else
            If TextBox1.Tag <> 0 Then
                coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
                coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
                codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
            End If
            If sentHorario.Modificar(Val(Fecha1.Tag), Fecha1.FechaCadena, coddepartamento, coddivision, codsucursal, Principal.UsuCodigo, Principal.EmpCodigo) Then
                Principal.mensaje("Registro Modificado")
            Else
                Principal.mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        AgregarNuevosHorarios()
        CargarHorario()

    End Sub
    ''' <summary>
    ''' Resets the date field to an empty new entry (Tag 0), so the next save inserts rather than
    ''' updates.
    ''' </summary>
    Private Sub AgregarNuevosHorarios()
        Fecha1.Tag = 0
        Fecha1.ResetText()
        ' The focus leaves the grid before it is refilled and after: Mono's grid takes it when its
        ' line is set and covers that line with its edit box (a click there picks nothing).
        Fecha1.Focus()
    End Sub
    ''' <summary>
    ''' Copies the picked line into Fecha1; its non-zero Tag makes the next save an update and lets
    ''' borrar2 delete it.
    ''' </summary>
    Private Sub CargarLineaHorario()
        Fecha1.Tag = dtHorario.Rows(linea)("CODIGO")
        Fecha1.Text = dtHorario.Rows(linea)("FECHADESDE")
    End Sub
    ''' <summary>
    ''' With no record picked (Fecha1.Tag 0), only the grid selection is cleared. Otherwise it asks
    ''' for confirmation, deletes the record and reloads the grid; an error during the delete is
    ''' reported as no line being picked.
    ''' </summary>
    Private Sub EliminarHorario()
        If linea >= 0 Then
            If Val(Fecha1.Tag) = 0 Then
                Try
                    ' Errors from clearing the selection are ignored; focus returns to the date
                    ' either way.
                    dgHorario.UnSelect(dgHorario.CurrentRowIndex)
                Catch ex As Exception
                Finally
                    Fecha1.Focus()
                End Try
            Else
                Dim frm As New frmMensaje
                frm.lblMensaje.Text = "Desea eliminar este detalle?"
                frm.ShowDialog()
                If frm.DialogResult = Windows.Forms.DialogResult.Yes Then
                    Try
                        If sentHorario.Eliminar(Val(TextBox1.Tag), Val(Fecha1.Tag), coddepartamento, coddivision, codsucursal, Principal.UsuCodigo, Principal.EmpCodigo) = True Then
                            AgregarNuevosHorarios()
                            CargarHorario()
                            Principal.mensaje("Registro Eliminado")
                        Else
                            Principal.mensaje("Registro no fue Eliminado")
                        End If
                    Catch ex As Exception
                        Principal.mensaje("Seleccione una Linea!")
                    End Try
                    estadoDetalle = 0
                Else
                    dgHorario.UnSelect(dgHorario.CurrentRowIndex)
                End If
                frm.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the line under the pointer and loads it into Fecha1. A click away from any line gives
    ''' row -1, so selecting or indexing that row fails and the catch restores the previous linea.
    ''' Focus always returns to Fecha1 afterwards.
    ''' </summary>
    Private Sub dgHorario_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgHorario.MouseUp
        Dim CellActual As Integer
        Try
            Dim myGrid As DataGrid = CType(sender, DataGrid)
            Dim myHitTest As DataGrid.HitTestInfo
            myHitTest = myGrid.HitTest(e.X, e.Y)
            CellActual = linea
            linea = myHitTest.Row
            dgHorario.Select(myHitTest.Row)
            estadoDetalle = 2
            CargarLineaHorario()
        Catch ex As Exception
            linea = CellActual
        Finally
            Fecha1.Focus()
        End Try
    End Sub
#End Region
#Region "BotonesAdicionales"
    ''' <summary>
    ''' Moving over volcar1 hides it and shows volcar2, which carries the click handler; leaving
    ''' volcar2 swaps them back.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles volcar1.MouseMove
        volcar1.Visible = False
        volcar2.Visible = True
    End Sub
    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles volcar2.MouseLeave
        volcar1.Visible = True
        volcar2.Visible = False
    End Sub
    ''' <summary>
    ''' Same hover swap for the delete buttons; only borrar2 runs the delete.
    ''' </summary>
    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles borrar1.MouseMove
        borrar1.Visible = False
        borrar2.Visible = True
    End Sub
    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles borrar2.MouseLeave
        borrar1.Visible = True
        borrar2.Visible = False
    End Sub
#End Region

    Private Sub infHorario()

    End Sub

    ''' <summary>
    ''' Opens the calendar at a fixed spot and sets f1 to 1 so a picked date is accepted.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        MonthCalendar1.Visible = True
        MonthCalendar1.Location = New Point(224, 40)
        f1 = 1
    End Sub

    ''' <summary>
    ''' Copies the picked date into Fecha1 as text in the current culture's format, closes the
    ''' calendar, and moves focus to the save button.
    ''' </summary>
    Private Sub MonthCalendar1_DateSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        Dim D1 As Object
        D1 = MonthCalendar1.SelectionStart
        If f1 = 1 Then
            Fecha1.Text = (CStr(D1))
            MonthCalendar1.Visible = False
            f1 = 0
            volcar2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Refreshes branch, division and department whenever the date field is left, provided an
    ''' employee is chosen.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        If TextBox1.Tag <> 0 Then
            coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
            coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
            codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, Principal.EmpCodigo)
        End If

    End Sub
End Class
