' A Windows Forms screen that keeps a list of dated entries for one employee at a time, each date
' paired with a nomenclature text. Employees come from dtCodigo, loaded once through sentHorario.
' The navigation buttons move a binding position over that table, and the search paths set the
' employee directly. Every change of employee calls CargarHorario, which rebuilds dtHorario from
' sentHorario and shows it in dgHorario. The Fecha1 and TextBox27 entry fields are used both to
' edit a line and to carry each row into the table during a reload. Window state and the two
' gradient colours are read from ElriVo.xml on load and written back to it on closing.
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports RRHH.Funcion
''' <summary>
''' Clase para la utilización de un Horario por día.
''' </summary>
Public Class VariablePorDia
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Data access object behind every read, insert, modify and delete of the employee's dated
    ''' entries.
    ''' </summary>
    Private sentHorario As New SentNomenclaturaPorDia.NomenclaturaPorDia
    ''' <summary>
    ''' Set to True so that the first VerificarDatos call loads dtCodigo; it is cleared after that
    ''' load, so later navigation reuses the same table.
    ''' </summary>
    Private CargarDatos As Boolean = True
    ''' <summary>
    ''' Employee list that the navigation buttons walk through with BindingContext; it must hold
    ''' CODEMPLEADO, NUMEMPLEADO and EMPLEADO columns for AsignarDataBinds.
    ''' </summary>
    Private dtCodigo As DataTable
    ''' <summary>
    ''' Grid source rebuilt by CargarHorario; its table name "dtHorario" must match the MappingName
    ''' in MakeStyleHorario, or the column style is not applied.
    ''' </summary>
    Private dtHorario As DataTable
    Private Color1 As String
    Private Color2 As String
    Private estadoDetalle As Integer
    ''' <summary>
    ''' Zero-based index into dtHorario of the line last clicked in the grid, read by
    ''' CargarLineaHorario and tested by EliminarHorario.
    ''' </summary>
    Private linea As Integer
    Private newRow1 As DataRow
    Private i As Integer
    ''' <summary>
    ''' Organisational codes of the current employee, re-read from EMPLEADO before saves and on
    ''' validation, and passed to every sentHorario write.
    ''' </summary>
    Private codsucursal As Long
    Private coddivision As Long
    Private coddepartamento As Long
    Private salidaPM As String
    Private tipo As Integer
    ''' <summary>
    ''' Set to 1 only while the calendar was opened from PictureBox1, so MonthCalendar1_DateSelected
    ''' copies a date into Fecha1 only in that case.
    ''' </summary>
    Private f1 As Integer
#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Refresh repaints the gradient with the new colour. The names of the last change are kept.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString()
        Color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient between the two picker colours. An
    ''' empty client area, such as a minimized window, makes the brush constructor throw, and the
    ''' empty Catch then skips painting. The Finally disposes the brush only if it was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is stretched over the client rectangle, so any size change needs a full repaint
    ''' rather than only the newly exposed area.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Under configuration/Usuario, an
    ''' add entry whose key is the form name sets the window state: "1" means maximized and any
    ''' other value means normal. Keys with the suffixes Color1 and Color2 name the two picker
    ''' colours. Every add entry must carry key and value attributes.
    ''' </summary>
    Private Sub Configuraciones()

        'Obtener el archivo XML donde esta la configuracion
        Dim fi As FileInfo
        Dim miAssembly As System.Reflection.Assembly
        Dim miXmlDocument As XmlDocument


        miAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        Dim miDirectory As String = miAssembly.Location


        miDirectory = Path.GetDirectoryName(miDirectory)
        fi = New FileInfo(miDirectory & "\ElriVo.xml")

        miXmlDocument = New XmlDocument
        ' With no resolver, loading does not fetch external DTDs or entities referenced by the
        ' file.
        miXmlDocument.XmlResolver = Nothing

        miXmlDocument.Load(fi.FullName)
        ' Throws if the configuration or Usuario element is missing, because Item returns Nothing
        ' and the loop then has nothing to enumerate.
        For Each tmpNode As XmlNode In miXmlDocument.Item("configuration").Item("Usuario")

            If tmpNode.Name = "add" Then

                If tmpNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then

                    If tmpNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If tmpNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(tmpNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If tmpNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(tmpNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Only keys already present in ElriVo.xml are written back; missing entries are not created.
    ''' Any state other than maximized, including minimized, is stored as "0".
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing

        'obtener el Archivo
        Dim fi As FileInfo
        Dim miAssembly As System.Reflection.Assembly
        Dim miXmlDocument As XmlDocument

        miAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        Dim miDirectory As String = miAssembly.Location

        miDirectory = Path.GetDirectoryName(miDirectory)
        fi = New FileInfo(miDirectory & "\ElriVo.xml")


        miXmlDocument = New XmlDocument
        miXmlDocument.XmlResolver = Nothing

        miXmlDocument.Load(fi.FullName)
        Dim tmpNode As XmlNode
        For Each tmpNode In miXmlDocument.Item("configuration").Item("Usuario")
            If tmpNode.Name = "add" Then
                If tmpNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        tmpNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        tmpNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If tmpNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    tmpNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If tmpNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    tmpNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If

        Next
        ' The file is rewritten on every close, even when no value changed.
        miXmlDocument.Save(fi.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character code 27 (Escape) closes the form, which
    ''' also runs _Closing and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim Tecla As Short = Asc(e.KeyChar)
        If Tecla = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Procedimiento Para la Carga de Valores en el Data Set
    ''' </summary>
    ''' <remarks>
    ''' Se carga el Data Set con los valores pertenecientes al Horario.
    ''' </remarks>
    Private Sub VerificarDatos()
        ' dtCodigo must already exist, since Texto creates it empty; otherwise the Rows.Clear call
        ' fails. After the load, AsignarDataBinds shows the first employee and that employee's
        ' entries.
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = sentHorario.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Procedimiento para limpiar los Datos de las Etiquetas.
    ''' </summary>
    ''' <remarks>
    ''' Se limpian los datos que contiene el formulario.
    ''' </remarks>
    Private Sub Limpiar()
        ' A Tag of 0 means that no employee or line is chosen; Eliminar, AgregarHorario and
        ' Fecha1_Validated test for this value.
        TextBox1.Tag = 0
        TextBox1.Text = ""
        Fecha1.Tag = 0
        Fecha1.ResetText()
        Label2.Text = ""
        MonthCalendar1.Visible = False
        f1 = 0

    End Sub
    ''' <summary>
    ''' Procedimiento para asignacion de Titulo
    ''' </summary>
    ''' <remarks>
    ''' Se asigna los titulos a los controles del formulario.
    ''' </remarks>
    Private Sub Texto()
        ' Both tables are created here, so Texto must run before VerificarDatos and before any
        ' CargarHorario call. _Load keeps that order.
        dtCodigo = New DataTable("CODIGO")
        MakeTableHorario()
        Label1.Text = "Empleado"
        Label5.Text = "Dia "
        Label3.Text = "Nomenclatura "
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

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters: controls are cleared, then tables and captions are built, then saved
        ' window settings are applied, and only then is the employee list loaded and the first
        ' employee shown.
        Principal.AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        VerificarDatos()

    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub

    Private Sub cmdPrimero_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub

    Private Sub cmdUltimo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdReporte.Click
        infHorario()
    End Sub
    ''' <summary>
    ''' A right click asks for the report scope. An answer of "2" (this employee only) sets tipo to
    ''' 1, and any other answer, including cancel, sets it to 0.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim respuesta As String
            respuesta = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados" & vbCrLf & "2 Sólo de este Empleado")
            If respuesta = "2" Then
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


    ''' <summary>
    ''' Deletes the entry identified by the current employee (TextBox1.Tag) and the line code in
    ''' Fecha1.Tag, which a grid click sets through CargarLineaHorario. The entry fields are cleared
    ''' afterwards in every case, including when nothing is deleted.
    ''' </summary>
    Private Sub Eliminar()
        If dtHorario.Rows.Count = 0 Then
            Return
        End If

        If Val(TextBox1.Tag) <> 0 Then
            Dim frmMsg As New frmMensaje
            frmMsg.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            frmMsg.ShowDialog()
            If frmMsg.DialogResult = DialogResult.Yes Then
                ' On success the grid is reloaded from the data source, so the deleted line
                ' disappears without being removed locally.
                If sentHorario.Eliminar(Val(TextBox1.Tag), Val(Fecha1.Tag), coddepartamento, coddivision, codsucursal, UsuCodigo, EmpCodigo, TextBox27.Text.Trim) Then
                    mensaje("Registros Eliminados")
                    CargarHorario()
                Else
                    mensaje("Registro no fue Eliminado")
                End If
            End If
            frmMsg.Dispose()
        End If
        AgregarNuevosHorarios()

    End Sub
    ''' <summary>
    ''' Each move first makes sure the employee list is loaded, then changes the binding position
    ''' and rebinds. AsignarDataBinds copies the new current row into the controls and reloads that
    ''' employee's entries.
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
    Private Sub Buscar()
        ' Buscar_Tabla opens a lookup over EMPLEADO and leaves the chosen CODEMPLEADO in
        ' Campo_clave_tablas; a value of 0 means that nothing was chosen.
        Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
        If Campo_clave_tablas <> 0 Then
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar(Campo_clave_tablas)
            Dim i As Long
            ' Finds the row of the chosen employee so that later Primero/Anterior/Siguiente moves
            ' start from it. For example, a match at the fifth row exits with i = 5, and the
            ' position becomes 4.
            For i = 1 To dtCodigo.Rows.Count
                If dtCodigo.Rows(i - 1).Item("CODEMPLEADO") = Campo_clave_tablas Then
                    Exit For
                End If
            Next
            Me.BindingContext(dtCodigo).Position = i - 1
        End If
    End Sub
    Private Sub LimpiarDatabinds()
        TextBox1.DataBindings.Clear()
        Label2.DataBindings.Clear()
        Fecha1.DataBindings.Clear()
        TextBox27.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' The bindings are added only to pull values from the current dtCodigo row into TextBox1 and
    ''' Label2. They are removed again after the reload, so typing in these controls does not write
    ''' back into dtCodigo. The organisational codes are not refreshed here; that happens on
    ''' validation or save.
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
    ''' The search path fills the same controls by direct lookups on the EMPLEADO table for the code
    ''' already placed in TextBox1.Tag, instead of by binding.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()
        TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)


        CargarHorario()
        LimpiarDatabinds()

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Tecla As Short = Asc(e.KeyChar)
        ' Characters missing from StringCadena are set to 0 and swallowed by the final check.
        ' Enter (13) moves to Fecha1, and '*' (42) opens the employee lookup and is swallowed
        ' after it.
        If InStr(StringCadena, Chr(Tecla)) = 0 Then
            Tecla = 0
        Else
            If Tecla = 13 Then
                Fecha1.Focus()
            End If
            If Tecla = 42 Then
                Dim Buscar As New BuscarCodigo
                CodigoBus = "CODEMPLEADO"
                DescripcionBus = "LTRIM(APELLIDO +' '+ NOMBRE)"
                NumCodigoBus = "NUMEMPLEADO"
                NombretablaBus = "EMPLEADO"
                Buscar.ShowDialog()
                If Buscar.DialogResult = Windows.Forms.DialogResult.OK Then
                    Dim valores As parametros
                    valores = Buscar.ResultadoBusqueda
                    TextBox1.Tag = valores.CodBuscar
                    TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", valores.CodBuscar, EmpCodigo)
                    Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", valores.CodBuscar, EmpCodigo)
                    ' After a lookup, the employee's division, department and branch codes are
                    ' refreshed so that the next save or delete uses the new employee's values.
                    coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                    coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                    codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                    CargarHorario()
                End If
                Buscar.Dispose()
                Tecla = Nothing
            End If
        End If
        ' Nothing for a Short is 0, so this catches both rejected characters and the handled '*'.
        If Tecla = Nothing Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves on to the nomenclature box; '*' shows the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Tecla As Short = Asc(e.KeyChar)
        If Tecla = 13 Then
            TextBox27.Focus()
        End If
        If Tecla = 42 Then
            mensaje(Fecha1.Mensaje)
        End If

    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Tecla As Short = Asc(e.KeyChar)
        If Tecla = 13 Then
        End If
        If Tecla = 42 Then
            mensaje(Fecha1.Mensaje)
        End If

    End Sub

    Private Sub Txtmoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Tecla As Short = Asc(e.KeyChar)
        If Tecla = 13 Then
        End If
        If Tecla = 42 Then
            mensaje(Fecha1.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Up and Down arrows move through TextBox1, Fecha1, TextBox27 and then volcar1; the other
    ''' KeyDown handlers below continue this chain.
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
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True

            Case Keys.Down
                TextBox27.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' validacion_codigo_tabla_dependiente checks the typed employee number and returns the text
    ''' for mensaje. The three codes are then reloaded for whatever code it left in TextBox1.Tag.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox1, Label2, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo))
        coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
        coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
        codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
    End Sub

    ''' <summary>
    ''' Procedimiento de carga de los días y nomenclaturas del empleado.
    ''' </summary>
    ''' <remarks>
    ''' Carga el datagrid para realizar operaciones.
    ''' </remarks>
    Private Sub CargarHorario()
        ' Rebuilds the grid for the employee in TextBox1.Tag. The earlier New DataTable is
        ' replaced at once by the query result, which is disposed in the Finally.
        Dim tablahorarioVariable As DataTable

        tablahorarioVariable = New DataTable
        tablahorarioVariable = sentHorario.DsRecorrerDiasInsertadasConNomenclatura(Val(TextBox1.Tag))
        AgregarNuevosHorarios()

        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is detached while the
        ' table is refilled (once emptied, which also drops its selection of lines that may no
        ' longer exist), and takes no focus while it has no lines.
        dgHorario.Enabled = tablahorarioVariable.Rows.Count <> 0
        dtHorario.Rows.Clear()
        dgHorario.DataSource = Nothing

        ' Each fetched row is pushed through the entry controls, because MakeDatasetHorario reads
        ' its values from Fecha1 and TextBox27. AgregarNuevosHorarios clears them after each row,
        ' so no fetched values remain in the fields once the loop ends.
        Try

            For i As Integer = 0 To tablahorarioVariable.Rows.Count - 1

                Fecha1.Tag = tablahorarioVariable.Rows(i).Item("CODIGO")
                Fecha1.Text = tablahorarioVariable.Rows(i).Item("FECHADESDE")
                TextBox27.Text = tablahorarioVariable.Rows(i).Item("DESCRIPCION")
                MakeDatasetHorario()
                AgregarNuevosHorarios()

            Next

        Catch ex As Exception
            ' A failure part-way through keeps the rows added so far; the Finally still styles and
            ' shows them.
            MsgBox(ex.ToString)
        Finally
            tablahorarioVariable.Dispose()
            MakeStyleHorario()

            ' Any non-zero count converts to True. The last grid line becomes the current cell; an
            ' empty table gets no style or source, so the grid shows nothing.
            If dtHorario.Rows.Count Then

                dgHorario.DataSource = dtHorario
                Dim i As Integer = dtHorario.Rows.Count - 1
                Dim cellOne As DataGridCell = New DataGridCell(i, 0)
                'Select the current cell in the DataGrid control
                dgHorario.CurrentCell = cellOne
            Else
                dgHorario.TableStyles.Clear()
                dgHorario.DataSource = Nothing
            End If

            ' Setting the current cell can move the focus into the grid, so the entry fields are
            ' cleared and focused again at the end.
            AgregarNuevosHorarios()
        End Try
    End Sub

    Private Sub MakeTableHorario()
        dtHorario = New DataTable("dtHorario")
        dtHorario.Clear()

        ' The column order differs from the grid order (NOMENCLATURA is added before DIAS); the
        ' grid shows columns by MappingName in MakeStyleHorario, so only names matter. LIN is a
        ' 1-based line number and is not shown.
        Dim lin As DataColumn = New DataColumn("LIN", GetType(Long))
        Dim column As DataColumn = New DataColumn("CODIGO", GetType(Long))
        Dim column1 As DataColumn = New DataColumn("FECHADESDE", GetType(String))
        Dim column11 As DataColumn = New DataColumn("DIAS", GetType(String))
        Dim column13 As DataColumn = New DataColumn("NOMENCLATURA", GetType(String))
        Dim column4 As DataColumn = New DataColumn("HORAS", GetType(String))
        Dim column5 As DataColumn = New DataColumn("ENTRADAAM", GetType(String))
        Dim column6 As DataColumn = New DataColumn("SALIDAAM", GetType(String))
        Dim column7 As DataColumn = New DataColumn("ENTRADAPM", GetType(String))
        Dim column8 As DataColumn = New DataColumn("SALIDAPM", GetType(String))
        Dim column81 As DataColumn = New DataColumn("DESDEDIA", GetType(String))
        Dim column82 As DataColumn = New DataColumn("HASTADIA", GetType(String))
        Dim column9 As DataColumn = New DataColumn("TIPO", GetType(Boolean))

        dtHorario.Columns.Add(lin)
        dtHorario.Columns.Add(column)
        dtHorario.Columns.Add(column1)
        dtHorario.Columns.Add(column13)
        dtHorario.Columns.Add(column11)
        dtHorario.Columns.Add(column4)
        dtHorario.Columns.Add(column5)
        dtHorario.Columns.Add(column6)
        dtHorario.Columns.Add(column7)
        dtHorario.Columns.Add(column8)
        dtHorario.Columns.Add(column81)
        dtHorario.Columns.Add(column82)
        dtHorario.Columns.Add(column9)


    End Sub

    ''' <summary>
    ''' Procedimiento para agregar datos al DataTable Horario.
    ''' </summary>
    ''' <remarks>
    ''' Los datos Agregados seran visibles en el Grid de todos los conceptos del Empleado.
    ''' </remarks>
    Private Sub MakeDatasetHorario()
        ' Reset on every row added, so after a reload linea is 0 and EliminarHorario's linea >= 0
        ' check passes until a grid click sets another value.
        linea = 0
        estadoDetalle = 0
        ' The new row's index is the current count. For example, with 2 rows already present i =
        ' 3, LIN is 3, and the values are written to Rows(2).
        i = dtHorario.Rows.Count + 1

        newRow1 = dtHorario.NewRow
        newRow1.Item("LIN") = i

        dtHorario.Rows.Add(newRow1)
        dtHorario.Rows(i - 1).Item("CODIGO") = Fecha1.Tag
        dtHorario.Rows(i - 1).Item("FECHADESDE") = Fecha1.FechaCadena
        ' The weekday name is produced by the database: the date string is placed into a SQL
        ' DATENAME(DW, ...) expression and evaluated by Descripcion_NOMBREDIA.
        dtHorario.Rows(i - 1).Item("DIAS") = funcion.Descripcion_NOMBREDIA("DATENAME(DW, CAST( '" & Fecha1.FechaCadena & "' AS DATETIME))")
        dtHorario.Rows(i - 1).Item("NOMENCLATURA") = TextBox27.Text.Trim()

    End Sub
    ''' <summary>
    ''' Procedimiento para asignar un estilo al datagrid de Horario.
    ''' </summary>
    ''' <remarks>
    ''' Se definen las columnas visibles del datagrid.
    ''' </remarks>
    Private Sub MakeStyleHorario()
        ' Only the date, weekday and nomenclature are shown. Sorting is turned off so that grid
        ' line numbers keep matching dtHorario row indexes, which dgHorario_MouseUp and
        ' CargarLineaHorario rely on.
        Dim ts As New DataGridTableStyle
        ts.MappingName = "dtHorario"
        ts.AlternatingBackColor = Color.LightGray
        ts.AllowSorting = False
        ts.ReadOnly = True
        Dim tc As DataGridTextBoxColumn

        tc = New DataGridTextBoxColumn
        tc.MappingName = "FECHADESDE"
        tc.HeaderText = "Fecha"
        tc.Width = 90
        ts.GridColumnStyles.Add(tc)

        tc = New DataGridTextBoxColumn
        tc.MappingName = "DIAS"
        tc.HeaderText = "Dia"
        tc.Width = 90
        ts.GridColumnStyles.Add(tc)

        tc = New DataGridTextBoxColumn
        tc.MappingName = "NOMENCLATURA"
        tc.HeaderText = "Nomenclatura"
        tc.Width = 90
        ts.GridColumnStyles.Add(tc)


        ts.SelectionBackColor = Color.PaleGreen
        Me.dgHorario.ReadOnly = True
        Me.dgHorario.TableStyles.Clear()
        Me.dgHorario.TableStyles.Add(ts)
    End Sub
    ''' <summary>
    ''' Procedimiento para Agregar o Modificar.
    ''' </summary>
    ''' <remarks>
    ''' Se Agrega o Modifica si existe ya el codigo.
    ''' </remarks>
    Private Sub AgregarHorario()
        ' Employee, date and nomenclature are required in that order; the first missing one gets
        ' the focus and stops the save.
        If TextBox1.Text.Trim = "" Then
            mensaje("Ingrese un Empleado")
            TextBox1.Focus()
            Return
        ElseIf Fecha1.FechaCadena = "" Then
            mensaje("Ingrese una Fecha")
            Fecha1.Focus()
            Return
        ElseIf TextBox27.Text = "" Then
            mensaje("Debe ingresar una nomenclatura")
            TextBox27.Focus()
            Return
        End If

        ' A Fecha1.Tag of 0 means that the fields hold a new entry, so it is inserted. A non-zero
        ' Tag holds the code of a line loaded from the grid, and that line is modified.
        If Val(Fecha1.Tag) = 0 Then
            If TextBox1.Tag <> 0 Then
                coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            End If
            If sentHorario.Insertar(Val(TextBox1.Tag), Fecha1.FechaCadena, coddepartamento, coddivision, CStr(codsucursal), UsuCodigo, EmpCodigo, TextBox27.Text.Trim) Then
                mensaje("Registro guardado correctamente")
            Else
                ' On a failed insert or modify the method returns before clearing, so the typed
                ' values stay in the fields for another try.
                mensaje("El registro no se ha guardado")
                Return
            End If
        Else
            If TextBox1.Tag <> 0 Then
                coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            End If
            If sentHorario.Modificar(Val(Fecha1.Tag), Fecha1.FechaCadena, coddepartamento, coddivision, CStr(codsucursal), UsuCodigo, EmpCodigo, TextBox27.Text.Trim) Then
                mensaje("Registro Modificado")
            Else
                mensaje("Registro No se Modifico")
                Return
            End If
        End If
        AgregarNuevosHorarios()
        CargarHorario()
    End Sub
    ''' <summary>
    ''' Puts the entry area back into new-entry state: a Tag of 0 makes the next AgregarHorario
    ''' insert rather than modify.
    ''' </summary>
    Private Sub AgregarNuevosHorarios()
        Fecha1.Tag = 0
        Fecha1.ResetText()
        TextBox27.Text = ""
        ' The focus leaves the grid before it is refilled and after: Mono's grid takes it when its
        ' line is set and covers that line with its edit box (a click there picks nothing).
        Fecha1.Focus()

    End Sub
    ''' <summary>
    ''' Copies the clicked line back into the entry fields. Because Fecha1.Tag then holds the line's
    ''' code, a following save modifies that line and a delete removes it.
    ''' </summary>
    Private Sub CargarLineaHorario()
        Fecha1.Tag = dtHorario.Rows(linea).Item("CODIGO")
        Fecha1.Text = dtHorario.Rows(linea).Item("FECHADESDE")
        TextBox27.Text = dtHorario.Rows(linea).Item("NOMENCLATURA")

    End Sub
    ''' <summary>
    ''' With no line loaded (Fecha1.Tag = 0) there is nothing to delete, so any grid selection is
    ''' simply dropped. UnSelect errors, for example with no current row, are ignored.
    ''' </summary>
    Private Sub EliminarHorario()
        If linea >= 0 Then
            If Val(Fecha1.Tag) = 0 Then
                Try
                    dgHorario.UnSelect(dgHorario.CurrentRowIndex)

                Catch ex As Exception
                Finally
                    Fecha1.Focus()
                End Try
                Return
            End If
            Dim frmMsg As New frmMensaje
            frmMsg.lblMensaje.Text = "Desea eliminar este detalle?"
            frmMsg.ShowDialog()
            If frmMsg.DialogResult = DialogResult.Yes Then
                Try
                    ' Any exception from the delete call is reported as a missing line selection,
                    ' and estadoDetalle is reset either way.
                    If sentHorario.Eliminar(Val(TextBox1.Tag), Val(Fecha1.Tag), coddepartamento, coddivision, CStr(codsucursal), UsuCodigo, EmpCodigo, TextBox27.Text.Trim) Then
                        AgregarNuevosHorarios()
                        CargarHorario()
                        mensaje("Registro Eliminado")
                    Else
                        mensaje("Registro no fue Eliminado")
                    End If

                Catch ex As Exception
                    mensaje("Seleccione una Linea!")
                End Try

                estadoDetalle = 0
            Else
                dgHorario.UnSelect(dgHorario.CurrentRowIndex)
            End If
            frmMsg.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' HitTest gives the grid line under the pointer. A click outside the lines gives -1, so the
    ''' row lookup in CargarLineaHorario throws, and the Catch restores the previous linea. The
    ''' focus is always returned to Fecha1.
    ''' </summary>
    Private Sub dgHorario_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgHorario.MouseUp
        Dim lineaAnt As Integer
        'controlamos el error
        Try
            Dim grilla As DataGrid = DirectCast(sender, DataGrid)

            Dim myHitTestInfo As DataGrid.HitTestInfo = grilla.HitTest(e.X, e.Y)

            lineaAnt = linea
            linea = myHitTestInfo.Row

            dgHorario.Select(myHitTestInfo.Row)
            estadoDetalle = 2
            CargarLineaHorario()

        Catch ex As Exception
            linea = lineaAnt
        Finally
            Fecha1.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' volcar1/volcar2 and borrar1/borrar2 are image pairs swapped on hover; only volcar2 and
    ''' borrar2 have the Click handlers that save and delete.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles volcar1.MouseMove
        Me.volcar1.Visible = False
        Me.volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles volcar2.MouseLeave
        Me.volcar1.Visible = True
        Me.volcar2.Visible = False

    End Sub

    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles borrar1.MouseMove
        Me.borrar1.Visible = False
        Me.borrar2.Visible = True
    End Sub


    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles borrar2.MouseLeave
        Me.borrar1.Visible = True
        Me.borrar2.Visible = False
    End Sub

    Private Sub infHorario()

    End Sub


    ''' <summary>
    ''' The calendar is shown at a fixed position, and f1 marks that a picked date should be copied
    ''' into Fecha1.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        MonthCalendar1.Visible = True
        MonthCalendar1.Location = New Point(224, 40)
        f1 = 1
    End Sub

    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        Dim fecha As Object

        fecha = MonthCalendar1.SelectionStart

        If f1 = 1 Then
            ' After the date is copied, the calendar closes and the focus moves to the save image,
            ' ready for a click.
            Fecha1.Text = CDate(fecha)
            MonthCalendar1.Visible = False
            f1 = 0
            volcar2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the current employee's division, department and branch whenever the date field is
    ''' left, so that a later save uses up-to-date codes.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated

        If TextBox1.Tag <> 0 Then
            coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
        End If
    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub TextBox27_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox27.TextChanged

    End Sub

    Private Sub TextBox27_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox27.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True

            Case Keys.Down
                volcar1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox27_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox27.KeyPress
        Dim Tecla As Short = Asc(e.KeyChar)
        If Tecla = 13 Then

        End If
    End Sub

    Private Sub volcar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles volcar1.Click

    End Sub

    Private Sub dgHorario_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgHorario.Navigate

    End Sub
End Class
