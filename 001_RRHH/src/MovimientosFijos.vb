' Maintains the fixed payroll movements of each employee. Employees are browsed from a table
' loaded once, and each one's movement lines are listed in a read-only grid where lines can be
' added, modified and deleted. On load, Texto builds the tables and labels, Limpiar empties the
' fields, Configuraciones applies the saved window state and colours, and VerificarDatos loads and
' shows the first employee. Every grid line is filled through the edit controls, which are then
' cleared again. When a line is picked, its code is kept in Fecha1.Tag; a value of 0 means a new
' line, and this choice decides between insert and modify.
Imports System.Data.SqlClient

Partial Class MovimientosFijos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Data-access object behind every query, insert, modify and delete on this form.
    ''' </summary>
    Dim sentMovimientosFijos As New SentMovimientosFijos.MovimientosFijos
    ''' <summary>
    ''' Stays True until the employee table has been fetched. After that, VerificarDatos does
    ''' nothing, so the navigation buttons reuse the same rows.
    ''' </summary>
    Private CargarDatos As Boolean = True

    ''' <summary>
    ''' Employee rows with CODEMPLEADO, NUMEMPLEADO and EMPLEADO, used only as the source that the
    ''' navigation buttons move through.
    ''' </summary>
    Private dtCodigo As DataTable
    ''' <summary>
    ''' The grid's table, built by MakeTableMovimientosFijos and refilled by CargarMovimientosFijos
    ''' for the current employee.
    ''' </summary>
    Private dtMovimientosFijos As DataTable
    ''' <summary>
    ''' Colour names of the two pickers, refreshed by ColorChanged.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    'Variables de Grilla
    Dim estadoDetalle As Integer

    ''' <summary>
    ''' Index of the grid row last clicked, which CargarLineaMovimientosFijos reads.
    ''' MakeDatasetMovimientosFijos resets it to 0.
    ''' </summary>
    Dim linea As Integer
    ''' <summary>
    ''' Working variables of MakeDatasetMovimientosFijos: the row being added and its 1-based line
    ''' number.
    ''' </summary>
    Dim newRow1 As DataRow
    Dim i As Integer
    ''' <summary>
    ''' tipo is the report scope: 1 for the current employee only, 0 for all employees. It is set by
    ''' a right-click on the report button.
    ''' </summary>
    Dim tipo, adicional As Integer
    ''' <summary>
    ''' Decimal places for amounts. It is 0 when the currency in MONEDA1 has no decimals, otherwise
    ''' CANDECIMALESIMPORTE. Both the amount box and the report use it.
    ''' </summary>
    Dim canDecimales As Integer
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Refresh forces a repaint, so OnPaintBackground redraws the gradient with the new picker
    ''' colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the client area with a diagonal gradient from the top-left picker's colour to the
    ''' bottom-right picker's colour, instead of a flat background.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myBrush As Brush
        Try
            ' A new brush is built on every paint because the client rectangle changes with the
            ' form's size.
            myBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(myBrush, Me.ClientRectangle)
        Catch
        Finally
            ' The Finally block disposes the brush even when filling fails. Any exception is
            ' swallowed, so a paint never raises.
            If Not myBrush Is Nothing Then
                myBrush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resize rebuilds the grid style because the first column's width follows the form width: a
    ''' 1000-pixel form gives 1000 - 580 = 420. Errors from the rebuild are ignored.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            MakeStyleMovimientosFijos()
        Catch ex As Exception
        End Try
        ' Refresh repaints the gradient so it stretches to the new client size.
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads the per-form settings from ElriVo.xml in the executing assembly's directory. Entries
    ''' are "add" elements under configuration/Usuario, matched by key. A missing file makes Load
    ''' throw out of the form's load.
    ''' </summary>
    Private Sub Configuraciones()
        Dim MyAssembly As System.Reflection.Assembly
        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim s As String
        Dim AssemblyPath As String = MyAssembly.Location
        s = System.IO.Path.GetDirectoryName(AssemblyPath)
        ' The settings file is looked up beside the assembly, not in the working directory.
        Dim fic As New System.IO.FileInfo(s + "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        ' With no resolver, the document loads without fetching any external resource it
        ' references.
        doc.XmlResolver = Nothing
        doc.Load(fic.FullName)
        Dim nodo As System.Xml.XmlNode
        ' The indexers take the first configuration element and the first Usuario child within it;
        ' only that Usuario's children are scanned.
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                ' The key equal to the form's name holds the window state: "1" means maximized,
                ' and any other value means normal.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' Colors are stored by name; a name that is not a known colour is read back as
                    ' its hex ARGB value.
                    TopLeftColor.Color = ColorDesdeNombre((nodo.Attributes.GetNamedItem("value").Value.ToString))
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre((nodo.Attributes.GetNamedItem("value").Value.ToString))
                End If
            End If
        Next nodo
    End Sub
    ''' <summary>
    ''' Writes the current window state and picker colours back into the same entries and saves the
    ''' file. Only keys already present are updated; none are added, so a form without entries keeps
    ''' nothing.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim MyAssembly As System.Reflection.Assembly
        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim s As String
        Dim AssemblyPath As String = MyAssembly.Location
        s = System.IO.Path.GetDirectoryName(AssemblyPath)
        Dim fic As New System.IO.FileInfo(s + "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(fic.FullName)
        Dim nodo As System.Xml.XmlNode
        ' Same walk as Configuraciones, so reading and writing use the same keys and the same
        ' Usuario element.
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' The pickers' current colours are written by name, to match Configuraciones.
                    nodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next nodo
        ' The whole document is saved back over the file it was read from.
        doc.Save(fic.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. The Esc character (27) closes the form, which also
    ''' runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Loads the employee table once, then binds it so the first employee and their lines are
    ''' shown.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            ' dtCodigo must already exist here; Texto creates it empty before this runs on load.
            dtCodigo.Rows.Clear()
            ' The query result replaces the table created in Texto, and the binding manager for
            ' the new table starts at position 0.
            dtCodigo = sentMovimientosFijos.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Empties every field and the grid. A Tag of 0 is the "nothing chosen" value that the save and
    ''' delete paths test.
    ''' </summary>
    Private Sub Limpiar()
        Me.TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        TextBox3.Tag = 0
        TextBox3.Text = ""
        Label2.Text = ""
        label7.Text = ""
        Label8.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TxtMoneda1.Text = ""

        'Grilla
        Me.dtMovimientosFijos.Rows.Clear()
        ' The grid is detached as well as emptied, matching the state CargarMovimientosFijos
        ' leaves when an employee has no lines.
        Me.dgMovimientosFijos.DataSource = Nothing
        Me.dgMovimientosFijos.TableStyles.Clear()
    End Sub

    ''' <summary>
    ''' Builds the empty tables, sets the captions and tooltips, and fixes the amount's decimal
    ''' places. It must run before Limpiar and VerificarDatos, which both use the tables it creates.
    ''' </summary>
    Private Sub Texto()
        'Tabla Codigo
        Me.dtCodigo = New DataTable("CODIGO")
        MakeTableMovimientosFijos()
        Me.Label1.Text = "Empleado"
        Me.Label3.Text = "Inicio"
        Me.Label4.Text = "Vencimiento"
        Me.Label5.Text = "Importe"
        Me.Label6.Text = "IVA"
        Me.Label9.Text = "Movimiento"
        ' For example, a currency whose DECIMALES column reads 0 gives canDecimales = 0. Any other
        ' value uses the global CANDECIMALESIMPORTE.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            Me.canDecimales = 0
        Else
            Me.canDecimales = CANDECIMALESIMPORTE
        End If
        Me.TxtMoneda1.TxtMonedaDecimales = canDecimales
        Me.cmdEliminar.Text = "&Eliminar"
        Me.cmdBuscar.Text = "&Buscar"
        Me.cmdPrimero.Text = "&Primero"
        Me.cmdAnterior.Text = "&Anterior"
        Me.cmdSiguiente.Text = "&Siguiente"
        Me.cmdUltimo.Text = "&Ultimo"

        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        Tool1.SetToolTip(cmdReporte, "Haga clik derecho para seleccionar el tipo de informe")

        ' Attached once here rather than with Handles; Texto runs only from _Load, so the handler
        ' is not doubled.
        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' The order matters. Tables are created first, then cleared, then window settings are applied,
    ''' and data is loaded last, once the controls are ready.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Texto()
        Limpiar()
        Configuraciones()
        VerificarDatos()
    End Sub

    'Funcion Eliminar
    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub

    'Funcion IR AL PRIMER REGISTRO
    Private Sub cmdPrimero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub
    'Funcion AL REGISTRO ANTERIOR
    Private Sub cmdAnterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub
    'Funcion AL SIGUIENTE REGISTRO
    Private Sub cmdSiguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub
    'Funcion AL ULTIMO REGISTRO
    Private Sub cmdUltimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub
    'FUNCION BUSCAR
    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
    'FUNCION REPORTES
    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infMovimientosFijos()
    End Sub
    ''' <summary>
    ''' A right-click asks for the report scope. Only the answer "2" limits it to this employee; any
    ''' other answer, including a cancelled box (empty string), selects all employees. The choice
    ''' lasts until the next right-click.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim opcion As String
            opcion = InputBox("Ingrese el tipo de reporte" + vbCrLf + "1 De todos los Empleados" + vbCrLf + "2 Sólo de este Empleado")
            If opcion = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Volcar2 and Borrar2 are the hover images that replace Volcar1 and Borrar1 under the mouse,
    ''' so clicks land on them.
    ''' </summary>
    Private Sub Volcar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarMovimientosFijos()
    End Sub
    Private Sub Borrar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarMovimientosFijos()
    End Sub
#Region "Sentencias SQL"

    ''' <summary>
    ''' Deletes every line of the current employee after confirmation, then reloads the grid. It
    ''' does nothing when the grid has no lines.
    ''' </summary>
    Private Sub Eliminar()
        If Me.dtMovimientosFijos.Rows.Count = 0 Then
            Exit Sub
        End If
        ' A Tag of 0 means no employee is loaded, so there is nothing to delete.
        If Val(Me.TextBox1.Tag) <> 0 Then
            Dim confirmacion As New frmMensaje
            confirmacion.lblMensaje.Text = "¿Está seguro de eliminar todos los registros?"
            confirmacion.ShowDialog()
            If confirmacion.DialogResult = DialogResult.Yes Then
                ' A code of 0 deletes all of the employee's lines, whichever line was last picked.
                If sentMovimientosFijos.Eliminar(Val(TextBox1.Tag), 0, Label8.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) = True Then
                    Mensaje("Registros Eliminados")
                    CargarMovimientosFijos()
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
            confirmacion.Dispose()
        End If
        ' The edit fields are cleared on every path that passes the two guards, including a
        ' declined confirmation, so a picked line leaves edit mode.
        AgregarNuevosMovimientosFijos()
    End Sub
    ''' <summary>
    ''' Each move first makes sure the employees are loaded, then changes the binding position and
    ''' copies the new current employee into the controls.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        ' The binding manager keeps the position inside the rows, so Anterior on the first
        ' employee and Siguiente on the last one leave it unchanged.
        BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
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
        ' With five employees, the last position is 5 - 1 = 4.
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub
    ''' <summary>
    ''' Opens the shared search dialog on EMPLEADO. A chosen record comes back through the global
    ''' Campo_clave_tablas, where 0 means nothing was chosen.
    ''' </summary>
    Private Sub Buscar()
        MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
        ' The employee is shown by its code alone, so the navigation position in dtCodigo does not
        ' move; the next Siguiente continues from the old position.
        If Campo_clave_tablas <> 0 Then
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub
    ''' <summary>
    ''' Removing the bindings keeps later typing in TextBox1 and Label2 from writing back into
    ''' dtCodigo.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        Label2.DataBindings.Clear()

    End Sub
    ''' <summary>
    ''' The bindings exist only long enough to push the current row's code, number and name into the
    ''' controls. The lines are then loaded using TextBox1.Tag, and the bindings are dropped so the
    ''' controls keep those values as plain data.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODEMPLEADO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMEMPLEADO"))
        Label2.DataBindings.Add(New Binding("Text", dtCodigo, "EMPLEADO"))
        ' This must come before LimpiarDatabinds, while TextBox1.Tag still holds the bound
        ' CODEMPLEADO.
        CargarMovimientosFijos()
        LimpiarDatabinds()
    End Sub
    ''' <summary>
    ''' The path used after a search. It looks up the number and the "APELLIDO NOMBRE" text by code
    ''' instead of binding, then loads the lines.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()
        ' Descripcion_Tabla reads one column of the row whose CODEMPLEADO matches the Tag, within
        ' company EmpCodigo.
        TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        CargarMovimientosFijos()
        LimpiarDatabinds()
    End Sub

#End Region
#Region "Validaciones"

    ''' <summary>
    ''' Characters missing from the global StringCadena are swallowed. Enter and '*' act only if
    ''' StringCadena contains them, because both checks sit in the Else branch.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' InStr returns 0 when the character is absent, and the key is then cancelled through
        ' e.Handled.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
            'busqueda
            If KeyAscii = 42 Then
                ' '*' (42) opens the employee search and is then swallowed so it never reaches the
                ' text.
                Buscar()
                KeyAscii = 0
            End If
        End If
        ' Every rejected or consumed key ends here with KeyAscii at 0.
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Movement type box. Enter moves on to the start date; '*' searches TIPOMOVIMIENTOSUELDO and
    ''' fills the code, number and description from the search globals.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha1.Focus()
            End If
            If KeyAscii = 42 Then
                ' The search dialog leaves its result in the globals Campo_clave_tablas,
                ' Campo_numero_tablas and Campo_descripcion_tablas.
                MdBuscador.Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label8.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Dates are not filtered by StringCadena. Enter moves on, and '*' shows whatever message the
    ''' date control exposes.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' IVA box. It works like the movement box but searches the IVA table, and Enter moves on to
    ''' the amount.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda1.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("IVA", "DESIVA", "CODIVA", " NUMIVA", "Buscar Tipo de IVA", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the amount box saves the line, so typing the last field and pressing Enter
    ''' both validates and stores it.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                AgregarMovimientosFijos()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The arrow keys cycle through the edit fields in the order TextBox3, Fecha1, Fecha2,
    ''' TextBox2, TxtMoneda1 and back to TextBox3. From TextBox1, Down enters the cycle at TextBox3
    ''' and Up wraps to the amount.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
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
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub

    'Se utiliza este evento para auxiliar al manejo de las teclas direccionales
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub


#End Region
#Region "Validaciones con Métodos"

    'Validating del TEXTBOX1
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' The shared validation is given the delete button, the box, its label and the table
        ' columns. Whatever text it returns is passed to Mensaje.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox1, Label2, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo))
    End Sub

    'Validating del TextBox3
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' The same validation is applied to the movement type, against TIPOMOVIMIENTOSUELDO.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, Me.TextBox3, Me.Label8, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo))
    End Sub

    'Validating del TEXTBOX2
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' The same validation is applied to the IVA code, against the IVA table.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox2, Label7, "CODIVA", "IVA", "DESIVA", "NUMIVA", EmpCodigo))
    End Sub

    ''' <summary>
    ''' After leaving a date field, the date control's own message is passed to Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

#End Region

    'Informes

    Private Sub infMovimientosFijos()
        ' The report data is built from the decimal places, the scope chosen by right-click and
        ' the current employee code (0 when none is loaded). It opens maximized in its own window.
        Ver = New VerInformes
        reporte = New Reportes.infMovimientosFijos
        reporte.SetDataSource(informe.infMovimientosFijos(canDecimales, tipo, CLng(Val(TextBox1.Tag))))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
#Region "Movimientos fijos por Empleado"
    ''' <summary>
    ''' Rebuilds the grid for the employee in TextBox1.Tag. Each fetched row is written into the
    ''' edit controls and copied into dtMovimientosFijos from there, so the grid holds the controls'
    ''' formatting of dates and amount. Afterwards the fields are cleared for a new line.
    ''' </summary>
    Private Sub CargarMovimientosFijos()
        Dim dt As New DataTable
        dt = sentMovimientosFijos.DsRecorrerMovimientosFijos(Val(TextBox1.Tag))
        AgregarNuevosMovimientosFijos()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is detached while the
        ' table is refilled (once emptied, which also drops its selection of lines that may no
        ' longer exist), and takes no focus while it has no lines.
        Me.dgMovimientosFijos.Enabled = dt.Rows.Count <> 0
        ' The table is emptied, which restarts LIN numbering at 1 for this employee.
        Me.dtMovimientosFijos.Rows.Clear()
        Me.dgMovimientosFijos.DataSource = Nothing
        Try
            Dim i As Integer
            For i = 0 To dt.Rows.Count - 1

                ' The line's own code travels in Fecha1.Tag, which is where
                ' MakeDatasetMovimientosFijos and the save and delete paths look for it.
                Fecha1.Tag = dt.Rows(i)("CODIGO")
                Fecha1.Text = dt.Rows(i)("FECHAINICIO")
                Fecha2.Text = dt.Rows(i)("FECHAVENCIMIENTO")
                TextBox2.Tag = dt.Rows(i)("CODIVA")
                TextBox2.Text = dt.Rows(i)("NUMIVA")
                Label7.Text = dt.Rows(i)("DESIVA")
                TextBox3.Tag = dt.Rows(i)("CODTIPOMOV")
                TextBox3.Text = dt.Rows(i)("NUMTIPOMOV")
                Label8.Text = dt.Rows(i)("DESTIPOMOV")
                ' The value goes through Decimal before reaching TextoSQL, so IMPORTE must hold a
                ' number.
                TxtMoneda1.TextoSQL(CStr(CDec(dt.Rows(i)("IMPORTE"))))

                ' The row is appended from the controls, and the controls are cleared before the
                ' next row is written.
                Me.MakeDatasetMovimientosFijos()
                Me.AgregarNuevosMovimientosFijos()
            Next
        Catch ex As Exception
            ' A failing row shows the exception text. The rows added before it are still shown,
            ' because Finally binds whatever the table holds.
            MsgBox(ex.ToString())
        Finally
            dt.Dispose()
            ' The style is rebuilt on every reload, so the first column width follows the current
            ' form width.
            MakeStyleMovimientosFijos()
            If Me.dtMovimientosFijos.Rows.Count <> 0 Then
                Me.dgMovimientosFijos.DataSource = Me.dtMovimientosFijos
                Dim Row As Integer = Me.dtMovimientosFijos.Rows.Count - 1
                ' The current cell goes to the last line; with three lines that is row 2, column
                ' 0.
                Dim cell As New DataGridCell(Row, 0)
                Me.dgMovimientosFijos.CurrentCell = cell
            Else
                Me.dgMovimientosFijos.TableStyles.Clear()
                Me.dgMovimientosFijos.DataSource = Nothing
            End If
            ' The fields are cleared once more so the last row's values do not stay on screen and
            ' Fecha1.Tag returns to 0, new-line mode.
            AgregarNuevosMovimientosFijos()
        End Try
    End Sub

    ''' <summary>
    ''' Creates the grid's table. LIN is a 1-based line number; the codes sit beside their
    ''' descriptions, and the dates and amount are kept as text.
    ''' </summary>
    Private Sub MakeTableMovimientosFijos()
        Dim l As DataColumn
        Dim codigo As DataColumn
        Dim codtipomov As DataColumn
        Dim movimiento As DataColumn
        Dim codiva As DataColumn
        Dim iva As DataColumn
        Dim fechainicio As DataColumn
        Dim fechavencimiento As DataColumn
        Dim importe As DataColumn
        Dim tiposalario As DataColumn
        ' The table's name must match the MappingName set in MakeStyleMovimientosFijos for the
        ' grid to apply that style.
        Me.dtMovimientosFijos = New DataTable("dtMovimientosFijos")

        Me.dtMovimientosFijos.Clear()

        l = New DataColumn("LIN", GetType(Long))
        codigo = New DataColumn("CODIGO", GetType(Long))
        codtipomov = New DataColumn("CODTIPOMOV", GetType(Long))
        movimiento = New DataColumn("TIPOMOVIMIENTO", GetType(String))
        codiva = New DataColumn("CODIVA", GetType(Long))
        iva = New DataColumn("IVA", GetType(String))
        fechainicio = New DataColumn("FECHAINICIO", GetType(String))
        fechavencimiento = New DataColumn("FECHAVENCIMIENTO", GetType(String))
        importe = New DataColumn("IMPORTE", GetType(String))
        tiposalario = New DataColumn("TIPOSALARIO", GetType(Boolean))
        Me.dtMovimientosFijos.Columns.Add(l)
        Me.dtMovimientosFijos.Columns.Add(codigo)
        Me.dtMovimientosFijos.Columns.Add(codtipomov)
        Me.dtMovimientosFijos.Columns.Add(movimiento)
        Me.dtMovimientosFijos.Columns.Add(codiva)
        Me.dtMovimientosFijos.Columns.Add(iva)
        Me.dtMovimientosFijos.Columns.Add(fechainicio)
        Me.dtMovimientosFijos.Columns.Add(fechavencimiento)
        Me.dtMovimientosFijos.Columns.Add(importe)
        Me.dtMovimientosFijos.Columns.Add(tiposalario)

    End Sub

    ''' <summary>
    ''' Appends one row built from the current edit controls. The new row's index is its LIN minus
    ''' 1: with two rows already present, LIN is 3 and the values are written to row index 2.
    ''' </summary>
    Private Sub MakeDatasetMovimientosFijos()

        ' Adding a row resets the picked line to 0 and the detail state to 0.
        linea = 0
        estadoDetalle = 0

        ' The count before adding, plus 1, gives the number of the row about to be added.
        i = Me.dtMovimientosFijos.Rows.Count + 1
        newRow1 = Me.dtMovimientosFijos.NewRow()

        newRow1("LIN") = i
        Me.dtMovimientosFijos.Rows.Add(newRow1)

        ' Values are set after Rows.Add through the row index, which points to the row just added
        ' because rows are only ever appended here.
        Me.dtMovimientosFijos.Rows.Item(i - 1)("CODIGO") = Fecha1.Tag
        Me.dtMovimientosFijos.Rows.Item(i - 1)("CODTIPOMOV") = TextBox3.Tag
        Me.dtMovimientosFijos.Rows.Item(i - 1)("TIPOMOVIMIENTO") = Label8.Text
        Me.dtMovimientosFijos.Rows.Item(i - 1)("CODIVA") = TextBox2.Tag
        Me.dtMovimientosFijos.Rows.Item(i - 1)("IVA") = Label7.Text
        Me.dtMovimientosFijos.Rows.Item(i - 1)("FECHAINICIO") = Fecha1.FechaCadena
        Me.dtMovimientosFijos.Rows.Item(i - 1)("FECHAVENCIMIENTO") = Fecha2.FechaCadena
        Me.dtMovimientosFijos.Rows.Item(i - 1)("IMPORTE") = TxtMoneda1.Text

    End Sub

    ''' <summary>
    ''' Defines what the grid shows: five read-only columns (movement, start, expiry, IVA, amount).
    ''' The code and LIN columns are left out.
    ''' </summary>
    Private Sub MakeStyleMovimientosFijos()
        Dim tsDetalle As New DataGridTableStyle
        Dim TextCol As DataGridTextBoxColumn

        ' The style applies only to a source table named "dtMovimientosFijos", as created in
        ' MakeTableMovimientosFijos.
        tsDetalle.MappingName = "dtMovimientosFijos"
        tsDetalle.AlternatingBackColor = Color.LightGray
        tsDetalle.AllowSorting = False
        tsDetalle.ReadOnly = True

        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "TIPOMOVIMIENTO"
        TextCol.HeaderText = "Movimiento"
        ' Only the first column stretches with the form; the other four have fixed widths
        ' totalling 380 pixels.
        TextCol.Width = Me.Width - 580

        tsDetalle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "FECHAINICIO"
        TextCol.HeaderText = "Inicio"
        TextCol.Width = 100
        tsDetalle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "FECHAVENCIMIENTO"
        TextCol.HeaderText = "Vencimiento"
        TextCol.Width = 100
        tsDetalle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "IVA"
        TextCol.HeaderText = "IVA"
        TextCol.Width = 100
        tsDetalle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "IMPORTE"
        TextCol.HeaderText = "IMPORTE"
        TextCol.Width = 80
        tsDetalle.GridColumnStyles.Add(TextCol)

        tsDetalle.SelectionBackColor = System.Drawing.Color.PaleGreen

        ' Clearing and re-adding the style keeps exactly one table style on the grid after each
        ' rebuild.
        Me.dgMovimientosFijos.ReadOnly = True
        Me.dgMovimientosFijos.TableStyles.Clear()
        Me.dgMovimientosFijos.TableStyles.Add(tsDetalle)
    End Sub

    'Agrega o modifica un movimiento fijo
    Private Sub AgregarMovimientosFijos()
        ' The fields are checked in on-screen order, and the first empty one takes the focus. The
        ' employee, movement and IVA are checked by their visible text; the codes sent on save
        ' come from the Tags.
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un Empleado")
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox3.Text = "" Then
            Mensaje("Ingrese un Movimiento")
            TextBox3.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una Fecha de Inicio")
            Fecha1.Focus()
            Exit Sub
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una Fecha de Vencimiento")
            Fecha2.Focus()
            Exit Sub
        End If
        ' An expiry date before the start date is rejected; an expiry equal to the start date is
        ' accepted.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' The comparison uses the controls' date values, not their text, so the format of the
            ' text does not matter.
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Exit Sub
            End If
        End If

        If TextBox2.Text = "" Then
            Mensaje("Ingrese un IVA")
            TextBox2.Focus()
            Exit Sub
        End If
        If TxtMoneda1.Text = "" Then
            Mensaje("Ingrese un importe")
            TxtMoneda1.Focus()
            Exit Sub
        End If
        ' A zero amount is refused in the same way as an empty one.
        If CType(TxtMoneda1.Text, Decimal) = 0 Then
            Mensaje("Ingrese un importe")
            TxtMoneda1.Focus()
            Exit Sub
        End If
        ' A Tag of 0 means no line is picked, so the line is inserted under the employee's code.
        ' Otherwise the picked line is modified by its own code. On failure the method leaves the
        ' fields as typed so the user can retry.
        If Val(Fecha1.Tag) = 0 Then
            If sentMovimientosFijos.Insertar(Val(TextBox1.Tag), Val(TextBox3.Tag), Label8.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.TxtMonedaBase, Val(TextBox2.Tag), UsuCodigo, EmpCodigo) = True Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        Else
            If sentMovimientosFijos.Modificar(Val(Fecha1.Tag), Val(TextBox3.Tag), Label8.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.TxtMonedaBase, Val(TextBox2.Tag), UsuCodigo, EmpCodigo) = True Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        ' Clearing and reloading shows the saved line in the grid and leaves the form ready for
        ' the next new line.
        AgregarNuevosMovimientosFijos()
        CargarMovimientosFijos()
    End Sub


    ''' <summary>
    ''' Puts the form into new-line mode. The movement, dates, IVA and amount are cleared, and
    ''' Fecha1.Tag goes back to 0. The employee stays unchanged.
    ''' </summary>
    Private Sub AgregarNuevosMovimientosFijos()
        Fecha1.Tag = 0
        TextBox3.Tag = 0
        TextBox3.Text = ""
        Label8.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox2.Tag = 0
        TextBox2.Text = ""
        Label7.Text = ""
        TxtMoneda1.Text = ""

        ' The focus returns to the movement field, the first field of the arrow-key cycle.
        TextBox3.Focus()

    End Sub

    ''' <summary>
    ''' Copies grid row linea back into the edit controls. Setting Fecha1.Tag to the row's code
    ''' makes the next save a modify and enables the single-line delete.
    ''' </summary>
    Private Sub CargarLineaMovimientosFijos()
        Fecha1.Tag = dtMovimientosFijos.Rows(linea)("CODIGO")
        TextBox3.Tag = dtMovimientosFijos.Rows(linea)("CODTIPOMOV")
        ' The grid table stores codes and descriptions but not the visible numbers, so the numbers
        ' are looked up again by code.
        TextBox3.Text = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox3.Tag), EmpCodigo)
        Label8.Text = dtMovimientosFijos.Rows(linea)("TIPOMOVIMIENTO")

        TextBox2.Tag = dtMovimientosFijos.Rows(linea)("CODIVA")
        TextBox2.Text = funcion.Descripcion_Tabla("NUMIVA", "IVA", "CODIVA", Val(TextBox2.Tag), EmpCodigo)
        label7.Text = dtMovimientosFijos.Rows(linea)("IVA")

        Fecha1.Text = dtMovimientosFijos.Rows(linea)("FECHAINICIO")
        Fecha2.Text = dtMovimientosFijos.Rows(linea)("FECHAVENCIMIENTO")
        ' The amount text stored in the grid is converted back to Decimal before going into the
        ' amount box.
        TxtMoneda1.TextoSQL(CStr(CDec(dtMovimientosFijos.Rows(linea)("IMPORTE"))))
    End Sub

    ''' <summary>
    ''' Deletes the picked line after confirmation. When no line is picked (Fecha1.Tag is 0), it
    ''' only clears the grid's highlight and moves the focus to the start date.
    ''' </summary>
    Private Sub EliminarMovimientosFijos()
        If linea < 0 Then Exit Sub
        ' The grid highlight is removed inside Try so that an empty grid or a missing current row
        ' cannot stop the focus change.
        If Val(Fecha1.Tag) = 0 Then

            Try
                Me.dgMovimientosFijos.UnSelect(Me.dgMovimientosFijos.CurrentRowIndex)
            Catch ex As Exception
            Finally
                Fecha1.Focus()
            End Try
            Exit Sub
        End If
        Dim confirmacion As New frmMensaje
        confirmacion.lblMensaje.Text = "Desea eliminar este detalle?"
        confirmacion.ShowDialog()
        If confirmacion.DialogResult = DialogResult.Yes Then
            Try
                ' The delete is sent with the employee code and the picked line's code. The other
                ' values also travel with the call.
                If sentMovimientosFijos.Eliminar(Val(TextBox1.Tag), Val(Fecha1.Tag), Label8.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) = True Then
                    AgregarNuevosMovimientosFijos()
                    CargarMovimientosFijos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            Catch ex As Exception
                ' Any exception from the delete or the reload is reported as a request to pick a
                ' line.
                Mensaje("Seleccione una Linea!")
            End Try
            estadoDetalle = 0
        Else
            ' Declining the confirmation only removes the highlight; the line's values stay in the
            ' fields and Fecha1.Tag keeps its code.
            Me.dgMovimientosFijos.UnSelect(Me.dgMovimientosFijos.CurrentRowIndex)
        End If
        confirmacion.Dispose()
    End Sub

    ''' <summary>
    ''' A click on the grid finds the row under the pointer, highlights it and loads it into the
    ''' edit fields for change or deletion.
    ''' </summary>
    Private Sub dgMovimientosFijos_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgMovimientosFijos.MouseUp
        Dim lineaAux As Integer
        Try
            Dim myDataGrid As DataGrid
            myDataGrid = CType(sender, DataGrid)
            Dim myHitTest As DataGrid.HitTestInfo
            ' HitTest gives the row under the mouse position. A click away from the rows yields a
            ' row that CargarLineaMovimientosFijos cannot read.
            myHitTest = myDataGrid.HitTest(e.X, e.Y)
            lineaAux = linea
            linea = myHitTest.Row
            Me.dgMovimientosFijos.Select(myHitTest.Row)
            estadoDetalle = 2
            CargarLineaMovimientosFijos()
        Catch ex As Exception
            ' If selecting or loading fails, the previous line index is restored.
            linea = lineaAux
        Finally
            ' The focus always ends on the movement field, whether or not a row was loaded.
            TextBox3.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' Hover effect: moving over an image swaps it for its twin, and leaving the twin swaps them
    ''' back.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub


    ''' <summary>
    ''' Scrolling clears the edit fields and returns the form to new-line mode, so a picked line is
    ''' no longer being edited.
    ''' </summary>
    Private Sub dgMovimientosFijos_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgMovimientosFijos.Scroll
        AgregarNuevosMovimientosFijos()
    End Sub
#End Region

End Class
