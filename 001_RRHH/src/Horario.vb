''' <summary>
''' Maintains the work schedules of employees. One employee at a time is shown in TextBox1 and
''' Label2 from dtCodigo, and that employee's schedule rows are listed in the read-only grid
''' dgHorario from dtHorario. _Load builds the tables, applies the window settings and calls
''' VerificarDatos, which fetches the employee list once and passes to AsignarDataBinds; navigation
''' and search both end in CargarHorario, which refills dtHorario from sentenciaHorario by way of
''' the edit controls. Fecha1, Fecha2, TxtMoneda1, CheckBox1 and the four time pickers edit one
''' schedule row, and DateTimePicker1.Tag holds the code of that row, 0 for a new one.
''' AgregarHorario inserts or updates the row, Eliminar and EliminarHorario delete it, and all of
''' them reload the grid afterwards, while window state and the gradient colors are read from and
''' written back to an XML settings file beside the assembly.
''' </summary>
Public Class Horario

    Public Sub New()
        MyBase.New()
        'Llamada requerida por el Diseñador de Windows Forms.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Data-access object used here for the employee list and for reading, inserting, updating and
    ''' deleting schedule rows.
    ''' </summary>
    Private sentenciaHorario As New SentHorario.Horario
    ''' <summary>
    ''' True until VerificarDatos has loaded dtCodigo; while it is False, navigation reuses the
    ''' table already loaded instead of querying again.
    ''' </summary>
    Private CargarDatos As Boolean = True
    Dim dtCodigo As DataTable   'Se usa para el manejo de los datos del grid
    ''' <summary>
    ''' Built with fixed columns by MakeTableHorario; its TableName must stay "dtHorario" because
    ''' the grid style in MakeStyleHorario maps to that name.
    ''' </summary>
    Dim dtHorario As DataTable   'Se usa para el manejo de los datos del detalle
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Set to 0 when a row is appended to dtHorario or a delete is confirmed, and to 2 when a grid
    ''' line is picked with the mouse.
    ''' </summary>
    Private estadoDetalle As Integer 'Indicador del estado del detalle
    ''' <summary>
    ''' Holds the grid row picked in dgHorario_MouseUp and is used directly as an index into
    ''' dtHorario.Rows; grid order matches table order because the grid style turns sorting off.
    ''' </summary>
    Private linea As Integer 'Indicador de la columna del detalle seleccionada

    ''' <summary>
    ''' Color1 and Color2 keep the picked colors by name.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints at once so OnPaintBackground draws the gradient with the new colors; the names
        ' stored below use the same Color.Name form that _Closing writes to the settings file.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor at the top left
    ''' to BottomRightColor at the bottom right, over the whole client area, without calling the
    ''' base method. The brush constructor throws when the client rectangle has zero width or
    ''' height, as with a minimized form, and the empty Catch then skips that paint instead of
    ''' raising the error.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' build the brush
        Dim br As System.Drawing.Brush
        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, _
                                                                 System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' br is still Nothing when the constructor threw, so only a brush that was actually
            ' created gets disposed.
            If Not br Is Nothing Then br.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' The gradient is stretched to the client size, so each resize repaints the whole form rather
    ''' than only the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Under configuration/Usuario,
    ''' the "add" entry whose key equals the form name selects maximized ("1") or normal (anything
    ''' else). The keys form name &amp; "Color1" and &amp; "Color2" give the gradient colors by
    ''' name. Only keys already in the file take effect.
    ''' </summary>
    Private Sub Configuraciones()
        ' The settings file is looked up in the folder of the assembly that holds this form, not
        ' in the working directory, so it is found wherever the program is started from.
        Dim objeto As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim RutaDll As String = objeto.Location
        Dim folder As String = System.IO.Path.GetDirectoryName(RutaDll)
        Dim file As New System.IO.FileInfo(folder & "\" & "ElriVo.xml")
        Dim xDoc As New System.Xml.XmlDocument
        xDoc.Load(file.FullName)
        ' Each "add" entry under configuration/Usuario is tested against all three keys, so the
        ' entries may come in any order and entries of other forms are ignored.
        For Each node As System.Xml.XmlNode In xDoc("configuration")("Usuario")
            If node.Name = "add" Then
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
    ''' Writes the window state and color names back into the same entries of ElriVo.xml. Only
    ''' existing keys are updated; no entry is ever added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim objeto As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim RutaDll As String = objeto.Location
        Dim folder As String = System.IO.Path.GetDirectoryName(RutaDll)
        Dim file As New System.IO.FileInfo(folder & "\" & "ElriVo.xml")
        Dim xDoc As New System.Xml.XmlDocument
        xDoc.Load(file.FullName)
        ' Same walk as in Configuraciones, but writing: "1" for maximized and "0" for any other
        ' state, including minimized, which Configuraciones later reads back as normal.
        For Each node As System.Xml.XmlNode In xDoc("configuration")("Usuario")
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
        ' The whole document is saved over the file, so the entries of other forms are kept
        ' exactly as they were read.
        xDoc.Save(file.FullName)
    End Sub

    ''' <summary>
    ''' Hooked to the form's own KeyPress in Texto; Escape (code 27) closes the form, which runs
    ''' _Closing and so saves the window settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    Private Sub VerificarDatos()
        'Si ha hecho una modificación a la tabla principal se debe actualizar el datadatable para mantener
        'sincronizados la tabla en el datagrid con los datos que tiene el datatable
        If CargarDatos Then
            ' The old table's rows are emptied before the variable is pointed at the fresh table
            ' returned for EmpCodigo; AsignarDataBinds then shows the current row of the new table
            ' and its schedule.
            dtCodigo.Rows.Clear()
            dtCodigo = sentenciaHorario.DsRecorrerCodigo(EmpCodigo) 'Actualiza los datos en el datadatable
            AsignarDataBinds()
            ' Clearing the flag makes later navigation skip the reload and only move the position.
            CargarDatos = False
        End If
    End Sub
    Private Sub Limpiar()
        ' Resets the employee and the editor; a Tag of 0 means no employee, which Eliminar tests,
        ' and a DateTimePicker1.Tag of 0 means a new schedule row, which AgregarHorario tests.
        TextBox1.Tag = 0
        TextBox1.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        DateTimePicker1.Tag = 0
        Label2.Text = ""
        CheckBox1.Checked = True
        ' The pickers are checked while their values are set to the base date 01/01/1900 at
        ' midnight and unchecked afterwards; unchecked is the state that Fuente draws struck out
        ' and that AgregarHorario reads as no time entered.
        DateTimePicker1.Checked = True
        DateTimePicker2.Checked = True
        DateTimePicker3.Checked = True
        DateTimePicker4.Checked = True
        DateTimePicker1.Value = "01/01/1900 00:00:00"
        DateTimePicker2.Value = "01/01/1900 00:00:00"
        DateTimePicker3.Value = "01/01/1900 00:00:00"
        DateTimePicker4.Value = "01/01/1900 00:00:00"
        TxtMoneda1.Text = ""
        DateTimePicker1.Checked = False
        DateTimePicker2.Checked = False
        DateTimePicker3.Checked = False
        DateTimePicker4.Checked = False
        Fecha1.Focus()
        Fuente()
    End Sub

    Private Sub Texto()
        ' Empty placeholder table, replaced by the table that VerificarDatos loads on the first
        ' pass.
        dtCodigo = New DataTable("CODIGO")
        ' dtHorario must exist before _Load reaches VerificarDatos, because that path ends in
        ' CargarHorario, which clears and refills it.
        MakeTableHorario()

        Label1.Text = "Empleado"
        Label5.Text = "Vigencia Desde"
        Label6.Text = "Vigencia Hasta"
        Label9.Text = "Entrada"
        Label10.Text = "Salida"
        Label3.Text = "De"
        Label4.Text = "Y"
        Label8.Text = "a"
        Label7.Text = "a"
        Label17.Text = "Horas Trabajadas"
        CheckBox1.Text = "Considerar Marcaciones para Ausencia"
        ' Hours worked are entered and shown with two decimals.
        TxtMoneda1.TxtMonedaDecimales = 2
        Fecha1.Focus()
        'Funcionales
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"
        'Mensaje Funcionales
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        Tool1.SetToolTip(Me.cmdReporte, "Haga clik derecho para seleccionar el tipo de informe")
        Tool1.SetToolTip(Me.CheckBox1, "Indica si se van a considerar las marcaciones para las Ausencias")
        ' Attached here rather than with Handles, so Escape starts closing the form only once
        ' Texto has run.
        AddHandler KeyPress, AddressOf Salir
    End Sub
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Agrega controles a la colección. Usado para manejo de ingreso
        AsignarEventos(Me)
        ' Order matters: Limpiar resets the editor, Texto creates dtCodigo and dtHorario,
        ' Configuraciones applies window state and colors, and only then VerificarDatos loads the
        ' employees and the first employee's schedule.
        Limpiar()
        Texto()
        Configuraciones()
        VerificarDatos()
    End Sub

    ''' <summary>
    ''' The buttons only forward to the routines of the region below, where the checks and messages
    ''' live.
    ''' </summary>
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
    ''' A left click builds the report with the scope last chosen by right click; tipo starts at 0,
    ''' all employees, until a choice is made.
    ''' </summary>
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infHorario()
    End Sub
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        ' A right click only picks the scope of the next report: typing 2 sets tipo to 1 for the
        ' shown employee, and any other answer, including the empty text returned by Cancel, sets
        ' it to 0 for all employees.
        If e.Button = MouseButtons.Right Then
            Dim dato As String
            dato = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados" & vbCrLf & "2 Sólo de este Empleado")
            If dato = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    Private Sub Volcar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles volcar2.Click
        AgregarHorario()
    End Sub
    Private Sub Borrar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles borrar2.Click
        EliminarHorario()
    End Sub

#Region "Rutinas"

#Region "Operaciones de Base de Datos"

    Private Sub Eliminar()
        Dim res As String
        Dim formupdate As frmMensaje
        'Elimina un registro dado por el codigo
        If dtHorario.Rows.Count = 0 Then Exit Sub
        ' Needs a chosen employee (non-zero Tag) and at least one loaded schedule row; the row
        ' deleted is the one whose code is in DateTimePicker1.Tag, which stays 0 unless a grid
        ' line was picked.
        If Not (Val(TextBox1.Tag) = 0) Then
            formupdate = New frmMensaje
            formupdate.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            formupdate.ShowDialog()
            If formupdate.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentenciaHorario.Eliminar(Val(TextBox1.Tag), Val(DateTimePicker1.Tag), DateTimePicker1.Value, DateTimePicker2.Value, DateTimePicker3.Value, DateTimePicker4.Value, TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) Then
                    res = "Registros Eliminados"
                    Mensaje(res) 'Mensaje indicando si se elimino o no 
                    CargarHorario()
                Else
                    res = "Registro no fue Eliminado"
                    Mensaje(res) 'Mensaje indicando si se elimino o no el registro
                End If
            End If
            formupdate.Dispose()
        End If
        ' Reached on every path past the first check, including a cancelled dialog, so the editor
        ' is left empty for a new row.
        AgregarNuevosHorarios()
    End Sub

    Private Sub Primero()
        ' Each move first makes sure dtCodigo is loaded, then shifts the binding position and
        ' rebinds so the employee fields and the schedule grid follow the new row.
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        ' The binding manager keeps the position within the rows, so a step back from the first
        ' employee leaves the position at 0.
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
        ' Count - 1 is the index of the last employee; for example 40 employees give position 39.
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub
    Private Sub Buscar()
        Dim reg As Long, Numero As Long
        ' Buscar_Tabla shows the employee search over surname, name, identity document and IPS
        ' number and leaves the chosen key in Campo_clave_tablas; 0 is treated as nothing chosen.
        Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
        If Not (Campo_clave_tablas = 0) Then
            TextBox1.Tag = Campo_clave_tablas
            ' The employee fields and the schedule are filled straight from the key, without
            ' bindings.
            AsignarDataBindsBuscar(Campo_clave_tablas)
            Numero = dtCodigo.Rows.Count
            reg = 1
            ' Linear scan for the row holding the chosen key, counted from 1 in reg: with 3 rows
            ' and the match in the second, reg stops at 2 and position 1 is set; with no match reg
            ' ends at 4 and position 3 is requested.
            While reg <= Numero
                If dtCodigo.Rows(reg - 1)("CODEMPLEADO") = Campo_clave_tablas Then
                    Exit While
                End If
                reg += 1
            End While
            ' Only the binding position moves here; AsignarDataBinds is not called, so the
            ' controls keep what AsignarDataBindsBuscar loaded until the next navigation.
            Me.BindingContext(dtCodigo).Position = reg - 1
            Exit Sub
        End If
    End Sub
#Region "Funciones Complementarias de BD"

    ''' <summary>
    ''' Removes the bindings of the employee and time controls; the values already shown stay in
    ''' them, so the controls can afterwards be set directly without writing into dtCodigo.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        'Limpia la informacion de los datadatabinds
        TextBox1.DataBindings.Clear()
        Label2.DataBindings.Clear()
        DateTimePicker1.DataBindings.Clear()
        DateTimePicker2.DataBindings.Clear()
        DateTimePicker3.DataBindings.Clear()
        DateTimePicker4.DataBindings.Clear()
        Fuente()
    End Sub
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        ' Adding the bindings fills Tag, Text and Label2 from the current row of dtCodigo;
        ' CargarHorario reads that Tag as the employee code, and the bindings are dropped right
        ' after so later edits and searches can set the fields freely.
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODEMPLEADO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMEMPLEADO"))
        Label2.DataBindings.Add(New Binding("Text", dtCodigo, "EMPLEADO"))
        CargarHorario()
        LimpiarDatabinds()
    End Sub
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()
        ' Reads the code that Buscar placed in TextBox1.Tag rather than the parameter, and looks
        ' up the employee number and the full name separately for that code.
        TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        CargarHorario()
        LimpiarDatabinds()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Any character missing from StringCadena is swallowed. Enter moves to the start date, and
        ' '*' (code 42) opens the code search; the shared values set before ShowDialog tell that
        ' dialog which table and fields to search.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha1.Focus()
            End If
            If KeyAscii = 42 Then
                Dim BuscarC As New BuscarCodigo
                CodigoBus = "CODEMPLEADO"
                DescripcionBus = "LTRIM(APELLIDO +' '+ NOMBRE)"
                NumCodigoBus = "NUMEMPLEADO"
                NombretablaBus = "EMPLEADO"
                BuscarC.ShowDialog()
                If BuscarC.DialogResult = Windows.Forms.DialogResult.OK Then
                    Dim res As parametros
                    res = BuscarC.ResultadoBusqueda
                    ' On OK the chosen code becomes the current employee and the schedule is
                    ' loaded for it, regardless of the position in dtCodigo.
                    TextBox1.Tag = res.CodBuscar
                    TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", res.CodBuscar, EmpCodigo)
                    Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", res.CodBuscar, EmpCodigo)
                    CargarHorario()
                End If
                BuscarC.Dispose()
                KeyAscii = 0
            End If
        End If
        ' A zeroed key code marks the keystroke as handled, so the character never reaches the
        ' text box.
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' In the editor, Enter moves focus along start date, end date, hours and the four time
        ' pickers, and '*' shows a hint through Mensaje.
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TxtMoneda1.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    Private Sub Txtmoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            DateTimePicker1.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub DateTimePicker1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            DateTimePicker2.Focus()
        End If
        If KeyAscii = 42 Then
            ' '*' turns the picker on and sets it to today's date string, which converts to today
            ' at midnight.
            Mensaje("Fecha de Hoy")
            DateTimePicker1.Checked = True
            DateTimePicker1.Value = Now.ToShortDateString
        End If
    End Sub
    Private Sub DateTimePicker2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            DateTimePicker3.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje("Fecha de Hoy")
            DateTimePicker2.Checked = True
            DateTimePicker2.Value = Now.ToShortDateString
        End If
    End Sub
    Private Sub DateTimePicker3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            DateTimePicker4.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje("Fecha de Hoy")
            DateTimePicker3.Checked = True
            DateTimePicker3.Value = Now.ToShortDateString
        End If
    End Sub
    Private Sub DateTimePicker4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            ' Enter on the last time picker saves the row, so a whole row can be keyed in without
            ' the mouse.
            AgregarHorario()
        End If
        If KeyAscii = 42 Then
            Mensaje("Fecha de Hoy")
            DateTimePicker4.Checked = True
            DateTimePicker4.Value = Now.ToShortDateString
        End If
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' The Up and Down arrows walk the same order as Enter, and Up from the employee code wraps
        ' round to the last time picker; Handled keeps the control from also acting on the arrow.
        Select Case e.KeyCode
            Case Keys.Up
                DateTimePicker4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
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
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Txtmoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                DateTimePicker1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Checks the typed employee number for EmpCodigo, handing the check the delete button, the
        ' code box and the name label; whatever text it returns is shown through Mensaje.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox1, Label2, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo))
    End Sub

    Private Sub Fuente()
        ' An unchecked time picker is drawn struck out so an unset time stands out; the size is
        ' TAMANO1 plus a quarter point.
        If DateTimePicker1.Checked = False Then
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), (FontStyle.Strikeout))
        Else
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), (FontStyle.Regular))
        End If
        If DateTimePicker2.Checked = False Then
            DateTimePicker2.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), (FontStyle.Strikeout))
        Else
            DateTimePicker2.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), (FontStyle.Regular))
        End If
        If DateTimePicker3.Checked = False Then
            DateTimePicker3.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), (FontStyle.Strikeout))
        Else
            DateTimePicker3.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), (FontStyle.Regular))
        End If
        If DateTimePicker4.Checked = False Then
            DateTimePicker4.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), (FontStyle.Strikeout))
        Else
            DateTimePicker4.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), (FontStyle.Regular))
        End If
    End Sub
    Private Sub DateTimePicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged, DateTimePicker2.ValueChanged, DateTimePicker3.ValueChanged, DateTimePicker4.ValueChanged
        'Cambia la fuente dependiendo de si se han cambiado los checkbox al desmarcarlos o marcarlos
        Fuente()
    End Sub
    Private Sub CargarHorario()
        Dim tablaHora As New DataTable
        ' Fetches the stored schedule rows of the employee whose code is in TextBox1.Tag.
        tablaHora = sentenciaHorario.DsRecorrerHorario(Val(TextBox1.Tag))
        AgregarNuevosHorarios()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is detached while the
        ' table is refilled (once emptied, which also drops its selection of lines that may no
        ' longer exist), and takes no focus while it has no lines.
        dgHorario.Enabled = tablaHora.Rows.Count <> 0
        'Carga la tabla
        dtHorario.Rows.Clear()
        ' The loop below rebuilds dtHorario while the grid is detached, which is why DataSource is
        ' cleared before it starts.
        dgHorario.DataSource = Nothing
        'Inserta en la tabla los horarios obtenidos
        Try
            ' Each fetched row is pushed through the editor controls and copied back by
            ' MakeDatasetHorario, so the grid shows dates as Fecha1 and Fecha2 format them and
            ' hours as TxtMoneda1 formats them; the four times go through the form fields instead,
            ' and AgregarNuevosHorarios empties the editor after each copy.
            Dim i As Integer
            For i = 0 To tablaHora.Rows.Count - 1
                DateTimePicker1.Tag = tablaHora.Rows(i)("CODIGO")
                Fecha1.Text = tablaHora.Rows(i)("FECHADESDE")
                Fecha2.Text = tablaHora.Rows(i)("FECHAHASTA")
                TxtMoneda1.TextoSQL(CDec(tablaHora.Rows(i)("HORAS")))
                entradaAm = tablaHora.Rows(i)("ENTRADASAM")
                salidaAm = tablaHora.Rows(i)("SALIDASAM")
                entradaPM = tablaHora.Rows(i)("ENTRADASPM")
                salidaPM = tablaHora.Rows(i)("SALIDASPM")
                CheckBox1.Checked = tablaHora.Rows(i)("TIPOAUSENCIA")
                MakeDatasetHorario()
                AgregarNuevosHorarios()
            Next

        Catch ex As Exception
            ' A row that fails to convert ends the loop early; the rows copied before it are still
            ' shown by the Finally block.
            MsgBox(ex.ToString)

        Finally
            tablaHora.Dispose()
            MakeStyleHorario()
            ' With rows, the grid is rebound and its cursor placed on the last one, so three rows
            ' put it on row 2; with none, the style is removed and the grid stays unbound.
            If dtHorario.Rows.Count <> 0 Then
                dgHorario.DataSource = dtHorario
                Dim nuevaFila As Integer = dtHorario.Rows.Count - 1
                Dim celdaActiva As New DataGridCell(nuevaFila, 0)
                dgHorario.CurrentCell = celdaActiva
            Else
                dgHorario.TableStyles.Clear()
                dgHorario.DataSource = Nothing
            End If
            ' Leaves the editor empty and ready for a new row whatever happened in the loop, since
            ' the loop used it as scratch space.
            AgregarNuevosHorarios()
        End Try
    End Sub
    Private Sub MakeTableHorario()
        ' Column names and types are fixed here; MakeDatasetHorario, CargarLineaHorario and the
        ' grid style all address these columns by name.
        dtHorario = New DataTable("dtHorario")
        dtHorario.Clear()
        Dim c0 As New DataColumn("LIN", GetType(Long))
        Dim c1 As New DataColumn("CODIGO", GetType(Long))
        Dim c2 As New DataColumn("FECHADESDE", GetType(String))
        Dim c3 As New DataColumn("FECHAHASTA", GetType(String))
        Dim c4 As New DataColumn("HORAS", GetType(String))
        Dim c5 As New DataColumn("ENTRADAAM", GetType(String))
        Dim c6 As New DataColumn("SALIDAAM", GetType(String))
        Dim c7 As New DataColumn("ENTRADAPM", GetType(String))
        Dim c8 As New DataColumn("SALIDAPM", GetType(String))
        Dim c9 As New DataColumn("DESDEDIA", GetType(String))
        Dim c10 As New DataColumn("HASTADIA", GetType(String))
        Dim c11 As New DataColumn("TIPO", GetType(Boolean))
        dtHorario.Columns.Add(c0)
        dtHorario.Columns.Add(c1)
        dtHorario.Columns.Add(c2)
        dtHorario.Columns.Add(c3)
        dtHorario.Columns.Add(c4)
        dtHorario.Columns.Add(c5)
        dtHorario.Columns.Add(c6)
        dtHorario.Columns.Add(c7)
        dtHorario.Columns.Add(c8)
        dtHorario.Columns.Add(c9)
        dtHorario.Columns.Add(c10)
        dtHorario.Columns.Add(c11)
    End Sub
    Dim newRow1 As DataRow, i As Integer
    Dim entradaAm As String, salidaAm As String, entradaPM As String, salidaPM As String, tipo As Integer
    Private Sub MakeDatasetHorario()
        ' Appending a row resets the picked line to 0 and the detail state to 0.
        linea = 0
        estadoDetalle = 0
        ' LIN is numbered from 1: with two rows present, i is 3, the new row gets LIN 3 and is
        ' filled at index 2, which is its index because Rows.Add appends at the end.
        i = dtHorario.Rows.Count + 1
        newRow1 = dtHorario.NewRow
        newRow1("LIN") = i
        dtHorario.Rows.Add(newRow1)
        dtHorario.Rows(i - 1)("CODIGO") = DateTimePicker1.Tag
        dtHorario.Rows(i - 1)("FECHADESDE") = Fecha1.FechaCadena
        dtHorario.Rows(i - 1)("FECHAHASTA") = Fecha2.FechaCadena
        dtHorario.Rows(i - 1)("HORAS") = TxtMoneda1.Text
        dtHorario.Rows(i - 1)("ENTRADAAM") = entradaAm
        dtHorario.Rows(i - 1)("SALIDAAM") = salidaAm
        dtHorario.Rows(i - 1)("ENTRADAPM") = entradaPM
        dtHorario.Rows(i - 1)("SALIDAPM") = salidaPM
        dtHorario.Rows(i - 1)("TIPO") = CheckBox1.Checked
    End Sub
    Private Sub MakeStyleHorario()
        Dim ts1 As New DataGridTableStyle
        ' The style applies only while MappingName equals the TableName given to dtHorario in
        ' MakeTableHorario; LIN, CODIGO, DESDEDIA and HASTADIA get no column style and so are not
        ' shown.
        ts1.MappingName = "dtHorario"
        ts1.AlternatingBackColor = Color.LightGray
        ts1.AllowSorting = False
        ' Rows are never edited in the grid itself; changes go only through the editor controls
        ' and AgregarHorario.
        ts1.ReadOnly = True
        Dim ColStylefDesde As New DataGridTextBoxColumn
        ColStylefDesde.MappingName = "FECHADESDE"
        ColStylefDesde.HeaderText = "Desde"
        ColStylefDesde.Width = 90
        ts1.GridColumnStyles.Add(ColStylefDesde)
        ColStylefDesde = New DataGridTextBoxColumn
        ColStylefDesde.MappingName = "FECHAHASTA"
        ColStylefDesde.HeaderText = "Hasta"
        ColStylefDesde.Width = 90
        ts1.GridColumnStyles.Add(ColStylefDesde)
        ColStylefDesde = New DataGridTextBoxColumn
        ColStylefDesde.MappingName = "HORAS"
        ColStylefDesde.HeaderText = "Horas Trabajadas"
        ColStylefDesde.Width = 100
        ts1.GridColumnStyles.Add(ColStylefDesde)
        ColStylefDesde = New DataGridTextBoxColumn
        ColStylefDesde.MappingName = "ENTRADAAM"
        ColStylefDesde.HeaderText = "Entrada"
        ColStylefDesde.Width = 90
        ts1.GridColumnStyles.Add(ColStylefDesde)
        ColStylefDesde = New DataGridTextBoxColumn
        ColStylefDesde.MappingName = "SALIDAAM"
        ColStylefDesde.HeaderText = "Salida"
        ColStylefDesde.Width = 90
        ts1.GridColumnStyles.Add(ColStylefDesde)
        ColStylefDesde = New DataGridTextBoxColumn
        ColStylefDesde.MappingName = "ENTRADAPM"
        ColStylefDesde.HeaderText = "Entrada"
        ColStylefDesde.Width = 90
        ts1.GridColumnStyles.Add(ColStylefDesde)
        ColStylefDesde = New DataGridTextBoxColumn
        ColStylefDesde.MappingName = "SALIDAPM"
        ColStylefDesde.HeaderText = "Salida"
        ColStylefDesde.Width = 90
        ts1.GridColumnStyles.Add(ColStylefDesde)
        Dim BoolCol As New DataGridBoolColumn
        BoolCol.MappingName = "TIPO"
        BoolCol.HeaderText = "Tipo"
        BoolCol.Width = 50
        ts1.GridColumnStyles.Add(BoolCol)
        ts1.SelectionBackColor = System.Drawing.Color.PaleGreen
        dgHorario.ReadOnly = True
        ' Clearing first keeps exactly one style in place, since CargarHorario builds a new one on
        ' each load.
        dgHorario.TableStyles.Clear()
        dgHorario.TableStyles.Add(ts1)

    End Sub
    Private Sub AgregarHorario()
        Dim res As String
        ' Checks in order: an employee, a start date, an end date not before the start when one is
        ' given, and at least one checked time picker; the first failure shows its message,
        ' focuses that field and saves nothing.
        If TextBox1.Text.Trim = "" Then
            res = "Ingrese un Empleado"
            Mensaje(res)
            TextBox1.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena = "" Then
            res = "Ingrese una Fecha de Vigencia"
            Mensaje(res)
            Fecha1.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' An end date equal to the start date is accepted; only an earlier one is refused.
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                res = "La fecha debe ser mayor"
                Mensaje(res)
                Fecha2.Focus()
                Exit Sub
            End If
        End If
        If DateTimePicker1.Checked = False And DateTimePicker2.Checked = False And DateTimePicker3.Checked = False And DateTimePicker4.Checked = False Then
            res = "Debe Ingresar el Horario de Trabajo del Empleado"
            Mensaje(res)
            DateTimePicker1.Focus()
            Exit Sub
        Else
            ' Tag 0 means the editor holds a new row, inserted for the employee in TextBox1.Tag;
            ' otherwise the row with that code is updated. Unchecked pickers still pass their
            ' base-date Value to the data layer.
            If Val(DateTimePicker1.Tag) = 0 Then
                If sentenciaHorario.Insertar(Val(TextBox1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, DateTimePicker1.Value, DateTimePicker2.Value, DateTimePicker3.Value, DateTimePicker4.Value, TxtMoneda1.TxtMonedaBase, CheckBox1.Checked, UsuCodigo, EmpCodigo) Then
                    res = "Registro guardado correctamente"
                    Mensaje(res) 'Mensaje indicando si se agrego o no 
                Else
                    res = "El registro no se ha guardado"
                    Mensaje(res) 'Mensaje indicando si se agrego o no
                    ' On failure the editor keeps its contents so the user can correct them and
                    ' try again.
                    Exit Sub
                End If
            Else
                If sentenciaHorario.Modificar(Val(DateTimePicker1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, DateTimePicker1.Value, DateTimePicker2.Value, DateTimePicker3.Value, DateTimePicker4.Value, TxtMoneda1.TxtMonedaBase, CheckBox1.Checked, UsuCodigo, EmpCodigo) Then
                    res = "Registro Modificado"
                    Mensaje(res) 'Mensaje indicando si se modifico o no 
                Else
                    res = "Registro No se Modifico"
                    Mensaje(res) 'Mensaje indicando si se modifico o no el registro
                    Exit Sub
                End If
            End If
            ' On success the editor is emptied and the grid reloaded from the data layer, so it
            ' shows the values as stored.
            AgregarNuevosHorarios()
            CargarHorario()
        End If
    End Sub
    Private Sub AgregarNuevosHorarios()
        ' Puts the editor in new-row state: code 0, empty dates, hours and time fields, all
        ' pickers at the base date and unchecked. Unlike Limpiar, CheckBox1 ends unchecked here.
        DateTimePicker1.Tag = 0
        DateTimePicker1.Checked = True
        DateTimePicker2.Checked = True
        DateTimePicker3.Checked = True
        DateTimePicker4.Checked = True
        DateTimePicker1.Value = "01/01/1900 00:00:00"
        DateTimePicker2.Value = "01/01/1900 00:00:00"
        DateTimePicker3.Value = "01/01/1900 00:00:00"
        DateTimePicker4.Value = "01/01/1900 00:00:00"
        TxtMoneda1.Text = ""
        entradaAm = ""
        salidaAm = ""
        entradaPM = ""
        salidaPM = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        DateTimePicker1.Checked = False
        DateTimePicker2.Checked = False
        DateTimePicker3.Checked = False
        DateTimePicker4.Checked = False
        CheckBox1.Checked = False
        Fuente()
        DateTimePicker1.Focus()
    End Sub
    Private Sub CargarLineaHorario()
        'Carga el registro seleccionado del detalle
        DateTimePicker1.Checked = True
        ' Loads dtHorario row linea into the editor: pickers are checked first so the assigned
        ' times show, each stored time string is joined to the base date 01/01/1900, and CODIGO
        ' goes into DateTimePicker1.Tag so a later save updates this row instead of inserting one.
        DateTimePicker2.Checked = True
        DateTimePicker3.Checked = True
        DateTimePicker4.Checked = True
        DateTimePicker1.Tag = dtHorario.Rows(linea)("CODIGO")
        Fecha1.Text = dtHorario.Rows(linea)("FECHADESDE")
        Fecha2.Text = dtHorario.Rows(linea)("FECHAHASTA")
        TxtMoneda1.TextoSQL(dtHorario.Rows(linea)("HORAS"))
        DateTimePicker1.Value = "01/01/1900 " & dtHorario.Rows(linea)("ENTRADAAM")
        DateTimePicker2.Value = "01/01/1900 " & dtHorario.Rows(linea)("SALIDAAM")
        DateTimePicker3.Value = "01/01/1900 " & dtHorario.Rows(linea)("ENTRADAPM")
        DateTimePicker4.Value = "01/01/1900 " & dtHorario.Rows(linea)("SALIDAPM")
        CheckBox1.Checked = dtHorario.Rows(linea)("TIPO")
        Fuente()
    End Sub
    Private Sub EliminarHorario()
        'Elimina una linea del Horario
        If linea < 0 Then Exit Sub
        ' A negative linea, from a click outside the grid rows, has already stopped the delete
        ' above.
        Dim form As frmMensaje
        Dim res As String
        ' With code 0 no stored row is loaded, so only the grid highlight is removed; otherwise
        ' the row with that code is deleted after confirmation and the grid reloaded.
        If Val(DateTimePicker1.Tag) = 0 Then
            Try
                dgHorario.UnSelect(dgHorario.CurrentRowIndex)
            Catch ex As Exception
            Finally
                DateTimePicker1.Focus()
            End Try
        Else
            form = New frmMensaje
            form.lblMensaje.Text = "Desea eliminar este detalle?"
            form.ShowDialog()
            If form.DialogResult = Windows.Forms.DialogResult.Yes Then
                Try
                    ' Any exception from the data layer is reported to the user as no line
                    ' selected.
                    If sentenciaHorario.Eliminar(Val(TextBox1.Tag), Val(DateTimePicker1.Tag), DateTimePicker1.Value, DateTimePicker2.Value, DateTimePicker3.Value, DateTimePicker4.Value, TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) Then
                        AgregarNuevosHorarios()
                        CargarHorario()
                        res = "Registro Eliminado"
                        Mensaje(res) 'Mensaje indicando si elimino o no el registro de detalle
                    Else
                        res = "Registro no fue Eliminado"
                        Mensaje(res) 'Mensaje indicando si se elimino o no el registro
                    End If
                Catch ex As Exception
                    res = "Seleccione una Linea!"
                    Mensaje(res) 'Mensaje indicando que para eliminar debe seleccionar una linea de detalle
                End Try
                estadoDetalle = 0
            Else
                ' Declining only removes the highlight; the editor keeps the loaded row.
                dgHorario.UnSelect(dgHorario.CurrentRowIndex)
            End If
            form.Dispose()
        End If
    End Sub
    Private Sub dgHorario_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgHorario.MouseUp
        Dim ultimalinea As Integer
        Try
            Dim myDataGrid As DataGrid = CType(sender, DataGrid)
            Dim myHitTestInfo As DataGrid.HitTestInfo
            ' HitTest gives the grid row under the pointer, -1 when the click is not on a row;
            ' that row is highlighted and loaded into the editor, and estadoDetalle becomes 2.
            myHitTestInfo = myDataGrid.HitTest(e.X, e.Y)
            ultimalinea = linea
            linea = myHitTestInfo.Row
            dgHorario.Select(myHitTestInfo.Row)
            estadoDetalle = 2
            CargarLineaHorario()
        Catch ex As Exception
            ' If highlighting or loading throws, as for a click outside the rows, linea returns to
            ' the line picked before, so EliminarHorario still works on that line.
            linea = ultimalinea
        Finally
            ' Focus always ends on the first time picker, ready for editing.
            DateTimePicker1.Focus()
        End Try
    End Sub
#End Region

#End Region

#End Region

    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles volcar1.MouseMove
        ' volcar1 and volcar2, like borrar1 and borrar2, are two images of one button: moving over
        ' the first swaps in the second, leaving the second swaps back, and the save and delete
        ' clicks are handled on the second.
        volcar1.Visible = False
        volcar2.Visible = True
    End Sub
    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles volcar2.MouseLeave
        volcar1.Visible = True
        volcar2.Visible = False
    End Sub
    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles borrar1.MouseMove
        borrar1.Visible = False
        borrar2.Visible = True
    End Sub
    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles borrar2.MouseLeave
        borrar1.Visible = True
        borrar2.Visible = False
    End Sub

#Region "Informes"

    Private Sub infHorario()
        ' Each click opens a new non-modal viewer holding a new report, filled from
        ' informe.infHorario for the scope in tipo (0 all employees, 1 this one) and the employee
        ' code in TextBox1.Tag.
        Ver = New VerInformes
        reporte = New Reportes.infHorario
        reporte.SetDataSource(informe.infHorario(tipo, Val(TextBox1.Tag)))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

#End Region

    Private Sub volcar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles volcar1.Click

    End Sub
End Class
