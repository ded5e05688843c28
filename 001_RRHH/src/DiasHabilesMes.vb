Imports System.Reflection
Imports SentDiasHabilies

Public Class DiasHabilesMes
    Dim sentDiasHabiles As New DiasHabiliesMes ' sentencia que contiene todos los métodos de la tabla
    Dim CargarDatos As Boolean = True 'Variable Global que permitirá cargar o no cargar todos los datos
    Dim dtCodigo As DataTable 'Variable Global que contendrá el codigo maximo
    Dim dtDescripcion As DataTable 'Variable General que contendrá la descripcion

    Private Color1 As String 'Variable que almacena Color1
    Private Color2 As String 'Variable que almacena Color2

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints at once so the background shows the newly chosen colour.
        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString 'Almacenaremos el nombre del color
        Color2 = Me.BottomRightColor.Color.Name.ToString 'El método name nos devuelve el nombre del color
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As System.Drawing.Brush = Nothing
        Try
            ' ForwardDiagonal runs from TopLeftColor at the top-left corner to BottomRightColor at
            ' the bottom-right corner.
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, _
            System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            ' The brush is disposed in Finally so a GDI handle is not left behind on every
            ' repaint.
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Repaints the whole client area so the gradient is stretched to the new size and not only
        ' drawn on the newly exposed part.
        Me.Refresh() 'Refrescaremos o repintaremos los controles del formulario
    End Sub

    ''' <summary>
    ''' Reads the "add" entries under configuration/Usuario in ElriVo.xml, next to the running
    ''' assembly. The key equal to the form name holds "1" for maximized. The keys with "Color1" and
    ''' "Color2" appended hold colour names for ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()
        Dim objXmlDocument As New System.Xml.XmlDocument 'Objeto que representa un documento XML
        Dim asmCurrentAssem As [Assembly] = [Assembly].GetExecutingAssembly() 'Buscar en ensamblado actual
        Dim strAssemblyLocation As String = asmCurrentAssem.Location 'Obtener la localización del ensamblado actual
        Dim Directorio As String = IO.Path.GetDirectoryName(strAssemblyLocation) 'Almacenar la ruta donde se encuentra el ejecutable dentro de nuestra variable Directorio
        Dim objFileInfo As New System.IO.FileInfo(Directorio + "\ElriVo.xml") 'Ruta de búsqueda del archivo
        objXmlDocument.Load(objFileInfo.FullName) 'Cargar el archivo
        For Each objXmlNode As System.Xml.XmlNode In objXmlDocument.Item("configuration").Item("Usuario")
            If objXmlNode.Name = "add" Then
                'La clave almacenada en la etiqueta "add" coincide con el nombre del formulario
                If objXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If objXmlNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized 'Maximizaremos el Formulario
                    Else
                        Me.WindowState = FormWindowState.Normal 'Dimensionaremos el Formulario
                    End If
                End If
                'La clave almacenada en la etiqueta "add" coincide con el nombre del formulario más la cadena "Color1"
                If objXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(objXmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                'La clave almacenada en la etiqueta "add" coincide con el nombre del formulario más la cadena "Color2"
                If objXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(objXmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim objXmlDocument As New System.Xml.XmlDocument 'Objeto que representa un documento XML
        Dim asmCurrentAssem As [Assembly] = [Assembly].GetExecutingAssembly() 'Buscar en ensamblado actual
        Dim strAssemblyLocation As String = asmCurrentAssem.Location 'Obtener la localización del ensamblado actual
        Dim Directorio As String = IO.Path.GetDirectoryName(strAssemblyLocation) 'Almacenar la ruta donde se encuentra el ejecutable dentro de nuestra variable Directorio
        Dim objFileInfo As New System.IO.FileInfo(Directorio + "\ElriVo.xml") 'Ruta de búsqueda del archivo
        objXmlDocument.Load(objFileInfo.FullName) 'Cargar el archivo
        For Each objXmlNode As System.Xml.XmlNode In objXmlDocument.Item("configuration").Item("Usuario")
            If objXmlNode.Name = "add" Then
                'La clave almacenada en la etiqueta "add" coincide con el nombre del formulario
                If objXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        'Si el formulario está maximizado establecerá la propiedad "value" como 1
                        objXmlNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        'Si el formulario no está maximizado establecerá la propiedad "value" como 0
                        objXmlNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                'La llave almacenada en la etiqueta "add" coincide con el nombre del formulario más la cadena "Color1"
                If objXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' The current colours are written as Color.Name, the same form Configuraciones
                    ' reads back.
                    objXmlNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                'La llave almacenada en la etiqueta "add" coincide con el nombre del formulario más la cadena "Color2"
                If objXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    objXmlNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Rewrites the whole file. Only "add" entries that already exist are updated, so a key
        ' missing from the file is never saved.
        objXmlDocument.Save(objFileInfo.FullName) 'Guardamos la nueva configuración
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Asc of the Escape character is 27, the same number as Keys.Escape.
        Dim ordKey As Short = Asc(e.KeyChar)
        If ordKey = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Browse state: saving and cancelling are off and everything else is on. DeshabilitarBotones
    ''' is the exact opposite, used while a record is being edited.
    ''' </summary>
    Private Sub HabilitarBotones()
        cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True

        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True

        cmdReporte.Enabled = True
    End Sub
    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False

        'desactivando los botones para desplazarse con los registros
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False

        cmdReporte.Enabled = False
    End Sub

    ''' <summary>
    ''' Reloads dtCodigo only when CargarDatos is True, then resets it. Save, cancel and delete set
    ''' it back to True so the next browse sees current data.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then 'Verificaremos si la variable CargarDatos está en True
            dtCodigo.Rows.Clear() 'Limpiaremos el datatable
            dtCodigo = sentDiasHabiles.DsRecorrerCodigo(EmpCodigo)  'Asignaremos al datatable los datos de la tabla
            AsignarDataBinds() 'Llamamos al procedimiento AsignarDatabinds
            CargarDatos = False 'Colocaremos a False la variable cargardatos
        End If
    End Sub

    Private Sub Limpiar()
        'limpiar los controles
        Me.NumericUpDown1.Text = 0
        Me.NumericUpDown2.Text = 0
        Me.NumericUpDown3.Text = 0
        Me.Label4.Text = ""
    End Sub

    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")

        Label1.Text = "Año"
        Label2.Text = "Mes"
        Label3.Text = "Días"

        ' ReadOnly only blocks typing. The up and down buttons still change the value.
        Me.NumericUpDown1.ReadOnly = True
        Me.NumericUpDown2.ReadOnly = True
        Me.NumericUpDown3.ReadOnly = True

        cmdNuevo.Text = "&Nuevo"
        cmdModificar.Text = "&Modificar"
        cmdGrabar.Text = "&Grabar"
        cmdCancelar.Text = "&Cancelar"
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"

        Tool1.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Tool1.SetToolTip(cmdModificar, "Modifica un registro")
        Tool1.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Tool1.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")

        ' KeyPreview is True in the designer, so a key pressed in any control reaches Salir first
        ' and Escape closes the form from anywhere.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Zero is the "empty" value for all three fields. Grabar rejects zero, so the real ranges
        ' are year 1 to 9998, month 1 to 12 and days 1 to 31.
        NumericUpDown1.Minimum = 0
        NumericUpDown1.Maximum = 9998
        NumericUpDown2.Minimum = 0
        NumericUpDown2.Maximum = 12
        NumericUpDown3.Minimum = 0
        NumericUpDown3.Maximum = 31

        Limpiar()
        Principal.AsignarEventos(Me) 'Llamamos al procedimiento en el módulo para personalizar los controles del formulario
        ' Texto creates dtCodigo and dtDescripcion, so it must run before VerificarDatos. That
        ' method and AsignarDataBinds clear their rows.
        Texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub

    '     Llamadas a procedimientos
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
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infDiasHabiles()
    End Sub

    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()

        ' Value throws if the year falls outside the 0 to 9998 range set in _Load.
        Me.NumericUpDown1.Value = Now.Year
        Me.NumericUpDown2.Value = 1
        Me.NumericUpDown3.Value = 1

        Me.NumericUpDown1.Focus()
    End Sub

    Private Sub Modificar()
        ' Year and month identify the record together with the company, so only the days can
        ' change during a modification.
        Me.NumericUpDown1.Enabled = False
        Me.NumericUpDown2.Enabled = False
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        NumericUpDown3.Focus()
    End Sub

    Private Sub Grabar()
        If Me.NumericUpDown1.Value = 0 Then
            Principal.Mensaje("Ingrese un Año")
            Exit Sub
        End If
        If Me.NumericUpDown2.Value = 0 Then
            Principal.Mensaje("Ingrese un Mes")
            Exit Sub
        End If
        If Me.NumericUpDown3.Value = 0 Then
            Principal.Mensaje("Ingrese los días hábiles")
            Exit Sub
        End If

        ' The caption of cmdGrabar is the mode flag. "&Grabar" means a new record and "&Grabar
        ' Mod." (set in Modificar) means an update. The comparisons here, below and in Cancelar
        ' need the exact text, so a caption change breaks the mode switch.
        If cmdGrabar.Text = "&Grabar" Then
            ' Duplicate check for new records only. Any positive result is treated as an existing
            ' row for the same year, month and company.
            If Principal.funcion.Maximo("ANUAL", "DIASHABILESPORMES WHERE ANUAL = " & Me.NumericUpDown1.Value & " AND MES = " & Me.NumericUpDown2.Value & " AND CODEMPRESA = " & EmpCodigo) > 0 Then
                Principal.Mensaje("Ya existe un registro para este año y para este mes")
                Exit Sub
            Else
                'grabar algo nuevo
                If sentDiasHabiles.Insertar(Me.NumericUpDown1.Value, Me.NumericUpDown2.Value, Me.NumericUpDown3.Value, UsuCodigo, EmpCodigo) Then
                    Principal.Mensaje("Registro guardado correctamente")
                Else
                    Principal.Mensaje("El registro no se ha guardado")
                    Exit Sub
                End If
            End If
        Else
            'modificar o actualizar
            If sentDiasHabiles.Modificar(Me.NumericUpDown1.Value, Me.NumericUpDown2.Value, Me.NumericUpDown3.Value, UsuCodigo, EmpCodigo) Then
                Principal.Mensaje("Registro Modificado")
            Else
                Principal.Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If

        Me.NumericUpDown1.Enabled = True
        Me.NumericUpDown2.Enabled = True
        HabilitarBotones()
        cmdNuevo.Focus()
        ' Forces the next VerificarDatos to fetch the table again, so the saved row is included.
        CargarDatos = True ' Para que se cargen los datos

        ' After an update the edited values stay on screen. After an insert the screen is cleared,
        ' the table reloaded and the last row shown.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos() ' Para ver si recarga los datos nuevamente
            ' The new row is looked for at the last position of the reloaded table.
            Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1 ' Y nos desplazamos al último
            AsignarDataBinds() ' Asignamos los DataBinds
        End If
    End Sub

    Private Sub Cancelar()
        Me.NumericUpDown1.Enabled = True
        Me.NumericUpDown2.Enabled = True
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True

        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            If NumericUpDown1.Value <> 0 Then AsignarDataBindsBuscar(NumericUpDown1.Value, NumericUpDown2.Value)
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub

    Private Sub Eliminar()
        ' A year of zero means the screen is empty and there is no record to delete.
        If Me.NumericUpDown1.Value <> 0 Then
            Dim msg As New frmMensaje
            msg.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            msg.ShowDialog()
            If msg.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentDiasHabiles.Eliminar(Me.NumericUpDown1.Value, Me.NumericUpDown2.Value, Me.NumericUpDown3.Value, UsuCodigo, EmpCodigo) Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Principal.Mensaje("Registro Eliminado")
                Else
                    Principal.Mensaje("Registro no fue Eliminado")
                End If
            End If
            msg.Dispose()
        End If
        cmdNuevo.Focus()
    End Sub

    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position = Me.BindingContext.Item(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    Private Sub Buscar()
        Buscar_Tabla("DIASHABILESPORMES", "CAST(ANUAL AS VARCHAR) +'/'+ CAST(MES AS VARCHAR) +' - ' +CAST(CODDIAS AS VARCHAR)", "ANUAL", "CAST(MES AS VARCHAR) +'/'+ CAST(ANUAL AS VARCHAR)", "Buscar Días Hábiles por Mes", "", "", "", "", "", "", "", "", "", "", "", "")
        ' Zero means nothing was chosen in the search window, so the current record is left as it
        ' is.
        If Campo_clave_tablas = 0 Then Exit Sub
        NumericUpDown1.Value = Campo_clave_tablas
        ' Campo_numero_tablas comes back as "month/year". Mid is 1-based and LastIndexOf is
        ' 0-based, so the index works as the length of the text before the slash. For "3/2024" the
        ' index is 1 and Mid returns "3".
        NumericUpDown2.Value = Mid(Campo_numero_tablas, 1, Campo_numero_tablas.LastIndexOf("/"))
        ' Year and month were set directly above, so only the days are looked up.
        AsignarDataBindsBuscar(NumericUpDown1.Value, NumericUpDown2.Value)
    End Sub

    Private Sub LimpiarDatabinds()
        ' limpiar todos los databinds
        Me.DataBindings.Clear()
        NumericUpDown1.DataBindings.Clear()
        NumericUpDown2.DataBindings.Clear()
        NumericUpDown3.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Each binding writes the current dtCodigo row into its control when it is added. The bindings
    ''' are cleared again at the end, so the values stay on screen but later edits are not written
    ''' back into the table. Browsing therefore only ever copies from the table to the controls.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()

        NumericUpDown1.DataBindings.Add(New Binding("Value", dtCodigo, "ANUAL"))
        NumericUpDown2.DataBindings.Add(New Binding("Value", dtCodigo, "MES"))
        dtDescripcion.Rows.Clear()
        ' This must come after the two bindings above. It reads the year and month they have just
        ' put into the controls, and fetches the days for that row.
        dtDescripcion = sentDiasHabiles.DsRecorrerDescripcion(NumericUpDown1.Value, NumericUpDown2.Value)
        NumericUpDown3.DataBindings.Add(New Binding("Value", dtDescripcion, "CODDIAS"))
        LimpiarDatabinds()
    End Sub

    Private Sub AsignarDataBindsBuscar(ByVal parametro1 As Long, ByVal parametro2 As Long)
        LimpiarDatabinds()
        dtDescripcion.Rows.Clear()
        dtDescripcion = sentDiasHabiles.DsRecorrerDescripcion(parametro1, parametro2)
        NumericUpDown3.DataBindings.Add(New Binding("Value", dtDescripcion, "CODDIAS"))
        LimpiarDatabinds()
    End Sub

    Private Sub NumericUpDown2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown2.ValueChanged
        ' A month of zero is the cleared state, so no month name is shown.
        If NumericUpDown2.Value = 0 Then
            Label4.Text = ""
        Else
            Label4.Text = Principal.funcion.textomes(NumericUpDown2.Value)
        End If
    End Sub

    Private Sub infDiasHabiles()
        ' cargar un reporte
        Ver = New VerInformes
        reporte = New Reportes.infDiasHabiles
        reporte.SetDataSource(informe.infDiasHabiles)

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False 'deshabilitar el arbol 
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
End Class
