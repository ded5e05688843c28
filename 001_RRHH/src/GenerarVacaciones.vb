' Builds and launches a vacation pay movement for a filtered set of employees over a date range.
' On load, Limpiar and Texto fill the dates with the first and last day of the current month,
' Configuraciones restores the window state and gradient colours from ElriVo.xml, and the movement
' type whose code is VACACIONES is read into TextBox7 and Label15. The generate button runs
' Validaciones and rejects dates inside a closed period. It then refreshes the currency quotes,
' has ArmarCondicion turn the department, division and employee ranges into the shared condicion
' string, refuses a period that already has a matching movement, and finally hands everything to
' sentGenerar.GenerarVacaciones. Enter and the arrow keys move focus along a fixed chain, and '*'
' opens a lookup dialog that fills a box's Tag, Text and label. Closing writes the window state
' and colours back to the same file.
Imports WinPopup.WinPopup
Imports MireVia
Imports Funcion
Public Class GenerarVacaciones
    ''' <summary>
    ''' Generator that cmdGenerar_Click calls once validation, the period checks and ArmarCondicion
    ''' are done; Texto sets its SUELDO before any run.
    ''' </summary>
    Dim sentGenerar As New MireVia.Generacion()
    ''' <summary>
    ''' SQL fragment of AND clauses, built by ArmarCondicion and cleared by Limpiar; it is appended
    ''' both to the existence check and to the filter passed to the generator, so it may only refer
    ''' to the aliases D, DI and E.
    ''' </summary>
    Private condicion As String
    Dim Color1 As String
    Dim Color2 As String
    Dim canDecimales As Integer 'VARIABLE PARA DECIMALES EN MONEDA
    ''' <summary>
    ''' Filled in cmdGenerar_Click from the PORCENTAJE and IMPORTE columns of the selected movement
    ''' type, with 0 when they are null.
    ''' </summary>
    Dim porcentaje, importe As Decimal
    Dim codmoneda As Long
    Dim cotizacion1, cotizacion2, cotizacion3 As String 'VARIABLES PARA COTIZACIONES DE MONEDA

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Stores the colour names of the last change, and repaints with the new gradient.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh repaints the whole form, so OnPaintBackground redraws the gradient with both
        ' pickers' current colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor over the full client area; the base method is not called, so nothing else
    ''' paints underneath.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Drawing.Brush

        ' Any failure in creating or using the brush, such as a zero-sized client rectangle, is
        ' swallowed and the background stays unpainted for that pass; Finally disposes the brush
        ' only when it was created.
        Try
            b = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            If Not b Is Nothing Then b.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' A full Refresh on resize redraws the gradient over the whole new client area, not only over
    ''' the regions Windows invalidates.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the assembly's folder. Under configuration/Usuario, the "add" entry
    ''' keyed by the form name holds the window state, where "1" means maximized. The entries keyed
    ''' by the form name plus Color1 and Color2 hold the gradient colour names.
    ''' </summary>
    Private Sub Configuraciones()

        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim s As String = myAssembly.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(s)

        ' The file is expected next to the running assembly; a missing or malformed file makes
        ' Load raise, and nothing here catches it, so the exception reaches _Load.
        Dim configFile As New System.IO.FileInfo(directorio + "\ElriVo.xml")
        Dim config As New System.Xml.XmlDocument
        config.Load(configFile.FullName)

        ' Only 'add' children of configuration/Usuario are read, and each must carry both key and
        ' value attributes, because GetNamedItem(...).Value is used with no null check. If the
        ' form's Name is X, the keys are X, XColor1 and XColor2, and a later entry for the same
        ' key overrides an earlier one.
        For Each configNode As System.Xml.XmlNode In config("configuration")("Usuario")
            If configNode.Name = "add" Then
                If configNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than "1" restores the window as Normal.
                    If configNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If configNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' ColorDesdeNombre turns the stored text back into a Color; _Closing writes
                    ' that text from Color.Name.
                    TopLeftColor.Color = ColorDesdeNombre(configNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If configNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(configNode.Attributes.GetNamedItem("value").Value.ToString)
                End If

            End If
        Next


    End Sub
    ''' <summary>
    ''' Writes the window state and colour names back to ElriVo.xml. Only keys already present are
    ''' updated, and none are added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The file is loaded fresh rather than reusing what Configuraciones read, so keys changed
        ' meanwhile by others keep their current values when it is saved.
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim s As String = myAssembly.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(s)

        Dim configFile As New System.IO.FileInfo(directorio + "\ElriVo.xml")

        Dim config As New System.Xml.XmlDocument
        config.Load(configFile.FullName)

        For Each configNode As System.Xml.XmlNode In config("configuration")("Usuario")
            If configNode.Name = "add" Then
                If configNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only Maximized is saved as "1"; a minimized window is saved as "0" and
                    ' reopens as Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        configNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        configNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If configNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    configNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If configNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    configNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If

        Next

        ' Save overwrites the file at the same path it was read from; an unwritable location
        ' raises out of this handler while the form closes.
        config.Save(configFile.FullName)
    End Sub

    'SUBRUTINAS QUE CARGAN TEXTOS Y CONSULTAN TABLAS

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Escape (27) closes the form; Texto attaches this handler to the form's KeyPress.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then Me.Close()
    End Sub
    Private Sub Limpiar()
        condicion = ""
        Dim a As Date

        ' The dates, range boxes, their labels, the currency and both quote boxes are reset, while
        ' TextBox7 and Label15 are left alone, so the movement type loaded in _Load survives a
        ' clear.
        Fecha1.ResetText()

        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox8.Text = ""

        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label19.Text = ""

        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""

        ' The decimal places of both quote boxes follow the company setting: CANDECIMALESIMPORTE
        ' when it applies, otherwise whole numbers.
        If funcion.DecimalPrincipal(EmpCodigo) Then 'VERIFICA SI LA EMPRESA USA EL SEPARADOR DE DECIMALES
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If


        ' Month and year are not zero-padded, e.g. month 3 gives 01/3/ followed by the year, and
        ' the date box interprets that text itself.
        Fecha1.Text = "01/" + Now.Month.ToString + "/" + Now.Year.ToString
        ' DaysInMonth supplies the last day, e.g. 28 for month 2 in a non-leap year and 29 in a
        ' leap year; the string is day first, so CType relies on the current culture reading dates
        ' day first.
        a = CType("" & System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString, Date)
        Fecha3.Text = a.ToShortDateString

        CheckBox1.Checked = True

        ' Loading the default currency also fetches its quote for Fecha1, so it is skipped while
        ' Fecha1 yields no date string.
        If Not Fecha1.FechaCadena = "" Then
            MonedaPredeterminada()
        End If

    End Sub
    Private Sub Texto()

        ' Done once at load, before cmdGenerar can call the generator.
        sentGenerar.SUELDO = CUOTA
        Label5.Text = "Desde Empleado*"
        Label7.Text = "Hasta Empleado*"
        Label9.Text = "Fecha Movimiento Desde"
        Label14.Text = "Movimiento*"
        Label16.Text = "Moneda"
        Label17.Text = "Cotización 1"
        Label18.Text = "Cotización 2"


        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"

        ' Converting to Date and back through ToShortDateString rewrites the defaults in the
        ' current culture's short format; because Texto runs after Limpiar in _Load, these
        ' formatted values are the ones shown first.
        Fecha1.Text = CType("01/" + Now.Month.ToString + "/" + Now.Year.ToString, Date).ToShortDateString
        Fecha3.Text = CType("" & System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString, Date).ToShortDateString
        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")

        ' Texto is called only from _Load, so Salir is attached once per form instance.
        AddHandler Me.KeyPress, AddressOf Salir


    End Sub
    ''' <summary>
    ''' Order matters: Limpiar sets the defaults and loads the currency, Texto reformats the dates
    ''' and sets the generator, and Configuraciones restores size and colours before the movement
    ''' type is read.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        Configuraciones()

        'DATOS DEL TIPO DE MOVIMIENTO

        TextBox7.Text = funcion.ExecuteScalar(" SELECT NUMTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & VACACIONES & " ") & vbCrLf
        ' Tag gets CODTIPOMOV, which cmdGenerar reads through Val and ArmarCondicion compares with
        ' IPS; Text above gets NUMTIPOMOV and Label15 the description. Each result has vbCrLf
        ' appended, which String.Trim drops where the number goes into the existence query.
        TextBox7.Tag = funcion.ExecuteScalar(" SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & VACACIONES & " ") & vbCrLf
        Label15.Text = funcion.ExecuteScalar(" SELECT DESTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & VACACIONES & " ") & vbCrLf

    End Sub
    ''' <summary>
    ''' The steps run in a fixed order and any failed check exits before the generator is called;
    ''' the form is cleared only after a generation attempt returns its message.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Not Validaciones() Then Exit Sub
        ' Validar_Tabla gets the closed-period filter with the company column last; a count above
        ' zero means Fecha1 falls inside a closing of TIPOCIERRE 1 for this company, and
        ' generation stops.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Replace(Me.Fecha1.FechaCadena, "'", "''") & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbCrLf & " NO es posible Generar..", MsgBoxStyle.Information)
            Exit Sub
        End If
        Try
            ' Reloads the quotes for the current date and currency just before generating;
            ' MonedaCotizacion rethrows its errors, which are shown here and end the run. When no
            ' quote exists it only shows a message, and the run continues with the values already
            ' in TxtMoneda1 and TxtMoneda2.
            MonedaCotizacion()
        Catch ex As Exception
            Principal.Mensaje(ex.Message)
            Exit Sub
        End Try
        ' Must follow Validaciones and precede the existence query, because that query and the
        ' generator both append condicion.
        ArmarCondicion()
        Dim resultado As Object
        Dim mensaje As String
        Dim decimales As Object
        'VALIDA LA EXISTENCIA DE UN MOVIMIENTO GENERADO EN EL PERIODO

        'SI EXISTE UN FIJO CON EL CODIGO DEL MOVIMIENTO GENERADO
        decimales = CDec(funcion.Descripcion_Tabla("''), ISNULL(tipo, 0", "CONCEPTOSFIJOS", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo))
        ' Both come from the TIPOMOVIMIENTOSUELDO row whose CODTIPOMOV is Val(TextBox7.Tag); the
        ' read just before takes tipo from CONCEPTOSFIJOS for the same code, 0 when null, and
        ' passes it as the generator's last argument.
        porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo)
        importe = funcion.Descripcion_Tabla("''), ISNULL(IMPORTE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo)

        'BUSCA REGISTROS DEL TIPO DE MOVIMIENTO ANTERIOR
        resultado = funcion.ExecuteScalar("select M.CODMOVI from MOVISUELDO m " &
            " inner join TIPOMOVIMIENTOSUELDO t on m.CODTIPOMOV=t.CODTIPOMOV " & vbCrLf &
            " inner join MOVISUELDODETALLE md on m.CODMOVI=md.CODMOVI " &
                " inner join EMPLEADO e on md.CODEMPLEADO=e.CODEMPLEADO " & vbCrLf &
            " inner join DEPARTAMENTOEMPRESA d on e.CODDEPARTAMENTO=d.CODDEPARTAMENTO" &
                " inner join DIVISIONEMPRESA DI on e.CODDIVISION=DI.CODDIVISION " & vbCrLf &
            " where FECHAMOVI between CAST('" & Replace(Me.Fecha1.FechaCadena, "'", "''") & "' AS DATETIME) and CAST('" & Replace(Me.Fecha3.FechaCadena, "'", "''") & "' AS DATETIME)" &
                " and t.NUMTIPOMOV= '" & Replace(Me.TextBox7.Text.Trim, "'", "''") & "' " & vbCrLf &
            " " & condicion & " ")

        ' The query returns a CODMOVI when a movement of this NUMTIPOMOV, dated between Fecha1 and
        ' Fecha3, already has a detail row for an employee matching condicion; the joins to
        ' department and division supply the D, DI and E aliases that condicion uses. Finding one
        ' stops the run, so the same period and filter are not generated twice.
        If resultado > "0" Then
            ' Substring(3, 7) skips three characters and keeps seven, which on a dd/MM/yyyy string
            ' is the month and year.
            Principal.Mensaje("Ya existe un movimiento generado en el periodo. " & Fecha1.FechaCadena.Substring(3, 7) & "")
            Exit Sub
        End If

        ' Arguments: movement code, date range, user and company, currency code from TextBox8.Tag,
        ' both quotes in base currency, the filter with employees that have a FECHASALIDA
        ' excluded, the decimal count from DecimalMoneda, the main window's progress bar and the
        ' tipo value read above. The returned text is shown, then the form is reset.
        mensaje = sentGenerar.GenerarVacaciones(Val(TextBox7.Tag), Fecha1.FechaCadena, Fecha3.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), _
           TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & "AND E.FECHASALIDA IS NULL  ", canDecimales, MDI.ProgressBar1, decimales)

        Principal.Mensaje(mensaje)
        Limpiar()
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Same key pattern as the range boxes below: characters absent from StringCadena are dropped,
    ''' and Enter and '*' act only if StringCadena contains them.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'RECIBE SOLO ENTERO
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            ' Setting KeyAscii to 0 is what later marks the event handled, so the character never
            ' reaches the box.
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.Fecha1.Focus()
            End If
            ' '*' opens the movement-type lookup only while the box is editable; a returned key of
            ' 0 means nothing was chosen, and the current Tag, Text and label are kept.
            If KeyAscii = 42 And TextBox7.ReadOnly = False Then
                MdBuscador.Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", _
                                                "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox7.Tag = MdBuscador.Campo_clave_tablas
                    TextBox7.Text = MdBuscador.Campo_numero_tablas
                    Label15.Text = MdBuscador.Campo_descripcion_tablas

                End If
                ' The '*' itself is discarded whether or not a row was picked.
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Enter moves to Fecha3 and '*' shows the date control's own message; neither key is marked
    ''' handled here.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Me.Fecha3.Focus()
        End If
        If KeyAscii = 42 Then
            Principal.Mensaje(Fecha1.Mensaje)
        End If

    End Sub
    ''' <summary>
    ''' Enter does nothing here; '*' opens the SUCURSAL lookup and is discarded, and no field is
    ''' filled from the selection.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'RECIBE SOLO ENTERO
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", _
                                                "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If


    End Sub
    ''' <summary>
    ''' Enter moves to TextBox1; '*' opens the SUCURSAL lookup and is discarded without storing the
    ''' selection.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'RECIBE SOLO ENTERO
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox1.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", _
                                                "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Start of the department range: '*' searches DEPARTAMENTOEMPRESA and puts the key in Tag, the
    ''' department number in Text and the description in Label2; ArmarCondicion filters on Text, not
    ''' on Tag.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'RECIBE SOLO ENTERO
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", _
                                                "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = MdBuscador.Campo_clave_tablas
                    TextBox1.Text = MdBuscador.Campo_numero_tablas
                    Label2.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' End of the department range, filled the same way as TextBox1, with Label4 for the
    ''' description.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'RECIBE SOLO ENTERO
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox5.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", _
                                                "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = MdBuscador.Campo_clave_tablas
                    TextBox2.Text = MdBuscador.Campo_numero_tablas
                    Label4.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Start of the division range: the lookup reads DIVISIONEMPRESA, and its NUMDIVISION ends up
    ''' in Text for ArmarCondicion.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'RECIBE SOLO ENTERO
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox6.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", _
                                                "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = MdBuscador.Campo_clave_tablas
                    TextBox5.Text = MdBuscador.Campo_numero_tablas
                    Label11.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' End of the division range; Enter continues to the employee range in TextBox3.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'RECIBE SOLO ENTERO
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox3.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", _
                                                "", "", "", "", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = MdBuscador.Campo_clave_tablas
                    TextBox6.Text = MdBuscador.Campo_numero_tablas
                    Label13.Text = MdBuscador.Campo_descripcion_tablas

                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Start of the employee range: the lookup searches by surname, with name, identity document
    ''' and IPS number as extra columns, and Text receives CODEMPLEADO.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'RECIBE SOLO ENTERO
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TextBox4.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "CODEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", _
                                                "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then

                    TextBox3.Tag = MdBuscador.Campo_clave_tablas
                    TextBox3.Text = MdBuscador.Campo_numero_tablas
                    ' The label comes from a second query that joins the trimmed surname and name
                    ' of the chosen employee, not from the lookup's description.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' End of the employee range; Enter moves to the generate button, the last stop of the Enter
    ''' chain.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        'RECIBE SOLO ENTERO
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.cmdGenerar.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "CODEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", _
                                                "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If MdBuscador.Campo_clave_tablas <> 0 Then

                    TextBox4.Tag = MdBuscador.Campo_clave_tablas
                    TextBox4.Text = MdBuscador.Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Arrow keys walk the same order as Enter: TextBox7, Fecha1, Fecha3, TextBox1, TextBox2,
    ''' TextBox5, TextBox6, TextBox3, TextBox4. Up from TextBox7 wraps to TextBox4, and a handled
    ''' key with no target leaves focus where it is.
    ''' </summary>
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha3.Focus()
                e.Handled = True
        End Select

    End Sub
    ''' <summary>
    ''' Up goes back to Fecha3 and Down is swallowed, keeping focus here.
    ''' </summary>
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select

    End Sub
    ''' <summary>
    ''' Up is swallowed, so the arrow key does not step back from TextBox1 to Fecha3.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                Me.TextBox2.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox5.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox6.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox3.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select

    End Sub
    ''' <summary>
    ''' Down is swallowed, so TextBox4 is the last stop of the arrow chain.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated

    End Sub
    ''' <summary>
    ''' Leaving Fecha1 shows its message and, when a date was read, reloads the default currency so
    ''' that the quotes match the new date.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Principal.Mensaje(Fecha1.Mensaje)
        If Not Fecha1.FechaCadena = "" Then
            MonedaPredeterminada()
        End If

    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub
    ''' <summary>
    ''' descripcion_rango receives the box, its label, the number column, the table and the
    ''' description column for the company; the text it returns is shown as the status message.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated

        Principal.Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))

    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated

        Principal.Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))

    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated

        Principal.Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))

    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated

        Principal.Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))

    End Sub
    ''' <summary>
    ''' For employees the key column is CODEMPLEADO and the description joins surname and name.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated

        Principal.Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))

    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated

        Principal.Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))

    End Sub
    ''' <summary>
    ''' Checks run in order, and the first failure shows its message, moves focus and returns False;
    ''' True comes back only when every check passes.
    ''' </summary>
    Public Function Validaciones() As Boolean
        'VALIDACIONES DE TEXTO
        Dim sinoferiado, resultado As String
        If TextBox7.Text = "" Then
            Principal.Mensaje("Ingrese un tipo de Movimiento")
            Me.TextBox7.Focus()
            Return False
        End If
        resultado = "0"
        If Fecha1.Text.Length <> 0 Then
            ' The inner ISNULL covers a holiday row with a null fecha and the outer one covers no
            ' row at all, so the result is always a dd/mm/yyyy string (style 103), and
            ' '01/01/1900' means not a holiday.
            sinoferiado = funcion.ExecuteScalar("SELECT isnull ((select ISNULL(convert(varchar(10),fecha,103),'01/01/1900') from feriados where fecha='" & Replace(Fecha1.FechaCadena, "'", "''") & "'), '01/01/1900') ")
            ' Reading 7 as Sunday requires the session's DATEFIRST to be 1, which makes Monday day
            ' 1 and Sunday day 7.
            resultado = funcion.ExecuteScalar("select (DATEPART(dw,'" & Replace(Fecha1.FechaCadena, "'", "''") & "')) ")
            If resultado = "7" Then
                Principal.Mensaje("La fecha Ingresada " & Fecha1.Text.Trim & " corresponde al día Domingo ")
                Me.Fecha3.Focus()
                Return False
            End If
            ' Any date other than the sentinel means Fecha1 matched a row in feriados.
            If sinoferiado <> "01/01/1900" Then
                Principal.Mensaje("La fecha Ingresada " & Fecha1.Text.Trim & " corresponde a un día Feriado ")
                Me.Fecha3.Focus()
                Return False
            End If
        Else
            Principal.Mensaje("Ingrese Fecha para la Generación de Cálculo de Vacaciones")
            Me.Fecha3.Focus()
            Return False
        End If
        If Not TextBox1.Text.Length = 0 And Not TextBox2.Text.Length = 0 Then
            ' Department numbers compare as text, like the quoted comparisons ArmarCondicion
            ' builds, so '10' is less than '9' here.
            If TextBox2.Text < TextBox1.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                Me.TextBox2.Focus()
                Return False
            End If
        End If

        ' Divisions follow the same text rule, and a range with only one end filled is not
        ' checked.
        If Not TextBox5.Text.Length = 0 And Not TextBox6.Text.Length = 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                Me.TextBox6.Focus()
                Return False
            End If
        End If

        If Not TextBox3.Text.Length = 0 And Not TextBox4.Text.Length = 0 Then
            ' The employee range is filtered on the numeric CODEMPLEADO, so it compares as numbers.
            If Val(TextBox4.Text) < Val(TextBox3.Text) Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                Me.TextBox4.Focus()
                Return False
            End If
        End If

        Return True

    End Function
    ''' <summary>
    ''' Each range gives one of three fragments: both ends make a &gt;= and &lt;= pair, only the
    ''' start makes &gt;=, only the end makes &lt;=, and an empty range adds nothing. Every fragment
    ''' begins with AND, so condicion can only follow an existing WHERE. For example, TextBox1 = 2
    ''' with TextBox2 empty yields AND D.NUMDEPARTAMENTO &gt;= '2'.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""

        If Not TextBox1.Text.Length = 0 And Not TextBox2.Text.Length = 0 Then ' SI SE INGRESO UN DESDE Y UN HASTA EN DEPARTAMENTO
            ' Quotes in the typed value are doubled so that it stays inside its SQL string
            ' literal.
            condicion += "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "

        End If

        If Not TextBox1.Text.Length = 0 And TextBox2.Text.Length = 0 Then ' SI SE INGRESO SOLO UN DESDE
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And Not TextBox2.Text.Length = 0 Then ' SI SE INGRESO SOLO UN HASTA
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If

        '***************************************************

        If Not TextBox5.Text.Length = 0 And Not TextBox6.Text.Length = 0 Then ' SI SE INGRESO UN DESDE Y UN HASTA EN DIVISION
            ' Same scheme for divisions, on the DI alias.
            condicion += "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "' AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "

        End If

        If Not TextBox5.Text.Length = 0 And TextBox6.Text.Length = 0 Then ' SI SE INGRESO SOLO UN DESDE
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And Not TextBox6.Text.Length = 0 Then ' SI SE INGRESO SOLO UN HASTA
            condicion = condicion & "AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "

        End If

        '***************************************************


        If Not TextBox3.Text.Length = 0 And Not TextBox4.Text.Length = 0 Then ' SI SE INGRESO UN DESDE Y UN HASTA EN EMPLEADO
            ' Employee codes are also written as quoted literals and compared with E.CODEMPLEADO.
            condicion += "AND E.CODEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "' AND E.CODEMPLEADO <= '" & Replace(TextBox4.Text, "'", "''") & "' "

        End If

        If Not TextBox3.Text.Length = 0 And TextBox4.Text.Length = 0 Then ' SI SE INGRESO SOLO UN DESDE
            condicion = condicion & "AND E.CODEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And Not TextBox4.Text.Length = 0 Then ' SI SE INGRESO SOLO UN HASTA
            condicion = condicion & "AND E.CODEMPLEADO <= '" & Replace(TextBox4.Text, "'", "''") & "' "

        End If
        ' When the movement type's code equals IPS, only employees with an IPS entry date are
        ' included.
        If TextBox7.Tag = IPS Then
            condicion = condicion & "AND E.FECHAINGRESOIPS IS NOT NULL"
        End If


    End Sub
    ''' <summary>
    ''' Loads the company's default currency, taking the first row returned. TextBox8.Tag must be
    ''' set first, because DecimalMoneda and MonedaCotizacion both read it. Any exception is
    ''' shown, and the previous currency stays on screen.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtPredeterminado As New DataTable
            dtPredeterminado = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            ' With no rows, the currency and quote boxes keep their previous values and only a
            ' message is shown.
            If dtPredeterminado.Rows.Count <> 0 Then
                TextBox8.Tag = dtPredeterminado.Rows(0)("CODMONEDA")
                TextBox8.Text = dtPredeterminado.Rows(0)("NUMMONEDA")
                Label19.Text = dtPredeterminado.Rows(0)("DESMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Principal.Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Principal.Mensaje(ex.Message)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Reads the selling quotes 1 and 2 for the currency in TextBox8.Tag on Fecha1's date, from the
    ''' first row. Errors are rethrown unchanged for the caller to handle, and the table is disposed
    ''' either way.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, TextBox8.Tag, Fecha1.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                TxtMoneda1.TextoSQL(CDec(dt.Rows(0)("COTIZACION1VENTA")))
                TxtMoneda2.TextoSQL(CDec(dt.Rows(0)("COTIZACION2VENTA")))
            Else
                ' A missing quote is reported but not raised, so callers continue.
                Principal.Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "")
            End If
        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' canDecimales is 0 when the currency's DECIMALES column is 0 and CANDECIMALESIMPORTE
    ''' otherwise; cmdGenerar passes it to the generator.
    ''' </summary>
    Private Sub DecimalMoneda()
        'VERIFICA QUE LA MONEDA SELECCIONADA ADMITA DECIMALES
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox8.Tag), EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub
    Private Sub Fecha1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Principal.Mensaje(Fecha3.Mensaje)
    End Sub
    ''' <summary>
    ''' Enter jumps to TextBox1, the start of the department range; '*' shows the date control's
    ''' message.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Me.TextBox1.Focus()
        End If
        If KeyAscii = 42 Then
            Principal.Mensaje(Fecha3.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Up returns to Fecha1; Down is swallowed, so the arrow chain does not continue from here to
    ''' TextBox1.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TxtMoneda3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Every key is discarded: characters outside StringCadena are dropped, and those inside also
    ''' end with KeyAscii 0, so the box accepts no typing and Enter only moves focus to the generate
    ''' button.
    ''' </summary>
    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.cmdGenerar.Focus()
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Up jumps to TextBox4 and Down is swallowed.
    ''' </summary>
    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub Label13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label13.Click

    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox3_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Resize

    End Sub
End Class
