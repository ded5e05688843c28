' A Windows Forms screen that lists, adds, changes and deletes the documents attached to one
' employee, each with a description, an image and a file. On load it sets captions, creates empty
' tables and clears the fields. It then reads the window state and gradient colours from
' ElriVo.xml and fetches the employee list once into dtCodigo through the SentDocumento.Documento
' instance. Each move to an employee copies that row's values into TextBox1 and Label2, then
' CargarDocumento refetches that employee's documents into dtDocumento and the grid. Clicking a
' grid row loads that document into the edit fields and writes its image and file to temporary
' files, which are deleted again when the fields are reset or the form closes. TextBox1.Tag holds
' the employee code and TextBox2.Tag the document code, where zero means a new document.
Imports SentDocumento
Public Class Documentos

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Every read, insert, change and delete of this form goes through this one object.
    ''' </summary>
    Private sentenciaDocumento As New SentDocumento.Documento
    ''' <summary>
    ''' True until the employee list has been fetched; VerificarDatos clears it, so later navigation
    ''' reuses the same dtCodigo and its position.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Employee list whose BindingContext position drives first, previous, next and last.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Documents of the current employee, replaced by a new table on each CargarDocumento.
    ''' </summary>
    Dim dtDocumento As DataTable
    ''' <summary>
    ''' Color1 and Color2 are only written; _Closing reads the colour pickers directly.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
#Region "Dibujar Ventana"
    'bordeventanas
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Refresh repaints through OnPaintBackground, so the gradient shows the new colour at
        ' once.
        Me.Refresh()
        ' Colour names of the last change are kept.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the client area with a diagonal gradient from the top-left colour to the bottom-right
    ''' colour. The brush is disposed in Finally, and a painting error is swallowed, leaving that
    ''' pass unpainted.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim lgBrush As System.Drawing.Brush = Nothing
        Try
            lgBrush = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, _
                        TopLeftColor.Color, BottomRightColor.Color, _
                        System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(lgBrush, ClientRectangle)
        Catch
        Finally
            If Not lgBrush Is Nothing Then lgBrush.Dispose()
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
        ' The DESCRIPCION column width is derived from the grid width, so the style is rebuilt on
        ' every resize.
        MakeStyleDocumento()
        dgDocumento.Refresh()
    End Sub
#End Region
#Region "Procedimientos Generales"
    ''' <summary>
    ''' Reads ElriVo.xml beside the assembly. Under configuration/Usuario, each add entry with key
    ''' equal to the form name sets the window state ("1" maximized, anything else normal). Keys
    ''' formed from the name plus Color1 or Color2 set the colours by name. For this form the keys
    ''' are Documentos, DocumentosColor1 and DocumentosColor2.
    ''' </summary>
    Private Sub Configuraciones()
        ' The settings file is looked up beside the executing assembly, not in the working
        ' directory.
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ruta As String = ensamblado.Location
        Dim appPath As String = System.IO.Path.GetDirectoryName(ruta)
        Dim info As New System.IO.FileInfo(appPath & "\ElriVo.xml")

        Dim doc As New System.Xml.XmlDocument
        ' With no resolver, external resources referenced by the XML are not fetched while
        ' loading.
        doc.XmlResolver = Nothing
        doc.Load(info.FullName)
        Dim rootNode As Xml.XmlNode
        Dim Nodo As Xml.XmlNode
        rootNode = doc("configuration")("Usuario")
        ' Child nodes that are not elements, such as comments, have names like #comment, so the
        ' add test skips them.
        For Each Nodo In rootNode
            If (Nodo.Name = "add") Then ' este if lo incorpore
                If (Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString) Then
                    If (Nodo.Attributes.GetNamedItem("value").Value = "1") Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If (Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1") Then
                    TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If (Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2") Then
                    BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes state and colours back only to add entries that already exist; no entry is created
    ''' for a missing key. The pickers' current colours are written.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The file is loaded again here, so only the three entries matching this form's keys are
        ' changed before saving.
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ruta As String = ensamblado.Location
        Dim appPath As String = System.IO.Path.GetDirectoryName(ruta)
        Dim info As New System.IO.FileInfo(appPath & "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(info.FullName)
        Dim rootNode As Xml.XmlNode
        Dim Nodo As Xml.XmlNode
        rootNode = doc("configuration")("Usuario")
        For Each Nodo In rootNode
            If (Nodo.Name = "add") Then
                If (Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString) Then
                    ' Any state other than maximized, minimized included, is stored as "0" and
                    ' reopens as normal.
                    If (Me.WindowState = System.Windows.Forms.FormWindowState.Maximized) Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If (Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1") Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If (Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2") Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The settings are saved before any cleanup, so an error while deleting temporary files
        ' can't lose them.
        doc.Save(info.FullName)
        Try
            'Limpiamos antes de Salir
            PictureBox1.Image.Dispose()
            System.IO.File.Delete(direccionTemporal)
        Catch ex As Exception

        Finally
            PictureBox1.Image = Nothing
        End Try
        Try
            ' Any exception from this delete is swallowed so it never interrupts closing.
            System.IO.File.Delete(direccionArchivo)
        Catch ex As Exception

        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character 27, Escape, closes the form, which runs
    ''' _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Fetches the employee list only on the first call. AsignarDataBinds then loads the row at the
    ''' current position, which on load is the first employee.
    ''' </summary>
    Private Sub VerificarDatos()
        If (CargarDatos = True) Then
            dtCodigo.Rows.Clear()
            ' EmpCodigo, defined outside this class, is passed to each lookup and write of this
            ' form.
            dtCodigo = sentenciaDocumento.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Resets both edit sides; a Tag of 0 means no employee and a new document.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        Label2.Text = ""

        'Imagen
        direccionImagen = ""
        direccionTemporal = ""
        direccionArchivo = ""
        ' dtDocumento must already exist here, which is why _Load runs Texto before Limpiar.
        dtDocumento.Rows.Clear()
        dgDocumento.DataSource = Nothing
        dgDocumento.TableStyles.Clear()

        Try
            System.IO.File.Delete(direccionTemporal)
        Catch ex As Exception
        Finally
            PictureBox1.Image = Nothing
        End Try
        Try
            System.IO.File.Delete(direccionArchivo)
        Catch ex As Exception
        Finally
            TextBox3.Text = ""
        End Try
    End Sub
    ''' <summary>
    ''' Creates the two empty tables that Limpiar and VerificarDatos clear, and sets captions and
    ''' tooltips. The &amp; in each caption marks the access key.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDocumento = New DataTable("DOCUMENTO")
        Label1.Text = "Empleado"
        Label3.Text = "Descripción"
        Label4.Text = "Archivo"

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
        ' Texto runs once from _Load; a second call would attach Salir twice.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters: Texto creates the tables Limpiar clears, and Configuraciones applies window
    ''' state and colours before VerificarDatos fetches and shows data.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Me.Texto()
        Limpiar()
        Configuraciones()
        VerificarDatos()
    End Sub
#End Region
#Region "Botones y Menu"
    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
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
        infDocumento()
    End Sub
    ''' <summary>
    ''' A right click chooses the report scope. Answer "2" sets tipo to 1, this employee only; any
    ''' other answer, including an empty one from cancel, sets 0, all employees.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" + Chr(13) + Chr(10) + _
            "1 De todos los Empleados" + Chr(13) + Chr(10) + _
            "2 Sólo de este Empleado")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Volcar2 and Borrar2 are the hover versions of Volcar1 and Borrar1, so clicks are handled
    ''' only on them.
    ''' </summary>
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarDocumento()
    End Sub

    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDocumento()
    End Sub
#End Region

    ''' <summary>
    ''' Does nothing when the employee has no documents. With an employee code set, it asks for
    ''' confirmation and then calls sentenciaDocumento.Eliminar with the employee and current
    ''' document fields. AgregarNuevoDocumento runs on every path past the first check, so the edit
    ''' fields are reset even when the user declines.
    ''' </summary>
    Private Sub Eliminar()
        If dtDocumento.Rows.Count = 0 Then Exit Sub
        If Not (Val(TextBox1.Tag) = 0) Then
            Dim obj As New frmMensaje
            obj.lblMensaje.Text = "¿Está seguro de eliminar todos los registros?"
            obj.ShowDialog()
            If obj.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentenciaDocumento.Eliminar(CLng(Val(TextBox1.Tag)), CLng(Val(TextBox2.Tag)), TextBox2.Text, UsuCodigo, EmpCodigo) = True Then
                    Mensaje("Registros Eliminados")
                    CargarDocumento()
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
            obj.Dispose()
        End If
        AgregarNuevoDocumento()
    End Sub
    Private Sub Primero()
        VerificarDatos()
        ' VerificarDatos runs first in each move so dtCodigo is loaded before its position is
        ' changed; AsignarDataBinds then copies the new row.
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        VerificarDatos()
        ' At position 0 this sets −1, which the CurrencyManager clamps back to 0, so the first
        ' employee is simply reloaded.
        Me.BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        VerificarDatos()
        ' Past the last row the CurrencyManager clamps the position to Count − 1, so the last
        ' employee is reloaded.
        Me.BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub
    ''' <summary>
    ''' Buscar_Tabla returns the chosen code in Campo_clave_tablas; 0 means nothing was chosen and
    ''' the fields are left alone. The dtCodigo position is not moved, so the next navigation
    ''' continues from the previous employee.
    ''' </summary>
    Private Sub Buscar()

        Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", _
        "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", _
        "" _
        )
        If Not Campo_clave_tablas = 0 Then
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub
    ''' <summary>
    ''' Removes the bindings while the controls keep their copied values. It also drops the preview
    ''' image and deletes the temporary files.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        Label2.DataBindings.Clear()

        Try
            System.IO.File.Delete(direccionTemporal)
        Catch ex As Exception
        Finally
            PictureBox1.Image = Nothing
        End Try
        Try
            System.IO.File.Delete(direccionArchivo)
        Catch ex As Exception
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adding a binding pushes the current dtCodigo row into the control at once. CargarDocumento
    ''' reads TextBox1.Tag while bound, and then the bindings are removed again.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODEMPLEADO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMEMPLEADO"))
        Label2.DataBindings.Add(New Binding("Text", dtCodigo, "EMPLEADO"))
        CargarDocumento()
        LimpiarDatabinds()
    End Sub
    ''' <summary>
    ''' Fills the employee number and full name by looking up the code in TextBox1.Tag through
    ''' funcion.Descripcion_Tabla, then loads that employee's documents.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()
        TextBox1.Text = funcion.Descripcion_Tabla _
        ("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo _
        )
        Label2.Text = funcion.Descripcion_Tabla _
        ("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo _
        )
        CargarDocumento()
        LimpiarDatabinds()
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Characters absent from StringCadena are swallowed before the Enter and * checks below,
        ' so those two keys only act if StringCadena contains them.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If (KeyAscii = 13) Then
                TextBox2.Focus()
            End If

            ' Character 42, *, opens BuscarCodigo. The four ...Bus values are set before
            ' ShowDialog, and an OK result fills the employee fields from res.CodBuscar and
            ' reloads the documents.
            If (KeyAscii = 42) Then
                Dim buscardor As New BuscarCodigo
                CodigoBus = "CODEMPLEADO"
                DescripcionBus = "LTRIM(APELLIDO +' '+ NOMBRE)"
                NumCodigoBus = "NUMEMPLEADO"
                NombretablaBus = "EMPLEADO"

                buscardor.ShowDialog()
                If buscardor.DialogResult = Windows.Forms.DialogResult.OK Then
                    Dim res As parametros
                    res = buscardor.ResultadoBusqueda
                    TextBox1.Tag = res.CodBuscar
                    TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", res.CodBuscar, EmpCodigo)
                    Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", res.CodBuscar, EmpCodigo)
                    CargarDocumento()
                End If
                buscardor.Dispose()
                ' Setting 0 swallows the * so it never reaches the text.
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter in the description box saves the document through AgregarDocumento, and the Enter
    ''' itself is swallowed.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If (KeyAscii = 13) Then
                KeyAscii = 0
                AgregarDocumento()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down only move focus between the two text boxes.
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

    ''' <summary>
    ''' After focus leaves TextBox1, the typed employee code is checked against EMPLEADO by
    ''' funcion.validacion_codigo_tabla_dependiente, which receives the controls. Whatever string it
    ''' returns goes to Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente( _
        cmdEliminar, TextBox1, Label2, _
        "CODEMPLEADO", _
        "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo, 0 _
        ))
    End Sub

    'Reportes
    Private Sub infDocumento()
        ' Builds the report from informe.infDocumentos with tipo and the current employee code,
        ' and shows it maximized without blocking this form.
        Ver = New VerInformes
        reporte = New Reportes.infDocumentos
        reporte.SetDataSource(informe.infDocumentos(tipo, CLng(Val(TextBox1.Tag))))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

#Region "Documentos"
    Dim i As Integer
    ''' <summary>
    ''' 0 for all employees or 1 for the current employee only, set by a right click on cmdReporte
    ''' and starting at 0.
    ''' </summary>
    Private tipo As Integer
    ''' <summary>
    ''' Reloads the documents of the employee in TextBox1.Tag into dtDocumento and the grid and
    ''' selects the last row. It then resets the edit fields; this runs in Finally, so a binding
    ''' error still leaves them cleared.
    ''' </summary>
    Private Sub CargarDocumento()
        ' Mono's grid loses its rows when another table is bound after this one was emptied
        ' (entering it then fails) and fails when the focus enters or leaves it without lines: the
        ' focus leaves it, it is detached once its table is emptied until the new one is bound,
        ' and takes no focus while it has no lines.
        TextBox2.Focus()
        dtDocumento.Rows.Clear()
        dgDocumento.DataSource = Nothing
        dtDocumento = sentenciaDocumento.DsRecorrerDocumento(CLng(Val(TextBox1.Tag)))
        dgDocumento.Enabled = dtDocumento.Rows.Count <> 0
        Try
            ' The first binding may throw; the error is shown, and Finally rebinds once the style
            ' exists.
            dgDocumento.DataSource = dtDocumento
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' The style maps to a table named DOCUMENTO; a table under another name would get the
            ' grid's default columns.
            MakeStyleDocumento()
            If dtDocumento.Rows.Count <> 0 Then
                dgDocumento.DataSource = dtDocumento
                ' For example, three documents give row index 2, so cell (2, 0) becomes current.
                ' Making a cell current does not load it into the edit fields; only a mouse click
                ' does.
                Dim iRowSel As Integer = dtDocumento.Rows.Count - 1
                Dim dataCell As New DataGridCell(iRowSel, 0)
                dgDocumento.CurrentCell = dataCell

            Else
                dgDocumento.TableStyles.Clear()
                dgDocumento.DataSource = Nothing
            End If
            AgregarNuevoDocumento()
        End Try
    End Sub
    Private Sub MakeStyleDocumento()
        Dim column As DataGridTextBoxColumn
        Dim newCol As New DataGridTableStyle
        newCol.MappingName = "DOCUMENTO"
        newCol.AlternatingBackColor = Color.LightGray
        newCol.AllowSorting = False
        newCol.ReadOnly = True

        column = New DataGridTextBoxColumn
        column.MappingName = "FECHA"
        column.HeaderText = "FECHA"
        column.Width = 100
        newCol.GridColumnStyles.Add(column)

        Dim Imagen As New DataGridImagenColumn
        Imagen.MappingName = "IMAGEN"
        Imagen.HeaderText = "IMAGEN"
        Imagen.Width = 80
        newCol.GridColumnStyles.Add(Imagen)

        column = New DataGridTextBoxColumn
        column.MappingName = "CARCHIVO"
        column.HeaderText = "ARCHIVO"
        column.Width = 80
        newCol.GridColumnStyles.Add(column)

        Dim Multi As New DataGridTextMultiColumn
        Multi.MappingName = "DESCRIPCION"
        Multi.HeaderText = "DESCRIPCION"
        ' The variable column now holds ARCHIVO. For example, a 600-wide grid gives 600 − 80 − 80
        ' − 80 − 80 = 280 for DESCRIPCION.
        Multi.Width = dgDocumento.Width - column.Width - Imagen.Width - 80 - 80

        newCol.GridColumnStyles.Add(Multi)
        newCol.SelectionBackColor = Color.PaleGreen
        ' Rows 80 high leave room for the image and several lines of description. Sorting is off,
        ' so grid row order matches dtDocumento row order.
        newCol.PreferredRowHeight = 80
        dgDocumento.ReadOnly = True
        dgDocumento.TableStyles.Clear()
        dgDocumento.TableStyles.Add(newCol)
    End Sub
    ''' <summary>
    ''' Requires an employee and a description. A TextBox2.Tag of 0 inserts a new document; any
    ''' other value changes that document. The image and file paths in direccionImagen and TextBox3
    ''' are passed with it. On failure it returns with the fields intact so the user can retry.
    ''' </summary>
    Private Sub AgregarDocumento()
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
        Try
            PictureBox1.Image.Dispose()
        Catch ex As Exception

        End Try

        If Val(TextBox2.Tag) = 0 Then ' Disponible
            If sentenciaDocumento.Insertar(CLng(Val(TextBox1.Tag)), TextBox2.Text, UsuCodigo, EmpCodigo, direccionImagen, TextBox3.Text) = True Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        Else
            ' The code goes as the string of its numeric value; for example, a Tag of 45 is sent
            ' as "45".
            If sentenciaDocumento.Modificar(CLng(Val(TextBox1.Tag)), CStr(Val(TextBox2.Tag)), TextBox2.Text, UsuCodigo, EmpCodigo, direccionImagen, TextBox3.Text) = True Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If


        ' CargarDocumento calls AgregarNuevoDocumento again in its Finally after rebinding.
        AgregarNuevoDocumento()
        CargarDocumento()
    End Sub
    ''' <summary>
    ''' Returns the document side to a new-document state: Tag 0 makes the next save an insert. It
    ''' deletes the temporary image and file, clears their paths, and leaves the employee fields
    ''' untouched.
    ''' </summary>
    Private Sub AgregarNuevoDocumento()
        TextBox2.Tag = 0
        TextBox2.Text = ""
        TextBox3.Text = ""
        Try
            PictureBox1.Image.Dispose()
        Catch ex As Exception

        Finally
            PictureBox1.Image = Nothing
        End Try
        Try
            ' Each delete has its own Try, so a failure on one still lets the other run and the
            ' paths be cleared.
            System.IO.File.Delete(direccionTemporal)
        Catch ex As Exception

        Finally

        End Try
        Try
            System.IO.File.Delete(direccionArchivo)
        Catch ex As Exception

        Finally

        End Try
        direccionImagen = ""
        direccionTemporal = ""
        direccionArchivo = ""
        TextBox2.Focus()
    End Sub
    ''' <summary>
    ''' Index of the grid row last clicked; it starts at 0 and is restored when a click can't be
    ''' loaded.
    ''' </summary>
    Private linea As Integer
    ''' <summary>
    ''' Set to 2 when a row is clicked and to 0 after a delete attempt; this file only writes it.
    ''' </summary>
    Private estadoDetalle As Integer
    Private newRow1 As DataRow
    Private direccionImagen As String = ""
    Private direccionTemporal As String = ""
    Private direccionArchivo As String = ""
    Private MemoryFile As IO.MemoryStream    ' http://msdn.microsoft.com/library/default.asp?url=/library/en-us/dndive/html/diveimages.asp
    ''' <summary>
    ''' Buffer reused first for the image bytes and then for the file bytes of the loaded row.
    ''' </summary>
    Private datos() As Byte

    ''' <summary>
    ''' Loads grid row linea into the edit fields. The image bytes are written to a temp file named
    ''' after the employee number, and the file bytes to one named after the employee number and the
    ''' document code, in the system's temporary folder. For example, employee 123 and document 45
    ''' give 123.jpg and 123-45.rtf there.
    ''' </summary>
    Private Sub CargarLineaDocumento()
        ' linea indexes dtDocumento rows directly, which matches grid order because the grid can't
        ' sort.
        TextBox2.Tag = dtDocumento.Rows.Item(linea).Item("CODIGO")
        TextBox2.Text = CStr(dtDocumento.Rows.Item(linea).Item("DESCRIPCION"))
        Try
            If Not PictureBox1.Image Is Nothing Then PictureBox1.Image.Dispose()
            ' A DBNull or unreadable IMAGEN value throws in this cast or in FromStream. The Catch
            ' then leaves no picture and keeps the previous direccionImagen.
            datos = CType(dtDocumento.Rows(linea)("IMAGEN"), Byte())
            MemoryFile = New IO.MemoryStream(datos)
            ' A GDI+ image built from a stream needs that stream for its whole life, so MemoryFile
            ' is kept in a field rather than disposed here.
            PictureBox1.Image = System.Drawing.Image.FromStream(MemoryFile)

            If Not PictureBox1.Image Is Nothing Then
                direccionImagen = IO.Path.GetTempPath() & TextBox1.Text & ".jpg"
                direccionTemporal = direccionImagen

                PictureBox1.Image.Save(direccionImagen)
            End If
        Catch ex As Exception
            PictureBox1.Image = Nothing
        End Try
        Try
            ' A DBNull ARCHIVO value throws here, so TextBox3 is cleared and no file is written.
            datos = CType(dtDocumento.Rows(linea)("ARCHIVO"), Byte())
            TextBox3.Text = IO.Path.GetTempPath() & TextBox1.Text & "-" & TextBox2.Tag & ".rtf"
            direccionArchivo = IO.Path.GetTempPath() & TextBox1.Text & "-" & TextBox2.Tag & ".rtf"
            Dim Fichero As System.IO.FileStream
            Fichero = System.IO.File.Create(direccionArchivo, datos.Length)
            Fichero.Write(datos, 0, datos.Length)
            Fichero.Close()
        Catch ex As Exception
            TextBox3.Text = ""
        End Try
    End Sub
    ''' <summary>
    ''' Needs a loaded document, shown by a non-empty TextBox2. Without one it only unselects the
    ''' grid row and returns focus. After confirmation it deletes through
    ''' sentenciaDocumento.Eliminar and reloads; an exception in that step reports that a line must
    ''' be selected.
    ''' </summary>
    Private Sub EliminarDocumento()
        ' linea starts at 0, so this passes before any click; the TextBox2 check below is what
        ' stops a delete with nothing loaded.
        If linea < 0 Then Exit Sub
        If TextBox2.Text = "" Then
            Try
                dgDocumento.UnSelect(dgDocumento.CurrentRowIndex)
            Catch ex As Exception
            Finally
                TextBox2.Focus()
            End Try
            Exit Sub
        End If

        Dim oFrmConsulta As New frmMensaje
        oFrmConsulta.lblMensaje.Text = "Desea eliminar este detalle?"
        oFrmConsulta.ShowDialog()
        If oFrmConsulta.DialogResult = Windows.Forms.DialogResult.Yes Then
            Try
                If sentenciaDocumento.Eliminar(CLng(Val(TextBox1.Tag)), CLng(Val(TextBox2.Tag)), TextBox2.Text, UsuCodigo, EmpCodigo) = True Then
                    AgregarNuevoDocumento()
                    CargarDocumento()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            Catch ex As Exception
                Mensaje("Seleccione una Linea!")
            End Try
            estadoDetalle = 0 'eliminado
        Else
            dgDocumento.UnSelect(dgDocumento.CurrentRowIndex)
        End If
        oFrmConsulta.Dispose()
    End Sub
    ''' <summary>
    ''' Turns the click point into a grid row, highlights it and loads it into the edit fields. A
    ''' click outside the rows gives row −1, which throws at the latest on the row lookup in
    ''' CargarLineaDocumento, and linea is restored.
    ''' </summary>
    Private Sub dgDocumento_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDocumento.MouseUp
        Dim lineaAnterior As Integer
        Try

            Dim grid As DataGrid = CType(sender, DataGrid)
            Dim HitTestInfo As DataGrid.HitTestInfo = grid.HitTest(e.X, e.Y)
            lineaAnterior = linea
            linea = HitTestInfo.Row
            dgDocumento.Select(HitTestInfo.Row)
            estadoDetalle = 2 'modificado
            CargarLineaDocumento()
        Catch ex As Exception
            linea = lineaAnterior
        Finally
            TextBox2.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' The hover swap shows Volcar2 while the pointer is over the button and Volcar1 again when it
    ''' leaves; Borrar works the same way.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub
    Private Sub Volcar2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub
    Private Sub Borrar1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub
    Private Sub Borrar2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub
    ''' <summary>
    ''' Repaints the preview when the form is activated again.
    ''' </summary>
    Private Sub Documentos_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        PictureBox1.Refresh()
    End Sub


    ''' <summary>
    ''' Opens the preview with the form colours, the employee number and name, the image and its
    ''' temporary path.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        MostrarImagen(TopLeftColor.Color, BottomRightColor.Color, "Código", "Descripción", TextBox1.Text, Label2.Text, PictureBox1.Image, direccionImagen)
    End Sub

    Private Sub dgDocumento_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDocumento.Scroll
        TextBox2.Focus()
    End Sub

    ''' <summary>
    ''' Opens the Texto editor on the document file path with MenuItem4 hidden. The path it returns
    ''' becomes the file sent on the next save, and an empty result clears it.
    ''' </summary>
    Private Sub TextBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.Click
        Dim frmTexto As New Texto
        frmTexto.direccion = (TextBox3.Text)
        frmTexto.MenuItem4.Visible = False
        frmTexto.ShowDialog()
        If frmTexto.direccion = "" Then
            TextBox3.Text = ""
        Else
            TextBox3.Text = frmTexto.direccion
        End If
        TextBox2.Focus()
    End Sub
#End Region

End Class
