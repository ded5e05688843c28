Imports System.Xml

''' <summary>
''' Form that runs or reverts the month-end closing for a range of branches. The dates must cover
''' exactly one calendar month, the branch range is turned into SQL filter fragments, and
''' sentgenerar does the work while reporting on the main window's progress bar. _Closing writes the
''' window state and gradient colours to ElriVo.xml, and Configuraciones reads the same keys back.
''' </summary>
Public Class copiaGeneracionProcesoCierre

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub
    ''' <summary>
    ''' One Generacion instance serves both the process button and the revert button.
    ''' </summary>
    Dim sentgenerar As MireVia.Generacion = New MireVia.Generacion

#Region " COLOR "
    ''' <summary>
    ''' Hold the Color.Name of the two colour pickers as of their last change.
    ''' </summary>
    Dim color1, color2 As String
    ''' <summary>
    ''' Refresh forces a repaint, so OnPaintBackground redraws the gradient from the pickers'
    ''' current colours; it reads the pickers directly, not color1/color2.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        'CODIGO DE EVENTO NECESARIO PARA EL COLORPICKER
        Me.Refresh()
        Me.color1 = Me.TopLeftColor.Color.Name.ToString
        Me.color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background painting (the base method is not called) with a diagonal
    ''' gradient from the TopLeftColor picker to the BottomRightColor picker over the whole client
    ''' area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        'CODIGO DE EVENTO NECASEARIO PARA CAMBIAR EL COLOR DEL FONDO
        Dim brush As Brush
        Try
            ' A zero-sized client rectangle, as when the form is minimized, makes
            ' LinearGradientBrush throw; the empty Catch swallows that, brush stays Nothing, and
            ' Finally only disposes a brush that was created.
            brush = New Drawing2D.LinearGradientBrush( _
            Me.ClientRectangle, TopLeftColor.Color, _
            BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is built from ClientRectangle, so it has to be repainted whenever the size
    ''' changes or the old stretch would remain.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'EVENTO NECESARIO PARA QUE SE ACTUALICE EL COLOR DEL FONDO CUANDO CAMBIE EL TAMAÑO DEL FORMULARIO
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the executable's folder and scans the add elements under
    ''' configuration/Usuario. For a form named X, key X sets the window state ("1" maximized, any
    ''' other value normal), and keys X &amp; "Color1" and X &amp; "Color2" set the two pickers
    ''' through ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()
        'PERMITE VOLVER AL SITIO DONDE QUEDO EL FORMULARIO LA ULTIMA VEZ QUE SE ACHICO X.4
        Dim aplic1 As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim ubicacion As String = aplic1.Location
        Dim dir As String
        dir = IO.Path.GetDirectoryName(ubicacion)
        Dim appFile As New System.IO.FileInfo(dir + "\ElriVo.xml")
        Dim d As New XmlDocument
        d.Load(appFile.FullName)
        ' If the file, the configuration element or the Usuario element is missing, the exception
        ' is not caught here and reaches the caller.
        Dim nod As XmlNodeList = d("configuration")("Usuario").ChildNodes
        Dim NODO As XmlNode
        For Each NODO In nod
            If NODO.Name = "add" Then
                ' Every add element is expected to carry key and value attributes, because
                ' GetNamedItem is dereferenced without a check.
                If NODO.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If NODO.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If NODO.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(NODO.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If NODO.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(NODO.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Mirror of Configuraciones. Only add elements that already exist with the matching keys are
    ''' updated, and missing keys are never created. The value is written as "1" or "0" for the
    ''' window state and as Color.Name for the colours, for example "Red" for a named colour or an
    ''' ARGB hex string such as "ff336699" otherwise.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'PERMITE VOLVER AL SITIO DONDE QUEDO EL FORMULARIO LA ULTIMA VEZ QUE SE ACHICO X.4
        Dim aplic1 As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim ubicacion As String = aplic1.Location
        Dim dir As String
        dir = IO.Path.GetDirectoryName(ubicacion)
        Dim appFile As New System.IO.FileInfo(dir + "\ElriVo.xml")
        Dim d As New XmlDocument
        d.Load(appFile.FullName)
        Dim nod As XmlNodeList = d("configuration")("Usuario").ChildNodes
        Dim NODO As XmlNode
        For Each NODO In nod
            If NODO.Name = "add" Then
                If NODO.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        NODO.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        NODO.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If NODO.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    NODO.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If NODO.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    NODO.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is saved back even when no key matched, so the file must be writable
        ' when the form closes.
        d.Save(appFile.FullName)
    End Sub

    ''' <summary>
    ''' Attached with AddHandler in texto rather than Handles. The Escape character's code 27 equals
    ''' the Keys.Escape value, so the comparison works on the KeyChar code.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' limpiar empties the fields before texto sets captions and tooltips; focus then starts on the
    ''' first date.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call limpiar()
        Call texto()
        Fecha1.Focus()
    End Sub
    'LIMPIAR FORMULARIO
    Private Sub limpiar()
        ' Resets both dates, both branch numbers and their description labels, so the next run
        ' starts from an empty range.
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        Label8.Text = ""
        Label7.Text = ""
        Fecha1.Focus()
    End Sub
    ''' <summary>
    ''' Captions, fonts and tooltips are set in code. texto also registers Salir on KeyPress, so
    ''' calling it more than once would attach the handler again.
    ''' </summary>
    Private Sub texto()
        'LABEL QUE NOS DEN CARGADOS YA 
        Label2.Text = "Proceso - Cierre de Liquidación" & vbCrLf & _
                      "Recuerde que una vez realizado este proceso ya no es posible " & vbCrLf & _
                      "modificar los movimientos afectados"

        Label4.Text = "Fecha de Inicio"
        Label3.Text = "Fecha Fin"
        Label6.Text = "Desde Sucursal*"
        Label5.Text = "Hasta Sucursal*"

        Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        Label2.ForeColor = System.Drawing.Color.White

        Tool.SetToolTip(cmdprocesar, "Procesa los Recibos en Cta.Cte, hasta la fecha indicada")
        Tool.SetToolTip(cmdrevertir, "Revierte el ultimo cierre")
        Tool.SetToolTip(Label4, "La Fecha apartir de la cual se tomara en cuenta para el cierre")
        Tool.SetToolTip(Label3, "La Fecha hasta la cual se tendra en cuenta para el cierre")
        AddHandler Me.KeyPress, AddressOf Salir

    End Sub
    ''' <summary>
    ''' Selects the company's default currency and fills codmoneda, canDecimales and the two rates.
    ''' monedaOk is cleared first, so any failure leaves it False, and cmdprocesar stops on that
    ''' flag.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        monedaOk = False
        Try
            Dim TablaM As New DataTable                           'TABLA    ' CAMPOS A CARGAR   ' DESCRIPCION     'WHERE'  'CONDICION' ORDER
            ' Only the first row is used, so the PRIORIDAD ordering decides which currency counts
            ' as the default.
            TablaM = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If TablaM.Rows.Count <> 0 Then
                'SI EL DATATABLE TIENE FILAS ENTONCES SELECCIONA
                codmoneda = TablaM.Rows(0)("CODMONEDA")
                Call DecimalMoneda()
                ' monedaOk is set before MonedaCotizacion so that routine can turn it back to
                ' False if its lookup throws.
                monedaOk = True
                Call MonedaCotizacion()
            Else
                'MENSAJE DE ERROR SI LA CONSULTA NO TRAJO RESULTADOS
                Call mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch err As Exception
            monedaOk = False
            Call mensaje(err.Message, Nothing)
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' canDecimales becomes 0 when the DECIMALES lookup returns 0, and CANDECIMALESIMPORTE
    ''' otherwise; it is passed on to the closing routine.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

    End Sub
    ''' <summary>
    ''' Looks up the rate of codmoneda for the Fecha2 date and takes the sale rates from the first
    ''' row. The Finally disposes the table whether or not the lookup succeeded.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim TablaM2 As New DataTable

        Try
            TablaM2 = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            If TablaM2.Rows.Count <> 0 Then
                cotizacion1 = CDec(TablaM2.Rows(0)("COTIZACION1VENTA"))
                cotizacion2 = CDec(TablaM2.Rows(0)("COTIZACION2VENTA"))
            Else
                Call mensaje("No existe una cotización cargada para la fecha " & Fecha2.Text & "", Nothing)
            End If
        Catch ex As Exception
            monedaOk = False
            Call mensaje(ex.Message, Nothing)
        Finally
            TablaM2.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' State filled by MonedaPredeterminada and its helpers, then read by cmdprocesar_Click when it
    ''' builds the closing call.
    ''' </summary>
    Dim canDecimales As Integer
    Dim codmoneda As Long
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    Dim monedaOk As Boolean
    ''' <summary>
    ''' Order matters here: validate the dates, load the currency, require working days for the
    ''' period, build the branch filter, confirm, then run the closing and clear the form.
    ''' </summary>
    Private Sub cmdprocesar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdprocesar.Click
        Dim CanDRealesMes As String
        Dim f1 As DateTime
        If validaciones() = False Then Exit Sub
        ' f1 is only used for its year, which is the value matched in the working-days lookup.
        f1 = Fecha2.FechaCadena

        Call MonedaPredeterminada()
        If Not monedaOk Then Exit Sub

        ' The month comes from Fecha2's date string inside a MONTH() expression, and the year is
        ' passed as the value, so days must be configured for that month and year.
        CanDRealesMes = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" + Fecha2.FechaCadena + "') AND ANUAL", CStr(f1.Year), EmpCodigo)
        ' An empty result or "0" means no working days are recorded for the period, and the
        ' closing is refused.
        If CanDRealesMes = "" Or CanDRealesMes = "0" Then
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
        Else

            If validaciones() = True Then

                ' Fills condiciones from the branch boxes just before the closing call, so the
                ' filter reflects the boxes as they are at confirmation.
                ArmarCondicion()

                If MsgBox("Esta Seguro que desea Continuar con el Proceso?", vbQuestion + vbYesNo, "Proceso Cierre") = MsgBoxResult.Yes Then
                    Dim param As String

                    ' The message returned by the closing routine is shown to the user as is.
                    param = sentgenerar.InsertarprocesocierreCOPIA(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, _
                    AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, FAENA, CanDRealesMes, IPS, _
                    canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, EmpCodigo, condiciones, MDI.ProgressBar1)
                    Call mensaje(param, Nothing)
                    ' Same clearing as limpiar, except that focus moves to the exit button.
                    Fecha1.ResetText()
                    Fecha2.ResetText()
                    TextBox1.Text = ""
                    TextBox2.Text = ""
                    Label8.Text = ""
                    Label7.Text = ""
                    cmdsalir.Focus()
                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Accepts only a whole calendar month. Both dates must be filled, Fecha2 must not be before
    ''' Fecha1, both must share the year and month, Fecha1 must be day 1, and Fecha2 must be the
    ''' month's last day. The first failing rule shows its message, focuses the offending field and
    ''' returns False.
    ''' </summary>
    Function validaciones() As Boolean
        'SI LAS FECHAS INICIALES Y FINALES ES VACIA Y TRANSCURRE EN PERIODOS DISTINTOS MOSTRAR MENSAJE
        If Fecha1.FechaCadena = "" Then
            Call mensaje("Debe Ingresar la Fecha Inicial en el que se efectuará el cierre", Nothing)
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Call mensaje("Debe Ingresar la Fecha Fin en el que se efectuará el cierre ", Nothing)
            Fecha2.Focus()
            Return False
        ElseIf Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Call mensaje("La fecha desde debe ser Menor", Nothing)
                Fecha2.Focus()
                Return False
            End If
            If Fecha2.FechaDate.Year <> Fecha1.FechaDate.Year Then
                Call mensaje("Las fechas deber ser del mismo Año...", Nothing)
                Fecha1.Focus()
                Return False
            End If
            If Fecha2.FechaDate.Month <> Fecha1.FechaDate.Month Then
                Call mensaje("Las fechas deben ser del mismo Mes... ", Nothing)
                Fecha1.Focus()
                Return False
            End If
            If Fecha1.FechaDate.Day <> 1 Then
                Call mensaje("La fecha desde debe empezar el 1º de cada Mes...", Nothing)
                Fecha1.Focus()
                Return False
            End If
            ' Last-day check by month, for example 01/06/2024–30/06/2024 passes,
            ' 01/02/2024–28/02/2024 fails because 2024 is a leap year and needs the 29th, and
            ' 01/02/2023–28/02/2023 passes.
            Select Case Fecha2.FechaDate.Month
                Case 1, 3, 5, 7, 8, 10, 12
                    If Fecha2.FechaDate.Day <> 31 Then
                        Call mensaje("La fecha Hasta debe terminar el 31 del Mes ingresado", Nothing)
                        Fecha2.Focus()
                        Return False
                    End If
                Case 4, 6, 9, 11
                    If Fecha2.FechaDate.Day <> 30 Then
                        Call mensaje("La fecha Hasta debe terminar el 30 del Mes ingresado", Nothing)
                        Fecha2.Focus()
                        Return False
                    End If
                Case 2
                    If DateTime.IsLeapYear(Fecha2.FechaDate.Year) Then
                        If Fecha2.FechaDate.Day <> 29 Then
                            Call mensaje("La fecha Hasta debe terminar el 29 del Mes ingresado", Nothing)
                            Fecha2.Focus()
                            Return False
                        End If
                    Else
                        If Fecha2.FechaDate.Day <> 28 Then
                            Call mensaje("La fecha Hasta debe terminar el 28 del Mes ingresado", Nothing)
                            Fecha2.Focus()
                            Return False
                        End If
                    End If
            End Select
        Else
            Call mensaje("Ingrese las Fechas...", Nothing)
            Fecha1.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Warns and returns focus whenever the start date is left empty.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        If Fecha1.FechaCadena = "" Then
            Call mensaje("Debe Indicar la Fecha Inicial en el que se efectuará el cierre", Nothing)
            Fecha1.Focus()
        End If
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        If Fecha2.FechaCadena = "" Then
            Call mensaje("Debe Indicar la Fecha Fin en el que se efecutara el cierre ", Nothing)
            Fecha2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Any character not in StringCadena is turned into 0 and swallowed through e.Handled. Enter
    ''' moves to Fecha2, and character code 42 fills in the first day of the current month.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Tecla As Short

        Tecla = Asc(e.KeyChar)
        If InStr(StringCadena, CStr(Chr(Tecla))) = 0 Then Tecla = 0
        If Tecla = Keys.Enter Then
            Fecha2.Focus()
        End If
        If Tecla = 42 Then
            ' Tomo el primer dia del mes 
            Fecha1.Text = CDate("01" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
        End If
        If Tecla = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same key filtering as Fecha1. Code 42 fills in the last day of the current month, and Enter
    ''' moves to the first branch box.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim Tecla As Short
        Dim f1 As DateTime

        Tecla = Asc(e.KeyChar)
        If InStr(StringCadena, CStr(Chr(Tecla))) = 0 Then Tecla = 0
        If Tecla = Keys.Enter Then
            TextBox1.Focus()
        End If
        If Tecla = 42 Then
            'Ultimo dia del mes
            f1 = Now
            Select Case f1.Month
                Case 1, 3, 5, 7, 8, 10, 12   '--> Meses que Tienen 31 Dias

                    Fecha2.Text = CDate("31" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                Case 2   '--> Meses que Tienen Febrero
                    ' February is first set to the 28th, then read back through FechaDate to test
                    ' for a leap year and moved to the 29th; in February 2024 the result is
                    ' 29/2/2024.
                    Fecha2.Text = CDate("28" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                    'Verifica si es Bisiesto 
                    f1 = Fecha2.FechaDate
                    If DateTime.IsLeapYear(f1.Year) Then
                        Fecha2.Text = CDate("29" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                    End If
                Case 4, 6, 9, 11    '--> Meses que Tienen 30 Dias
                    Fecha2.Text = CDate("30" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
            End Select
        End If
        If Tecla = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Code 42 opens the branch search. The search reports its choice through the shared Campo_*
    ''' values, where a nonzero key means a row was picked. Tag keeps the key, Text the branch
    ''' number and Label8 the name.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Tecla As Short
        Tecla = Asc(e.KeyChar)
        If InStr(StringCadena, CStr(Chr(Tecla))) = 0 Then Tecla = 0
        If Tecla = Keys.Enter Then
            TextBox2.Focus()
        End If
        If Tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = Campo_numero_tablas
                Label8.Text = Campo_descripcion_tablas
            End If
            ' Nothing as a Short is 0, so the trigger character is swallowed below and never typed
            ' into the box.
            Tecla = Nothing
        End If
        If Tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same as TextBox1_KeyPress for the upper branch bound; Enter moves to the process button.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        Dim Tecla As Short
        Tecla = Asc(e.KeyChar)
        If InStr(StringCadena, CStr(Chr(Tecla))) = 0 Then Tecla = 0
        If Tecla = Keys.Enter Then
            cmdprocesar.Focus()
        End If
        If Tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = Campo_numero_tablas
                Label7.Text = Campo_descripcion_tablas
            End If
            Tecla = Nothing
        End If
        If Tecla = 0 Then
            e.Handled = True
        End If

    End Sub

    'Controles Para Volver el Focus a una Misma Posicion
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        ' The arrow keys move along Fecha1, Fecha2, TextBox1 and TextBox2; setting Handled stops
        ' the control from also acting on the arrow.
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
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub textbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub textbox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub cmdsalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdsalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' condiciones starts with "AND" for appending to an existing WHERE, and condi ends with "and "
    ''' so it can be prefixed to another condition. Both are rebuilt by ArmarCondicion before each
    ''' use.
    ''' </summary>
    Dim condiciones, condi, condi2 As String

    Dim condicionAfectada As String

    ''' <summary>
    ''' Reverts the closing for the validated month and branch range, unless that closing has
    ''' already been integrated into accounting entries.
    ''' </summary>
    Private Sub cmdrevertir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdrevertir.Click
        Dim param As String
        Dim f1, f2 As String

        f1 = Fecha1.FechaCadena
        f2 = Fecha2.FechaCadena



        If validaciones() = True Then

            ArmarCondicion()
            Dim codcierre As Long


            ' condi supplies the prefix of the where clause. For the range 1–5 it reads "
            ' SS.NUMSUCURSAL >= '1' AND SS.NUMSUCURSAL <= '5' and fechadesde", and with no range
            ' just " fechadesde".
            codcierre = funcion.Validar_Tabla2("CODCIERRE", "PROCESOCIERRE p inner join sucursal ss on p.codsucursal = ss.codsucursal", " " & condi & "fechadesde", Fecha1.Text, EmpCodigo)

            ' Any MOVIASIENTOMOVI row referencing this closing code blocks the reversion.
            If funcion.Validar_Tabla_Sin_Empresa("CODCIERRESUELDO", "MOVIASIENTOMOVI", "CODCIERRESUELDO", CStr(codcierre)) > 0 Then
                MsgBox("Este periodo ya fue Integrado", MsgBoxStyle.Information, "Recursos Humanos")
                Fecha1.Focus()
                Exit Sub
            End If
            If MsgBox("Esta Seguro que desea Continuar con la Reversión?", vbQuestion + vbYesNo, "Proceso Cierre") = MsgBoxResult.Yes Then
                Dim param2 As String

                ' The returned text is shown, then limpiar clears the form for the next period.
                param2 = sentgenerar.Eliminarprocesocierre(Fecha1.FechaCadena, Fecha2.FechaCadena, condiciones, EmpCodigo, condi, condi2, UsuCodigo, MDI.ProgressBar1, condicionAfectada)

                Call mensaje(param2, Nothing)
                Call limpiar()
            Else
            End If
        End If


    End Sub

    ''' <summary>
    ''' Whatever descripcion_rango returns for the typed branch number and Label8 is passed straight
    ''' to mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Call mensaje(funcion.descripcion_rango(TextBox1, Label8, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Call mensaje(funcion.descripcion_rango(TextBox2, Label7, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo), Nothing)
    End Sub
    ''' <summary>
    ''' Builds the two branch-range fragments from the text boxes. Single quotes are doubled so a
    ''' typed value stays inside its SQL literal, and the values are compared as quoted strings. At
    ''' most one of the three Ifs applies, and with both boxes empty both fragments stay "", so
    ''' every branch is included. For example, from "3" to "7" gives condiciones "AND SS.NUMSUCURSAL
    ''' &gt;= '3' AND SS.NUMSUCURSAL &lt;= '7' ".
    ''' </summary>
    Private Sub ArmarCondicion()

        'COMPLETO LAS CONDICIONES TENIENDO EN CUENTA LAS DO SUCURSALES 
        Dim desde As String = TextBox1.Text.Replace("'", "''")
        Dim hasta As String = TextBox2.Text.Replace("'", "''")
        condiciones = ""
        condi = ""
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condiciones = condiciones + "AND SS.NUMSUCURSAL >= '" + desde + "' " + "AND SS.NUMSUCURSAL <= '" + hasta + "' "
            condi = condi + " SS.NUMSUCURSAL >= '" + desde + "' " + "AND SS.NUMSUCURSAL <= '" + hasta + "' and "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condiciones = condiciones + "AND SS.NUMSUCURSAL >= '" + desde + "'"
            condi = condi + " SS.NUMSUCURSAL >= '" + desde + "' and "
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condiciones = condiciones + "AND SS.NUMSUCURSAL <= '" + hasta + "' "
            condi = condi + " SS.NUMSUCURSAL <= '" + hasta + "' and "
        End If

    End Sub
End Class
