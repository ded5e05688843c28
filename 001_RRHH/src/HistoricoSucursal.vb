' Maintains an employee's branch-assignment history in a Windows Forms window. The employee list
' comes from SentHistoricoSucursal into dtCodigo, and the chosen employee's lines fill dtSalarios,
' which dgSalarios shows read-only. The edit fields TextBox2, Fecha1, Fecha2 and FlatCheckBox1
' hold one line at a time, with Fecha1.Tag carrying that line's code. AgregarSalarios and
' EliminarSalarios act on that code, and after each save or delete CargarSalarios rebuilds the
' grid by passing every fetched row through those same edit fields. _Load must create both tables
' through Texto before Limpiar and VerificarDatos touch them, and the gradient colours are read
' from and written back to an XML file beside the executable.
Imports System.Xml
Imports System.IO
Imports System.ComponentModel

Public Class HistoricoSucursal
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Data access object used for the employee list, the history lines, and their insert, modify
    ''' and delete calls.
    ''' </summary>
    Private SentHistoricoSucursal As New SentHistoricoSucursal.HistoricoSucursal
    ''' <summary>
    ''' When True, the next VerificarDatos call reloads dtCodigo and rebinds. It starts True so the
    ''' load fills the list once, and FlatCheckBox2_CheckedChanged sets it again to force a reload.
    ''' </summary>
    Private CargarDatos As Boolean = True
    ''' <summary>
    ''' Employee rows that the First, Previous, Next and Last buttons move through with
    ''' BindingContext. It is created empty in Texto and replaced by the table the data object
    ''' returns.
    ''' </summary>
    Private dtCodigo As DataTable
    ''' <summary>
    ''' Rows shown in dgSalarios, one per history line of the current employee. Its table name must
    ''' stay "dtSalarios" because MakeStyleSalarios maps the grid style by that name.
    ''' </summary>
    Private dtSalarios As DataTable
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' linea is the dtSalarios index of the line last picked in the grid; CargarLineaSalarios and
    ''' EliminarSalarios read it.
    ''' </summary>
    Private estadoDetalle, linea As Integer
    Private newRow1 As DataRow
    ''' <summary>
    ''' tipo is shared: the report's right-click choice sets it, and AgregarSalarios overwrites it
    ''' from the check box before saving, so a save changes what the next report request sends.
    ''' </summary>
    Private i, tipo, adicional, canDecimales As Integer

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Keeps the color names of the last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints at once so OnPaintBackground draws the gradient with the new picker colours.
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from the top-left picker colour to the
    ''' bottom-right one, instead of a flat background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim oBrush As Brush
        ' oBrush stays Nothing if the brush constructor throws, which is why the Finally tests it
        ' before disposing. The empty Catch leaves the background unpainted rather than failing
        ' the paint, for example when the client area has zero size.
        Try
            oBrush = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(oBrush, ClientRectangle)
        Catch
        Finally
            If Not (oBrush Is Nothing) Then oBrush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Resizing repaints the gradient for the new size and rebuilds the grid's table style.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
        MakeStyleSalarios()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml beside the executable. Under configuration/Usuario, add entries keyed by
    ''' form name plus Color1 or Color2, such as "HistoricoSucursalColor1", hold a color name for
    ''' ColorDesdeNombre, which also reads a custom colour's hexadecimal name. A missing file or Usuario
    ''' node makes this throw.
    ''' </summary>
    Private Sub Configuraciones()
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim sPath As String = myAssembly.Location
        Dim directorio As String = Path.GetDirectoryName(sPath)
        Dim Fichero As New FileInfo(directorio & "\ElriVo.xml")

        Dim xmlCfg As New XmlDocument()
        xmlCfg.Load(Fichero.FullName)

        Dim nodo As XmlNode
        ' Both key tests run on each add node, so if a key appears twice the later entry's colour
        ' is the one kept. Nodes other than add are skipped.
        For Each nodo In xmlCfg("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the picker colours back into the existing add entries only, and never creates a key
    ''' that is not in the file. The file is saved on every close, so its folder must be writable.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim sPath As String = myAssembly.Location
        Dim directorio As String = Path.GetDirectoryName(sPath)
        Dim Fichero As New FileInfo(directorio & "\ElriVo.xml")

        Dim xmlCfg As New XmlDocument()
        xmlCfg.Load(Fichero.FullName)

        Dim nodo As XmlNode
        For Each nodo In xmlCfg("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        xmlCfg.Save(Fichero.FullName)
    End Sub
    ''' <summary>
    ''' Wired to the form's KeyPress in Texto. Character 27 is Escape, which closes the form and so
    ''' also runs the _Closing save.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Loads the employee list only while CargarDatos is set, then binds the current employee and
    ''' fills its grid through AsignarDataBinds. Later calls from the navigation methods skip the
    ''' reload, so the table and its position survive between button presses.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            dtCodigo.Rows.Clear()
            dtCodigo = SentHistoricoSucursal.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Empties both the employee field and the edit fields and detaches the grid. Tag values are
    ''' reset to 0 because other methods test Val(Tag) = 0 to mean nothing chosen. It needs
    ''' dtSalarios to exist, which Texto ensures on load.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        Label2.Text = ""
        Label7.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        FlatCheckBox1.Checked = False
        dtSalarios.Rows.Clear()
        dgSalarios.DataSource = Nothing
        dgSalarios.TableStyles.Clear()
    End Sub
#Region " Controles "
    Private Sub Texto()
        ' Both tables are created here, before Limpiar and VerificarDatos run, since those call
        ' Rows.Clear on them.
        dtCodigo = New DataTable("CODIGO")
        MakeTableSalarios()

        Label1.Text = "Empleado"
        Label3.Text = "Vigencia Desde"
        Label4.Text = "Vigencia Hasta"
        Label6.Text = "Sucursal"
        FlatCheckBox1.Text = "Vigente"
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
        ' Escape handling is attached here rather than with Handles, so it is active only after
        ' Texto has run.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: Texto creates the tables that Limpiar clears, Configuraciones sets the picker
    ''' colours before the form is first shown, and VerificarDatos loads and shows the first
    ''' employee before focus moves to the branch field.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Agrega los eventos a todos los controles
        Call AsignarEventos(Me)

        'Cargas las propiedades de los controles
        Call Texto()

        Call Limpiar()

        Call Configuraciones()

        Call VerificarDatos()

        TextBox2.Focus()
    End Sub
#End Region
#Region " Mantenimiento "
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
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Call Buscar()
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        Call infHistoricoSucursal()
    End Sub
#End Region
    ''' <summary>
    ''' A right click asks for the report scope. An answer of "2" sets tipo to 1, while "1", any
    ''' other text, or a cancelled box with its empty answer sets 0.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados" & _
            vbCrLf & "2 Sólo de este Empleado")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        'Modifica el registro
        Call AgregarSalarios()
    End Sub
    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        Call EliminarSalarios()
    End Sub
    ''' <summary>
    ''' Deletes through the data object using the edit line's code, the employee code and both
    ''' dates. It does nothing when the grid is empty, and whenever the grid has rows it clears the
    ''' edit fields at the end, even after a "No" in the dialog or with no employee chosen.
    ''' </summary>
    Private Sub Eliminar()
        If dtSalarios.Rows.Count = 0 Then
            Exit Sub
        End If
        If Val(TextBox1.Tag) <> 0 Then
            Dim Dialogo As New frmMensaje
            Dialogo.lblMensaje.Text = "¿Está seguro de eliminar el/los registro/s ... Recuerde que son necesarios?"
            Dialogo.ShowDialog()
            If Dialogo.DialogResult = Windows.Forms.DialogResult.Yes Then
                If SentHistoricoSucursal.Eliminar(Fecha1.Tag, Val(TextBox1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo) = True Then
                    Mensaje("Registros Eliminados", Nothing)
                    CargarSalarios()
                Else
                    Mensaje("Registro no fue Eliminado", Nothing)
                End If
            End If
            Dialogo.Dispose()
        End If
        AgregarNuevosSalarios()
    End Sub
    Private Sub Primero()
        Call VerificarDatos()
        ' Each navigation method first makes sure the list is loaded, then moves the
        ' CurrencyManager position, which is clamped to the table. Previous on the first row or
        ' Next on the last leaves it where it is, and AsignarDataBinds then shows that row.
        BindingContext(dtCodigo).Position = 0
        Call AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        Call VerificarDatos()
        BindingContext(dtCodigo).Position -= 1
        Call AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        Call VerificarDatos()
        BindingContext(dtCodigo).Position += 1
        Call AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        Call VerificarDatos()
        ' For 5 employees Count is 5, so the last position is 4.
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        Call AsignarDataBinds()
    End Sub
    ''' <summary>
    ''' Opens the shared lookup over EMPLEADO, and a non-zero Campo_clave_tablas afterwards means a
    ''' row was picked; its code becomes TextBox1.Tag. The dtCodigo position is not moved, so the
    ''' navigation buttons continue from where they were.
    ''' </summary>
    Private Sub Buscar()
        Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
        If Campo_clave_tablas <> 0 Then
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub
    ''' <summary>
    ''' Bindings are cleared before rebinding, since adding a second binding to the same property
    ''' throws. They are cleared again after the grid is loaded, so the controls keep the row's
    ''' values without following later position changes.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        Label2.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Binding pushes the current dtCodigo row's code, number and name into TextBox1 and Label2.
    ''' CargarSalarios then reads TextBox1.Tag to fetch that employee's lines, after which the
    ''' bindings are dropped again.
    ''' </summary>
    Private Sub AsignarDataBinds()
        Call LimpiarDatabinds()
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODEMPLEADO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMEMPLEADO"))
        Label2.DataBindings.Add(New Binding("Text", dtCodigo, "EMPLEADO"))
        CargarSalarios()
        Call LimpiarDatabinds()
    End Sub
    ''' <summary>
    ''' Same flow as AsignarDataBinds, but for an employee picked by search: the number and the full
    ''' name are looked up by code instead of coming from dtCodigo.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        Call LimpiarDatabinds()
        TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        CargarSalarios()
        Call LimpiarDatabinds()
    End Sub
#Region "KeyPress"
    ''' <summary>
    ''' Characters not in StringCadena are dropped by setting KeyAscii to 0 and marking the event
    ''' handled. Enter moves to the branch field, and * opens the employee search and is itself
    ''' discarded.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            'Validaciones específicas para cada control
            If KeyAscii = 13 Then 'Enter
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                Call Buscar()
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The date fields do not filter characters. Enter moves on, and * shows the control's own
    ''' Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'Validaciones específicas para cada control
        If KeyAscii = 13 Then 'Enter
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'Validaciones específicas para cada control
        If KeyAscii = 13 Then 'Enter
            FlatCheckBox1.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' * opens the branch lookup, and on a pick its code, number and description fill TextBox2.Tag,
    ''' TextBox2 and Label7; AgregarSalarios later sends that Tag as the branch code.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            'Validaciones específicas para cada control
            If KeyAscii = 13 Then 'Enter
                Fecha1.Focus()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", " NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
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
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            'Validaciones específicas para cada control
            If KeyAscii = 13 Then 'Enter
                FlatCheckBox1.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter on the check box ends the Enter chain TextBox2, Fecha1, Fecha2, FlatCheckBox1 and
    ''' saves the line through AgregarSalarios.
    ''' </summary>
    Private Sub FlatCheckBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles FlatCheckBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            'Validaciones específicas para cada control
            If KeyAscii = 13 Then 'Enter
                AgregarSalarios()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            'Validaciones específicas para cada control
            If KeyAscii = 13 Then 'Enter
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region
#Region "KeyDown"
    ''' <summary>
    ''' The arrow keys take a different path from Enter: Down goes TextBox1, Fecha1, Fecha2,
    ''' TextBox2, and Up goes back from TextBox2 to Fecha2 to Fecha1. Arrows at either end are
    ''' swallowed so the control does not act on them.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up    'Flecha Hacia Arriba
                e.Handled = True
            Case Keys.Down    'Flecha Hacia Abajo
                Fecha1.Focus()
                e.Handled = True
            Case Else
        End Select
    End Sub
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up    'Flecha Hacia Arriba
                e.Handled = True
            Case Keys.Down    'Flecha Hacia Abajo
                Fecha2.Focus()
                e.Handled = True
            Case Else
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up    'Flecha Hacia Arriba
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down    'Flecha Hacia Abajo
                TextBox2.Focus()
                e.Handled = True
            Case Else
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up    'Flecha Hacia Arriba
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down    'Flecha Hacia Abajo
                e.Handled = True
            Case Else
        End Select
    End Sub
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up    'Flecha Hacia Arriba
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down    'Flecha Hacia Abajo
                e.Handled = True
            Case Else
        End Select
    End Sub
    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up    'Flecha Hacia Arriba
                e.Handled = True
            Case Keys.Down    'Flecha Hacia Abajo
                e.Handled = True
            Case Else
        End Select
    End Sub
    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up    'Flecha Hacia Arriba
                e.Handled = True
            Case Keys.Down    'Flecha Hacia Abajo
                Fecha1.Focus()
                e.Handled = True
            Case Else
        End Select
    End Sub
#End Region
#Region "Validated"
    ''' <summary>
    ''' Checks the typed number against EMPLEADO through the shared validation helper, which also
    ''' receives cmdEliminar and Label2, and shows its result through Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        'Dependientes
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox1, Label2, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Same check for the branch number against SUCURSAL, filling Label7.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        'Tablas Independientes
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox2, Label7, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo))
    End Sub
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Call Mensaje(Fecha1.Mensaje, Nothing)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Call Mensaje(Fecha2.Mensaje, Nothing)
    End Sub
#End Region

    ''' <summary>
    ''' Builds the report from the check box state, canDecimales, tipo and the current employee
    ''' code, and shows it in a new maximized viewer without its group tree. Ver and reporte are
    ''' replaced on every click.
    ''' </summary>
    Private Sub infHistoricoSucursal()
        Ver = New VerInformes
        reporte = New Reportes.infHistoricoSucursal
        reporte.SetDataSource(informe.infHistoricoSucursal(Val(FlatCheckBox1.Checked), canDecimales, tipo, Val((TextBox1.Tag))))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Fetches the lines for the current employee and check box state, then rebuilds dtSalarios by
    ''' writing each fetched row into the edit controls and letting MakeDatasetSalarios copy them
    ''' back out. A line's dates are therefore stored as the date controls return them through
    ''' FechaCadena.
    ''' </summary>
    Private Sub CargarSalarios()
        Dim dt As New DataTable
        dt = SentHistoricoSucursal.DsRecorrerHistoricoSucursal(Val(FlatCheckBox1.Checked), Val(TextBox1.Tag))
        AgregarNuevosSalarios()
        dtSalarios.Rows.Clear()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is emptied while still
        ' bound (so it also drops the lines picked before), detached while the table is refilled,
        ' and takes no focus while it has no lines.
        dgSalarios.Enabled = dt.Rows.Count <> 0
        dgSalarios.DataSource = Nothing
        Dim i As Integer
        Try
            For i = 0 To dt.Rows.Count - 1
                ' Fecha1.Tag takes the row's CODIGO here and MakeDatasetSalarios copies it into
                ' the new row, which is how each grid line keeps the code later used to modify or
                ' delete it.
                Fecha1.Tag = dt.Rows(i)("CODIGO")
                Fecha1.Text = dt.Rows(i)("FECHAVIGENCIADESDE")
                Fecha2.Text = dt.Rows(i)("FECHAVIGENCIAHASTA")
                TextBox2.Tag = dt.Rows(i)("CODSUCURSAL")
                TextBox2.Text = dt.Rows(i)("NUMSUCURSAL")
                Label7.Text = dt.Rows(i)("DESSUCURSAL")
                FlatCheckBox1.Checked = dt.Rows(i)("TIPO")
                MakeDatasetSalarios()
                AgregarNuevosSalarios()
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dt.Dispose()
            MakeStyleSalarios()
            ' The grid is bound only when there are lines, with the current cell on the last one;
            ' for 3 lines that is DataGridCell(2, 0).
            If dtSalarios.Rows.Count <> 0 Then
                dgSalarios.DataSource = dtSalarios
                Dim row As Integer = dtSalarios.Rows.Count - 1
                Dim myCurrentCell As New DataGridCell(row, 0)
                dgSalarios.CurrentCell = myCurrentCell
            Else
                dgSalarios.TableStyles.Clear()
                dgSalarios.DataSource = Nothing
            End If
            ' Leaves the edit fields empty, including the check box, so the next fetch uses an
            ' unchecked box unless the user ticks it again.
            AgregarNuevosSalarios()
        End Try
    End Sub
    ''' <summary>
    ''' Eight columns. LIN and CODIGO get no grid style, so CODIGO stays hidden but is still read
    ''' when a line is picked.
    ''' </summary>
    Private Sub MakeTableSalarios()
        dtSalarios = New DataTable("dtSalarios")
        dtSalarios.Clear()

        Dim LIN As DataColumn = New DataColumn("LIN", GetType(Long))
        Dim CODIGO As DataColumn = New DataColumn("CODIGO", GetType(Long))
        Dim CODSUCURSAL As DataColumn = New DataColumn("CODSUCURSAL", GetType(Long))
        Dim NUMSUCURSAL As DataColumn = New DataColumn("NUMSUCURSAL", GetType(String))
        Dim DESSUCURSAL As DataColumn = New DataColumn("DESSUCURSAL", GetType(String))
        Dim FECHAVIGENCIADESDE As DataColumn = New DataColumn("FECHAVIGENCIADESDE", GetType(String))
        Dim FECHAVIGENCIAHASTA As DataColumn = New DataColumn("FECHAVIGENCIAHASTA", GetType(String))
        Dim TIPOCOLUMNA As DataColumn = New DataColumn("TIPO", GetType(Boolean))

        dtSalarios.Columns.Add(LIN)
        dtSalarios.Columns.Add(CODIGO)
        dtSalarios.Columns.Add(CODSUCURSAL)
        dtSalarios.Columns.Add(NUMSUCURSAL)
        dtSalarios.Columns.Add(DESSUCURSAL)
        dtSalarios.Columns.Add(FECHAVIGENCIADESDE)
        dtSalarios.Columns.Add(FECHAVIGENCIAHASTA)
        dtSalarios.Columns.Add(TIPOCOLUMNA)
    End Sub
    ''' <summary>
    ''' Appends one line built from the edit controls. i is the row count plus one and serves both
    ''' as LIN and, minus one, as the new row's index: with 2 rows present the row gets LIN 3 and is
    ''' written at Rows(2). linea and estadoDetalle are reset to 0.
    ''' </summary>
    Private Sub MakeDatasetSalarios()
        linea = 0
        estadoDetalle = 0
        i = dtSalarios.Rows.Count + 1
        newRow1 = dtSalarios.NewRow
        newRow1("LIN") = i
        dtSalarios.Rows.Add(newRow1)
        dtSalarios.Rows(i - 1)("CODIGO") = Fecha1.Tag
        dtSalarios.Rows(i - 1)("CODSUCURSAL") = TextBox2.Tag
        dtSalarios.Rows(i - 1)("NUMSUCURSAL") = TextBox2.Text
        dtSalarios.Rows(i - 1)("DESSUCURSAL") = Label7.Text
        dtSalarios.Rows(i - 1)("FECHAVIGENCIADESDE") = Fecha1.FechaCadena
        dtSalarios.Rows(i - 1)("FECHAVIGENCIAHASTA") = Fecha2.FechaCadena
        dtSalarios.Rows(i - 1)("TIPO") = FlatCheckBox1.Checked
    End Sub
    ''' <summary>
    ''' Rebuilds the read-only style each time it is called. The columns shown are the two dates,
    ''' NUMSUCURSAL, DESSUCURSAL and the TIPO check column, and the style applies only while
    ''' MappingName matches the table name.
    ''' </summary>
    Private Sub MakeStyleSalarios()
        Dim TS As New DataGridTableStyle
        TS.MappingName = "dtSalarios"
        TS.AlternatingBackColor = Color.LightGray
        TS.AllowSorting = False
        TS.ReadOnly = True
        Dim TC As DataGridTextBoxColumn
        TC = New DataGridTextBoxColumn
        TC.MappingName = "FECHAVIGENCIADESDE"
        TC.HeaderText = "DESDE"
        TC.Width = 100
        TS.GridColumnStyles.Add(TC)
        TC = New DataGridTextBoxColumn
        TC.MappingName = "FECHAVIGENCIAHASTA"
        TC.HeaderText = "HASTA"
        TC.Width = 100
        TS.GridColumnStyles.Add(TC)
        TC = New DataGridTextBoxColumn
        TC.MappingName = "CODSUCURSAL"
        TC.HeaderText = "CODSUCURSAL"
        TC.Width = 0
        TC.MappingName = "NUMSUCURSAL"
        TC.HeaderText = "NUMSUCURSAL"
        TC.Width = 100
        TS.GridColumnStyles.Add(TC)
        TC = New DataGridTextBoxColumn
        TC.MappingName = "DESSUCURSAL"
        TC.HeaderText = "DESSUCURSAL"
        TC.Width = 150
        TS.GridColumnStyles.Add(TC)
        Dim TC2 As New DataGridBoolColumn
        TC2.MappingName = "TIPO"
        TC2.HeaderText = "PREDETERMINADO"
        TC2.Width = 115
        TS.GridColumnStyles.Add(TC2)
        TS.SelectionBackColor = Color.PaleGreen
        dgSalarios.ReadOnly = True
        dgSalarios.TableStyles.Clear()
        dgSalarios.TableStyles.Add(TS)
    End Sub
    ''' <summary>
    ''' Saves the edit line after checking, in order, the employee, the start date, that an end date
    ''' if given is not before the start, and the branch. Equal dates pass, an end one day before
    ''' the start is rejected, and any failed check focuses that field and stops.
    ''' </summary>
    Private Sub AgregarSalarios()
        Dim sCodigo As String
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un Empleado", Nothing)
            TextBox1.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una Fecha de Vigencia", Nothing)
            Fecha1.Focus()
            Exit Sub
        End If
        'La Fecha Hasta Debe ser Mayor que la Fecha Desde
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor", Nothing)
                Fecha2.Focus()
                Exit Sub
            End If
        End If
        If TextBox2.Text = "" Then
            Mensaje("Ingrese una Sucursal", Nothing)
            TextBox2.Focus()
            Exit Sub
        End If
        sCodigo = funcion.Validar_Tabla("CODCATEGORIA", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        sCodigo = funcion.Descripcion_Tabla("NUMCATEGORIA", "CATEGORIA", "CODCATEGORIA", sCodigo, EmpCodigo)
        sCodigo = sCodigo.Substring(0, 1)
        ' A zero code inserts the line; otherwise the picked line with that code is modified. On a
        ' failed save the method exits with the fields kept so the user can retry.
        If Val(Fecha1.Tag) = 0 Then
            If FlatCheckBox1.Checked = True Then
                tipo = 1
            Else
                tipo = 0
            End If
            If SentHistoricoSucursal.Insertar(Val(TextBox1.Tag), Val(TextBox2.Tag), UsuCodigo, EmpCodigo, Fecha1.FechaCadena, Fecha2.FechaCadena, tipo) = True Then
                Mensaje("Registro guardado correctamente", Nothing)
            Else
                Mensaje("El registro no se ha guardado", Nothing)
                Exit Sub
            End If
        Else
            If FlatCheckBox1.Checked = True Then
                tipo = 1
            Else
                tipo = 0
            End If
            If SentHistoricoSucursal.Modificar(Val(Fecha1.Tag), Val(TextBox1.Tag), Val(TextBox2.Tag), UsuCodigo, EmpCodigo, Fecha1.FechaCadena, Fecha2.FechaCadena, tipo) = True Then
                Mensaje("Registro Modificado", Nothing)
            Else
                Mensaje("Registro No se Modifico", Nothing)
                Exit Sub
            End If
        End If
        ' After a successful save the fields are cleared and the grid is reloaded from the data
        ' source.
        AgregarNuevosSalarios()
        CargarSalarios()
        TextBox2.Focus()
    End Sub
    ''' <summary>
    ''' Resets only the edit fields, not the employee. Fecha1.Tag = 0 is what makes the next save an
    ''' insert and makes EliminarSalarios only unselect.
    ''' </summary>
    Private Sub AgregarNuevosSalarios()
        Fecha1.Tag = 0
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox2.Tag = 0
        TextBox2.Text = ""
        Label7.Text = ""
        FlatCheckBox1.Checked = False
        TextBox2.Focus()
    End Sub
    ''' <summary>
    ''' Fills the edit fields from dtSalarios row linea, reading the branch number again from
    ''' SUCURSAL by code rather than from the grid row. An index outside the table throws, which the
    ''' grid's MouseUp handler catches.
    ''' </summary>
    Private Sub CargarLineaSalarios()
        Fecha1.Tag = dtSalarios.Rows(linea)("CODIGO")
        TextBox2.Tag = dtSalarios.Rows(linea)("CODSUCURSAL")
        TextBox2.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", Val(TextBox2.Tag), EmpCodigo)
        Label7.Text = dtSalarios.Rows(linea)("DESSUCURSAL")
        Fecha1.Text = dtSalarios.Rows(linea)("FECHAVIGENCIADESDE")
        Fecha2.Text = dtSalarios.Rows(linea)("FECHAVIGENCIAHASTA")
        FlatCheckBox1.Checked = dtSalarios.Rows(linea)("TIPO")
    End Sub
    ''' <summary>
    ''' With no saved line picked (Fecha1.Tag 0) it only clears the grid selection, ignoring errors.
    ''' Otherwise it confirms, deletes that line by code, then clears the fields and reloads the
    ''' grid, and an exception from the delete or reload is reported as a missing line selection.
    ''' </summary>
    Private Sub EliminarSalarios()
        If linea < 0 Then
            Exit Sub
        End If
        If Val(Fecha1.Tag) = 0 Then
            Try
                dgSalarios.UnSelect(dgSalarios.CurrentRowIndex)
            Catch ex As Exception
            Finally
                TextBox2.Focus()
            End Try
        Else
            Dim Dialogo As New frmMensaje
            Dialogo.lblMensaje.Text = "¿Está seguro de eliminar el registro ... Recuerde que es necesario?"
            Dialogo.ShowDialog()
            If Dialogo.DialogResult = Windows.Forms.DialogResult.Yes Then
                Try
                    If SentHistoricoSucursal.Eliminar(Val(Fecha1.Tag), Val(TextBox1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo) = True Then
                        AgregarNuevosSalarios()
                        CargarSalarios()
                        Mensaje("Registro Eliminado", Nothing)
                    Else
                        Mensaje("Registro no fue Eliminado", Nothing)
                    End If
                Catch ex As Exception
                    Mensaje("Seleccione una Linea!", Nothing)
                End Try
                estadoDetalle = 0
            Else
                dgSalarios.UnSelect(dgSalarios.CurrentRowIndex)
            End If
            Dialogo.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Clicking a grid row makes it the edit line: linea takes the hit row and CargarLineaSalarios
    ''' loads it. Clicking outside the rows gives HitTest a row of -1, a later step throws, and the
    ''' catch puts back the previous linea; focus then returns to the branch field.
    ''' </summary>
    Private Sub dgSalarios_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgSalarios.MouseUp
        Dim myGrid As DataGrid
        Dim myHitTest As DataGrid.HitTestInfo
        Dim clickRow As Integer
        Try
            myGrid = CType(sender, DataGrid)
            myHitTest = myGrid.HitTest(e.X, e.Y)
            clickRow = linea
            linea = myHitTest.Row
            dgSalarios.Select(myHitTest.Row)
            estadoDetalle = 2
            CargarLineaSalarios()
        Catch ex As Exception
            linea = clickRow
        Finally
            TextBox2.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Volcar1 and Volcar2 swap on hover, and the hover-visible Volcar2 is the one whose click
    ''' saves. Borrar1 and Borrar2 work the same way for deleting a line.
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
    ''' Attached without Handles; when called it clears the form and forces VerificarDatos to reload
    ''' the employee list.
    ''' </summary>
    Private Sub FlatCheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call Limpiar()
        CargarDatos = True
        Call VerificarDatos()
    End Sub

    ''' <summary>
    ''' Giving Volcar2 the focus, not only clicking it, runs the save.
    ''' </summary>
    Private Sub Volcar2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.GotFocus
        Call AgregarSalarios()
    End Sub

    Private Sub FlatCheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatCheckBox1.CheckedChanged

    End Sub

    Private Sub Borrar1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar1.Click

    End Sub

    Private Sub Volcar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar1.Click

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
