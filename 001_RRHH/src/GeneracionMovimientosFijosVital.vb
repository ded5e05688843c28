' Runs the fixed payroll movement generation for one period and an optional employee-number range,
' using the default currency and its rates. On load the form fills default dates, reads window
' state and gradient colours from ElriVo.xml, and loads the currency code, decimal count and rates
' into shared fields. cmdGenerar_Click refreshes the rates and rewrites them as dot-decimal text.
' It then builds an SQL filter fragment and runs validaciones before calling the generator methods
' in an order that depends on the period. Arrow and Enter keys move focus through a fixed field
' order, and closing the form writes the window state and colours back to the same file.
Imports Funcion.Funcion
Imports System.Data.SqlClient
Imports Reportes.RepFunciones.Funciones

Public Class GeneracionMovimientosFijosVital
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The single generator whose methods cmdGenerar_Click calls one after another; each call
    ''' returns a message string that is shown through Principal.Mensaje.
    ''' </summary>
    Private sentGenerar As New MireVia.Generacion

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private condicion As String
    ''' <summary>
    ''' Empty until a picker reports a change, and both are set together on any change; _Closing
    ''' tests them to decide whether the colour entries are rewritten.
    ''' </summary>
    Private Color1, Color2 As String
    ''' <summary>
    ''' Decimal count for the current currency, set by DecimalMoneda and passed to every generation
    ''' call.
    ''' </summary>
    Private canDecimales As Integer
    Private codmoneda As Long
    ''' <summary>
    ''' Rates held as text: cotizacion1 and cotizacion2 come from the rate lookup and cotizacion3
    ''' from TxtMoneda5. cmdGenerar_Click rewrites all three into dot-decimal form before passing
    ''' them on.
    ''' </summary>
    Private cotizacion1, cotizacion2, cotizacion3 As String
    ''' <summary>
    ''' Reset to 0 and reloaded from TIPOMOVIMIENTOSUELDO before each of the BONIFICACION and IPS
    ''' calls.
    ''' </summary>
    Private Porcentaje As Decimal
    ''' <summary>
    ''' Refresh repaints the gradient with the new colour. The names of the last change are kept.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged

        'Force the form to redraw when a color is changed.
        Me.Refresh()

        'Get a string representing the color of the picker.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from the top-left picker colour to the
    ''' bottom-right one; ColorChanged and _Resize reach it through Refresh.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Brush
        ' Any exception while building or filling the brush is swallowed, so a failed paint leaves
        ' the background unpainted instead of raising; LinearGradientBrush rejects an empty
        ' rectangle, which a minimised form can have.
        Try
            'Get the brush...
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                TopLeftColor.Color, _
                BottomRightColor.Color, _
                System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            'Fill the client rectangle with the brush...
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch ex As Exception
        Finally
            ' brush is still Nothing when the constructor throws, so Dispose runs only for a brush
            ' that was actually created.
            If Not brush Is Nothing Then
                brush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so a resize repaints it at the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Window state and colours are stored in ElriVo.xml beside the executing assembly, as add
    ''' entries under configuration/Usuario. They are keyed by the form's Name, which the designer
    ''' sets to "GeneracionMovimientosFijos", plus the Color1 and Color2 suffixes. A missing entry
    ''' leaves the designer value.
    ''' </summary>
    Private Sub Configuraciones()

        'Change to the directory that contains the application binaries.
        'Obtengo el nombre de mi aplicación
        Dim sa As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim PathAplicacion As String = sa.Location
        Dim PathTrabajo As String = System.IO.Path.GetDirectoryName(PathAplicacion)
        ' The file and its configuration/Usuario element must exist; nothing here catches a load
        ' failure, so it leaves the Load handler.
        Dim ConfigFile As New System.IO.FileInfo(PathTrabajo & "\ElriVo.xml")
        Dim Doc As New Xml.XmlDocument
        Doc.Load(ConfigFile.FullName)

        ' Only add elements are read, and each needs key and value attributes, because
        ' GetNamedItem returns Nothing for a missing attribute and reading .Value would then
        ' throw.
        For Each nodo As Xml.XmlNode In Doc("configuration")("Usuario")
            If nodo.Name = "add" Then

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only "1" maximises; "0" or any other text gives Normal, which matches the
                    ' values _Closing writes.
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes back to the same ElriVo.xml that Configuraciones reads. Only the values of existing
    ''' add entries change; no entry is created, so a key that is absent from the file is never
    ''' saved.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Change to the directory that contains the application binaries.
        'Obtengo el nombre de mi aplicación
        Dim sa As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim PathAplicacion As String = sa.Location
        Dim PathTrabajo As String = System.IO.Path.GetDirectoryName(PathAplicacion)

        'Change to the directory that contains the application binaries.
        Dim ConfigFile As New System.IO.FileInfo(PathTrabajo & "\ElriVo.xml")
        Dim Doc As New Xml.XmlDocument
        Doc.Load(ConfigFile.FullName)

        For Each nodo As Xml.XmlNode In Doc("configuration")("Usuario")
            If nodo.Name = "add" Then

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimised window counts as not maximised and is stored as "0".
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                ' The colours are written only after a picker changed during this session. Because
                ' Color1 and Color2 are set together, both keys are updated or neither.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" AndAlso Color1 <> "" Then
                    ' The colours that the pickers show now are written.
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" AndAlso Color2 <> "" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If


            End If
        Next
        ' The whole document is rewritten on every close, even when no value changed.
        Doc.Save(ConfigFile.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress by Texto. Key 27 is Escape, and closing the form this way
    ''' also runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Restores the defaults: the current month as the period, Quincena selected, and the employee
    ''' range, names and typed rate cleared.
    ''' </summary>
    Private Sub Limpiar()

        condicion = ""
        Fecha1.ResetText()

        Fecha2.ResetText()
        ' Builds day/month/year text with an unpadded month. In February 2024 this gives
        ' "01/2/2024" and, through DaysInMonth, "29/2/2024".
        Fecha1.Text = "01/" & Now.Month.ToString & "/" & Now.Year.ToString
        Fecha2.Text = DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString
        FlatComboBox3.Items.Clear()
        FlatComboBox3.Items.Add("Quincena")
        FlatComboBox3.Items.Add("Fin de Mes")
        ' Index 0 is Quincena, so a cleared form defaults to the mid-month run and
        ' cmdGenerar_Click sets Mes to 0.
        FlatComboBox3.SelectedIndex = 0
        TextBox3.Text = ""
        TextBox4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        TxtMoneda5.Text = ""
        ' Called directly to reload the default currency and refill TxtMoneda5 with cotizacion2
        ' after it was emptied above; the handler does not use its arguments.
        Fecha2_Validated(Nothing, Nothing)
        Fecha1.Focus()

    End Sub
    Private Sub Texto()
        Label9.Text = "Desde Fecha"
        Label20.Text = "Hasta Fecha"

        Label45.Text = "Periodo"


        Label5.Text = "Desde Empleado*"
        Label7.Text = "Hasta Empleado*"

        Label2.Text = "Generación de Movimientos" & vbCrLf & "Préstamos, IPS y Bonificacion Familiar "
        Label2.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold)
        Label2.ForeColor = Color.Black
        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")


        ' Texto runs only from _Load, so the Escape handler is attached once.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: Limpiar sets the dates that the rate lookup reads and, through
    ''' Fecha2_Validated, already loads the default currency. MonedaPredeterminada then runs again
    ''' after the stored settings are applied.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        MonedaPredeterminada()
    End Sub
    ''' <summary>
    ''' Rates are refreshed before validaciones runs, so they are fetched even for a run that is
    ''' then refused; generation itself happens only when validaciones returns True.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGenerar.Click
        Dim sqlstr As String = ""

        '---- PASAMOS EL TEXTO A MONTOS -----
        MonedaCotizacion()
        ' MonedaCotizacion sets both rates to Nothing only when its lookup throws, and that case
        ' stops the run here; with no rate row they keep their earlier values.
        If cotizacion1 Is Nothing OrElse cotizacion2 Is Nothing Then Exit Sub
        ' Rates go from comma-decimal text to dot-decimal: thousands dots are dropped, then the
        ' comma becomes the point. For example "7.350,25" becomes "7350,25" and then "7350.25",
        ' and TxtMoneda5 "1.234,50" gives cotizacion3 "1234.50". The CDec results from
        ' MonedaCotizacion become text in the current culture, which this step assumes uses comma
        ' decimals.
        cotizacion1 = cotizacion1.Replace(".", "")
        cotizacion1 = cotizacion1.Replace(",", ".")
        cotizacion2 = cotizacion2.Replace(".", "")
        cotizacion2 = cotizacion2.Replace(",", ".")
        cotizacion3 = TxtMoneda5.Text
        cotizacion3 = cotizacion3.Replace(".", "")
        cotizacion3 = cotizacion3.Replace(",", ".")


        ' Builds an optional employee-number filter that starts with AND, with single quotes
        ' doubled. With "100" and "200" it reads "AND E.NUMEMPLEADO >= '100' AND E.NUMEMPLEADO <=
        ' '200' ". With one box filled only that bound is added, and with both empty sqlstr stays
        ' "" and no employee bound applies.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            sqlstr = sqlstr & "AND E.NUMEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "' AND E.NUMEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If


        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            sqlstr = sqlstr & "AND E.NUMEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            sqlstr = sqlstr & "AND E.NUMEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If
        ' Mes is 1 for Fin de Mes and 0 for Quincena. It chooses the set of calls below and is
        ' passed to ADELANTOSANTELL and OTROSCONCEPTOSFIJOS.
        Dim Mes As Integer = 1
        If FlatComboBox3.SelectedItem = "Quincena" Then
            Mes = 0
        End If

        If validaciones() Then
            ' Month-end order is ADELANTOSANTELL, DescuentosPrestamosConceptos, BONIFICACION, IPS,
            ' then OTROSCONCEPTOSFIJOS, and each result is shown before the next call starts. Only
            ' ADELANTOSANTELL and OTROSCONCEPTOSFIJOS get the extra FECHASALIDA IS NULL condition
            ' on top of sqlstr.
            If Mes = 1 Then
                Dim strPR As String
                strPR = sentGenerar.ADELANTOSANTELL(Mes, ANTICIPO, Fecha1.Text, Fecha2.Text, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, sqlstr & " AND E.FECHASALIDA IS NULL ", 0, 0, canDecimales, MDI.ProgressBar1)
                Principal.Mensaje(strPR)
                Dim strPresCon As String
                ' This call takes cotizacion3, the rate typed in TxtMoneda5, where the others take
                ' cotizacion2. It also receives the FechaCadena values rather than the controls'
                ' Text.
                strPresCon = sentGenerar.DescuentosPrestamosConceptos(Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, SucCodigo, MENSUAL, DESTAJO, JORNAL, codmoneda, cotizacion1, cotizacion3, sqlstr, 0, canDecimales, 0, MDI.ProgressBar1)
                Principal.Mensaje(strPresCon)
                ' Reset first so a previous figure cannot carry over. The percentage is read from
                ' the TIPOMOVIMIENTOSUELDO row whose CODTIPOMOV is BONIFICACIONFAMILIAR, for
                ' EmpCodigo.
                Porcentaje = 0
                Porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", BONIFICACIONFAMILIAR, EmpCodigo)
                Dim strBonificacion As String
                strBonificacion = sentGenerar.BONIFICACION(BONIFICACIONFAMILIAR, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, sqlstr, Porcentaje, 0, canDecimales, MDI.ProgressBar1)
                Principal.Mensaje(strBonificacion)
                ' Same lookup for the IPS movement type; the result goes to the IPS call together
                ' with the other movement-type codes that call takes.
                Porcentaje = 0
                Porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", IPS, EmpCodigo)
                Dim strIps As String
                strIps = sentGenerar.IPS(IPS, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, sqlstr, Porcentaje, canDecimales, HORASLABORALES, DIASLABORALES, VACACIONES, MENSUAL, DESTAJO, JORNAL, SUELDO, HORASEXTRAS30, 0, 0, Fecha1.FechaCadena, MDI.ProgressBar1)
                Principal.Mensaje(strIps)
                Dim strOtrosconceptos As String
                strOtrosconceptos = sentGenerar.OTROSCONCEPTOSFIJOS(Mes, Fecha1.Text, Fecha2.Text, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, sqlstr & " AND E.FECHASALIDA IS NULL ", 0, 0, canDecimales, MDI.ProgressBar1)
                Principal.Mensaje(strOtrosconceptos)
            Else
                ' Quincena runs only OTROSCONCEPTOSFIJOS and then ADELANTOSANTELL, the reverse of
                ' their month-end order, both with Mes 0.
                Dim strOtrosconceptos As String
                strOtrosconceptos = sentGenerar.OTROSCONCEPTOSFIJOS(Mes, Fecha1.Text, Fecha2.Text, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, sqlstr & " AND E.FECHASALIDA IS NULL ", 0, 0, canDecimales, MDI.ProgressBar1)
                Principal.Mensaje(strOtrosconceptos)
                Dim strPR As String
                strPR = sentGenerar.ADELANTOSANTELL(Mes, ANTICIPO, Fecha1.Text, Fecha2.Text, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, sqlstr & " AND E.FECHASALIDA IS NULL ", 0, 0, canDecimales, MDI.ProgressBar1)
                Principal.Mensaje(strPR)
            End If

        End If

    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter moves to Fecha2, and 42 (the asterisk) shows the control's Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)


        If KeyAscii = Keys.Enter Then
            Fecha2.Focus()
        End If

        If KeyAscii = 42 Then

            Principal.Mensaje(Fecha1.Mensaje)
        End If

    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)


        If KeyAscii = Keys.Enter Then
            FlatComboBox3.Focus()
        End If

        If KeyAscii = 42 Then

            Principal.Mensaje(Fecha2.Mensaje)
        End If

    End Sub
    ''' <summary>
    ''' Enter continues the chain Fecha1, Fecha2, period, TextBox3, TextBox4, TxtMoneda5,
    ''' cmdGenerar.
    ''' </summary>
    Private Sub Flatcombobox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = Keys.Enter Then
            TextBox3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Keys not found in StringCadena are swallowed. Because that check runs first, Enter and the
    ''' asterisk act only if they are in StringCadena too.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then
                TextBox4.Focus()
            End If

            If KeyAscii = 42 Then
                ' The asterisk opens the employee search over EMPLEADO, returning the chosen row's
                ' key and number.
                MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")

                ' A key of 0 means nothing was picked and the box is left as it was. Otherwise Tag
                ' keeps the key, Text the employee number that the SQL filter uses, and Label6 the
                ' full name.
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = MdBuscador.Campo_clave_tablas
                    TextBox3.Text = MdBuscador.Campo_numero_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
                End If

                ' Cleared so the asterisk itself is not typed into the box.
                KeyAscii = 0
            End If

        End If
        ' For a Short, Nothing equals 0, so every rejected or consumed key is marked handled here.
        If (KeyAscii = Nothing) Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same filter and search as TextBox3, for the upper bound, with the name going to Label8;
    ''' Enter moves on to TxtMoneda5.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else


            If KeyAscii = Keys.Enter Then
                TxtMoneda5.Focus()
            End If

            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")

                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = MdBuscador.Campo_clave_tablas
                    TextBox4.Text = MdBuscador.Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
                End If

                KeyAscii = 0
            End If

        End If
        If (KeyAscii = Nothing) Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Same character filter; Enter moves to cmdGenerar, ending the chain.
    ''' </summary>
    Private Sub Txtmoneda5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else

            If KeyAscii = Keys.Enter Then
                cmdGenerar.Focus()
            End If

        End If
        If (KeyAscii = Nothing) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Up and Down follow the same field order as Enter, and Up on the first field keeps focus on
    ''' Fecha1.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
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
                FlatComboBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub FlatCombobox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                FlatComboBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda5.Focus()
                e.Handled = True

        End Select
    End Sub
    Private Sub Txtmoneda5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda5.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                ' Down from the last field wraps round to Fecha1.
                Fecha1.Focus()
                e.Handled = True

        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Principal.Mensaje(Fecha1.Mensaje)


    End Sub


    ''' <summary>
    ''' A new end date reloads the default currency and puts its cotizacion2 into TxtMoneda5,
    ''' although the rate is looked up for Fecha1's date, not this one. An empty date leaves
    ''' TxtMoneda5 as it was.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Principal.Mensaje(Fecha2.Mensaje)
        If Fecha2.FechaCadena <> "" Then
            MonedaPredeterminada()
            TxtMoneda5.Text = cotizacion2
            TxtMoneda5.TextoSQL(TxtMoneda5.Text)
        End If
    End Sub


    ''' <summary>
    ''' descripcion_rango receives the box, its label and the EMPLEADO columns, and the text it
    ''' returns is shown as a message.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Principal.Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Principal.Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Errors are shown. With no default currency row, codmoneda, the decimals and the rates
    ''' keep their previous values.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim objDatos As DataSet

            Dim m_Data As New DataTable
            objDatos = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD")
            ' The result is read from the table named Table; a Nothing DataSet or a missing table
            ' throws, and the Catch reports it.
            m_Data = objDatos.Tables("Table")

            If m_Data.Rows.Count <> 0 Then

                'BUSCAMOS LA MONEDA PREDETERMINADA
                codmoneda = m_Data.Rows(0).Item("CODMONEDA")
                'BUSCAMOS LOS DECIMALES DE ESA MONEDA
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
    ''' The rate is looked up for Fecha1's date. If no row comes back, cotizacion1 and cotizacion2
    ''' keep their previous values; an error is shown and clears them.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim objDatos As DataSet

        Dim m_Data As New DataTable
        Try
            objDatos = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena)
            m_Data = objDatos.Tables("Table")

            If m_Data.Rows.Count <> 0 Then
                cotizacion1 = CDec(m_Data.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(m_Data.Rows(0).Item("COTIZACION2VENTA"))

            Else
                Principal.Mensaje("No existe una cotización cargada para la fecha " & Fecha2.Text & "")

            End If

        Catch ex As Exception
            cotizacion1 = Nothing
            cotizacion2 = Nothing
            Principal.Mensaje(ex.Message)
        Finally
            ' By this point m_Data refers to the returned table, so that table is the one
            ' disposed; if the call threw earlier, the empty table created above is disposed
            ' instead.
            m_Data.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up DECIMALES by NUMMONEDA = MONEDA1, not by codmoneda. A result of 0 sets 0 decimals
    ''' and anything else sets CANDECIMALESIMPORTE, and TxtMoneda5 takes the same count.
    ''' </summary>
    Private Sub DecimalMoneda()

        'Si no existe el moneda
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        TxtMoneda5.TxtMonedaDecimales = canDecimales

    End Sub
    ''' <summary>
    ''' Checks run in a fixed order, and the first failure shows its message, moves focus to the
    ''' field to correct and returns False. True means generation may start.
    ''' </summary>
    Public Function validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Principal.Mensaje("Debe Ingresar la Fecha de Inicio del periodo")
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Principal.Mensaje("Debe Ingresar la Fecha Fin del periodo")
            Fecha2.Focus()
            Return False
        ElseIf Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' Both dates must fall in one calendar month, with the start not after the end. For
            ' example 01/3/2024 to 31/3/2024 passes, while 25/2/2024 to 05/3/2024 fails the month
            ' test.
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Principal.Mensaje("La fecha desde debe ser Menor")
                Fecha2.Focus()
                Return False
            End If

            If Fecha2.FechaDate.Year <> Fecha1.FechaDate.Year Then
                Principal.Mensaje("Las fechas deber ser del mismo Año...")
                Fecha1.Focus()
                Return False
            End If
            If Fecha2.FechaDate.Month <> Fecha1.FechaDate.Month Then
                Principal.Mensaje("Las fechas deben ser del mismo Mes... ")
                Fecha1.Focus()
                Return False
            End If

        Else
            Principal.Mensaje("Ingrese las Fechas...")
            Fecha1.Focus()

            Return False

        End If

        ' The 15th of Fecha2's month and year is built from its date value. AndAlso skips the
        ' comparison for month-end.
        If FlatComboBox3.SelectedItem = "Quincena" AndAlso Fecha2.FechaDate > New Date(Fecha2.FechaDate.Year, Fecha2.FechaDate.Month, 15) Then
            ' No stops the run and returns focus to the period.
            If (MsgBox("Selecciono el periodo Quincena, la Fecha hasta es mayor al 15 del Mes " & vbCrLf & _
                      " ¿Esta Seguro que desea Continuar con el Proceso?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Generación Movimientos")) = MsgBoxResult.No Then
                FlatComboBox3.Focus()
                Return False

            End If
        ElseIf Not FlatComboBox3.SelectedItem = "Quincena" Then
            ' For Fin de Mes the end date must be the month's last day: 31 for months 1, 3, 5, 7,
            ' 8, 10 and 12, 30 for 4, 6, 9 and 11, and 29 or 28 for February depending on leap
            ' year. So 28/2/2024 fails and 29/2/2024 passes; Fecha1 is not required to be the 1st.
            Select Case Fecha2.FechaDate.Month
                Case 1, 3, 5, 7, 8, 10, 12
                    If Fecha2.FechaDate.Day <> 31 Then
                        Principal.Mensaje("La fecha Hasta debe terminar el 31 del Mes ingresado")
                        Fecha2.Focus()
                        Return False
                    End If
                Case 4, 6, 9, 11
                    If Fecha2.FechaDate.Day <> 30 Then
                        Principal.Mensaje("La fecha Hasta debe terminar el 30 del Mes ingresado")
                        Fecha2.Focus()
                        Return False
                    End If
                Case 2
                    If Date.IsLeapYear(Fecha2.FechaDate.Year) = True Then
                        If Fecha2.FechaDate.Day <> 29 Then
                            Principal.Mensaje("La fecha Hasta debe terminar el 29 del Mes ingresado")
                            Fecha2.Focus()
                            Return False
                        End If
                    Else
                        If Fecha2.FechaDate.Day <> 28 Then
                            Principal.Mensaje("La fecha Hasta debe terminar el 28 del Mes ingresado")
                            Fecha2.Focus()
                            Return False
                        End If
                    End If
            End Select

        End If


        ' The typed rate is required for both periods, even Quincena, where cotizacion3 is not
        ' passed to any call.
        If (TxtMoneda5.Text = "") Then
            Principal.Mensaje("Indique la Cotizacion del Día, para los préstamos en Dolares..")
            TxtMoneda5.Focus()
            Return False
        End If
        Return True
    End Function


End Class
