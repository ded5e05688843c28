Imports System.Data.SqlClient
Imports System.data
Imports System.drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports vb = Microsoft.VisualBasic
Imports WINDOWSUI = vbWindowsUI
Imports VB2005 = Microsoft.VisualBasic
Imports WinPopup
Imports System.IO
Imports System.Xml


Public Class GeneracionMovimientosFijos

        'Variables Globales
    Dim sentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' Unused by the generation: cmdGenerar_Click declares its own local of the same name, which
    ''' shadows this field. Limpiar is the only code here that touches this field, and it only
    ''' resets it to an empty string.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Holds the name of the top-left gradient color, refreshed each time either color picker
    ''' changes.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    Dim canDecimales As Integer
    ''' <summary>
    ''' Key of the default currency, loaded by MonedaPredeterminada. MonedaCotizacion needs it to
    ''' look up the exchange rates, so MonedaPredeterminada must run first.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Exchange rates are kept as text because they are spliced into the generation calls after
    ''' their separators are rewritten. The first two come from the rate table, and the third is
    ''' whatever the user types into TxtMoneda5.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    Dim cotizacion3 As String
    ''' <summary>
    ''' Percentage read from TIPOMOVIMIENTOSUELDO for the movement type being generated. It is reset
    ''' before each read so that an IPS value is never carried over into the family bonus.
    ''' </summary>
    Dim Porcentaje As Decimal

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Shared handler for both color pickers. The form repaints so the new gradient shows at once,
    ''' and both names are saved in fields.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString

    End Sub
    ''' <summary>
    ''' Paints the client area as a diagonal gradient running from TopLeftColor to BottomRightColor.
    ''' The brush is disposed in Finally whether or not filling succeeds.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Brush
        Try
            brush = New LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch

        Finally
            If Not brush Is Nothing Then
                brush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A resize stretches the gradient's rectangle, so the whole form is repainted rather than only
    ''' the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub


#Region "Configuraciones"

    ''' <summary>
    ''' Restores per-form settings from the XML file beside the executing assembly. Only "add" nodes
    ''' under configuration/Usuario are read. A key equal to the form's Name sets the window state,
    ''' where "1" means maximized and anything else means normal. The keys Name+"Color1" and
    ''' Name+"Color2" set the two gradient colors.
    ''' </summary>
    Private Sub Configuraciones()

        Dim archivo As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim rutaCompleta As String = archivo.Location
        Dim path As String = IO.Path.GetDirectoryName(rutaCompleta)
        Dim informacionArchivo As FileInfo = New FileInfo(path + "\ElriVo.xml")
        Dim documento As XmlDocument = New XmlDocument
        ' With no resolver, loading the document does not fetch external DTDs or entities.
        documento.XmlResolver = Nothing
        documento.Load(informacionArchivo.FullName)


        Dim nodoSecundario As XmlNode
        For Each nodoSecundario In documento("configuration")("Usuario")

            If nodoSecundario.Name = "add" Then

                ' Each node can match only one of the three keys, so the checks are independent
                ' Ifs rather than an If/ElseIf chain.
                If nodoSecundario.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then

                    If nodoSecundario.Attributes.GetNamedItem("value").Value = "1" Then

                        Me.WindowState = FormWindowState.Maximized

                    Else

                        Me.WindowState = FormWindowState.Normal

                    End If

                End If
                If nodoSecundario.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then

                    Me.TopLeftColor.Color = ColorDesdeNombre(nodoSecundario.Attributes.GetNamedItem("value").Value.ToString)

                End If
                If nodoSecundario.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then

                    Me.BottomRightColor.Color = ColorDesdeNombre(nodoSecundario.Attributes.GetNamedItem("value").Value.ToString)

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Mirror image of Configuraciones. It writes the current window state ("1" for maximized, "0"
    ''' otherwise) and both color names back into the existing "add" nodes, then saves the file.
    ''' Keys that are missing from the file are not created, so their settings are never persisted.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim archivo As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim rutaCompleta As String = archivo.Location
        Dim path As String = IO.Path.GetDirectoryName(rutaCompleta)
        Dim informacionArchivo As FileInfo = New FileInfo(path + "\ElriVo.xml")
        Dim documento As XmlDocument = New XmlDocument
        documento.XmlResolver = Nothing
        documento.Load(informacionArchivo.FullName)

        Dim nodoSecundario As XmlNode
        For Each nodoSecundario In documento("configuration")("Usuario")

            If nodoSecundario.Name = "add" Then
                If nodoSecundario.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then

                    If Me.WindowState = FormWindowState.Maximized Then
                        nodoSecundario.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodoSecundario.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If nodoSecundario.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    nodoSecundario.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodoSecundario.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodoSecundario.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If

        Next
        documento.Save(informacionArchivo.FullName)

    End Sub

#End Region

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. The Escape character's code equals Keys.Escape
    ''' (27), so that key closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KS As Short
        KS = Asc(e.KeyChar)
        If KS = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets the criteria to the current calendar month, Quincena period and an empty employee
    ''' range. For example, for any day in February of a leap year, Fecha1 becomes 01/2/year and
    ''' Fecha2 becomes 29/2/year. The date strings are built day-first before CDate parses them.
    ''' </summary>
    Private Sub Limpiar()

        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Fecha2.Text = CDate(Date.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString()).ToShortDateString
        Me.FlatComboBox3.Items.Clear()
        Me.FlatComboBox3.Items.Add("Quincena")
        Me.FlatComboBox3.Items.Add("Fin de Mes")
        Me.FlatComboBox3.SelectedIndex = 0

        Me.TextBox3.Text = ""
        Me.TextBox4.Text = ""
        Me.Label6.Text = ""
        Me.Label8.Text = ""
        Me.TxtMoneda5.Text = ""

        ' Runs the Fecha2 validation by hand so the default currency and its rate are reloaded and
        ' TxtMoneda5 is prefilled for the new period.
        Fecha2_Validated(Nothing, Nothing)

        Me.Fecha1.Focus()

    End Sub

    Private Sub Texto()
        Me.Label9.Text = "Desde Fecha"
        Me.Label20.Text = "Hasta Fecha"
        Me.Label45.Text = "Periodo"

        Me.Label5.Text = "Desde Empleado*"
        Me.Label7.Text = "Hasta Empleado*"

        Me.Label2.Text = "Generación de Movimientos" & vbCrLf & "Préstamos, IPS y Bonificacion Familiar "
        Me.Label2.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold)
        Me.Label2.ForeColor = Color.Black

        Me.cmdGenerar.Text = "&Generar"
        Me.cmdLimpiar.Text = "&Limpiar"

        Me.Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Me.Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")

        ' Because this handler is added at run time rather than through Handles, each call to
        ' Texto attaches one more copy.
        AddHandler KeyPress, AddressOf Salir


    End Sub

    ''' <summary>
    ''' Order matters here. Limpiar sets the dates before MonedaPredeterminada looks up the rate,
    ''' and that lookup depends on Fecha1. Configurations are applied after the captions are set.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AsignarEventos(CType(Me, Form))
        Limpiar()
        Texto()
        Configuraciones()
        MonedaPredeterminada()

    End Sub


    ''' <summary>
    ''' Generates the period's fixed payroll movements. With "Fin de Mes" it runs four steps in
    ''' order: advance, IPS, family bonus, then loan and concept deductions. With "Quincena" it runs
    ''' only the advance. Each movement type is first checked for an existing run in the same date
    ''' range and scope.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click

        Dim fecha As String = ""
        Dim condicion As String = ""

        ' Rates are re-read for the current Fecha1. If either rate is missing, the generation
        ' stops silently, because MonedaCotizacion has already shown its message.
        MonedaCotizacion()
        If cotizacion1 Is Nothing OrElse cotizacion2 Is Nothing Then Exit Sub

        ' Turns day-first formatted numbers into the invariant form by removing the thousands dots
        ' and then turning the decimal comma into a point. For example, "7.350,50" becomes
        ' "7350.50". The order matters: swapping the two steps would delete the decimal point.
        cotizacion1 = cotizacion1.Replace(".", "")
        cotizacion1 = cotizacion1.Replace(",", ".")

        cotizacion2 = cotizacion2.Replace(".", "")
        cotizacion2 = cotizacion2.Replace(",", ".")

        cotizacion3 = TxtMoneda5.Text
        cotizacion3 = cotizacion3.Replace(".", "")
        cotizacion3 = cotizacion3.Replace(",", ".")

        ' Builds the employee-number filter from whichever range ends were given. Both ends give a
        ' closed range, one end gives an open range, and neither gives no filter. Single quotes
        ' are doubled so names with apostrophes stay inside the SQL literal.
        If Me.TextBox3.Text.Length <> 0 And Me.TextBox4.Text.Length <> 0 Then condicion &= "AND E.NUMEMPLEADO >= '" & Me.TextBox3.Text.Replace("'", "''") & "' AND E.NUMEMPLEADO <= '" & Me.TextBox4.Text.Replace("'", "''") & "' "

        If Me.TextBox3.Text.Length <> 0 And Me.TextBox4.Text.Length = 0 Then condicion &= "AND E.NUMEMPLEADO >= '" & Me.TextBox3.Text.Replace("'", "''") & "'"

        If Me.TextBox3.Text.Length = 0 And Me.TextBox4.Text.Length <> 0 Then condicion &= "AND E.NUMEMPLEADO <= '" & Me.TextBox4.Text.Replace("'", "''") & "' "

        Dim todos As Integer

        todos = 1
        If Me.FlatComboBox3.SelectedItem = "Quincena" Then
            todos = 0
        End If

        Dim proceso As Long

        If Me.TextBox3.Text <> "" Or Me.TextBox4.Text <> "" Then
            proceso = 0
        Else
            proceso = 1
        End If

        Dim anticipoGenerado As Object
        Dim ipsGenerado As Object
        Dim bonificacion As Object

        If validaciones() = True Then

            If todos = 1 Then

                ' Yields 1 if any advance movement detail exists in the date range for the same
                ' scope and employee filter, otherwise 0. Because of the inner joins, only
                ' movements whose employee has both a department and a division count.
                anticipoGenerado = funcion.ExecuteScalar(" SELECT ISNULL((select MAX(1)  from MOVISUELDO m  " & Chr(13) & _
                                                   " inner join TIPOMOVIMIENTOSUELDO t on m.CODTIPOMOV=t.CODTIPOMOV  " & Chr(13) & _
                                                   " inner join MOVISUELDODETALLE md on m.CODMOVI=md.CODMOVI  " & Chr(13) & _
                                                   " inner join EMPLEADO e on md.CODEMPLEADO=e.CODEMPLEADO  " & Chr(13) & _
                                                   " inner join DEPARTAMENTOEMPRESA d on e.CODDEPARTAMENTO=d.CODDEPARTAMENTO " & Chr(13) & _
                                                   " inner join DIVISIONEMPRESA DI on e.CODDIVISION=DI.CODDIVISION  " & Chr(13) & _
                                                   " where FECHAMOVI between '" & Me.Fecha1.Text & "'  AND '" & Me.Fecha2.Text & "' and t.CODTIPOMOV= " & ANTICIPO & " AND TODOS= " & proceso & " " & condicion & "),0)")


                ' An existing advance aborts the whole generation, not just this step, so IPS,
                ' bonus and deductions are skipped too.
                If anticipoGenerado > 0 Then
                    MsgBox("EL ADELANTO YA FUE GENERADO EN EL PERIODO " & Me.Fecha1.Text & " HASTA  " & Me.Fecha2.Text & "  ", MsgBoxStyle.Information, "Recursos Humanos")
                    Me.Fecha1.Focus()
                    Exit Sub
                Else

                    ' Only employees with no exit date (FECHASALIDA is null) receive the advance.
                    ' The returned text is shown to the user.
                    Dim reAnticipo As String = sentGenerar.ADELANTOSANTELL(todos, ANTICIPO, Me.Fecha1.Text, Me.Fecha2.Text, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, condicion & " AND E.FECHASALIDA IS NULL ", 0, 0, canDecimales, MDI.ProgressBar1, proceso)
                    Mensaje(reAnticipo, Nothing)
                End If

                ipsGenerado = funcion.ExecuteScalar(" SELECT ISNULL((select MAX(1)  from MOVISUELDO m  " & Chr(13) & _
                                                   " inner join TIPOMOVIMIENTOSUELDO t on m.CODTIPOMOV=t.CODTIPOMOV  " & Chr(13) & _
                                                   " inner join MOVISUELDODETALLE md on m.CODMOVI=md.CODMOVI  " & Chr(13) & _
                                                   " inner join EMPLEADO e on md.CODEMPLEADO=e.CODEMPLEADO  " & Chr(13) & _
                                                   " inner join DEPARTAMENTOEMPRESA d on e.CODDEPARTAMENTO=d.CODDEPARTAMENTO " & Chr(13) & _
                                                   " inner join DIVISIONEMPRESA DI on e.CODDIVISION=DI.CODDIVISION  " & Chr(13) & _
                                                   " where FECHAMOVI between '" & Me.Fecha1.Text & "'  AND '" & Me.Fecha2.Text & "' and t.CODTIPOMOV= " & IPS & " AND TODOS= " & proceso & " " & condicion & "),0)")


                ' An existing IPS run only shows a notice, and processing continues with the bonus
                ' and deductions.
                If ipsGenerado > 0 Then
                    MsgBox("EL IPS YA FUE GENERADO EN EL PEDRIODO " & Me.Fecha1.Text & " HASTA  " & Me.Fecha2.Text & "  ", MsgBoxStyle.Information, "Recursos Humanos")

                Else
                    Porcentaje = 0
                    Porcentaje = funcion.Descripcion_Tabla("'), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", IPS, EmpCodigo)
                    ' Receives the percentage, rounding decimals and the salary-type constants,
                    ' with both period bounds given in the Fecha controls' string form.
                    Mensaje(sentGenerar.IPS(IPS, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, condicion, Porcentaje, canDecimales, HORASLABORALES, DIASLABORALES, VACACIONES, MENSUAL, DESTAJO, JORNAL, SUELDO, HORASEXTRAS30, 0, 0, Me.Fecha1.FechaCadena, MDI.ProgressBar1), Nothing)
                End If

                bonificacion = funcion.ExecuteScalar(" SELECT ISNULL((select MAX(1)  from MOVISUELDO m  " & Chr(13) & _
                                                  " inner join TIPOMOVIMIENTOSUELDO t on m.CODTIPOMOV=t.CODTIPOMOV  " & Chr(13) & _
                                                  " inner join MOVISUELDODETALLE md on m.CODMOVI=md.CODMOVI  " & Chr(13) & _
                                                  " inner join EMPLEADO e on md.CODEMPLEADO=e.CODEMPLEADO  " & Chr(13) & _
                                                  " inner join DEPARTAMENTOEMPRESA d on e.CODDEPARTAMENTO=d.CODDEPARTAMENTO " & Chr(13) & _
                                                  " inner join DIVISIONEMPRESA DI on e.CODDIVISION=DI.CODDIVISION  " & Chr(13) & _
                                                  " where FECHAMOVI between '" & Me.Fecha1.Text & "'  AND '" & Me.Fecha2.Text & "' and t.CODTIPOMOV= " & BONIFICACIONFAMILIAR & " AND TODOS= " & proceso & " " & condicion & "),0)")


                ' Same duplicate rule as IPS: a bonus already generated is reported and skipped,
                ' and the next step still runs.
                If bonificacion > 0 Then
                    MsgBox("LA BONIFICACION YA FUE GENERADO EN EL PEDRIODO " & Me.Fecha1.Text & " HASTA  " & Me.Fecha2.Text & "  ", MsgBoxStyle.Information, "Recursos Humanos")
                Else
                    Porcentaje = 0
                    Porcentaje = funcion.Descripcion_Tabla("'), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", BONIFICACIONFAMILIAR, EmpCodigo)
                    Mensaje(sentGenerar.BONIFICACION(BONIFICACIONFAMILIAR, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, condicion, Porcentaje, 0, canDecimales, MDI.ProgressBar1), Nothing)
                End If

                ' Always runs in the month-end branch, even when the IPS or bonus was already
                ' generated, so this step has no duplicate check of its own here. It receives the
                ' typed rate cotizacion3 instead of the table's second rate.
                Mensaje(sentGenerar.DescuentosPrestamosConceptos(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, SucCodigo, MENSUAL, DESTAJO, JORNAL, codmoneda, cotizacion1, cotizacion3, condicion, 0, canDecimales, 0, MDI.ProgressBar1), Nothing)

            Else

                ' For "Quincena" only the advance is considered, using the same duplicate check
                ' and generation as the month-end branch.
                anticipoGenerado = funcion.ExecuteScalar("SELECT ISNULL((select MAX(1)  from MOVISUELDO m  " & Chr(13) & _
                                                 " inner join TIPOMOVIMIENTOSUELDO t on m.CODTIPOMOV=t.CODTIPOMOV  " & Chr(13) & _
                                                 " inner join MOVISUELDODETALLE md on m.CODMOVI=md.CODMOVI  " & Chr(13) & _
                                                 " inner join EMPLEADO e on md.CODEMPLEADO=e.CODEMPLEADO  " & Chr(13) & _
                                                 " inner join DEPARTAMENTOEMPRESA d on e.CODDEPARTAMENTO=d.CODDEPARTAMENTO " & Chr(13) & _
                                                 " inner join DIVISIONEMPRESA DI on e.CODDIVISION=DI.CODDIVISION  " & Chr(13) & _
                                                 " where FECHAMOVI between '" & Me.Fecha1.Text & "'  AND '" & Me.Fecha2.Text & "' and t.CODTIPOMOV= " & ANTICIPO & " AND TODOS= " & proceso & " " & condicion & "),0)")

                If anticipoGenerado > 0 Then
                    MsgBox("EL ADELANTO YA FUE GENERADO EN EL PERIODO " & Me.Fecha1.Text & " HASTA  " & Me.Fecha2.Text & "  ", MsgBoxStyle.Information, "Recursos Humanos")
                    Me.Fecha1.Focus()
                    Exit Sub
                Else
                    Dim reAnticipo As String = sentGenerar.ADELANTOSANTELL(todos, ANTICIPO, Me.Fecha1.Text, Me.Fecha2.Text, UsuCodigo, EmpCodigo, codmoneda, cotizacion1, cotizacion2, condicion & " AND E.FECHASALIDA IS NULL ", 0, 0, canDecimales, MDI.ProgressBar1, proceso)
                    Mensaje(reAnticipo, Nothing)
                End If

            End If


        End If

    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click

        Limpiar()

    End Sub

    ''' <summary>
    ''' Enter moves on to the next field. The asterisk (code 42) shows the date control's own
    ''' message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress

        Dim KS As Short
        KS = Asc(e.KeyChar)
        If KS = Keys.Enter Then Me.Fecha2.Focus()
        If KS = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If

    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KS As Short
        KS = Asc(e.KeyChar)
        If KS = Keys.Enter Then Me.FlatComboBox3.Focus()
        If KS = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If

    End Sub

    Private Sub Flatcombobox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox3.KeyPress

        Dim KS As Short
        KS = Asc(e.KeyChar)
        If KS = Keys.Enter Then Me.TextBox3.Focus()

    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KS As Short

        KS = Asc(e.KeyChar)
        ' Keys not found in StringCadena are swallowed by setting KS to 0, which marks the event
        ' handled further down. Enter and the asterisk must therefore appear in StringCadena to
        ' reach their checks.
        If InStr(StringCadena, Chr(KS)) = 0 Then
            KS = 0
        Else

            If KS = Keys.Enter Then Me.TextBox4.Focus()

            If KS = 42 Then

                ' The asterisk opens the employee search. A non-zero Campo_clave_tablas after the
                ' call means a row was picked: its key goes to Tag, its employee number to the
                ' text, and the full name to the label. The asterisk itself is never typed into
                ' the box.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas

                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)

                End If
                KS = 0

            End If

        End If
        If KS = 0 Then e.Handled = True

    End Sub

    ''' <summary>
    ''' Same behaviour as TextBox3_KeyPress, for the upper bound of the employee range, with Enter
    ''' moving to the rate box.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KS As Short

        KS = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KS)) = 0 Then
            KS = 0
        Else

            If KS = Keys.Enter Then Me.TxtMoneda5.Focus()

            If KS = 42 Then

                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas

                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)

                End If
                KS = 0

            End If

        End If
        If KS = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Filters the rate box through StringCadena as well. Enter jumps to the Generate button.
    ''' </summary>
    Private Sub Txtmoneda5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda5.KeyPress
        Dim KS As Short

        KS = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KS)) = 0 Then
            KS = 0
        Else

            If KS = Keys.Enter Then Me.cmdGenerar.Focus()

        End If
        If KS = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up and Down arrows move through the fields in a ring: Fecha1, Fecha2, the period combo,
    ''' TextBox3, TextBox4, TxtMoneda5, and back to Fecha1. Up on Fecha1 stays in place.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha2.Focus()
                e.Handled = True

        End Select

    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown

        Select Case e.KeyCode

            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.FlatComboBox3.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub FlatCombobox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox3.KeyDown

        Select Case e.KeyCode

            Case Keys.Up
                Me.Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox3.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown

        Select Case e.KeyCode

            Case Keys.Up
                Me.FlatComboBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown

        Select Case e.KeyCode

            Case Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TxtMoneda5.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub Txtmoneda5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda5.KeyDown

        Select Case e.KeyCode

            Case Keys.Up
                Me.TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select

    End Sub


    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Me.Fecha1.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' A valid end date reloads the default currency and rates, then shows the second rate in
    ''' TxtMoneda5 as a suggested value the user may overwrite. Limpiar also calls this with Nothing
    ''' arguments, which is harmless since neither argument is used.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Me.Fecha2.Mensaje, Nothing)

        If Me.Fecha2.FechaCadena <> "" Then
            MonedaPredeterminada()
            Me.TxtMoneda5.Text = cotizacion2
            Me.TxtMoneda5.TextoSQL(Me.TxtMoneda5.Text)
        End If

    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' descripcion_rango receives the box and its label, which pairs the typed employee number
        ' with the employee's name.
        Mensaje(funcion.descripcion_rango(Me.TextBox3, Me.Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox4, Me.Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
    End Sub


    ''' <summary>
    ''' Picks the default currency for the company (funcion.Predeterminado receives PRIORIDAD as its
    ''' last argument), then loads its decimal count and its rates. If there is no default,
    ''' codmoneda keeps its previous value and no rates are loaded here.
    ''' </summary>
    Private Sub MonedaPredeterminada()

        Try


            Dim rsEmpresas As New DataTable
            rsEmpresas = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")

            If rsEmpresas.Rows.Count <> 0 Then

                codmoneda = rsEmpresas.Rows(0).Item("CODMONEDA")

                DecimalMoneda()
                MonedaCotizacion()

            Else
                Mensaje("No existe una moneda predeterminada", Nothing)
                Exit Sub

            End If

        Catch Ex As Exception
            Mensaje(Ex.Message, Nothing)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' The rates are cleared first so that a failed or empty lookup leaves them as Nothing, which
    ''' cmdGenerar_Click treats as "stop". The lookup is keyed by company, currency and Fecha1.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim rsEmpresas As New DataTable
        cotizacion1 = Nothing
        cotizacion2 = Nothing

        Try

            rsEmpresas = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Me.Fecha1.FechaCadena).Tables("Table")

            If rsEmpresas.Rows.Count <> 0 Then

                ' CDec is applied before the values are stored as text, so the stored strings
                ' follow the current culture's number format. This is the format that
                ' cmdGenerar_Click rewrites later.
                cotizacion1 = CDec(rsEmpresas.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(rsEmpresas.Rows(0).Item("COTIZACION2VENTA"))

            Else
                Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha2.Text, Nothing)
                Exit Sub

            End If

        Catch Ex As Exception
            Mensaje(Ex.Message, Nothing)

        Finally
            rsEmpresas.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Rounding comes from the DECIMALES of the currency MONEDA1: 0 gives whole amounts, anything
    ''' else uses CANDECIMALESIMPORTE. The same count is applied to the rate box.
    ''' </summary>
    Private Sub DecimalMoneda()

        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            Me.canDecimales = 0
        Else
            Me.canDecimales = CANDECIMALESIMPORTE

        End If

        Me.TxtMoneda5.TxtMonedaDecimales = canDecimales

    End Sub

    ''' <summary>
    ''' Returns True only when every check passes. On failure it shows the reason and moves focus to
    ''' the field to correct. The dates must be present, ordered and in the same month of the same
    ''' year, the period must match the end date, and a rate must be typed.
    ''' </summary>
    Function validaciones() As Boolean
        'La fecha desde los pagos debe ser menor a la fecha hasta, debe ser del mismo mes.
        If Me.Fecha1.FechaCadena = "" Then
            Mensaje("Debe Ingresar la Fecha de Inicio del periodo", Nothing)
            Me.Fecha1.Focus()
            Return False
        End If

        If Me.Fecha2.FechaCadena = "" Then
            Mensaje("Debe Ingresar la Fecha Fin del periodo", Nothing)
            Me.Fecha2.Focus()
            Return False
        End If

        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena <> "" Then

            If Me.Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha desde debe ser Menor", Nothing)
                Me.Fecha2.Focus()
                Return False
            End If

            If Not Me.Fecha2.FechaDate.Year = Fecha1.FechaDate.Year Then
                Mensaje("Las fechas deber ser del mismo Año...", Nothing)
                Me.Fecha1.Focus()
                Return False
            End If

            If Not Me.Fecha2.FechaDate.Month = Fecha1.FechaDate.Month Then
                Mensaje("Las fechas deben ser del mismo Mes... ", Nothing)
                Me.Fecha1.Focus()
                Return False
            End If

        Else

            Mensaje("Ingrese las Fechas...", Nothing)
            Me.Fecha1.Focus()
            Return False

        End If

        ' For "Quincena", an end date after the 15th is allowed only once the user confirms it.
        ' The 15th is built by putting "15" in front of characters 2 to 9 of the end date's text.
        If Me.FlatComboBox3.SelectedItem = "Quincena" And (Me.Fecha2.FechaDate > CDate("15" & Me.Fecha2.Text.Substring(2, 8))) Then
            If MsgBox("Selecciono el periodo Quincena, la Fecha hasta es mayor al 15 del Mes " & vbCrLf & _
                      " ¿Esta Seguro que desea Continuar con el Proceso?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Generación Movimientos") = MsgBoxResult.No Then
                Me.FlatComboBox3.Focus()
                Return False
            End If
        Else
            ' For "Fin de Mes", the end date must be the month's last day. For example, February
            ' 2024 requires the 29th and February 2023 the 28th.
            If Not Me.FlatComboBox3.SelectedItem = "Quincena" Then
                Select Case Me.Fecha2.FechaDate.Month

                    Case 1, 3, 5, 7, 8, 10, 12
                        If Not Me.Fecha2.FechaDate.Day = 31 Then
                            Mensaje("La fecha Hasta debe terminar el 31 del Mes ingresado", Nothing)
                            Me.Fecha2.Focus()
                            Return False
                        End If
                    Case 4, 6, 9, 11
                        If Not Me.Fecha2.FechaDate.Day = 30 Then
                            Mensaje("La fecha Hasta debe terminar el 30 del Mes ingresado", Nothing)
                            Me.Fecha2.Focus()
                            Return False
                        End If
                    Case 2
                        If Date.IsLeapYear(Me.Fecha2.FechaDate.Year) Then
                            If Not Me.Fecha2.FechaDate.Day = 29 Then
                                Mensaje("La fecha Hasta debe terminar el 29 del Mes ingresado", Nothing)
                                Me.Fecha2.Focus()
                                Return False
                            End If
                        Else
                            If Not Me.Fecha2.FechaDate.Day = 28 Then
                                Mensaje("La fecha Hasta debe terminar el 28 del Mes ingresado", Nothing)
                                Me.Fecha2.Focus()
                                Return False
                            End If
                        End If

                End Select

            End If

        End If

        ' Only emptiness is checked. The typed value then becomes cotizacion3 and is passed to the
        ' deductions step.
        If Me.TxtMoneda5.Text = "" Then
            Mensaje("Indique la Cotizacion del Día, para los préstamos en Dolares..", Nothing)
            Me.TxtMoneda5.Focus()
            Return False
        Else

            Return True
        End If
    End Function

End Class
