' A Windows Forms screen for browsing employees and keeping a list of observation lines for each
' one, which can be added, edited and deleted. The navigation buttons move through dtCodigo, which
' VerificarDatos loads only once. AsignarDataBinds binds the employee fields to the current row,
' then CargarLegajo loads that employee's lines, and then the bindings are removed. CargarLegajo
' rebuilds dtLegajo by passing each row through the TextBox2 and dgLegajo Tag/Text values into
' MakeDatasetLegajo, then styles and rebinds the grid. TextBox2.Tag holds the code of the line
' being edited, and 0 means a new line. The window state and the two gradient colours are read
' from ElriVo.xml on load and written back to it on close.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Xml
Public Class Legajo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every insert, change and delete, and both lists (employees and lines), go through this
    ''' object.
    ''' </summary>
    Private sentLegajo As New SentLegajo.Legajo
    ''' <summary>
    ''' Starts True so that the first call to VerificarDatos loads the employee list; later
    ''' navigation reuses that table.
    ''' </summary>
    Private CargarDatos As Boolean = True
    ''' <summary>
    ''' The employee list that the navigation buttons move through with BindingContext. Texto
    ''' creates it empty and VerificarDatos replaces it.
    ''' </summary>
    Private dtCodigo As DataTable
    ''' <summary>
    ''' Holds the grid rows. CargarLegajo rebuilds it with columns LIN, CODIGO, OBSERVACION and
    ''' FECHA.
    ''' </summary>
    Private dtLegajo As DataTable
    Private Color1 As String
    Private Color2 As String
    Private estadoDetalle As Integer
    ''' <summary>
    ''' The grid row index last clicked, which CargarLineaLegajo reads. MakeDatasetLegajo resets it
    ''' to 0 on every reload.
    ''' </summary>
    Private linea As Integer
    Private newRow1 As DataRow
    Private i As Integer
    ''' <summary>
    ''' Report scope passed to informe.infLegajo. It is 0 until the right-click prompt is answered
    ''' "2", which sets it to 1.
    ''' </summary>
    Private tipo As Integer
#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    ''' <summary>
    ''' The refresh makes OnPaintBackground redraw the gradient with the new colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        ' Colour names of the last change are kept.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the client area with a diagonal gradient from TopLeftColor to BottomRightColor. If
    ''' creating the brush or filling throws, for example on the empty client rectangle of a
    ''' minimized form, the background is just left unpainted and the brush is still disposed.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim myBrush As System.Drawing.Brush

        Try
            myBrush = New LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(myBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not (myBrush Is Nothing) Then myBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' MakeStyleLegajo is rebuilt on resize because the OBSERVACION column width is computed from
    ''' dgLegajo.Width.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
        MakeStyleLegajo()
        dgLegajo.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly. Among the "add" nodes under
    ''' configuration/Usuario, the key equal to the form name gives the window state ("1" means
    ''' maximized, anything else normal), and the keys name+"Color1" and name+"Color2" give the
    ''' gradient colours. Keys that are missing leave the designer values in place.
    ''' </summary>
    Private Sub Configuraciones()
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim sLocation As String = myAssembly.Location
        Dim Path As String
        Path = System.IO.Path.GetDirectoryName(sLocation)
        Dim fi As New FileInfo(Path & "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(fi.FullName)
        Dim nodo As XmlNode
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then Me.WindowState = FormWindowState.Maximized _
                    Else Me.WindowState = FormWindowState.Normal
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the same three keys back and saves the file. Only keys that already exist are
    ''' updated; none are added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim sLocation As String = myAssembly.Location
        Dim Path As String
        Path = System.IO.Path.GetDirectoryName(sLocation)
        Dim fi As New FileInfo(Path & "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(fi.FullName)
        Dim nodo As XmlNode
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then nodo.Attributes.GetNamedItem("value").Value = "1" _
                    Else nodo.Attributes.GetNamedItem("value").Value = "0"
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        doc.Save(fi.FullName)
    End Sub

    ''' <summary>
    ''' Wired to the form's KeyPress in Texto. Character code 27 (Escape) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' On the first call it loads the employees for EmpCodigo and shows the first one. Later calls
    ''' do nothing. dtCodigo must already exist (Texto creates it), because Rows.Clear runs before
    ''' the table is replaced.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = sentLegajo.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Empties the employee and line fields and detaches the grid and its style. It needs dtLegajo
    ''' from MakeTableLegajo.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        Label2.Text = ""
        dtLegajo.Rows.Clear()
        dgLegajo.DataSource = Nothing
        dgLegajo.TableStyles.Clear()
    End Sub
#Region " Botones de desplazamiento y de comandos "
    ''' <summary>
    ''' Creates both tables before anything uses them, then sets the captions, the tooltips and the
    ''' Escape handler.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        Call MakeTableLegajo()
        Label1.Text = "Empleado"
        Label3.Text = "Observación"
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"
        Tool1.SetToolTip(Me.cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(Me.cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(Me.cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(Me.cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(Me.cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(Me.cmdBuscar, "Busca registros")
        AddHandler Me.KeyPress, AddressOf Salir


    End Sub

    ''' <summary>
    ''' Order matters: Texto creates the tables that Limpiar clears, Configuraciones applies the
    ''' saved window state and colours, and VerificarDatos then shows the first employee.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Texto()
        Limpiar()
        Configuraciones()
        VerificarDatos()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        eliminar()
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
        infLegajo()
    End Sub
    ''' <summary>
    ''' Any answer other than "2", including an empty one or Cancel, sets the scope back to all
    ''' employees.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String
            respuesta = InputBox("Ingrese el tipo de reporte" & vbCrLf _
                & "1 De todos los Empleados" & vbCrLf _
                & "2 Sólo de este Empleado")
            If respuesta = "2" Then tipo = 1 Else tipo = 0
        End If
    End Sub
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarLegajo()
    End Sub
    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarLegajo()
    End Sub

    ''' <summary>
    ''' Does nothing when the grid is empty. Without an employee (Tag 0) it skips the confirmation.
    ''' It passes the current employee and the line values in TextBox2 to sentLegajo.Eliminar, and
    ''' it always ends by clearing the line editor.
    ''' </summary>
    Private Sub Eliminar()
        If dtLegajo.Rows.Count = 0 Then Exit Sub
        If Val(TextBox1.Tag) <> 0 Then
            Dim msg As New frmMensaje
            msg.lblMensaje.Text = "¿Está seguro de eliminar todos los registros?"
            msg.ShowDialog()
            If msg.DialogResult = DialogResult.Yes Then
                If sentLegajo.Eliminar(Val(TextBox1.Tag), Val(TextBox2.Tag), TextBox2.Text, UsuCodigo, EmpCodigo) Then Mensaje("Registros Eliminados") : CargarLegajo() Else Mensaje("Registro no fue Eliminado")
            End If
            msg.Dispose()

        End If
        AgregarNuevoLegajo()
    End Sub
    Private Sub Primero()
        Me.VerificarDatos()
        ' CurrencyManager.Position clamps out-of-range values, so Anterior on the first row and
        ' Siguiente on the last row leave the position where it is.
        Me.BindingContext(dtCodigo).Position = 0
        Me.AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        Me.VerificarDatos()
        Me.BindingContext(dtCodigo).Position -= 1
        Me.AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        Me.VerificarDatos()
        Me.BindingContext(dtCodigo).Position += 1
        Me.asignardatabinds()
    End Sub
    Private Sub Ultimo()
        Me.VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        Me.asignardatabinds()
    End Sub
    ''' <summary>
    ''' Opens the generic EMPLEADO search. A nonzero Campo_clave_tablas means a row was picked. That
    ''' employee is loaded by code, not by moving dtCodigo's position, so the navigation buttons
    ''' carry on from where they were.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
        If Campo_clave_tablas <> 0 Then
            TextBox1.Tag = Campo_clave_tablas
            Me.AsignarDataBindsBuscar()
        End If
    End Sub

    ''' <summary>
    ''' Removing the bindings keeps later typing from being written back into dtCodigo. It also lets
    ''' AsignarDataBinds add them again, because adding a second binding for the same property
    ''' throws.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        Label2.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Adding a binding copies the current row into the controls straight away, so CargarLegajo
    ''' reads the new TextBox1.Tag. The bindings are removed afterwards so the controls keep those
    ''' values as plain data.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODEMPLEADO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMEMPLEADO"))
        Label2.DataBindings.Add(New Binding("Text", dtCodigo, "EMPLEADO"))
        cargarlegajo()
        LimpiarDatabinds()
    End Sub
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()
        ' The values are looked up by code instead of bound, because the employee that was found
        ' may not be at dtCodigo's current position.
        TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        CargarLegajo()
        LimpiarDatabinds()
    End Sub
#End Region
#Region " Eventos de los Textbox "
    ''' <summary>
    ''' Characters not found in StringCadena are turned into 0 and swallowed, so Enter and "*" must
    ''' be in StringCadena to reach their branches. Enter moves to the observation box. "*" (42)
    ''' fills the shared ...Bus values before ShowDialog so BuscarCodigo searches EMPLEADO, and on
    ''' OK it loads that employee and their lines. The "*" itself is swallowed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then tecla = 0
        If tecla = 13 Then TextBox2.Focus()
        If tecla = 42 Then
            Dim BuscarCodigo2 As New BuscarCodigo
            CodigoBus = "CODEMPLEADO"
            DescripcionBus = "LTRIM(APELLIDO +' '+ NOMBRE)"
            NumCodigoBus = "NUMEMPLEADO"
            NombretablaBus = "EMPLEADO"
            BuscarCodigo2.ShowDialog()
            If BuscarCodigo2.DialogResult() = DialogResult.OK Then
                Dim resultadoBusqueda As parametros
                resultadoBusqueda = BuscarCodigo2.ResultadoBusqueda
                TextBox1.Tag = resultadoBusqueda.CodBuscar
                TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", resultadoBusqueda.CodBuscar, EmpCodigo)
                Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", resultadoBusqueda.CodBuscar, EmpCodigo)
                CargarLegajo()
            End If
            BuscarCodigo2.Dispose()
            tecla = 0
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Enter saves the line through AgregarLegajo and is swallowed so that it is not typed into the
    ''' text.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then tecla = 0
        If tecla = 13 Then
            tecla = 0
            AgregarLegajo()
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Up and Down both just move the focus to the other box, because there are only two fields.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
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
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
#End Region
#Region " Eventos propios del formulario "
    ''' <summary>
    ''' The validation result for the employee code is shown through Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, _
                                                            TextBox1, _
                                                            Label2, _
                                                            "CODEMPLEADO", _
                                                            "EMPLEADO", _
                                                            "LTRIM(APELLIDO +' '+ NOMBRE)", _
                                                            "NUMEMPLEADO", _
                                                            EmpCodigo))

    End Sub

    ''' <summary>
    ''' Each click builds a new report from informe.infLegajo(tipo, current employee code) and shows
    ''' it in a new maximized window that does not block the form.
    ''' </summary>
    Private Sub infLegajo()
        Ver = New VerInformes
        reporte = New Reportes.infLegajo()
        reporte.SetDataSource(informe.infLegajo(tipo, Val(TextBox1.Tag)))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Clears the editor and then loads the lines for TextBox1.Tag. Each source row is placed in
    ''' TextBox2.Tag, TextBox2.Text and dgLegajo.Tag, and MakeDatasetLegajo copies those into
    ''' dtLegajo. For example, 3 rows give LIN 1, 2 and 3, and the current cell ends at (2,0).
    ''' </summary>
    Private Sub CargarLegajo()
        Dim dt As DataTable
        dt = sentLegajo.DsRecorrerLegajo(Val(TextBox1.Tag))
        Dim i As Integer
        AgregarNuevoLegajo()
        dtLegajo.Rows.Clear()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is emptied while still
        ' bound (so it also drops the lines picked before), detached while the table is refilled,
        ' and takes no focus while it has no lines.
        dgLegajo.Enabled = dt.Rows.Count <> 0
        dgLegajo.DataSource = Nothing
        Try
            ' If a row fails, the loop stops there. The rows already added are still shown by the
            ' Finally block.
            For i = 0 To dt.Rows.Count - 1
                TextBox2.Tag = dt.Rows(i).Item("CODIGO")
                TextBox2.Text = dt.Rows(i).Item("OBSERVACION")
                dgLegajo.Tag = dt.Rows(i).Item("FECHA")
                MakeDatasetLegajo()
                AgregarNuevoLegajo()
            Next i
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dt.Dispose()
            MakeStyleLegajo()
            ' The grid is bound only when it has rows, and the current cell is set to the last
            ' line.
            If dtLegajo.Rows.Count <> 0 Then
                dgLegajo.DataSource = dtLegajo
                Dim r As Integer
                r = dtLegajo.Rows.Count - 1
                Dim mycell As New DataGridCell(r, 0)
                dgLegajo.CurrentCell = mycell
            Else
                dgLegajo.TableStyles.Clear()
                dgLegajo.DataSource = Nothing
            End If
            ' Clears the values left by the last row, so TextBox2 is empty and its Tag is 0, and
            ' the next Enter inserts a new line.
            AgregarNuevoLegajo()
        End Try
    End Sub
    ''' <summary>
    ''' The table name "dtLegajo" must match the MappingName in MakeStyleLegajo, or the grid ignores
    ''' the style. FECHA is kept as a string.
    ''' </summary>
    Private Sub MakeTableLegajo()
        dtLegajo = New DataTable("dtLegajo") ' Una tabla para el DataSet
        Dim dc1, dc2, dc3, dc4 As DataColumn
        dtLegajo.Clear()
        dc1 = New DataColumn("LIN", GetType(System.Int64)) : dtLegajo.Columns.Add(dc1)
        dc2 = New DataColumn("CODIGO", GetType(System.Int64)) : dtLegajo.Columns.Add(dc2)
        dc3 = New DataColumn("OBSERVACION", GetType(System.String)) : dtLegajo.Columns.Add(dc3)
        dc4 = New DataColumn("FECHA", GetType(System.String)) : dtLegajo.Columns.Add(dc4)
    End Sub
    ''' <summary>
    ''' Adds a row whose LIN is one more than the current count, so it counts from 1, and i-1 is the
    ''' index of the new row. The values come from the TextBox2 and dgLegajo Tag/Text values set by
    ''' CargarLegajo.
    ''' </summary>
    Private Sub MakeDatasetLegajo()
        linea = 0
        estadoDetalle = 0
        i = dtLegajo.Rows.Count + 1
        newRow1 = dtLegajo.NewRow()
        newRow1("LIN") = i
        dtLegajo.Rows.Add(newRow1)
        dtLegajo.Rows(i - 1)("CODIGO") = TextBox2.Tag
        dtLegajo.Rows(i - 1)("OBSERVACION") = TextBox2.Text
        dtLegajo.Rows(i - 1)("FECHA") = dgLegajo.Tag
    End Sub
    ''' <summary>
    ''' FECHA is 100 px wide and OBSERVACION takes the rest minus 80. For example, a grid 600 px
    ''' wide gives 600-100-80 = 420. The 60 px row height leaves room for long observations.
    ''' </summary>
    Private Sub MakeStyleLegajo()
        ' Se crea un estilo
        Dim myGridTableStyle As New DataGridTableStyle
        myGridTableStyle.MappingName = "dtLegajo"
        myGridTableStyle.AlternatingBackColor = Color.LightGray
        myGridTableStyle.AllowSorting = False
        myGridTableStyle.ReadOnly = True
        Dim myTextCol1, myTextCol As DataGridTextBoxColumn
        myTextCol1 = New DataGridTextBoxColumn
        myTextCol1.MappingName = "FECHA"
        myTextCol1.HeaderText = "FECHA"
        myTextCol1.Width = 100
        myGridTableStyle.GridColumnStyles.Add(myTextCol1)
        myTextCol = New DataGridTextMultiColumn
        myTextCol.MappingName = "OBSERVACION"
        myTextCol.HeaderText = "OBSERVACION"
        myTextCol.Width = dgLegajo.Width - myTextCol1.Width - 80
        myGridTableStyle.GridColumnStyles.Add(myTextCol)
        myGridTableStyle.SelectionBackColor = Color.PaleGreen
        myGridTableStyle.PreferredRowHeight = 60
        dgLegajo.ReadOnly = True
        dgLegajo.TableStyles.Clear()
        dgLegajo.TableStyles.Add(myGridTableStyle)
    End Sub
    ''' <summary>
    ''' Needs an employee and a non-blank observation. Tag 0 inserts the line; otherwise the line
    ''' with that code is modified. In these single-line Ifs the ": Exit Sub" belongs to the Else,
    ''' so a failed save keeps the text for another try, and only a success clears the editor and
    ''' reloads the list.
    ''' </summary>
    Private Sub AgregarLegajo()
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un Empleado")
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una observación")
            TextBox2.Focus()
            Exit Sub
        End If
        If Val(TextBox2.Tag) = 0 Then
            If sentLegajo.Insertar(Val(TextBox1.Tag), TextBox2.Text, UsuCodigo, EmpCodigo) Then Mensaje("Registro guardado correctamente") Else _
            Mensaje("El registro no se ha guardado") : Exit Sub
        Else
            If sentLegajo.Modificar(Val(TextBox1.Tag), Val(TextBox2.Tag), TextBox2.Text, UsuCodigo, EmpCodigo) Then Mensaje("Registro Modificado") Else Mensaje("Registro No se Modifico") : Exit Sub
        End If
        AgregarNuevoLegajo()
        CargarLegajo()
    End Sub

    ''' <summary>
    ''' Setting Tag to 0 marks the editor as holding a new line.
    ''' </summary>
    Private Sub AgregarNuevoLegajo()
        TextBox2.Tag = 0
        TextBox2.Text = ""
        TextBox2.Focus()
    End Sub
    ''' <summary>
    ''' Copies row linea into the editor. Its nonzero CODIGO makes the next save a modification, and
    ''' Borrar2 deletes that line.
    ''' </summary>
    Private Sub CargarLineaLegajo()
        TextBox2.Tag = dtLegajo.Rows(linea)("CODIGO")
        TextBox2.Text = dtLegajo.Rows(linea)("OBSERVACION")
    End Sub
    ''' <summary>
    ''' An empty editor means no line is picked, so it only unselects the grid row and returns the
    ''' focus. Otherwise it asks for confirmation and deletes the line whose code is in
    ''' TextBox2.Tag. Any exception is reported as "Seleccione una Linea!".
    ''' </summary>
    Private Sub EliminarLegajo()
        If linea < 0 Then Exit Sub

        If TextBox2.Text = "" Then
            Try
                dgLegajo.UnSelect(dgLegajo.CurrentRowIndex)
            Catch ex As Exception
            Finally
                TextBox2.Focus()
            End Try

            Exit Sub
        End If

        Dim msg As New frmMensaje
        msg.lblMensaje.Text = "Desea eliminar este detalle?"
        msg.ShowDialog()
        If msg.DialogResult = Windows.Forms.DialogResult.Yes Then

            Try
                If sentLegajo.Eliminar(Val(TextBox1.Tag), Val(TextBox2.Tag), TextBox2.Text, UsuCodigo, EmpCodigo) Then
                    AgregarNuevoLegajo()
                    CargarLegajo()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            Catch ex As Exception
                Mensaje("Seleccione una Linea!")
            End Try

            estadoDetalle = 0
        Else
            dgLegajo.UnSelect(dgLegajo.CurrentRowIndex)
        End If
        msg.Dispose()
    End Sub

    ''' <summary>
    ''' A click outside the rows gives HitTest a Row of -1, which makes Select or dtLegajo.Rows(-1)
    ''' throw, and the Catch then puts back the previous linea. A click on a row loads it into the
    ''' editor.
    ''' </summary>
    Private Sub dgLegajo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgLegajo.MouseUp
        Dim lineaAnterior As Integer
        Try
            Dim grilla As DataGrid = DirectCast(sender, DataGrid)
            Dim dgHTI As DataGrid.HitTestInfo = grilla.HitTest(e.X, e.Y)
            lineaAnterior = linea
            linea = dgHTI.Row
            dgLegajo.Select(dgHTI.Row)
            estadoDetalle = 2
            CargarLineaLegajo()
        Catch ex As Exception
            linea = lineaAnterior
        Finally
            TextBox2.Focus()
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Volcar1 and Volcar2 swap visibility on hover, so the clickable Volcar2 shows only while the
    ''' mouse is over it.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub
    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    ''' <summary>
    ''' The same hover swap for the delete pair, where Borrar2 is the clickable one.
    ''' </summary>
    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub
    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

End Class
