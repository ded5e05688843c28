''' <summary>
''' Maintains the holiday records (a date and a reason) of the current company through one
''' SentFeriados.Feriados object, with a button bar that switches between a browse state and an edit
''' state. Browsing moves the BindingContext position over dtCodigo, a table of record codes, and
''' each move loads dtDescripcion for the code placed in Fecha1.Tag and copies its FECHA and MOTIVO
''' values into the two controls. The caption of cmdGrabar serves as the mode flag: "&amp;Grabar"
''' means insert and "&amp;Grabar Mod." means update, so Grabar, Cancelar and Fecha1_Validated all
''' branch on it. CargarDatos marks dtCodigo as stale, so VerificarDatos fetches it again before the
''' next move. Window state and gradient colours are read from ElriVo.xml on load and written back
''' on closing, keyed by the form name.
''' </summary>
Public Class Feriados
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Data object used for inserts, updates and deletes, and for loading the code list and the
    ''' detail of one code.
    ''' </summary>
    Dim SentFeriados As New SentFeriados.Feriados

    ''' <summary>
    ''' True means dtCodigo must be fetched again. It starts True so the VerificarDatos call in
    ''' _Load loads the list, and it is set True again after every save, cancel and delete.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Holds the CODIGO column that the navigation buttons move over. dtDescripcion holds the FECHA
    ''' and MOTIVO detail for a single code.
    ''' </summary>
    Dim dtCodigo As DataTable
    Dim dtDescripcion As DataTable

    ''' <summary>
    ''' Colour names of the last change; they are assigned only in ColorChanged.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region
#Region " Procedimientos Relacionados Menu "
    ''' <summary>
    ''' Refresh repaints the form, so OnPaintBackground draws the gradient again with the new
    ''' colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the client area with a diagonal gradient from TopLeftColor to BottomRightColor. Any
    ''' exception while painting is caught, and the brush is disposed in Finally whenever it was
    ''' created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Drawing.Brush = Nothing
        Try
            brush = New Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            If brush IsNot Nothing Then
                brush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Repaints on resize so the gradient is stretched over the new client rectangle.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml beside the executing assembly; a missing file or a missing
    ''' configuration/Usuario node throws.
    ''' </summary>
    Private Sub Configuraciones()
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim directorio As String = asm.Location
        Dim strDirectorio As String = System.IO.Path.GetDirectoryName(directorio)
        Dim archivo As New IO.FileInfo(strDirectorio + "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument

        Dim nodo As System.Xml.XmlNode

        ' cargamos el Xml
        xmlDoc.Load(archivo.FullName)
        ' obtenemos los nodos
        For Each nodo In xmlDoc.Item("configuration").Item("Usuario")
            ' Only add elements are read. For the form name "Feriados", the key "Feriados" holds
            ' the window state ("1" means maximized, any other value means normal), and
            ' "FeriadosColor1" and "FeriadosColor2" hold the two gradient colours.
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' ColorDesdeNombre reads a known colour name or the hexadecimal name of a custom
                    ' colour.
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes the same three keys back and then saves the file: "1" or "0" for the window state and
    ''' Color.Name for each colour, which is the form that ColorDesdeNombre reads. Only existing add
    ''' nodes are updated, and no node is created for a missing key.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim directorio As String = asm.Location
        Dim strDirectorio As String = System.IO.Path.GetDirectoryName(directorio)
        Dim archivo As New IO.FileInfo(strDirectorio + "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument

        Dim nodo As System.Xml.XmlNode

        ' cargamos el Xml
        xmlDoc.Load(archivo.FullName)
        ' obtenemos los nodos
        For Each nodo In xmlDoc.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        xmlDoc.Save(archivo.FullName)

    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Escape (27) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If

    End Sub
#End Region
    ''' <summary>
    ''' Browse state: every button is enabled except Grabar and Cancelar.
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

    ''' <summary>
    ''' Edit state is the exact inverse, so while editing only Grabar and Cancelar can be used.
    ''' </summary>
    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
        cmdReporte.Enabled = False
    End Sub

    ''' <summary>
    ''' The list is fetched only when it is marked stale. dtCodigo must already exist, because
    ''' Rows.Clear runs before the reference is replaced; Texto creates it before _Load calls this.
    ''' </summary>
    Private Sub VerificarDatos()

        If CargarDatos = True Then
            dtCodigo.Rows.Clear()
            dtCodigo = SentFeriados.DsRecorrerCodigo(EmpCodigo)
            Call AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' A Tag of 0 means no record is selected. Cancelar and Eliminar test Val(Fecha1.Tag) &lt;&gt;
    ''' 0.
    ''' </summary>
    Private Sub Limpiar()

        Fecha1.Tag = 0
        TextBox2.Text = ""
        Fecha1.ResetText()
    End Sub
    Private Sub Texto()

        ' Both tables are created empty so that the first VerificarDatos and AsignarDataBinds can
        ' clear them before any data is fetched.
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")

        Label1.Text = "Fecha de Feriado"
        Label2.Text = "Motivo"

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
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters here. Texto must run before VerificarDatos because it creates dtCodigo, and
    ''' Configuraciones throws if ElriVo.xml or its Usuario node is missing.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Call Texto()
        Call Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Call Nuevo()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Call Modificar()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Call Grabar()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Call Cancelar()
    End Sub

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
        Call InfFeriados()
    End Sub

    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        Fecha1.Focus()
    End Sub


    ''' <summary>
    ''' Keeps the shown values and Fecha1.Tag, so the later update targets the record that is
    ''' currently displayed.
    ''' </summary>
    Private Sub Modificar()
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        Fecha1.Focus()
    End Sub


    ''' <summary>
    ''' Both fields are validated first. If the data call fails, the method exits while still in the
    ''' edit state, so the user can correct the input and retry.
    ''' </summary>
    Private Sub Grabar()
        If Fecha1.FechaCadena = "" Then
            Call Mensaje("Ingrese una Fecha...")
            Fecha1.Focus()
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            Call Mensaje("Ingrese un Motivo de Feriado")
            TextBox2.Focus()
            Exit Sub
        End If

        ' Insert mode. The date is passed as Fecha1.FechaCadena, together with UsuCodigo and
        ' EmpCodigo.
        If cmdGrabar.Text = "&Grabar" Then
            If SentFeriados.Insertar(Fecha1.FechaCadena, TextBox2.Text, UsuCodigo, EmpCodigo) Then
                Call Mensaje("Registro guardado correctamente")
            Else
                Call Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        Else
            ' Fecha1.Tag supplies the code of the record being updated.
            If SentFeriados.Modificar(Fecha1.FechaCadena, TextBox2.Text, Fecha1.Tag, UsuCodigo, EmpCodigo) Then
                Call Mensaje("Registro Modificado")
            Else
                Call Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' The caption still reflects the mode here because it is reset only after the save. In
        ' update mode the edited values stay on screen. After an insert the code list is reloaded
        ' and the last row is shown.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()

            BindingContext.Item(dtCodigo).Position = BindingContext.Item(dtCodigo).Count - 1
            Call AsignarDataBinds()

        End If
    End Sub

    Private Sub Cancelar()
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' In update mode the caption is restored and the stored record is shown again.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            If Val(Fecha1.Tag) <> 0 Then Call AsignarDataBindsBuscar(Val(Fecha1.Tag))
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub

    ''' <summary>
    ''' Runs only when a record is selected. The code is passed together with the current date and
    ''' reason text. The confirmation dialog is disposed explicitly because a form shown with
    ''' ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub Eliminar()
        If Val(Fecha1.Tag) <> 0 Then
            Dim frm As New frmMensaje
            frm.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            frm.ShowDialog()
            If frm.DialogResult = Windows.Forms.DialogResult.Yes Then
                If SentFeriados.Eliminar(Val(Fecha1.Tag), Fecha1.FechaCadena, TextBox2.Text, UsuCodigo, EmpCodigo) Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Call Mensaje("Registro Eliminado")
                Else
                    Call Mensaje("Registro no fue Eliminado")
                End If
            End If
            frm.Dispose()
        End If
        cmdNuevo.Focus()

    End Sub


    ''' <summary>
    ''' Every navigation method calls VerificarDatos first, so a list marked stale is reloaded
    ''' before the position changes. Each then calls AsignarDataBinds to show the row at the new
    ''' position.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()

        BindingContext.Item(dtCodigo).Position = 0
        Call AsignarDataBinds()
    End Sub


    Private Sub Anterior()
        VerificarDatos()

        BindingContext.Item(dtCodigo).Position -= 1
        Call AsignarDataBinds()

    End Sub


    Private Sub Siguiente()
        VerificarDatos()

        BindingContext.Item(dtCodigo).Position += 1
        Call AsignarDataBinds()

    End Sub


    Private Sub Ultimo()
        VerificarDatos()

        BindingContext.Item(dtCodigo).Position = BindingContext.Item(dtCodigo).Count - 1
        Call AsignarDataBinds()
    End Sub


    Private Sub Buscar()
        ' After the search, a non-zero Campo_clave_tablas is taken as the code of the chosen
        ' record. It is stored in Tag and its detail is loaded. Zero leaves the screen unchanged.
        Buscar_Tabla("FERIADOS", "DESFERIADO", "CODFERIADO", "CONVERT(VARCHAR(10),FECHA,103)", "Buscar Feriado", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            Fecha1.Tag = Campo_clave_tablas
            Call AsignarDataBindsBuscar(Campo_clave_tablas)
        End If

    End Sub


    Private Sub LimpiarDatabinds()
        Fecha1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        Fecha1.Refresh()

    End Sub

    ''' <summary>
    ''' Binding Tag to dtCodigo pushes the CODIGO of the current row into Fecha1.Tag. For example,
    ''' if the position is 2 and that row's CODIGO is 15, Tag becomes 15 and
    ''' DsRecorrerDescripcion(15) supplies the date and reason. All bindings are then cleared, so
    ''' the controls keep the copied values and edits are not written back to either table.
    ''' </summary>
    Private Sub AsignarDataBinds()
        Call LimpiarDatabinds()

        Fecha1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODIGO"))
        dtDescripcion.Rows.Clear()
        ' This must come after the Tag binding is added, because it reads the code that the
        ' binding has just set.
        dtDescripcion = SentFeriados.DsRecorrerDescripcion(Val(Fecha1.Tag))
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHA"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "MOTIVO"))

        Call LimpiarDatabinds()

    End Sub

    ''' <summary>
    ''' Like AsignarDataBinds, but for a given code. It leaves Fecha1.Tag and the dtCodigo position
    ''' untouched, so the caller must set Tag itself, as Buscar does.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        Call LimpiarDatabinds()
        dtDescripcion.Clear()
        dtDescripcion = SentFeriados.DsRecorrerDescripcion(parametro)
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHA"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "MOTIVO"))
        Call LimpiarDatabinds()

    End Sub

    ''' <summary>
    ''' Only characters found in StringCadena are accepted. Any other key is suppressed through
    ''' Handled. Enter moves focus to Grabar only if character 13 is itself in StringCadena.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdGrabar.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' Enter moves focus to the reason field and '*' (42) shows Fecha1.Mensaje. Neither key is
    ''' suppressed.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If

        If KeyAscii = 42 Then
            Call Mensaje(Fecha1.Mensaje)
        End If

    End Sub

    ''' <summary>
    ''' With only two fields, Up and Down both move focus to the date; Fecha1_KeyDown does the
    ''' reverse.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' The duplicate check runs only in insert mode while editing, when a date has been entered. It
    ''' counts rows of this company that have the same date. Single quotes in the text are doubled
    ''' before it goes into the SQL literal. On a match the date is cleared and focus returns to it.
    ''' Otherwise Fecha1.Mensaje is shown.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        If Fecha1.FechaCadena <> "" And cmdGrabar.Text = "&Grabar" And cmdGrabar.Enabled = True Then

            If funcion.Validar_Tabla("CODFERIADO", "FERIADOS", "FECHA = CAST('" + Fecha1.Text.Trim.Replace("'", "''") + "' AS DATETIME) AND CODEMPRESA =" & EmpCodigo & " -----", "", EmpCodigo) > 0 Then
                Call Mensaje("Fecha de Feriado ya existe con el mismo Año...")
                Fecha1.ResetText()
                Fecha1.Focus()
                Exit Sub
            End If
        End If
        Call Mensaje(Fecha1.Mensaje)
    End Sub
    ''' <summary>
    ''' Opens the holiday report non-modally in a maximized viewer with the group tree hidden, using
    ''' informe.infFeriados as its data source.
    ''' </summary>
    Private Sub InfFeriados()
        Ver = New VerInformes
        reporte = New Reportes.InfFeriados
        reporte.SetDataSource(informe.infFeriados)
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

End Class
