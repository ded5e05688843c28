' Form for viewing and keeping an employee's history of division assignments, each line with a
' validity start, an optional end and a flag. The employee list comes from DsRecorrerCodigo into
' dtCodigo. The navigation buttons move the BindingContext position of that table, and
' AsignarDataBinds binds TextBox1 and Label2 to the current row just long enough to copy its
' values before CargarSalarios rebuilds dtSalarios, the table shown in dgSalarios, from
' DsRecorrerHistoricoSucursal. Clicking a grid line copies it into the edit controls, and saving
' inserts or modifies depending on whether Fecha1.Tag holds that line's CODIGO or 0. Keys travel
' between methods in the Tag properties of TextBox1 (employee), TextBox2 (division) and Fecha1
' (history line), plus the field linea for the clicked row.
Imports System.IO

Public Class HistoricoDivision
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private SentHistoricoDivision As New SentHistoricoDivision.HistoricoDivision ' instanciamos la sentencia sql
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private CargarDatos As Boolean = True
    ''' <summary>
    ''' dtCodigo starts as an empty table from Texto and is replaced by the employee list in
    ''' VerificarDatos; that load happens only while CargarDatos is True, which VerificarDatos then
    ''' sets to False and FlatCheckBox2_CheckedChanged sets to True again.
    ''' </summary>
    Private dtCodigo As DataTable ' Almacena el Codigo de la tabla
    ''' <summary>
    ''' Holds the division history lines of the current employee, created by MakeTableSalarios and
    ''' refilled by CargarSalarios; its table name dtSalarios must match the MappingName in
    ''' MakeStyleSalarios for the grid to use that style.
    ''' </summary>
    Private dtSalarios As DataTable ' Almacena los Tipos de Nivel de Salarios
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Set to 0 when a line is appended or after a confirmed delete, and to 2 when a grid line is
    ''' clicked.
    ''' </summary>
    Private estadoDetalle As Integer
    ''' <summary>
    ''' Row index in dtSalarios of the last grid line clicked, read by CargarLineaSalarios;
    ''' MakeDatasetSalarios resets it to 0, and EliminarSalarios does nothing while it is negative.
    ''' </summary>
    Private linea As Integer
    Private newRow1 As DataRow
    ''' <summary>
    ''' i is the 1-based line number given to the next row in MakeDatasetSalarios; tipo is a 0 or 1
    ''' flag set both by the report's right-click prompt and by AgregarSalarios from FlatCheckBox1,
    ''' so whichever ran last decides what the report receives; canDecimales is passed to the report
    ''' and is not assigned in this class, so it keeps its default 0.
    ''' </summary>
    Private i, tipo, adicional, canDecimales As Integer
    ''' <summary>
    ''' Records the names of the last change; Refresh repaints the gradient with the new
    ''' colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        ' Color.Name gives the colour's known name, or for an unnamed colour its ARGB value as
        ' hexadecimal text, the same text _Closing writes to the file.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor at the upper left to
    ''' BottomRightColor at the lower right, in place of the default solid background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim br As Brush
        ' LinearGradientBrush throws when the rectangle has zero width or height, as when the form
        ' is minimised; the empty Catch lets that paint be skipped, and br then stays Nothing, so
        ' the Finally block disposes only a brush that was actually created.
        Try
            ' Paint background with simple gradient brush
            br = New Drawing2D.LinearGradientBrush _
            (ClientRectangle, TopLeftColor.Color, _
            BottomRightColor.Color, _
            Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, ClientRectangle)
        Catch
        Finally
            If Not br Is Nothing Then br.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' A resize changes ClientRectangle, so Refresh repaints the gradient at the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Me.Refresh()
        ' The grid's table style is then replaced with a fresh one built by MakeStyleSalarios.
        MakeStyleSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the assembly's folder. It takes the add entries under
    ''' configuration/Usuario whose key is the form name plus Color1 or Color2; their values are
    ''' colour names for ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Config As New System.Xml.XmlDocument
        Dim ensamblador As Reflection.Assembly
        Dim Localizacion As String
        Dim Directorio As String
        Dim infoPrograma As FileInfo
        Dim Elemento As Xml.XmlNode
        ensamblador = Reflection.Assembly.GetExecutingAssembly()
        Localizacion = ensamblador.Location
        Directorio = System.IO.Path.GetDirectoryName(Localizacion)
        ' The file is looked up in the folder of the executing assembly, not in the current
        ' directory.
        infoPrograma = New FileInfo(Directorio & "\" & "ElriVo.xml")
        ' Load throws if the file is missing or is not valid XML, and neither this method nor
        ' _Load catches it, so the form does not finish loading.
        Config.Load(infoPrograma.FullName)
        ' The indexers return the first child element with each name; the loop walks every child
        ' node of Usuario, and the Name test skips anything that is not an add element.
        For Each Elemento In Config("configuration")("Usuario")
            If (Elemento.Name = "add") Then
                ' Keys are scoped by form name: for a form whose Name is F, the keys read are
                ' FColor1 and FColor2. An add element without a key attribute makes GetNamedItem
                ' return Nothing, and the Value access then throws.
                If Elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then _
                        Me.TopLeftColor.Color = ColorDesdeNombre(Elemento.Attributes.GetNamedItem("value").Value.ToString)
                If Elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then _
                        Me.BottomRightColor.Color = ColorDesdeNombre(Elemento.Attributes.GetNamedItem("value").Value.ToString)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the colour names back into the same file. Only keys already present are updated and
    ''' none are added; the colours that the pickers show are written.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Config As New System.Xml.XmlDocument
        Dim ensamblador As Reflection.Assembly
        Dim Localizacion As String
        Dim Directorio As String
        Dim infoPrograma As FileInfo
        Dim Elemento As Xml.XmlNode
        ensamblador = Reflection.Assembly.GetExecutingAssembly()
        Localizacion = ensamblador.Location
        Directorio = System.IO.Path.GetDirectoryName(Localizacion)
        infoPrograma = New FileInfo(Directorio & "\" & "ElriVo.xml")
        ' The file is loaded again rather than kept from Configuraciones, so the entries of other
        ' forms are saved back as they are on disk at closing time.
        Config.Load(infoPrograma.FullName)
        For Each Elemento In Config("configuration")("Usuario")
            If (Elemento.Name = "add") Then
                If Elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then _
                        Elemento.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                If Elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then _
                        Elemento.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
            End If
        Next
        ' Save rewrites the whole file from the loaded document; if it cannot be written, the
        ' exception leaves the Closing handler.
        Config.Save(infoPrograma.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto rather than by a Handles clause; character 27 is
    ''' Escape.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If KeyAscii = 27 Then
            ' Closing the form raises _Closing, so leaving with Escape also saves the colours.
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Loads the employee list on the first call after CargarDatos becomes True; later calls from
    ''' the navigation methods do nothing, so moving between employees does not query the list
    ''' again.
    ''' </summary>
    Private Sub VerificarDatos()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If CargarDatos Then
            ' Clears the table that is about to be replaced; because Texto creates dtCodigo, it is
            ' not Nothing on the first call.
            dtCodigo.Rows.Clear()
            ' BindingContext keeps one CurrencyManager per data source object, so the new table
            ' starts at position 0 and earlier positions do not carry over.
            dtCodigo = SentHistoricoDivision.DsRecorrerCodigo(EmpCodigo)
            ' Creamos un DataView para la navegación
            AsignarDataBinds()
            CargarDatos = False
        End If
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Puts the form in its empty state: no employee, no division, no dates, and an empty, unbound
    ''' grid with no table styles.
    ''' </summary>
    Private Sub Limpiar()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        Label2.Text = ""
        Label7.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        FlatCheckBox1.Checked = False
        ' dtSalarios must already exist, so Limpiar cannot run before Texto has called
        ' MakeTableSalarios.
        dtSalarios.Rows.Clear()
        dgSalarios.DataSource = Nothing
        dgSalarios.TableStyles.Clear()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub Texto()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        'Para recuperar la información de la tabla
        dtCodigo = New DataTable("CODIGO")
        MakeTableSalarios()
        Label1.Text = "Empleado"
        Label3.Text = "Vigencia Desde"
        Label4.Text = "Vigencia Hasta"
        Label6.Text = "División"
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
        ' Texto is called once, from _Load, which keeps Salir attached a single time.
        AddHandler Me.KeyPress, AddressOf Salir
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Order matters: Texto creates both tables, Limpiar then empties dtSalarios and the controls,
    ''' Configuraciones sets the gradient colours, and VerificarDatos loads the employee list and
    ''' shows its first employee's lines.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        AsignarEventos(Me)
        Me.Texto()
        Limpiar()
        Configuraciones()
        Me.VerificarDatos()
        ' The cursor starts in the division code box, ready for a new line.
        TextBox2.Focus()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Eliminar()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Primero()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Anterior()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Siguiente()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Ultimo()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        ' se busca de la tabla de Empleados
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Buscar()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' The report uses tipo as last set, either by the right-click prompt or by the latest save in
    ''' AgregarSalarios.
    ''' </summary>
    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdReporte.Click
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        infHistoricoSucursal()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' A right click only chooses the report scope and shows nothing; the report itself is built
    ''' from the Click handler.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cmdReporte.MouseDown
        Dim respuesta As String
        If e.Button = MouseButtons.Right Then
            respuesta = InputBox("Ingrese el tipo de reporte" + vbCrLf + _
                              "1 De todos los Empleados" + vbCrLf + _
                              "2 Sólo de este Empleado")
            ' Only the exact answer 2 selects this employee (tipo 1); the answer 1, any other
            ' text, or the empty string that Cancel returns selects all employees (tipo 0).
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes through SentHistoricoDivision, using the edit area's line key and dates together
    ''' with the current employee, after a confirmation dialog; nothing happens when the grid has no
    ''' lines.
    ''' </summary>
    Private Sub Eliminar()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If dtSalarios.Rows.Count = 0 Then Return
        If Not Val(TextBox1.Tag) = 0 Then
            Dim Msg = New frmMensaje
            Msg.lblMensaje.Text = "¿Está seguro de eliminar el/los registro/s ... Recuerde que son necesarios?"
            Msg.ShowDialog()
            If Msg.DialogResult = Windows.Forms.DialogResult.Yes Then
                ' Fecha1.Tag holds the clicked line's CODIGO, or 0 when no line was clicked since
                ' the last reload, because AgregarNuevosSalarios clears it; the dates are the
                ' FechaCadena text of the two date boxes.
                If SentHistoricoDivision.Eliminar(Fecha1.Tag, Val(TextBox1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo) = True Then
                    Mensaje("Registros Eliminados")
                    CargarSalarios()
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
            Msg.Dispose()
        End If
        ' Reached on every path past the empty-grid check, whether the dialog was confirmed,
        ' declined or skipped for a missing employee, so the edit area ends in the new-line state.
        AgregarNuevosSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Each navigation method first makes sure the list is loaded, then moves the CurrencyManager
    ''' of dtCodigo; AsignarDataBinds then copies that row into the controls and reloads its history
    ''' lines.
    ''' </summary>
    Private Sub Primero()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub Anterior()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        VerificarDatos()
        ' The CurrencyManager keeps Position within the rows, so Anterior on the first row and
        ' Siguiente on the last leave the position where it is.
        Me.BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub Siguiente()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub Ultimo()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        VerificarDatos()
        ' Count - 1 is the last index: with five employees the position becomes 4.
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub Buscar()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
        ' A key of 0 means nothing was picked, so the current employee stays on screen.
        If Campo_clave_tablas = 0 Then Exit Sub
        ' The chosen employee is shown without moving dtCodigo's position, so Siguiente after a
        ' search continues from the row that was shown before it.
        TextBox1.Tag = Campo_clave_tablas
        AsignarDataBindsBuscar()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Removing the bindings lets the controls keep their values as plain values, so later edits
    ''' and assignments are not written back into dtCodigo.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        Label2.DataBindings.Clear()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub AsignarDataBinds()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        LimpiarDatabinds()
        ' While bound, each control takes the value of its column in dtCodigo's current row: the
        ' employee key in Tag, the number in Text and the name in Label2.
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODEMPLEADO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMEMPLEADO"))
        Label2.DataBindings.Add(New Binding("Text", dtCodigo, "EMPLEADO"))
        ' Runs while the bindings are live, reading the employee key from TextBox1.Tag.
        CargarSalarios()
        LimpiarDatabinds()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub AsignarDataBindsBuscar()
        ' Buscamos los datos y se los asignamos a las distintas propiedades
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        LimpiarDatabinds()
        ' Both lookups use the key from Buscar; the name is APELLIDO and NOMBRE joined by a space,
        ' with leading blanks removed.
        TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        CargarSalarios()
        LimpiarDatabinds()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        'solo numeros
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            ' Any character absent from StringCadena is rejected by setting Handled below, so
            ' Enter and the asterisk act only when StringCadena contains them.
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
            ' The asterisk opens the employee search and is then discarded, so it does not appear
            ' in the box.
            If KeyAscii = 42 Then
                '~~~~~~~~~~~~~~~~~
                Buscar()
                KeyAscii = 0
                '~~~~~~~~~~~~~~~~~
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to Fecha2 and the asterisk shows the date box's own Mensaje text; unlike the
    ''' code boxes, no characters are filtered here.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            '~~~~~~~~~~~~~~~~~
            Mensaje(Fecha1.Mensaje)
            '~~~~~~~~~~~~~~~~~
        End If
    End Sub
    ''' <summary>
    ''' Enter moves on to FlatCheckBox1, and the asterisk shows Fecha2's own Mensaje text.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If KeyAscii = 13 Then
            FlatCheckBox1.Focus()
        End If
        If KeyAscii = 42 Then
            '~~~~~~~~~~~~~~~~~
            Mensaje(Fecha2.Mensaje)
            '~~~~~~~~~~~~~~~~~
        End If
    End Sub
    ''' <summary>
    ''' Same StringCadena filter as TextBox1; Enter goes to Fecha1 and the asterisk opens the
    ''' division search.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        'solo numeros
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha1.Focus()
            End If
            If KeyAscii = 42 Then
                '~~~~~~~~~~~~~~~~~
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", " NUMDIVISION", "Buscar DIVISION", "", "", "", "", "", "", "", "", "", "", "", "")
                ' On a pick, the division key, number and description come from the globals that
                ' Buscar_Tabla sets; with no pick, the previous division stays in place.
                If Not Campo_clave_tablas = 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
                '~~~~~~~~~~~~~~~~~
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same StringCadena filter as the code boxes; Enter moves focus to FlatCheckBox1.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'solo numeros
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                FlatCheckBox1.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filter on the check box; Enter here saves the line being edited through
    ''' AgregarSalarios, which makes it the last step of the keyboard path TextBox2, Fecha1, Fecha2,
    ''' FlatCheckBox1.
    ''' </summary>
    Private Sub FlatCheckBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatCheckBox1.KeyPress
        'solo numeros
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                AgregarSalarios()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'solo numeros
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Select Case e.KeyCode
            ' Up is swallowed and Down moves to TextBox2; setting Handled keeps the text box from
            ' acting on the arrow itself.
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
                ' Con este tratamento evitas que el textbox2 coge estos codigos(20 o 19) y se descontrolle
                ' porque escribirá un espacio en blanco
            Case Else
                Exit Select
        End Select
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Down moves to Fecha2 and Up is swallowed.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
                ' Con este tratamento evitas que el textbox2 coge estos codigos(20 o 19) y se descontrolle
                ' porque escribirá un espacio en blanco
        End Select
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Up goes back to Fecha1 and Down returns to the division box.
    ''' </summary>
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
                ' Con este tratamento evitas que el textbox2 coge estos codigos(20 o 19) y se descontrolle
                ' porque escribirá un espacio en blanco
        End Select
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Up moves to Fecha2 and Down is swallowed.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
                ' Con este tratamento evitas que el textbox2 coge estos codigos(20 o 19) y se descontrolle
                ' porque escribirá un espacio en blanco
        End Select
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
                ' Con este tratamento evitas que el textbox2 coge estos codigos(20 o 19) y se descontrolle
                ' porque escribirá un espacio en blanco
            Case Else
                Exit Select
        End Select
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                e.Handled = True
                ' Con este tratamento evitas que el textbox2 coge estos codigos(20 o 19) y se descontrolle
                ' porque escribirá un espacio en blanco
            Case Else
                Exit Select
        End Select
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
                ' Con este tratamento evitas que el textbox2 coge estos codigos(20 o 19) y se descontrolle
                ' porque escribirá un espacio en blanco
            Case Else
                Exit Select
        End Select
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '   Validacion de los Codigos
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox1, Label2, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' As with TextBox1_Validated, the number typed is checked against the table and columns named
    ''' in the arguments, and the text returned is shown through Mensaje.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox2, Label7, "CODDIVISION", "DIVISIONEMPRESA", "DESDIVISION", "NUMDIVISION", EmpCodigo))
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '   Validacion de las Fechas
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Mensaje(Fecha1.Mensaje)
    End Sub
    ''' <summary>
    ''' Runs after focus leaves Fecha2 and shows that box's own Mensaje text, as Fecha1_Validated
    ''' does for Fecha1.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' Builds the division history report and shows it in a new viewer window, maximised and with
    ''' its group tree hidden.
    ''' </summary>
    Private Sub infHistoricoSucursal()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Ver = New VerInformes
        reporte = New Reportes.infHistoricoDivision
        ' The data comes from informe.infHistoricoDivision, given the check box state,
        ' canDecimales, tipo and the current employee key; tipo chooses between all employees and
        ' this one.
        reporte.SetDataSource(informe.infHistoricoDivision(Val(FlatCheckBox1.Checked), canDecimales, tipo, Val(TextBox1.Tag)))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '  Detalles DIVISION
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private Sub CargarSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim dt As New DataTable
        ' The query takes the check box state at call time together with the employee key from
        ' TextBox1.Tag.
        dt = SentHistoricoDivision.DsRecorrerHistoricoSucursal(Val(FlatCheckBox1.Checked), Val(TextBox1.Tag))
        ' Clears the edit area, including Fecha1.Tag, before the table is rebuilt.
        AgregarNuevosSalarios()
        dtSalarios.Rows.Clear()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is emptied while still
        ' bound (so it also drops the lines picked before), detached while the table is refilled,
        ' and takes no focus while it has no lines.
        dgSalarios.Enabled = dt.Rows.Count <> 0
        dgSalarios.DataSource = Nothing
        Try
            ' The edit controls serve as the copy path: each row is written into them,
            ' MakeDatasetSalarios copies them into a new dtSalarios row, and AgregarNuevosSalarios
            ' clears them again.
            For x As Integer = 0 To dt.Rows.Count - 1
                Fecha1.Tag = dt.Rows(x).Item("CODIGO")
                ' Dates pass through the date boxes, so dtSalarios stores each one as the box's
                ' FechaCadena text rather than as the raw column value.
                Fecha1.Text = dt.Rows(x).Item("FECHAVIGENCIADESDE")
                Fecha2.Text = dt.Rows(x).Item("FECHAVIGENCIAHASTA")
                TextBox2.Tag = dt.Rows(x).Item("CODDIVISION")
                TextBox2.Text = dt.Rows(x).Item("NUMDIVISION")
                Label7.Text = dt.Rows(x).Item("DESDIVISION")
                ' A null column cannot be converted for these assignments; the exception ends the
                ' loop, the message box shows it, and the lines added before it stay in the grid.
                FlatCheckBox1.Checked = dt.Rows(x).Item("TIPO")
                MakeDatasetSalarios()
                AgregarNuevosSalarios()
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dt.Dispose()
            ' The style is rebuilt before rebinding, so the grid picks it up by MappingName.
            MakeStyleSalarios()
            If dtSalarios.Rows.Count <> 0 Then
                dgSalarios.DataSource = dtSalarios
                Dim r As Integer = dtSalarios.Rows.Count - 1
                ' The current cell is placed on the last line: with three lines it becomes row 2,
                ' column 0.
                Dim c As DataGridCell = New DataGridCell(r, 0)
                dgSalarios.CurrentCell = c
            Else
                dgSalarios.TableStyles.Clear()
                dgSalarios.DataSource = Nothing
            End If
            ' Clears the edit area again, so that after an exception the partly loaded row is not
            ' left in the controls.
            AgregarNuevosSalarios()
        End Try
    End Sub
    ''' <summary>
    ''' Defines the in-memory structure of the history lines: the dates are kept as strings, as
    ''' produced by the date boxes, and TIPO as a Boolean for the check box column.
    ''' </summary>
    Private Sub MakeTableSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' CREO ESTRUCTURA DE TABLA
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        dtSalarios = New DataTable("dtSalarios")
        dtSalarios.Clear()
        Dim LIN As New DataColumn("LIN", GetType(System.Int64))
        Dim CODIGO As New DataColumn("CODIGO", GetType(System.Int64))
        Dim CODDIVISION As New DataColumn("CODDIVISION", GetType(System.Int64))
        Dim NUMDIVISION As New DataColumn("NUMDIVISION", GetType(System.String))
        Dim DESDIVISION As New DataColumn("DESDIVISION", GetType(System.String))
        Dim FECHAVIGENCIADESDE As New DataColumn("FECHAVIGENCIADESDE", GetType(System.String))
        Dim FECHAVIGENCIAHASTA As New DataColumn("FECHAVIGENCIAHASTA", GetType(System.String))
        Dim TIPO As New DataColumn("TIPO", GetType(System.Boolean))
        dtSalarios.Columns.Add(LIN)
        dtSalarios.Columns.Add(CODIGO)
        dtSalarios.Columns.Add(CODDIVISION)
        dtSalarios.Columns.Add(NUMDIVISION)
        dtSalarios.Columns.Add(DESDIVISION)
        dtSalarios.Columns.Add(FECHAVIGENCIADESDE)
        dtSalarios.Columns.Add(FECHAVIGENCIAHASTA)
        dtSalarios.Columns.Add(TIPO)
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Appends one line built from the current edit controls and numbers it one past the current
    ''' count.
    ''' </summary>
    Private Sub MakeDatasetSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        linea = 0
        estadoDetalle = 0
        ' Rows.Add appends, so the new row sits at index i - 1: with two lines already present, i
        ' is 3, LIN is 3 and the row is at index 2.
        i = dtSalarios.Rows.Count + 1
        newRow1 = dtSalarios.NewRow()
        newRow1("LIN") = i
        dtSalarios.Rows.Add(newRow1)
        dtSalarios.Rows((i - 1)).Item("CODIGO") = Fecha1.Tag
        dtSalarios.Rows((i - 1)).Item("CODDIVISION") = TextBox2.Tag
        dtSalarios.Rows((i - 1)).Item("NUMDIVISION") = TextBox2.Text
        dtSalarios.Rows((i - 1)).Item("DESDIVISION") = Label7.Text
        dtSalarios.Rows((i - 1)).Item("FECHAVIGENCIADESDE") = Fecha1.FechaCadena
        dtSalarios.Rows((i - 1)).Item("FECHAVIGENCIAHASTA") = Fecha2.FechaCadena
        dtSalarios.Rows((i - 1)).Item("TIPO") = FlatCheckBox1.Checked
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Builds the grid's single table style; columns with no column style here, such as LIN and
    ''' CODIGO, are not displayed.
    ''' </summary>
    Private Sub MakeStyleSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim Ts As New DataGridTableStyle
        ' Must equal dtSalarios' table name, or the DataGrid ignores this style and shows every
        ' column.
        Ts.MappingName = "dtSalarios"
        Ts.AlternatingBackColor = Color.LightGray
        Ts.AllowSorting = False
        Ts.ReadOnly = True
        Dim TextCol As DataGridTextBoxColumn
        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "FECHAVIGENCIADESDE"
        TextCol.HeaderText = "DESDE"       ' columna visible
        TextCol.Width = 100
        Ts.GridColumnStyles.Add(TextCol)
        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "FECHAVIGENCIAHASTA"
        TextCol.HeaderText = "HASTA"       ' columna visible
        TextCol.Width = 100
        Ts.GridColumnStyles.Add(TextCol)
        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "CODDIVISION"
        TextCol.HeaderText = "CODDIVISION"
        TextCol.Width = 0
        ' These assignments replace the CODDIVISION mapping set just above on the same object, so
        ' the column added next maps NUMDIVISION at width 100 and CODDIVISION is not shown.
        TextCol.MappingName = "NUMDIVISION"
        TextCol.HeaderText = "NUMDIVISION"       ' columna visible
        TextCol.Width = 100
        Ts.GridColumnStyles.Add(TextCol)
        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "DESDIVISION"
        TextCol.HeaderText = "DESDIVISION"       ' columna visible
        TextCol.Width = 150
        Ts.GridColumnStyles.Add(TextCol)
        Dim BoolCol As New DataGridBoolColumn
        BoolCol.MappingName = "TIPO"
        BoolCol.HeaderText = "PREDETERMINADO"
        BoolCol.Width = 115
        Ts.GridColumnStyles.Add(BoolCol)
        Ts.SelectionBackColor = Color.PaleGreen
        ' Both the style and the grid are read-only; lines are edited in the controls above the
        ' grid, not in its cells.
        dgSalarios.ReadOnly = True
        dgSalarios.TableStyles.Clear()
        dgSalarios.TableStyles.Add(Ts)
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Validates the edit area, then inserts a new line or modifies the loaded one; on success it
    ''' clears the edit area and reloads the lines.
    ''' </summary>
    Private Sub AgregarSalarios()
        Dim Clave As String
        If TextBox1.Text.Trim = "" Then Mensaje("Ingrese un Empleado") : TextBox1.Focus() : Exit Sub
        If Fecha1.FechaCadena = "" Then Mensaje("Ingrese una Fecha de Vigencia") : Fecha1.Focus() : Exit Sub
        ' The end date is optional and is compared only when both dates are filled: an end one day
        ' before the start is rejected, while an end on the start day passes.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Exit Sub
            End If
        End If
        If TextBox2.Text = "" Then Mensaje("Ingrese una División") : TextBox2.Focus() : Exit Sub
        'Buscar el empleado
        Clave = funcion.Validar_Tabla("CODCATEGORIA", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        ' Looks up the employee's category number through the category code; these lookups run
        ' before the save, so an exception from them stops it.
        Clave = funcion.Descripcion_Tabla("NUMCATEGORIA", "CATEGORIA", "CODCATEGORIA", Clave, EmpCodigo)
        Clave = Clave.Substring(0, 1)
        ' A Fecha1.Tag of 0 marks a new line, since AgregarNuevosSalarios sets it; a clicked line
        ' leaves its CODIGO there, and the save becomes an update of that line.
        If Val(Fecha1.Tag) = 0 Then
            If FlatCheckBox1.Checked = True Then
                tipo = 1
            Else
                tipo = 0
            End If
            If SentHistoricoDivision.Insertar(Val(TextBox1.Tag), Val(TextBox2.Tag), UsuCodigo, EmpCodigo, Fecha1.FechaCadena, Fecha2.FechaCadena, tipo) = True Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                ' On a failed insert or update the method leaves before clearing, so the entered
                ' values stay in place for another try.
                Exit Sub
            End If
        Else
            If FlatCheckBox1.Checked = True Then
                tipo = 1
            Else
                tipo = 0
            End If
            If SentHistoricoDivision.Modificar(Val(Fecha1.Tag), Val(TextBox1.Tag), Val(TextBox2.Tag), UsuCodigo, EmpCodigo, Fecha1.FechaCadena, Fecha2.FechaCadena, tipo) = True Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        AgregarNuevosSalarios()
        CargarSalarios()
        TextBox2.Focus()
        ' posicionar el foco en el TextBox correspondiente para que se pueda ingresar un nuevo detalle
    End Sub
    ''' <summary>
    ''' Returns the edit area to the new-line state; the 0 set in Fecha1.Tag here is what turns the
    ''' next save into an insert.
    ''' </summary>
    Private Sub AgregarNuevosSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Fecha1.Tag = 0
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox2.Tag = 0
        TextBox2.Text = ""
        Label7.Text = ""
        FlatCheckBox1.Checked = False
        TextBox2.Focus()
        ' posicionar el foco en el TextBox correspondiente para que se pueda ingresar un nuevo detalle
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Copies line linea of dtSalarios into the edit controls; the division number is read again
    ''' from DIVISIONEMPRESA by key, while the other values come from the line itself.
    ''' </summary>
    Private Sub CargarLineaSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Fecha1.Tag = dtSalarios.Rows(linea).Item("CODIGO")
        TextBox2.Tag = dtSalarios.Rows(linea).Item("CODDIVISION")
        TextBox2.Text = funcion.Descripcion_Tabla("NUMDIVISION", "DIVISIONEMPRESA", "CODDIVISION", Val(TextBox2.Tag), EmpCodigo)
        Label7.Text = dtSalarios.Rows(linea).Item("DESDIVISION")
        Fecha1.Text = dtSalarios.Rows(linea).Item("FECHAVIGENCIADESDE")
        Fecha2.Text = dtSalarios.Rows(linea).Item("FECHAVIGENCIAHASTA")
        FlatCheckBox1.Checked = dtSalarios.Rows(linea).Item("TIPO")
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Deletes the line loaded in the edit area after confirmation and reloads the lines; with no
    ''' saved line loaded, it only clears the grid selection.
    ''' </summary>
    Private Sub EliminarSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If linea < 0 Then Exit Sub
        If Val(Fecha1.Tag) = 0 Then
            Try
                ' The Try covers a grid with no current row; focus returns to TextBox2 in either
                ' case.
                dgSalarios.UnSelect(dgSalarios.CurrentRowIndex)
            Catch ex As Exception
            Finally
                TextBox2.Focus()
            End Try
            Exit Sub
        End If
        Dim Msg = New frmMensaje
        Msg.lblMensaje.Text = "¿Está seguro de eliminar el registro ... Recuerde que es necesario?"
        Msg.ShowDialog()
        If Msg.DialogResult = Windows.Forms.DialogResult.Yes Then
            Try
                ' The delete identifies the line by Fecha1.Tag together with the employee key and
                ' the two dates from the edit area.
                If SentHistoricoDivision.Eliminar(Val(Fecha1.Tag), Val(TextBox1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo) = True Then
                    AgregarNuevosSalarios()
                    ' Reloading rebuilds dtSalarios and, through MakeDatasetSalarios, resets linea
                    ' to 0 when any lines remain.
                    CargarSalarios()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            Catch ex As Exception
                Mensaje("Seleccione una Linea!")
            End Try
            estadoDetalle = 0
        Else
            ' Declining only removes the highlight; the line stays loaded in the edit area.
            dgSalarios.UnSelect(dgSalarios.CurrentRowIndex)
        End If
        ' The dialog is disposed on both the Yes and the No path.
        Msg.Dispose()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Selects the clicked grid row and loads it into the edit area, so the next save updates that
    ''' line.
    ''' </summary>
    Private Sub dgSalarios_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgSalarios.MouseUp
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim x As Integer
        Try
            Dim dgrid As DataGrid = DirectCast(sender, DataGrid)
            Dim hittest As DataGrid.HitTestInfo = dgrid.HitTest(e.X, e.Y)
            ' The previous index is kept, so a click outside any row, or a row that fails to load,
            ' leaves linea as it was.
            x = linea
            linea = hittest.Row
            dgSalarios.Select(hittest.Row)
            estadoDetalle = 2
            CargarLineaSalarios()
        Catch ex As Exception
            linea = x
        Finally
            ' The Finally block returns focus to the division box, ready for editing the loaded
            ' line.
            TextBox2.Focus()
        End Try
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Private Sub FlatCheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Limpiar()
        ' Forces VerificarDatos to query the employee list again after Limpiar has emptied the
        ' form, then shows the first employee.
        CargarDatos = True
        VerificarDatos()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub Volcar2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        AgregarSalarios()
    End Sub
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        ' Grabar
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        AgregarSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        ' Eliminar
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        EliminarSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    ''' <summary>
    ''' Borrar1 and Borrar2 both run EliminarSalarios and act on the line loaded from the grid.
    ''' </summary>
    Private Sub Borrar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar1.Click
        ' Eliminar
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        EliminarSalarios()
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
