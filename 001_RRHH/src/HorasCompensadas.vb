' Windows form that keeps a list of compensated days for one employee at a time, with an hour
' count for each day. The user picks the employee by stepping through the company's employee list,
' by using the search dialog, or by typing '*' in the number box. That employee's entries are read
' through sentHorario into dtHorario and shown in the read-only dgHorario grid. Clicking a grid
' line copies it into the date and hours boxes, and Fecha1.Tag holds that entry's code: 0 means
' the next save inserts, and any other value means it modifies or deletes that entry. Load must
' run Texto, which creates both tables, before VerificarDatos fills them, and the window state and
' gradient colours are read from ElriVo.xml at load and written back at close.
Imports System.xml

Public Class HorasCompensadas
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every insert, modify and delete of an entry goes through this object, and so do both table
    ''' loads (the employee list and one employee's entries).
    ''' </summary>
    Dim sentHorario As New SentHorasCompensadas.HorasCompensadas
    ''' <summary>
    ''' True until VerificarDatos has loaded the employee list once. After that, navigation reuses
    ''' dtCodigo without asking for it again.
    ''' </summary>
    Dim CargarDatos As Boolean = True

    ''' <summary>
    ''' dtCodigo is the company's employee list that the navigation buttons step through via
    ''' BindingContext. dtHorario is the grid's source, with one row per entry of the employee in
    ''' TextBox1.Tag.
    ''' </summary>
    Dim dtCodigo As DataTable
    Dim dtHorario As DataTable

    Dim Color1 As String
    Dim Color2 As String

    ''' <summary>
    ''' estadoDetalle becomes 2 when a grid line is picked and 0 when rows are rebuilt or after a
    ''' delete attempt. linea is the dtHorario index of the picked line and is read by
    ''' CargarLineaHorario.
    ''' </summary>
    Dim estadoDetalle As Integer
    Dim linea As Integer
    ''' <summary>
    ''' Scratch values for MakeDatasetHorario: newRow1 is the row being appended, and i is its
    ''' 1-based line number.
    ''' </summary>
    Dim newRow1 As DataRow
    Dim i As Integer
    ''' <summary>
    ''' The employee's branch, division and department, read from EMPLEADO by code. They are passed
    ''' with every Insertar, Modificar and Eliminar call, so they must match TextBox1.Tag when a
    ''' write runs.
    ''' </summary>
    Dim codsucursal As Long
    Dim coddivision As Long
    Dim coddepartamento As Long

    Dim salidaPM As String


#Region " Codigo generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub

#End Region

#Region " configuracion de pantalla "

    ''' <summary>
    ''' Keeps the colour names of the last change. Refresh
    ''' repaints the gradient with the new colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from the top-left picker colour to the
    ''' bottom-right one. The brush constructor can throw, for instance on a zero-sized client area;
    ''' the empty Catch lets painting carry on, and brush then stays Nothing, which is why Finally
    ''' checks it before Dispose.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Brush
        Try
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            If Not (brush Is Nothing) Then brush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Repaints on every size change so the gradient is recomputed over the new client rectangle
    ''' instead of only the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the assembly folder. Under configuration/Usuario, "add" entries keyed
    ''' by the form Name hold the window state ("1" means maximized, anything else normal). Entries
    ''' keyed Name + "Color1" and Name + "Color2" hold colour names for the two pickers. The file
    ''' and that element must exist, or this throws.
    ''' </summary>
    Private Sub Configuraciones()
        Dim asem As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ruta As String = asem.Location
        Dim ruta1 As String = System.IO.Path.GetDirectoryName(ruta)
        Dim f As New IO.FileInfo(ruta1 & "\ElriVo.xml")
        Dim xmld As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        ' Loading leaves external DTDs and entities unresolved.
        xmld.XmlResolver = Nothing
        xmld.Load(f.FullName)
        Dim nodos As Xml.XmlNode

        ' An "add" node without a key attribute makes GetNamedItem return Nothing and this loop
        ' throw. Keys that belong to other forms are passed over.
        For Each nodos In xmld("configuration")("Usuario")
            If nodos.Name = "add" Then
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodos.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(nodos.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(nodos.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones. It overwrites the value of the existing entries for this form with
    ''' "1" (maximized) or "0" and with the two picker colour names, then saves the file. Keys
    ''' missing from the file are not added, and the file is loaded and saved on every close, so a
    ''' missing file makes closing throw.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim asem As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ruta As String = asem.Location
        Dim ruta1 As String = System.IO.Path.GetDirectoryName(ruta)
        Dim f As New IO.FileInfo(ruta1 & "\ElriVo.xml")
        Dim xmld As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        xmld.XmlResolver = Nothing
        xmld.Load(f.FullName)
        Dim nodos As Xml.XmlNode

        For Each nodos In xmld("configuration")("Usuario")
            If nodos.Name = "add" Then
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodos.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodos.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' The colour name written here is what Configuraciones hands to
                    ' ColorDesdeNombre on the next load.
                    nodos.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodos.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodos.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        xmld.Save(f.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Esc (27) closes the form, which runs _Closing and
    ''' saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim kAsc As Short
        kAsc = Asc(e.KeyChar)
        If kAsc = 27 Then

            Me.Close()

        End If

    End Sub

#End Region

#Region "Procedimientos"
    ''' <summary>
    ''' Loads the employee list for Principal.EmpCodigo the first time it is called, then binds the
    ''' current employee and loads that employee's entries through AsignarDataBinds. Rows.Clear runs
    ''' on the table that existed before the reload, so Texto must have created dtCodigo first.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = sentHorario.DsRecorrerCodigo(Principal.EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' A Tag of 0 on TextBox1 means no employee is chosen, and a Tag of 0 on Fecha1 means no stored
    ''' entry is being edited.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        Fecha1.Tag = 0
        Fecha1.ResetText()
        TextBox27.Text = ""
        Label2.Text = ""
        MonthCalendar1.Visible = False
        f1 = 0
    End Sub

    ''' <summary>
    ''' Creates the empty dtCodigo and dtHorario, sets captions and tooltips, and attaches the Esc
    ''' handler. Everything that touches the two tables depends on this having run.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        MakeTableHorario()

        Label1.Text = "Empleado"
        Label5.Text = "Dia Compensado"
        Label3.Text = "Horas"
        Fecha1.Focus()

        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"

        Me.Tool1.SetToolTip(Me.cmdEliminar, "Elimina un registro")
        Me.Tool1.SetToolTip(Me.cmdPrimero, "Se ubica en el primer registro")
        Me.Tool1.SetToolTip(Me.cmdAnterior, "Se ubica en el registro anterior al actual")
        Me.Tool1.SetToolTip(Me.cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Me.Tool1.SetToolTip(Me.cmdUltimo, "Se ubica en el último registro")
        Me.Tool1.SetToolTip(Me.cmdBuscar, "Busca registros")
        Me.Tool1.SetToolTip(Me.cmdReporte, "Haga clik derecho para seleccionar el tipo de informe")

        AddHandler Me.KeyPress, New KeyPressEventHandler(AddressOf Salir)
    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Order matters: the tables from Texto must exist before VerificarDatos loads and binds the
    ''' first employee, and Configuraciones may maximize the form before that data appears.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        VerificarDatos()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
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

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infHorario()
    End Sub

    Dim tipo As Integer
    ''' <summary>
    ''' A right click asks for the report kind. "2" sets tipo to 1 (this employee); any other
    ''' answer, including an empty string from Cancel, sets 0 (all employees).
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim opc As String
            opc = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados" & vbCrLf & "2 Sólo de este Empleado")
            If opc = "2" Then
                tipo = 1
            Else 'Por defecto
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

#End Region

#Region "Movimientos del Horario del Empleado"

    ''' <summary>
    ''' Deletes the entry whose code is in Fecha1.Tag for the employee in TextBox1.Tag, after a Yes
    ''' in frmMensaje, then reloads the grid. It does nothing with an empty grid. Val(TextBox1.Tag)
    ''' used as a condition is False only for 0, so with no employee it skips straight to clearing
    ''' the date and hours boxes. That clearing also runs after No.
    ''' </summary>
    Private Sub Eliminar()
        If dtHorario.Rows.Count = 0 Then Exit Sub

        If Val(TextBox1.Tag) Then
            'Eliminamos el movimiento

            Dim msg As New frmMensaje
            msg.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            msg.ShowDialog()
            If msg.DialogResult = DialogResult.Yes Then

                If sentHorario.Eliminar(Val(TextBox1.Tag), Val(Fecha1.Tag), coddepartamento, coddivision, codsucursal, Principal.UsuCodigo, Principal.EmpCodigo) Then
                    mensaje("Registros Eliminados")
                    CargarHorario()
                Else
                    mensaje("Registro no fue Eliminado")
                End If
            End If
            msg.Dispose()
        End If
        AgregarNuevosHorarios()
    End Sub

    ''' <summary>
    ''' The four moves set the CurrencyManager position, which clamps to the list. For example, with
    ''' 5 employees at position 4, Siguiente stays at 4, and Anterior at 0 stays at 0.
    ''' AsignarDataBinds then copies the new current row into the controls.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        Me.AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position -= 1
        Me.AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position += 1
        Me.AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        Me.AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' Opens the generic search on EMPLEADO. A non-zero Campo_clave_tablas is the chosen employee
    ''' code, which is shown and then located in dtCodigo so that later Anterior and Siguiente
    ''' continue from it.
    ''' </summary>
    Private Sub Buscar()
        Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")

        If Not Campo_clave_tablas = 0 Then

            TextBox1.Tag = Campo_clave_tablas

            AsignarDataBindsBuscar(Campo_clave_tablas)

            'Posicionar dataset en el empleado
            Dim i As Long
            For i = 1 To dtCodigo.Rows.Count
                If dtCodigo.Rows(i - 1)("CODEMPLEADO") = Campo_clave_tablas Then Exit For
            Next
            ' The controls are unbound at this point, so moving the position keeps the values
            ' AsignarDataBindsBuscar already wrote.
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
    ''' Binds the employee controls to dtCodigo just long enough for them to take the current row's
    ''' code, number and name. It then loads that employee's entries and unbinds, so the controls
    ''' keep the copied values but no longer follow later position changes or write edits back into
    ''' dtCodigo.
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
    ''' Fills the number and name from EMPLEADO using TextBox1.Tag, which the caller sets
    ''' beforehand, instead of binding to dtCodigo.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()

        TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)

        CargarHorario()
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Keys not found in StringCadena are swallowed (Keyascii 0 sets Handled), so Enter and '*'
    ''' only act when StringCadena contains them. Enter moves to the date. '*' opens BuscarCodigo,
    ''' configured through the shared CodigoBus, DescripcionBus, NumCodigoBus and NombretablaBus
    ''' values. On OK it fills the employee, the organisation codes and the grid. The '*' itself is
    ''' always swallowed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Keyascii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then Fecha1.Focus()
            If Keyascii = 42 Then
                Dim Buscar_cod As New BuscarCodigo
                CodigoBus = "CODEMPLEADO"
                DescripcionBus = "LTRIM(APELLIDO +' '+ NOMBRE)" 'Nombre 
                NumCodigoBus = "NUMEMPLEADO"
                NombretablaBus = "EMPLEADO"

                Buscar_cod.ShowDialog()

                If Buscar_cod.DialogResult = DialogResult.OK Then

                    Dim resultado As parametros = Buscar_cod.ResultadoBusqueda

                    TextBox1.Tag = resultado.CodBuscar
                    TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", resultado.CodBuscar, EmpCodigo)
                    Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", resultado.CodBuscar, EmpCodigo)

                    coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                    coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                    codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)

                    CargarHorario()

                End If
                Buscar_cod.Dispose()
                Keyascii = 0
            End If
        End If

        If Keyascii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter moves on to the hours box, and '*' shows the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim kAsc As Short
        kAsc = Asc(e.KeyChar)
        If kAsc = 13 Then TextBox27.Focus()
        If kAsc = 42 Then
            mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim kAsc As Short
        kAsc = Asc(e.KeyChar)
        If kAsc = 13 Then
        End If
        If kAsc = 42 Then
            mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Txtmoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim kAsc As Short
        kAsc = Asc(e.KeyChar)
        If kAsc = 13 Then
        End If
        If kAsc = 42 Then
            mensaje(Fecha1.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Up and Down arrows move focus along TextBox1, Fecha1, TextBox27 and volcar1. Up on the first
    ''' box keeps focus there. Handled stops the arrow from also acting inside the box.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub


    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox27.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Shows whatever message the dependent-code check returns for the typed employee number. It
    ''' then refreshes the three organisation codes from the employee code now in TextBox1.Tag.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox1, Label2, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo), Nothing)

        coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
        coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
        codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
    End Sub

    ''' <summary>
    ''' Rebuilds dtHorario from the stored entries of the employee in TextBox1.Tag. Each fetched row
    ''' is written into Fecha1 and TextBox27 and then read back by MakeDatasetHorario, so the row
    ''' passes through the date control's formatting. For example, 3 entries give LIN 1, 2 and 3,
    ''' with the current cell on row index 2. An exception shows its text, and the rows added so far
    ''' are still styled and attached in Finally.
    ''' </summary>
    Private Sub CargarHorario()
        Dim table As New DataTable
        table = sentHorario.DsRecorrerDiasCompensados(Val(TextBox1.Tag))

        AgregarNuevosHorarios()

        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is detached while the
        ' table is refilled (once emptied, which also drops its selection of lines that may no
        ' longer exist), and takes no focus while it has no lines.
        dgHorario.Enabled = table.Rows.Count <> 0
        dtHorario.Rows.Clear()
        dgHorario.DataSource = Nothing

        Try
            For i As Integer = 0 To table.Rows.Count - 1
                Fecha1.Tag = table.Rows(i)("CODIGO")
                Fecha1.Text = table.Rows(i)("FECHADESDE")
                TextBox27.Text = table.Rows(i)("CANTIDAD")

                ' MakeDatasetHorario reads Fecha1.Tag, Fecha1.FechaCadena and TextBox27, so the
                ' three assignments above must come first. The AgregarNuevosHorarios call that
                ' follows clears them for the next row.
                MakeDatasetHorario()
                AgregarNuevosHorarios()
            Next

        Catch ex As Exception
            MsgBox(ex.ToString())
        Finally
            table.Dispose()
            ' The style is built before the table is attached so its MappingName "dtHorario"
            ' matches the table name and only the three styled columns show.
            MakeStyleHorario()
            If Not dtHorario.Rows.Count = 0 Then
                dgHorario.DataSource = dtHorario
                Dim rowIndex As Integer = dtHorario.Rows.Count - 1
                Dim dgc As System.Windows.Forms.DataGridCell = New DataGridCell(rowIndex, 0)
                dgHorario.CurrentCell = dgc
            Else
                dgHorario.TableStyles.Clear()
                dgHorario.DataSource = Nothing
            End If

            ' After the loop the boxes hold the last entry and Fecha1.Tag holds its code.
            ' Resetting them here makes the next save an insert rather than a change to that last
            ' entry.
            AgregarNuevosHorarios()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the grid's schema. Only LIN, CODIGO, FECHADESDE, DIAS and HORAS are filled by
    ''' MakeDatasetHorario; the remaining columns stay DBNull. The table name must stay equal to the
    ''' MappingName set in MakeStyleHorario.
    ''' </summary>
    Private Sub MakeTableHorario()
        dtHorario = New DataTable("dtHorario")
        dtHorario.Clear()

        Dim columnLin As New DataColumn("LIN", GetType(Long))
        Dim columnCodigo As New DataColumn("CODIGO", GetType(Long))
        Dim columnFechaDesde As New DataColumn("FECHADESDE", GetType(String))

        Dim columnDias As New DataColumn("DIAS", GetType(String))
        Dim columnHoras As New DataColumn("HORAS", GetType(String))

        Dim columnEntradaAM As New DataColumn("ENTRADAAM", GetType(String))
        Dim columnSalidaAM As New DataColumn("SALIDAAM", GetType(String))

        Dim columnEntradaPM As New DataColumn("ENTRADAPM", GetType(String))
        Dim columnSalidaPM As New DataColumn("SALIDAPM", GetType(String))

        Dim columnDESDEDIA As New DataColumn("DESDEDIA", GetType(String))
        Dim columnHASTADIA As New DataColumn("HASTADIA", GetType(String))

        Dim columnTipo As New DataColumn("TIPO", GetType(Boolean))

        dtHorario.Columns.Add(columnLin)
        dtHorario.Columns.Add(columnCodigo)
        dtHorario.Columns.Add(columnFechaDesde)
        dtHorario.Columns.Add(columnDias)
        dtHorario.Columns.Add(columnHoras)
        dtHorario.Columns.Add(columnEntradaAM)
        dtHorario.Columns.Add(columnSalidaAM)
        dtHorario.Columns.Add(columnEntradaPM)
        dtHorario.Columns.Add(columnSalidaPM)
        dtHorario.Columns.Add(columnDESDEDIA)
        dtHorario.Columns.Add(columnHASTADIA)
        dtHorario.Columns.Add(columnTipo)

    End Sub

    ''' <summary>
    ''' Appends one dtHorario row from the current editor values and numbers it Count + 1. For
    ''' example, with 2 rows, i is 3 and the new row sits at index 2, which is why Rows(i - 1)
    ''' addresses it. linea and estadoDetalle return to 0 on each append.
    ''' </summary>
    Private Sub MakeDatasetHorario()
        linea = 0
        estadoDetalle = 0
        i = dtHorario.Rows.Count + 1
        newRow1 = dtHorario.NewRow()
        newRow1.Item("LIN") = i

        dtHorario.Rows.Add(newRow1)

        dtHorario.Rows(i - 1)("CODIGO") = Fecha1.Tag
        dtHorario.Rows(i - 1)("FECHADESDE") = Fecha1.FechaCadena
        dtHorario.Rows(i - 1)("HORAS") = TextBox27.Text.Trim
        ' The weekday name comes from the database's DATENAME over the date text, so it follows
        ' the server's language setting. Single quotes in the text are doubled to keep the SQL
        ' literal intact.
        dtHorario.Rows(i - 1)("DIAS") = funcion.Descripcion_NOMBREDIA("DATENAME(DW, CAST( '" + Fecha1.FechaCadena.Replace("'", "''") + "' AS DATETIME))")

    End Sub
    ''' <summary>
    ''' Shows only the date, weekday and hours columns in a read-only grid. Sorting is off so the
    ''' grid's row order stays equal to dtHorario's, which lets the row number from HitTest index
    ''' dtHorario directly in CargarLineaHorario.
    ''' </summary>
    Private Sub MakeStyleHorario()
        Dim dgTableStyle As New DataGridTableStyle()
        Dim columnTextCodigo As DataGridTextBoxColumn

        dgTableStyle.MappingName = "dtHorario"

        dgTableStyle.AlternatingBackColor = Color.LightGray
        dgTableStyle.AllowSorting = False
        dgTableStyle.ReadOnly = True

        columnTextCodigo = New DataGridTextBoxColumn()
        columnTextCodigo.MappingName = "FECHADESDE"
        columnTextCodigo.HeaderText = "Dia Compensado"
        columnTextCodigo.Width = 90
        dgTableStyle.GridColumnStyles.Add(columnTextCodigo)

        columnTextCodigo = New DataGridTextBoxColumn()
        columnTextCodigo.MappingName = "DIAS"
        columnTextCodigo.HeaderText = "DIA"
        columnTextCodigo.Width = 90
        dgTableStyle.GridColumnStyles.Add(columnTextCodigo)

        columnTextCodigo = New DataGridTextBoxColumn()
        columnTextCodigo.MappingName = "HORAS"
        columnTextCodigo.HeaderText = "Cant. de Horas"
        columnTextCodigo.Width = 100
        dgTableStyle.GridColumnStyles.Add(columnTextCodigo)


        dgTableStyle.SelectionBackColor = Color.PaleGreen

        dgHorario.ReadOnly = True
        dgHorario.TableStyles.Clear()
        dgHorario.TableStyles.Add(dgTableStyle)
    End Sub

    'Boton Volcar 2
    Private Sub AgregarHorario()
        ' Both checks stop before any lookup or write, leaving focus on the missing field.
        If TextBox1.Text.Trim = "" Then
            mensaje("Ingrese un Empleado")
            TextBox1.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena = "" Then
            mensaje("Ingrese una Fecha del dia libre")
            Fecha1.Focus()
            Exit Sub
        End If

        If Not TextBox1.Tag = 0 Then
            coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
        End If

        ' Fecha1.Tag 0 means no stored entry is loaded, so the entry is inserted for the employee
        ' in TextBox1.Tag. Otherwise the entry whose code is in Fecha1.Tag is modified, and
        ' Modificar receives no employee code. The hours go as trimmed text with no numeric check
        ' here.
        If Val(Fecha1.Tag) = 0 Then
            If Not TextBox1.Tag = 0 Then
                coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            End If

            If sentHorario.Insertar(Val(TextBox1.Tag), Fecha1.FechaCadena, coddepartamento, coddivision, codsucursal, Principal.UsuCodigo, Principal.EmpCodigo, TextBox27.Text.Trim()) Then
                mensaje("Registro guardado correctamente")
            Else
                mensaje("El registro no se ha guardado")
                ' On a failed write the boxes keep their values so the user can correct and retry.
                ' Only success clears them and reloads the grid.
                Exit Sub
            End If

        Else

            If Not TextBox1.Tag = 0 Then
                coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
                codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            End If

            If sentHorario.Modificar(Val(Fecha1.Tag), Fecha1.FechaCadena, coddepartamento, coddivision, codsucursal, Principal.UsuCodigo, Principal.EmpCodigo, TextBox27.Text.Trim()) Then
                mensaje("Registro Modificado")
            Else
                mensaje("Registro No se Modifico")
                Exit Sub
            End If

        End If
        AgregarNuevosHorarios()
        CargarHorario()
    End Sub

    Private Sub AgregarNuevosHorarios()
        Fecha1.Tag = 0

        Fecha1.ResetText()
        TextBox27.Text = ""
        ' The focus leaves the grid before it is refilled and after: Mono's grid takes it when its
        ' line is set and covers that line with its edit box (a click there picks nothing).
        Fecha1.Focus()
    End Sub

    ''' <summary>
    ''' Loads line linea into the editor. Putting that line's entry code into Fecha1.Tag turns the
    ''' next save into Modificar and makes the delete button act on it.
    ''' </summary>
    Private Sub CargarLineaHorario()
        Fecha1.Tag = dtHorario.Rows(linea)("CODIGO")
        Fecha1.Text = dtHorario.Rows(linea)("FECHADESDE")
        TextBox27.Text = dtHorario.Rows(linea)("HORAS")
    End Sub

    'Boton borrar 2
    Private Sub EliminarHorario()

        ' A linea below zero skips everything. With no stored entry loaded (Fecha1.Tag 0) there is
        ' nothing to delete, so only the grid selection is dropped. Otherwise, after a Yes, the
        ' entry is removed through the same Eliminar call the form's delete button uses, and the
        ' grid reloads.
        If linea >= 0 Then
            If Val(Fecha1.Tag) = 0 Then  'Eliminar de la grilla
                Try
                    dgHorario.UnSelect(dgHorario.CurrentRowIndex)
                Catch ex As Exception

                Finally
                    Fecha1.Focus()
                End Try
            Else
                Dim msg As New frmMensaje
                msg.lblMensaje.Text = "Desea eliminar este detalle?"
                msg.ShowDialog()
                If msg.DialogResult = DialogResult.Yes Then
                    Try
                        If sentHorario.Eliminar(Val(TextBox1.Tag), Val(Fecha1.Tag), coddepartamento, coddivision, codsucursal, Principal.UsuCodigo, Principal.EmpCodigo) Then
                            AgregarNuevosHorarios()
                            CargarHorario()
                            mensaje("Registro Eliminado")
                        Else
                            mensaje("Registro no fue Eliminado")
                        End If

                    Catch ex As Exception
                        ' Any exception raised while deleting is reported as no line being
                        ' selected.
                        mensaje("Seleccione una Linea!")
                    End Try
                    estadoDetalle = 0

                Else
                    dgHorario.UnSelect(dgHorario.CurrentRowIndex)
                End If
                msg.Dispose()

            End If

        End If
    End Sub
    ''' <summary>
    ''' Hit-tests the release point, selects that grid row and copies it into the editor with
    ''' estadoDetalle 2. If anything throws, linea goes back to the line picked before, so
    ''' CargarLineaHorario keeps pointing at a row that existed. Focus returns to Fecha1 either way.
    ''' </summary>
    Private Sub dgHorario_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgHorario.MouseUp

        Dim anterior As Integer
        Try
            Dim grid As DataGrid = CType(sender, DataGrid)
            Dim hti As System.Windows.Forms.DataGrid.HitTestInfo = grid.HitTest(e.X, e.Y)

            anterior = linea

            linea = hti.Row

            dgHorario.Select(hti.Row)

            estadoDetalle = 2
            CargarLineaHorario()
        Catch ex As Exception
            linea = anterior
        Finally
            Fecha1.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' volcar1 and volcar2, like borrar1 and borrar2, are two look-alike buttons swapped on hover.
    ''' Only the hovered ones, volcar2 and borrar2, have Click handlers that save or delete.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles volcar1.MouseMove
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

#End Region

#Region "Informe de Horario"

    Private Sub infHorario()
    End Sub

#End Region

    ''' <summary>
    ''' f1 is 1 while the calendar was opened from PictureBox1, and MOSTRARCALENDAR tracks whether
    ''' it is shown so that the picture toggles it.
    ''' </summary>
    Dim f1 As Integer
    Dim MOSTRARCALENDAR As Boolean = False
    ''' <summary>
    ''' The first click shows the calendar at a fixed spot and arms f1; the next click hides it.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        If Not MOSTRARCALENDAR Then
            MOSTRARCALENDAR = True
            MonthCalendar1.Visible = True
            MonthCalendar1.Location = New Point(248, 40)

            f1 = 1
        Else
            If MOSTRARCALENDAR Then
                MOSTRARCALENDAR = False
                MonthCalendar1.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the calendar was opened from the picture. It writes the chosen day into
    ''' Fecha1, closes the calendar, resets both flags and moves focus to the save button.
    ''' </summary>
    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        Dim seleccion As Object = MonthCalendar1.SelectionStart
        If f1 = 1 Then
            Fecha1.Text = CDate(seleccion)
            MonthCalendar1.Visible = False
            f1 = 0
            MOSTRARCALENDAR = False
            volcar2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the three organisation codes whenever the date is left with an employee chosen, so
    ''' a later save uses that employee's current values.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        If Not TextBox1.Tag = 0 Then

            coddivision = funcion.Descripcion_Tabla("CODDIVISION", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            coddepartamento = funcion.Descripcion_Tabla("CODDEPARTAMENTO", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)
            codsucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "CODEMPLEADO", TextBox1.Tag, EmpCodigo)


        End If
    End Sub

    Private Sub volcar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles volcar1.Click

    End Sub

    Private Sub MonthCalendar1_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateChanged

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub TextBox27_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox27.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.volcar1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Enter jumps to the save button, and '*' shows the date control's Mensaje text.
    ''' </summary>
    Private Sub TextBox27_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox27.KeyPress
        Dim kAsc As Short
        kAsc = Asc(e.KeyChar)
        If kAsc = 13 Then
            volcar1.Focus()
        End If
        If kAsc = 42 Then
            mensaje(Fecha1.Mensaje)

        End If
    End Sub

    Private Sub TextBox27_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox27.TextChanged

    End Sub

    Private Sub dgHorario_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgHorario.Navigate
    End Sub
End Class
