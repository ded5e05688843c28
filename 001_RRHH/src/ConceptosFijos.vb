' Maintains the fixed payroll concepts of one movement type: the header shows a movement type,
' picked by browsing dtCodigo or by lookup, and a grid lists one line per employee with amount,
' date range, observation, a default flag and a fortnight or month-end period. CargarDetalle reads
' the lines from sentConceptosFijos and rebuilds dtDetalle by passing each row through the entry
' controls and MakeDatasetDetalle. AgregarDetalle, EliminarDetalle and Eliminar write to the
' server and then reload the whole detail, and Total sums the flagged amounts. Fecha2.Tag carries
' the key of the line being edited (0 means a new line), and linea carries the grid row last
' clicked. Texto must run before Limpiar and VerificarDatos because it creates the tables they
' clear, and window state and gradient colours are read from an XML file on load and written back
' on closing.
Option Strict Off
Option Explicit On
Imports SentConceptoFijo.ConceptosFijos


Public Class ConceptosFijos
    ''' <summary>
    ''' Data-access object behind every read and write of the form: the movement-type list, the
    ''' detail lines, and the insert, update and delete calls.
    ''' </summary>
    Dim sentConceptosFijos As New SentConceptoFijo.ConceptosFijos

    ''' <summary>
    ''' Stays True until VerificarDatos first fills dtCodigo, and nothing in this class sets it
    ''' back, so the movement-type list is read from the server once per form instance and
    ''' navigation reuses it.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    'Datatable recorro
    Dim dtCodigo As DataTable
    Dim dtDescripcion As DataTable

    'prevencion caso tabla por defecto detalle
    Dim dtDetalle As DataTable
    Dim Color1, Color2 As String
    'verificar estado consulta detalle
    Dim estadoDetalle, linea, i As Integer
    Dim newRow1 As DataRow
    Dim canDecimales As Integer
    Dim importe, porcentaje, impor As Decimal
    Dim tipoliquidacion As Integer
    Dim horas, horasempl, salariominimo As Decimal
    ''' <summary>
    ''' Button built in code and never added to the form here; its only use is as an argument to
    ''' funcion.validacion_codigo_tabla_dependiente in TextBox4_Validated.
    ''' </summary>
    Dim cmdGrabar As New System.Windows.Forms.Button
    ''' <summary>
    ''' Set to True by Limpiar, and checked by AsignarDataBindsBuscar to decide whether a lookup
    ''' result also reloads the detail grid.
    ''' </summary>
    Private actualizaDetalle As Boolean
    ''' <summary>
    ''' Report variant chosen by a right click on cmdReporte: 0 for the default concepts only, 1 for
    ''' all existing ones; it starts at 0.
    ''' </summary>
    Dim tipo As Integer


    'Metodo que sobre escribe el pinta fondo 
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, _
                                        BottomRightColor.ColorChanged
        ' Repaints the form at once so OnPaintBackground redraws the gradient with the colour just
        ' picked.
        Me.Refresh()
        ' The colour names change only when a picker raises ColorChanged. _Closing writes the names
        ' of the colours shown.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient running from TopLeftColor to
    ''' BottomRightColor, in place of the plain background. Any exception is swallowed and leaves
    ''' that paint pass without a gradient; for example, a zero-width client rectangle makes the
    ''' LinearGradientBrush constructor throw.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim lgBrush As Brush
        Try
            lgBrush = New System.Drawing.Drawing2D.LinearGradientBrush( _
                        Me.ClientRectangle, _
                        TopLeftColor.Color, _
                        BottomRightColor.Color, _
                        System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)
        Catch
        Finally
            ' lgBrush is still Nothing when the brush constructor threw, so it is disposed only if
            ' it was created.
            If Not lgBrush Is Nothing Then
                lgBrush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so a resize must repaint the whole form, not just
    ''' the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads the XML file that sits beside the running assembly and applies the entries under
    ''' configuration/Usuario whose key starts with this form's Name. For a form named
    ''' "ConceptosFijos", the keys "ConceptosFijos", "ConceptosFijosColor1" and
    ''' "ConceptosFijosColor2" set the window state and the two gradient colours. The file must
    ''' exist, since XmlDocument.Load throws otherwise and nothing here catches it.
    ''' </summary>
    Private Sub Configuraciones()
        ' Variables
        Dim settings As Xml.XmlNode
        Dim Ensamblado As System.Reflection.Assembly
        Dim Aplicacion As String
        Dim directorio As String
        ' Asignamos valores
        Ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        Aplicacion = Ensamblado.Location
        directorio = System.IO.Path.GetDirectoryName(Aplicacion)
        Dim archivo As New System.IO.FileInfo(directorio & "\ElriVo.xml")

        ' Creamos el documento y cargamos el archivo
        Dim documento As New Xml.XmlDocument
        ' With no resolver, no external DTDs or entities are fetched while the file is parsed.
        documento.XmlResolver = Nothing
        documento.Load(archivo.FullName)
        ' Recorremos el XML
        For Each settings In documento("configuration")("Usuario")
            If settings.Name = "add" Then
                If settings.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only the exact value "1" maximizes the form; any other value, "0" included,
                    ' leaves it in the normal state.
                    If settings.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If settings.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(settings.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If settings.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(settings.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones when the form closes. It overwrites the values of the three matching
    ''' "add" entries with the current window state (1 maximized, 0 otherwise) and the current
    ''' colour names. Keys missing from the file are not created, but the file is saved in any case.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Variables
        Dim settings As Xml.XmlNode
        Dim Ensamblado As System.Reflection.Assembly
        Dim Aplicacion As String
        Dim directorio As String
        ' Asignamos valores
        Ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        Aplicacion = Ensamblado.Location
        directorio = System.IO.Path.GetDirectoryName(Aplicacion)
        Dim archivo As New System.IO.FileInfo(directorio & "\ElriVo.xml")


        ' Creamos el documento y cargamos el archivo
        Dim documento As New Xml.XmlDocument
        documento.XmlResolver = Nothing
        documento.Load(archivo.FullName)
        ' Recorremos el XML
        For Each settings In documento("configuration")("Usuario")
            If settings.Name = "add" Then
                If settings.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        settings.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        settings.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If settings.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives a known name such as "Red", or the hex ARGB digits for a
                    ' colour without a name; that text is what ColorDesdeNombre receives on the
                    ' next load.
                    settings.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If settings.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    settings.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        documento.Save(archivo.FullName)
    End Sub

    'Metodo que sale al apretar el ESC todos los formularios donde se lo utilizar
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 27 Then Me.Close()
    End Sub

    'Metodo que verifica si ya se ha cargado los datos en los datatable
    Private Sub VerificarDatos()
        ' dtCodigo must already exist, because Texto creates it and its rows are cleared before
        ' the server result replaces it. AsignarDataBinds then shows the first movement type and
        ' its detail.
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = sentConceptosFijos.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    'Metodo que limpia los campos
    Private Sub Limpiar()
        ' Resets the header and the detail to empty, and marks actualizaDetalle so that a later
        ' lookup reloads the lines.
        actualizaDetalle = True
        TextBox1.Tag = 0
        TextBox1.Text = ""

        TextBox4.Tag = 0
        TextBox4.Text = ""
        Label3.Text = ""

        TextBox6.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda6.Text = ""
        Label2.Text = ""
        Fecha2.ResetText()
        Fecha3.ResetText()
        ' dtDetalle must already exist here; _Load runs Texto, which calls MakeTableDetalle,
        ' before Limpiar.
        dtDetalle.Rows.Clear()
        'limpiar 
        dgDetalle.DataSource = Nothing
        dgDetalle.TableStyles.Clear()
        linea = 0
        estadoDetalle = 0
        RadioButton1.Checked = True
        FlatCheckBox1.Checked = True
        ' With an empty grid, CurrentRowIndex may not name a row, and the exception from UnSelect
        ' is ignored.
        Try
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        Catch ex As Exception
        End Try
    End Sub

    'Metodo que pasa textos a los campos, asigna formatos y eventos
    Private Sub Texto()
        ' Creates the tables that Limpiar, VerificarDatos and CargarDetalle work on, so it must
        ' run before them.
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        Me.MakeTableDetalle()

        Label1.Text = "Tipo de Movimiento"
        Label9.Text = "Empleado*"
        Label10.Text = "Importe"
        Label11.Text = "Fecha Desde"
        Label16.Text = "Fecha Hasta"
        Label12.Text = "Observación"
        Label15.Text = "Total"


        Label1.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        TextBox1.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        TextBox1.ForeColor = Color.IndianRed

        TxtMoneda3.TxtMonedaDecimales = 0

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
        '-------------EVENTOS-----------------
        'Maneja tecla ESC
        AddHandler Me.KeyPress, AddressOf Salir
        AddHandler Me.KeyDown, AddressOf Opciones
    End Sub

    'Metodo que contiene las funciones si form load
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters: Texto builds the tables, Limpiar clears the fields, Configuraciones
        ' restores window and colours, and VerificarDatos loads the movement types and shows the
        ' first one with its lines.
        AsignarEventos(Me)
        Texto()
        Limpiar()
        Configuraciones()
        VerificarDatos()

    End Sub

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InfConceptosFijos()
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

    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarDetalle()
    End Sub
    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDetalle()
    End Sub
    'Metodo que muestra el primer registro de la tabla
    Private Sub Primero()
        ' The CurrencyManager for dtCodigo clamps Position to the range of its rows, so Anterior
        ' on the first row or Siguiente on the last stays put. AsignarDataBinds then reloads that
        ' same record and its detail.
        VerificarDatos()
        BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    'Metodo que muestra el registro anterior de la tabla
    Private Sub Anterior()
        VerificarDatos()
        BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub

    'Metodo que muestra el siguiente registro de la tabla
    Private Sub Siguiente()
        VerificarDatos()
        BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub

    'Metodo que muestra el ultimo registro de la tabla
    Private Sub Ultimo()
        VerificarDatos()
        ' With an empty list this asks for Position -1, which the CurrencyManager does not take as
        ' a row.
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    'Metodo que busca un registro en la tabla
    Private Sub Buscar()
        ' Buscar_Tabla opens the shared lookup dialog and leaves the chosen key in
        ' Campo_clave_tablas, where 0 means nothing was chosen.
        Buscar_Tabla("TIPOMOVIMIENTOSUELDO T ", _
                       "T.NUMTIPOMOV +' - '+ T.DESTIPOMOV", _
                       "T.CODTIPOMOV", _
                       "T.NUMTIPOMOV", _
                       "Buscar Tipo Movimiento", "T.CODEMPRESA = ", _
                       "", "", "", "", "", "", "", "", "", "", "")
        ' A lookup result sets TextBox1.Tag directly and does not move the BindingContext
        ' position, so Siguiente afterwards continues from the last browsed record, not from the
        ' one found.
        If Campo_clave_tablas <> 0 Then
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub

    'Metodo que asgina los enlaces de datos
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODTIPOMOV"))
        TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMTIPOMOV"))
        Label2.DataBindings.Add(New Binding("Text", dtCodigo, "DESTIPOMOV"))
        CargarDetalle()
        LimpiarDatabinds()

        TxtMoneda3.TextoSQL(TxtMoneda3.Text)
    End Sub
    'Metodo que busca el valor correspondiente del código que selecciono
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()
        TextBox1.Text = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox1.Tag), EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("LTRIM(DESTIPOMOV)", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox1.Tag), EmpCodigo)
        If actualizaDetalle Then
            CargarDetalle()
        End If
        LimpiarDatabinds()
        TxtMoneda3.TextoSQL(TxtMoneda3.TxtMonedaBase)
    End Sub
    'Metodo que quita los enlaces de datos
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        Label2.DataBindings.Clear()


    End Sub

    ''' <summary>
    ''' Characters absent from StringCadena are swallowed, and since that filter runs first, Enter
    ''' and '*' only act if StringCadena contains them. Enter moves to Fecha2. '*' opens the
    ''' employee lookup, fills the key, number and full name, and is itself swallowed.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha2.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "RTRIM(APELLIDO)", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", _
                                   "NOMBRE", "Nombre", _
                                   "DOCUMENTOIDENTIDAD", "DNI", _
                                   "NUMEROIPS", "Número IPS", _
                                   "LEGAJO", "Legajo Nro", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas

                    ' The label shows surname and name joined by a space, the same form that
                    ' TextBox4_Validated checks against.
                    Label3.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Campo_clave_tablas, EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter moves on to Fecha3, and '*' pops up the date control's own message; neither key is
    ''' swallowed.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha3.Focus()

        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje, WinPopup1)
        End If
    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TxtMoneda3.Focus()

        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha3.Mensaje, WinPopup1)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same StringCadena filter as TextBox4; Enter moves to the observation box.
    ''' </summary>
    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to the default-flag checkbox and is swallowed, so it never reaches the
    ''' observation text.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                FlatCheckBox1.Focus()
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The Up and Down arrows form a ring through TextBox4, Fecha2, Fecha3, TxtMoneda3 and
    ''' TextBox6: Down on TextBox6 wraps to TextBox4, and Up on TextBox4 wraps to TextBox6.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Normalises the typed number through Val: "0012" becomes "12", "12abc" becomes "12", and
    ''' "abc" or "0" leaves the box empty.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If Val(TextBox1.Text) = 0 Then
            TextBox1.Text = ""
        Else
            TextBox1.Text = Val(TextBox1.Text)
        End If
    End Sub
    ''' <summary>
    ''' Checks the typed employee number against EMPLEADO for the current company, fills Label3 with
    ''' the name, and shows the returned message in the popup.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox4, Label3, "CODEMPLEADO", _
                                       "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo, 0), WinPopup1)

    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub

    'Limpia campos del detalle para ingresar un nuevo registro
    Private Sub AgregarNuevosConcepto()
        Fecha2.Tag = 0
        TextBox4.Tag = 0
        TextBox4.Text = ""
        Label3.Text = ""

        TxtMoneda3.Text = ""
        Fecha2.ResetText()
        Fecha3.ResetText()
        TextBox6.Text = ""
        FlatCheckBox1.Checked = True
        TextBox4.Focus()
    End Sub

    'carga de detalle 
    Private Sub CargarDetalle()
        ' dtConceptos holds the rows read from the server, while Me.dtDetalle is the grid table
        ' rebuilt from them.
        Dim dtConceptos As New DataTable
        ' Lines are read for the movement type in TextBox1.Tag, which the caller must set first.
        dtConceptos = sentConceptosFijos.DsRecorrerConceptosFijos(Val(TextBox1.Tag))
        AgregarNuevosConcepto()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is detached while the
        ' table is refilled (once emptied, which also drops its selection of lines that may no
        ' longer exist), and takes no focus while it has no lines.
        dgDetalle.Enabled = dtConceptos.Rows.Count <> 0
        'limpiar 
        Me.dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        Try
            ' Each server row is written into the entry controls, and MakeDatasetDetalle then
            ' copies those controls into a new dtDetalle row. The grid therefore holds the text as
            ' the controls format it, such as TxtMoneda3.Text and FechaCadena, rather than the raw
            ' column values.
            For x = 0 To dtConceptos.Rows.Count - 1
                ' Fecha2.Tag doubles as the key of the concept line; it lands in the COD column
                ' and later tells AgregarDetalle and EliminarDetalle which server record to touch.
                Fecha2.Tag = dtConceptos.Rows(x).Item("CODIGO")

                TextBox4.Tag = dtConceptos.Rows(x).Item("CODEMPLEADO")
                TextBox4.Text = dtConceptos.Rows(x).Item("NUMEMPLEADO")
                Label3.Text = dtConceptos.Rows(x).Item("EMPLEADO")

                ' A null in a column read here makes the conversion throw; the Catch shows the
                ' error, and the lines built before it stay in the grid.
                TxtMoneda3.TextoSQL(CDec(dtConceptos.Rows(x).Item("IMPORTE")))

                Fecha2.Text = dtConceptos.Rows(x).Item("FECHADESDE")
                Fecha3.Text = dtConceptos.Rows(x).Item("FECHAHASTA")
                TextBox6.Text = dtConceptos.Rows(x).Item("OBSERVACION")

                FlatCheckBox1.Checked = dtConceptos.Rows(x).Item("TIPOCONCEPTO")
                ' TIPO 0 selects RadioButton1, which MakeDatasetDetalle labels "Quincena"; any
                ' other value selects RadioButton2, labelled "Fin de Mes".
                If dtConceptos.Rows(x).Item("TIPO") = 0 Then
                    RadioButton1.Checked = True
                    RadioButton2.Checked = False
                Else
                    RadioButton1.Checked = False
                    RadioButton2.Checked = True
                End If
                Me.MakeDatasetDetalle()

                AgregarNuevosConcepto()

            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dtConceptos.Dispose()
            Me.MakeStyleDetalle()
            ' The grid is rebound only when lines exist, and the cursor goes to the last one: with
            ' 4 lines, p is 3 and row index 3 becomes current.
            If Me.dtDetalle.Rows.Count <> 0 Then
                Dim rowdg As DataGridCell
                dgDetalle.DataSource = Me.dtDetalle
                Dim p As Integer = Me.dtDetalle.Rows.Count - 1
                rowdg = New DataGridCell(p, 0)
                dgDetalle.CurrentCell = rowdg
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
            ' The loop leaves the last line's values in the controls, so they are cleared here,
            ' leaving the form ready for a new line with Fecha2.Tag at 0.
            AgregarNuevosConcepto()

        End Try
        ' Runs after the rebuild so that the total matches the lines now in dtDetalle.
        Me.Total()
        TextBox4.Focus()
    End Sub

    'hace TAble de DETALLE
    Private Sub MakeTableDetalle()

        dtDetalle = New DataTable("dtDetalle")
        dtDetalle.Clear()
        Dim dtcLinea As New DataColumn("LIN", GetType(Long))
        Dim dtcCod As New DataColumn("COD", GetType(Long))
        Dim dtcCodigo As New DataColumn("CODIGO", GetType(Long))
        Dim dtcNumero As New DataColumn("NUMERO", GetType(String))
        Dim dtcDescripcion As New DataColumn("DESCRIPCION", GetType(String))
        Dim dtcImporte As New DataColumn("IMPORTE", GetType(String))
        Dim dtcFechaDesde As New DataColumn("FECHADESDE", GetType(String))
        Dim dtcFechaHasta As New DataColumn("FECHAHASTA", GetType(String))
        Dim dtcObservacion As New DataColumn("OBSERVACION", GetType(String))
        Dim dtcTipoConcepto As New DataColumn("TIPOCONCEPTO", GetType(Boolean))
        Dim dtcTipo As New DataColumn("TIPO", GetType(String))
        Dim dtcDesTipo As New DataColumn("DESTIPO", GetType(String))

        dtDetalle.Columns.Add(dtcLinea)
        dtDetalle.Columns.Add(dtcCod)
        dtDetalle.Columns.Add(dtcCodigo)
        dtDetalle.Columns.Add(dtcNumero)
        dtDetalle.Columns.Add(dtcDescripcion)
        dtDetalle.Columns.Add(dtcImporte)
        dtDetalle.Columns.Add(dtcFechaDesde)
        dtDetalle.Columns.Add(dtcFechaHasta)
        dtDetalle.Columns.Add(dtcObservacion)
        dtDetalle.Columns.Add(dtcTipoConcepto)
        dtDetalle.Columns.Add(dtcTipo)
        dtDetalle.Columns.Add(dtcDesTipo)

    End Sub

    ''' <summary>
    ''' Appends one line built from the current values of the entry controls. LIN is the row count
    ''' plus one, so with 2 lines i becomes 3 and the new row sits at index 2. The selection state
    ''' is reset along the way.
    ''' </summary>
    Private Sub MakeDatasetDetalle()
        linea = 0
        estadoDetalle = 0
        i = dtDetalle.Rows.Count + 1
        newRow1 = dtDetalle.NewRow()
        newRow1("LIN") = i
        ' The row is added first and then filled through Rows(i - 1), which is the row just
        ' appended at the end.
        dtDetalle.Rows.Add(newRow1)
        dtDetalle.Rows(i - 1)("COD") = Fecha2.Tag
        dtDetalle.Rows(i - 1)("CODIGO") = TextBox4.Tag
        dtDetalle.Rows(i - 1)("NUMERO") = TextBox4.Text
        dtDetalle.Rows(i - 1)("DESCRIPCION") = Label3.Text

        ' The grid keeps the formatted text of TxtMoneda3, whereas AgregarDetalle sends
        ' TxtMonedaBase to the server.
        dtDetalle.Rows(i - 1)("IMPORTE") = TxtMoneda3.Text
        dtDetalle.Rows(i - 1)("FECHADESDE") = Fecha2.FechaCadena
        dtDetalle.Rows(i - 1)("FECHAHASTA") = Fecha3.FechaCadena
        dtDetalle.Rows(i - 1)("OBSERVACION") = TextBox6.Text

        dtDetalle.Rows(i - 1)("TIPOCONCEPTO") = FlatCheckBox1.Checked
        If RadioButton1.Checked Then
            dtDetalle.Rows(i - 1)("TIPO") = 0
            dtDetalle.Rows(i - 1)("DESTIPO") = "Quincena"
        Else
            dtDetalle.Rows(i - 1)("TIPO") = 1
            dtDetalle.Rows(i - 1)("DESTIPO") = "Fin de Mes"
        End If

    End Sub
    ''' <summary>
    ''' The MappingName "dtDetalle" matches the table name given in MakeTableDetalle; that match is
    ''' what applies the style, and it still holds for the copied view used in
    ''' LinkLabel1_LinkClicked. COD, CODIGO and TIPO are left out of the style, so they are not
    ''' shown.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim newTableStyle As New DataGridTableStyle
        Dim newColumn As DataGridTextBoxColumn
        newTableStyle.MappingName = "dtDetalle"
        newTableStyle.AlternatingBackColor = System.Drawing.Color.LightGray
        ' With sorting off, grid row order stays equal to dtDetalle row order, which lets
        ' dgDetalle_MouseUp use the clicked row number directly as the dtDetalle index.
        newTableStyle.AllowSorting = False
        newTableStyle.ReadOnly = True

        'Linea
        newColumn = New DataGridTextBoxColumn
        newColumn.MappingName = "LIN"
        newColumn.HeaderText = "Nº"
        newColumn.Width = 40
        newTableStyle.GridColumnStyles.Add(newColumn)

        'Numero empleado
        newColumn = New DataGridTextBoxColumn
        newColumn.MappingName = "NUMERO"
        newColumn.HeaderText = "EMPLEADO"
        newColumn.Width = 100
        newTableStyle.GridColumnStyles.Add(newColumn)

        'Nombre Empleado
        Dim newColumnMulti As New DataGridTextMultiColumn
        newColumnMulti.MappingName = "DESCRIPCION"
        newColumnMulti.HeaderText = ""
        newColumnMulti.Width = 200
        newTableStyle.GridColumnStyles.Add(newColumnMulti)

        'importe
        newColumn = New DataGridTextBoxColumn
        newColumn.MappingName = "IMPORTE"
        newColumn.HeaderText = "IMPORTE"
        newColumn.Width = 100
        newTableStyle.GridColumnStyles.Add(newColumn)

        'desde
        newColumn = New DataGridTextBoxColumn
        newColumn.MappingName = "FECHADESDE"
        newColumn.HeaderText = "DESDE"
        newColumn.Width = 100
        newTableStyle.GridColumnStyles.Add(newColumn)

        'hasta
        newColumn = New DataGridTextBoxColumn
        newColumn.MappingName = "FECHAHASTA"
        newColumn.HeaderText = "HASTA"
        newColumn.Width = 100
        newTableStyle.GridColumnStyles.Add(newColumn)

        'predeterminado
        Dim newColumnImp As New DataGridBoolColumn
        newColumnImp.MappingName = "TIPOCONCEPTO"
        newColumnImp.HeaderText = "PREDETERMINADO"
        newColumnImp.Width = 115
        newTableStyle.GridColumnStyles.Add(newColumnImp)

        'TIPO 
        newColumn = New DataGridTextBoxColumn
        newColumn.MappingName = "DESTIPO"
        newColumn.HeaderText = "TIPO"
        newColumn.Width = 100
        newTableStyle.GridColumnStyles.Add(newColumn)

        'observacion
        newColumnMulti = New DataGridTextMultiColumn
        newColumnMulti.MappingName = "OBSERVACION"
        newColumnMulti.HeaderText = "OBSERVACION"
        newColumnMulti.Width = 150
        newTableStyle.GridColumnStyles.Add(newColumnMulti)

        newTableStyle.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        newTableStyle.PreferredRowHeight = 30

        dgDetalle.ReadOnly = True
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(newTableStyle)
    End Sub
    ''' <summary>
    ''' The checks run in order: an employee number, a numeric amount, then a start date; the end
    ''' date is optional. If Fecha2.Tag is 0 the line is inserted, otherwise the line with that key
    ''' is updated. On a failed write the method returns and keeps the fields for another try; on
    ''' success the detail is reloaded from the server.
    ''' </summary>
    Private Sub AgregarDetalle()

        If TextBox4.Text = "" Then
            Mensaje("Ingrese un Empleado", WinPopup1)
            TextBox4.Focus()
        ElseIf Not IsNumeric(TxtMoneda3.Text) Then
            Mensaje("Ingrese un importe", WinPopup1)
            TxtMoneda3.Focus()
        ElseIf Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha Desde para este empleado")
            Fecha2.Focus()
        Else
            Dim tipoPeriodo As Integer = 0
            If Me.RadioButton1.Checked Then
                tipoPeriodo = 0
            Else
                tipoPeriodo = 1
            End If
            ' A key other than 0 is present only after a grid row has been loaded into the fields
            ' by CargarLineaDetalle or CargarLineaDetalleOtro.
            If Val(Fecha2.Tag) = 0 Then
                If sentConceptosFijos.Insertar(TextBox1.Tag, TextBox4.Tag, _
                                                Fecha2.FechaCadena, Fecha3.FechaCadena, _
                                                TxtMoneda3.TxtMonedaBase, TextBox6.Text, _
                                                FlatCheckBox1.Checked, tipoPeriodo, _
                                                UsuCodigo, EmpCodigo) = True Then
                    Mensaje("Registro guardado correctamente")
                Else
                    Mensaje("El registro no se ha guardado")
                    Exit Sub
                End If
            Else
                If sentConceptosFijos.Modificar(Val(TextBox1.Tag), Val(Fecha2.Tag), Val(TextBox4.Tag), Fecha2.FechaCadena, Fecha3.FechaCadena, TxtMoneda3.TxtMonedaBase, TextBox6.Text, FlatCheckBox1.Checked, tipoPeriodo, UsuCodigo, EmpCodigo) = True Then
                    Mensaje("Registro Modificado")
                Else
                    Mensaje("Registro No se Modifico")
                    Exit Sub
                End If
            End If
            Me.AgregarNuevosConcepto()
            Me.CargarDetalle()

        End If

    End Sub

    'Carga una linea de detalle en los campos
    Private Sub CargarLineaDetalle()
        Fecha2.Tag = dtDetalle.Rows(linea).Item("COD")
        TextBox4.Tag = dtDetalle.Rows(linea).Item("CODIGO")
        TextBox4.Text = dtDetalle.Rows(linea).Item("NUMERO")
        Label3.Text = dtDetalle.Rows(linea).Item("DESCRIPCION")
        TxtMoneda3.TextoSQL(CDec(dtDetalle.Rows(linea).Item("IMPORTE")))
        Fecha2.Text = dtDetalle.Rows(linea).Item("FECHADESDE")
        Fecha3.Text = dtDetalle.Rows(linea).Item("FECHAHASTA")

        FlatCheckBox1.Checked = dtDetalle.Rows(linea).Item("TIPOCONCEPTO")
        If dtDetalle.Rows(linea).Item("TIPO") = 0 Then
            RadioButton1.Checked = True
            RadioButton2.Checked = False
        Else
            RadioButton1.Checked = False
            RadioButton2.Checked = True
        End If
        TextBox6.Text = dtDetalle.Rows(linea).Item("OBSERVACION")

    End Sub
    ''' <summary>
    ''' Same copy as CargarLineaDetalle, but for the row index passed in; used by the employee
    ''' search in LinkLabel1_LinkClicked.
    ''' </summary>
    Private Sub CargarLineaDetalleOtro(ByVal Numero As Long)
        Fecha2.Tag = dtDetalle.Rows(Numero).Item("COD")
        TextBox4.Tag = dtDetalle.Rows(Numero).Item("CODIGO")
        TextBox4.Text = dtDetalle.Rows(Numero).Item("NUMERO")
        Label3.Text = dtDetalle.Rows(Numero).Item("DESCRIPCION")
        TxtMoneda3.TextoSQL(CDec(dtDetalle.Rows(Numero).Item("IMPORTE")))
        Fecha2.Text = dtDetalle.Rows(Numero).Item("FECHADESDE")
        Fecha3.Text = dtDetalle.Rows(Numero).Item("FECHAHASTA")
        FlatCheckBox1.Checked = dtDetalle.Rows(Numero).Item("TIPOCONCEPTO")
        If dtDetalle.Rows(Numero).Item("TIPO") = 0 Then
            RadioButton1.Checked = True
            RadioButton2.Checked = False
        Else
            RadioButton1.Checked = False
            RadioButton2.Checked = True
        End If
        TextBox6.Text = dtDetalle.Rows(Numero).Item("OBSERVACION")

    End Sub

    'Elimica una linea del detalle
    Private Sub EliminarDetalle()
        ' A negative linea means no grid row has been recorded, so there is nothing to delete.
        If linea < 0 Then
            Exit Sub
        End If
        Dim frmMsg As frmMensaje
        ' When no saved line is loaded (key 0), the button only drops the grid selection and
        ' returns focus to the employee box.
        If Val(Fecha2.Tag) = 0 Then
            Try
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            Catch ex As Exception
            Finally
                TextBox4.Focus()
            End Try
            Exit Sub
        Else
            frmMsg = New frmMensaje
            frmMsg.lblMensaje.Text = "¿Está seguro de eliminar el registro ... "
            frmMsg.ShowDialog()
        End If
        ' frmMsg is always assigned by this point, because the branch that does not create it has
        ' already returned.
        If frmMsg.DialogResult = DialogResult.Yes Then
            Try
                ' The sixth argument is 1 here and 0 in Eliminar; those are the only two values
                ' this file sends, the first for one line and the second for the whole movement
                ' type.
                If sentConceptosFijos.Eliminar(Val(TextBox1.Tag), Val(Fecha2.Tag), Fecha2.FechaCadena, Fecha3.FechaCadena, TxtMoneda3.TxtMonedaBase, 1, UsuCodigo, EmpCodigo) = True Then
                    Me.AgregarNuevosConcepto()
                    Me.CargarDetalle()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            Catch ex As Exception
                ' Any exception raised while deleting or reloading is reported with this one
                ' message.
                Mensaje("Seleccione una Linea!")
            End Try
            estadoDetalle = 0
        Else
            ' Answering No only clears the grid selection and leaves the loaded fields as they
            ' are.
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        End If

        frmMsg.Dispose()
    End Sub

    'Elimina todo el detalle
    Private Sub Eliminar()
        Dim frmMsg As frmMensaje
        If dtDetalle.Rows.Count = 0 Then
            Exit Sub
        End If
        If Val(TextBox1.Tag) <> 0 Then
            frmMsg = New frmMensaje
            frmMsg.lblMensaje.Text = "¿Está seguro de eliminar el/los registro/s ... "
            frmMsg.ShowDialog()
            If frmMsg.DialogResult = DialogResult.Yes Then
                If sentConceptosFijos.Eliminar(Val(TextBox1.Tag), Val(Fecha2.Tag), Fecha2.FechaCadena, Fecha3.FechaCadena, TxtMoneda3.TxtMonedaBase, 0, UsuCodigo, EmpCodigo) = True Then
                    Mensaje("Registros Eliminados")
                    Me.CargarDetalle()
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
            frmMsg.Dispose()
        End If
        Me.AgregarNuevosConcepto()
    End Sub

    'calcula el total del detalle
    Private Sub Total()
        Dim total As Decimal = 0
        For i = 0 To dtDetalle.Rows.Count - 1
            Dim l As String = dtDetalle.Rows(i).Item("TIPOCONCEPTO")
            If dtDetalle.Rows(i).Item("TIPOCONCEPTO") = True Then
                total += CDec(dtDetalle.Rows(i).Item("IMPORTE"))
            End If
        Next
        TxtMoneda6.TextoSQL(total)
    End Sub

    ''' <summary>
    ''' The hit-test row number is used directly as the dtDetalle index. A click on a header or an
    ''' empty area gives no valid row, so CargarLineaDetalle throws and the Catch puts the previous
    ''' linea back. Focus returns to the employee box in every case.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp

        Dim lineaPrev As Integer
        Try
            Dim dg As DataGrid
            dg = CType(sender, DataGrid)
            Dim hti As DataGrid.HitTestInfo = dg.HitTest(e.X, e.Y)
            lineaPrev = linea
            linea = hti.Row
            dgDetalle.Select(hti.Row)

            estadoDetalle = 2
            Me.CargarLineaDetalle()

        Catch ex As Exception
            linea = lineaPrev
        Finally
            TextBox4.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Volcar1 and Volcar2 form a hover pair: the pointer entering Volcar1 swaps in Volcar2, whose
    ''' click saves the line, and leaving Volcar2 swaps them back. Borrar1 and Borrar2 below work
    ''' the same way for deleting.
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
    ''' Volcar2 also saves when it receives focus, so tabbing onto it runs AgregarDetalle without a
    ''' click.
    ''' </summary>
    Private Sub Volcar2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.GotFocus
        AgregarDetalle()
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
    ''' Builds the report for the current movement type from informe.InfConceptosFijos, passing the
    ''' variant in tipo, and opens it maximized in a separate viewer without blocking this form.
    ''' </summary>
    Private Sub InfConceptosFijos()

        Ver = New VerInformes

        reporte = New Reportes.InfConceptosFijos

        reporte.SetDataSource(informe.InfConceptosFijos(TextBox1.Tag, Label2.Text, canDecimales, tipo, Val(TextBox1.Tag)))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False

        Ver.MyCrystalReportViewer1.ReportSource = reporte

        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()


    End Sub

    ''' <summary>
    ''' A Button's Click fires only for the left button, so a right click just asks for the variant:
    ''' "2" gives 1 (all existing concepts), and any other answer, including an empty one from
    ''' Cancel, gives 0 (default concepts only). The next left click then prints with that choice.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Todos los Predeterminados" & vbCrLf & "2 Todos los existentes")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter on the checkbox saves the line, which ends the keyboard path TextBox4, Fecha2, Fecha3,
    ''' TxtMoneda3, TextBox6, checkbox. Enter is swallowed either way.
    ''' </summary>
    Private Sub FlatCheckBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatCheckBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                AgregarDetalle()
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the amount-update dialog modally for the current movement type, then reloads the
    ''' detail so any amounts it changed appear in the grid.
    ''' </summary>
    Private Sub cmdActualizar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdActualizar.Click
        Dim fijos As New ConceptosFijosActualizarImportes
        fijos.CodigoFijo = Val(TextBox1.Tag)
        fijos.ShowDialog()
        CargarDetalle()
    End Sub

    ''' <summary>
    ''' Rebinds the grid to a copy sorted by LIN and moves to the first line. It then collects the
    ''' employee keys of all lines into a list such as "12, 15, 31", so the lookup offers only
    ''' employees already on this movement type.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If dtDetalle.Rows.Count <> 0 Then
            Dim dv As DataView = dtDetalle.Copy.DefaultView
            dv.Sort = "LIN"
            If dv.Count = 0 Then
                dgDetalle.DataSource = Nothing
                dgDetalle.TableStyles.Clear()
            Else
                MakeStyleDetalle()
                dgDetalle.DataSource = dv
                dgDetalle.CurrentRowIndex = 0
            End If
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
        Dim Numeros As String = ""
        For a = 0 To dtDetalle.Rows.Count - 1
            If a = 0 Then
                Numeros = dtDetalle.Rows(a).Item("CODIGO")
            Else
                Numeros &= ", " & dtDetalle.Rows(a).Item("CODIGO")
            End If
        Next
        If Numeros <> "" Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleados Ingresados", "CODEMPLEADO IN (" + Numeros + ") AND CODEMPRESA = ", _
                         "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "CI", "NUMEROIPS", "Número IPS", "", "", "")
        Else
            Mensaje("Verifique... NO se encuentra ningun empleado..", WinPopup1)
            TextBox4.Focus()
            Exit Sub
        End If

        ' A chosen key is looked up in CODIGO, and the first match in LIN order is selected and
        ' loaded. For example, employee 15 on LIN 2 is row index 1. Exit For stops after that
        ' first match, even when the employee has more than one line.
        If Campo_clave_tablas <> 0 Then
            Dim dv As DataView = dtDetalle.Copy.DefaultView
            dv.Sort = "LIN"
            dv.RowFilter = "CODIGO = " & Campo_clave_tablas
            For a = 0 To dv.Count - 1
                Me.dgDetalle.Select(dv(a)("LIN") - 1)
                CargarLineaDetalleOtro(dv(a)("LIN") - 1)
                Dim rowdg As New DataGridCell(dv(a)("LIN") - 1, 0)
                Me.dgDetalle.CurrentCell = rowdg
                Exit For
            Next
        Else
            Mensaje("El empleado buscado.. no se encuentra verifique..", WinPopup1)
        End If
        TextBox4.Focus()
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyDown in Texto. F2 runs the employee search only while LinkLabel1
    ''' is enabled, and it passes Nothing as the event arguments, which that handler never reads.
    ''' </summary>
    Private Sub Opciones(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F2 Then
            If LinkLabel1.Enabled Then
                LinkLabel1_LinkClicked(sender, Nothing)
            End If
        End If
    End Sub

End Class
