' Runs and reverses a closing process (labelled "Cierre de Liquidación") over one calendar month,
' optionally narrowed to a branch range and an employee range. Processing loads the default
' currency with its decimals and rates, checks the dates, builds SQL filter fragments from the
' form and hands them, with the rates, to MireVia.Generacion.InsertarprocesocierreREIWIN. Reversal
' checks the same dates, requires one closing-type option and refuses periods already linked in
' MOVIASIENTOMOVI before calling Eliminarprocesocierre. The filter and currency fields are rebuilt
' right before each call. The form paints a diagonal gradient whose colors, with the window state,
' are saved to ElriVo.xml on close.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Xml

Public Class copiaGeneracionProcesoCierreREIWIN
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Created in the constructor and used by both buttons; it runs the closing insert and the
    ''' reversal delete.
    ''' </summary>
    Dim sentgenerar As MireVia.Generacion
    ''' <summary>
    ''' Decimal places passed to the closing. DecimalMoneda sets it to 0 or to CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    Dim codmoneda As Long
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    ''' <summary>
    ''' Set to True at the start of each MonedaPredeterminada call and cleared only when that call
    ''' catches an exception; cmdprocesar_Click reads it right after the call.
    ''' </summary>
    Dim monedaOk As Boolean
    Dim color1, color2 As String
    ''' <summary>
    ''' SQL fragments rebuilt by ArmarCondicion before each run. condiciones carries the branch,
    ''' closing-type and employee filters, while condicionAfectada carries only the employee range.
    ''' condi, condi2 and condi3 are reset to empty and keep that value in this form.
    ''' </summary>
    Dim condiciones, condi, condi2, condi3, condicionAfectada As String

    Public Sub New()
        MyBase.New()

        ' Created before InitializeComponent, so the generator exists before any designer-wired
        ' event can reach the click handlers.
        sentgenerar = New MireVia.Generacion

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Stores the color names of the last change.
    ''' Refresh repaints the gradient with the new color.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) _
  Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        ' Refresh repaints through OnPaintBackground, which reads the two color controls directly
        ' rather than these stored names.
        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString

    End Sub

    '********************************
    ' color de relleno gradiente
    '********************************
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Declared outside the Try so the Finally block can still see it. It stays Nothing if the
        ' brush constructor throws.
        Dim fill As Brush

        ' LinearGradientBrush throws on an empty rectangle, as happens when the form is minimized.
        ' The empty Catch swallows that so painting does not fail, and nothing is drawn for that
        ' pass. The base background paint is not called, so the gradient is the whole background.
        Try
            fill = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(fill, Me.ClientRectangle)
        Catch
        Finally
            ' The brush holds a GDI+ handle, so it is disposed on every path, including after a
            ' failed FillRectangle.
            If Not fill Is Nothing Then fill.Dispose()
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient spans ClientRectangle, so a full repaint after each resize stretches it
        ' over the new size instead of leaving stale strips.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml next to the executable. The keys are the form's Name (where "1" means
    ''' maximized) and Name plus "Color1" or "Color2" for the gradient colors.
    ''' </summary>
    Private Sub Configuraciones()

        Dim fi As FileInfo
        Dim Archivo As String
        Archivo = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim dir As String = System.IO.Path.GetDirectoryName(Archivo)
        ' The file sits in the executable's own folder. The path is joined with a literal
        ' backslash.
        fi = New FileInfo(dir & "\ElriVo.xml")
        'cargamos el xml de configuracion  
        Dim file As New XmlDocument
        ' Load throws if the file is missing or malformed, and nothing in this method catches it.
        file.Load(fi.FullName)
        'enumeramos los nodos 
        For Each n As XmlNode In file("configuration")("Usuario")
            ' Only "add" children of configuration/Usuario are read. Each node's key is compared
            ' against all three expected keys, so one node can set at most one of the window state
            ' and the two colors.
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If n.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else : Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones in reverse. It rewrites the value of each matching "add" node with
    ''' "1" when maximized, "0" otherwise, and the current color names. Keys not already present in
    ''' the file are not created, so nothing is saved for them. An exception while loading or saving
    ''' is not caught here.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim fi As FileInfo
        Dim Archivo As String
        Archivo = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim dir As String = System.IO.Path.GetDirectoryName(Archivo)
        fi = New FileInfo(dir & "\ElriVo.xml")
        'cargamos el xml de configuracion  
        Dim file As New XmlDocument
        file.Load(fi.FullName)
        'enumeramos los nodos 
        For Each n As XmlNode In file("configuration")("Usuario")
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        n.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        n.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    n.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    n.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Written back to the same path it was read from. Every matching node is updated before
        ' this single save.
        file.Save(fi.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.windows.forms.KeyPressEventArgs)
        ' For a control character such as Escape, the character code equals the Keys enum value
        ' (27), so this comparison works on a KeyPress.
        Dim key As Short = Asc(e.keyChar)
        If key = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If

    End Sub
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        limpiar()
        texto()
        Me.Fecha1.Focus()

    End Sub
    Private Sub limpiar()
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""
        Me.TextBox3.Text = ""
        Me.TextBox4.Text = ""
        Me.Label8.Text = ""
        Me.Label7.Text = ""
        Me.Label11.text = ""
        Me.Label12.Text = ""
        Me.Fecha1.Focus()
    End Sub
    ''' <summary>
    ''' Sets the caption texts, tooltips and the Escape handler. It is called only from _Load in
    ''' this file, so Salir is attached once.
    ''' </summary>
    Private Sub texto()

        Me.Label2.Text = "Proceso - Cierre de Liquidación" & Chr(13) & "Recuerde que una vez realizado este proceso ya no es posible " & Chr(13) & "modificar los movimientos afectados"
        Me.Label4.Text = "Fecha de Inicio"
        Me.Label3.Text = "Fecha Fin"
        Me.Label6.Text = "Desde Sucursal*"
        Me.Label5.Text = "Hasta Sucursal*"
        Me.Label10.Text = "Desde Empleado*"
        Me.Label9.Text = "Hasta Empleado*"

        Me.Label2.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        Me.Label2.ForeColor = Color.White
        Tool.SetToolTip(Me.cmdprocesar, "Procesa los Recibos en Cta.Cte, hasta la fecha indicada")
        Tool.SetToolTip(Me.cmdrevertir, "Revierte el ultimo cierre")
        Tool.SetToolTip(Me.Label4, "La Fecha apartir de la cual se tomara en cuenta para el cierre")
        Tool.SetToolTip(Me.Label3, "La Fecha hasta la cual se tendra en cuenta para el cierre")

        ' Attaches Salir at runtime rather than through a Handles clause.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Loads the default currency, then its decimals and rates. Any exception is shown and clears
    ''' monedaOk, so cmdprocesar_Click does not go on with codmoneda, canDecimales and the rates at
    ''' their previous values.
    ''' </summary>
    Private Sub MonedaPredeterminada()

        monedaOk = True
        Try
            Dim dtMonedap As New DataTable
            dtMonedap = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            ' With no rows, only a message is shown. monedaOk stays True and codmoneda,
            ' canDecimales and the rates keep whatever values they had before.
            If dtMonedap.Rows.Count <> 0 Then
                codmoneda = dtMonedap.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            monedaOk = False
            mensaje(ex.Message)
        Finally
        End Try

    End Sub

    Private Sub DecimalMoneda()
        ' The decimal count is binary here. A zero from the DECIMALES lookup gives 0, and any
        ' other value gives CANDECIMALESIMPORTE. The lookup key is MONEDA1, not codmoneda.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub MonedaCotizacion()

        Dim dtCotizacion As New DataTable
        Try
            ' Rates are looked up for Fecha2's date. The caller runs this before validaciones, so
            ' the date has not been checked yet at this point.
            dtCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Me.Fecha2.FechaCadena).Tables("Table")
            If dtCotizacion.Rows.Count <> 0 Then
                ' The Decimal values are stored into String fields, which Option Strict Off allows
                ' as an implicit conversion.
                cotizacion1 = CDec(dtCotizacion.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtCotizacion.Rows(0).Item("COTIZACION2VENTA"))
            Else : mensaje("No existe una cotización cargada para la fecha " & Me.Fecha2.Text & "")
            End If
        Catch ex As Exception
            ' Rethrowing sends the error to MonedaPredeterminada's Catch, which is what clears
            ' monedaOk.
            Throw
        Finally
            ' Runs on success and on the rethrow path alike.
            dtCotizacion.Dispose()

        End Try

    End Sub

    Private Sub cmdprocesar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdprocesar.Click
        Dim hoy As Date
        If IsDate(Fecha2.FechaCadena) Then hoy = Fecha2.FechaCadena
        ' Currency data is loaded first on every click, so a currency error stops the process
        ' before any date checks or prompts.
        MonedaPredeterminada()
        If Not monedaOk Then Exit Sub

        If validaciones() Then
            ArmarCondicion()
            Dim debe As String
            ' The three closing-type options only filter a reversal. Processing refuses to start
            ' while any of them is checked and moves focus to the offending box.
            If Me.CheckBox5.Checked = True Then
                mensaje("Opción Empleados Vigentes es Válido para la Reversión del Cierre.. Atención")
                Me.CheckBox5.Focus()
                Exit Sub
            End If
            If Me.CheckBox1.Checked = True Then
                mensaje("Opción Empleados Vigentes es Válido para la Reversión del Cierre.. Atención")
                Me.CheckBox1.Focus()
                Exit Sub
            End If
            If Me.CheckBox2.Checked = True Then
                mensaje("Opción Empleados Vigentes es Válido para la Reversión del Cierre.. Atención")
                Me.CheckBox2.Focus()
                Exit Sub
            End If
            ' Nothing is written unless the user answers Yes. The generator's return value is
            ' shown to the user, and the form is then cleared for the next run.
            If MsgBox("Esta Seguro que desea Continuar con el Proceso?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Proceso Cierre") = MsgBoxResult.Yes Then

                mensaje(sentgenerar.InsertarprocesocierreREIWIN(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, FAENA, REPOSO, debe, IPS, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, EmpCodigo, condiciones, MDI.ProgressBar1, condi3, CONFIGMEN))
                limpiar() : Label11.Text = "" : Label12.Text = ""
                Me.Fecha1.Focus()


            End If

        End If


    End Sub
    Function validaciones() As Boolean

        ' The checks run in order and the first failure returns False with focus on the field to
        ' correct. Together they force the range to be exactly one whole calendar month.
        If Me.Fecha1.FechaCadena = "" Then
            mensaje("Debe Ingresar la Fecha Inicial en el que se efectuará el cierre")
            Me.Fecha1.Focus()
            Return False
        ElseIf Me.Fecha2.FechaCadena = "" Then
            mensaje("Debe Ingresar la Fecha Fin en el que se efectuará el cierre ")
            Me.Fecha2.Focus()
            Return False
        ElseIf Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena <> "" Then

            ' Fecha2 may equal Fecha1 here, but the later day checks then reject it, because the
            ' start must be day 1 and the end the last day.
            If Me.Fecha2.FechaDate < Me.Fecha1.FechaDate Then
                mensaje("La fecha desde debe ser Menor")
                Me.Fecha2.Focus()
                Return False
            End If

            If Me.Fecha2.FechaDate.Year <> Me.Fecha1.FechaDate.Year Then
                mensaje("Las fechas deber ser del mismo Año...")
                Me.Fecha1.Focus()
                Return False
            End If
            If Me.Fecha2.FechaDate.Month <> Me.Fecha1.FechaDate.Month Then
                mensaje("Las fechas deben ser del mismo Mes... ")
                Me.Fecha1.Focus()
                Return False
            End If
            ' With same year and month already enforced, a start on day 1 plus the month-end check
            ' below pins the range. For example, 01/06 to 30/06 passes, while 01/06 to 29/06 fails
            ' with the 30-day message.
            If Me.Fecha1.FechaDate.Day <> 1 Then
                mensaje("La fecha desde debe empezar el 1º de cada Mes...")
                Me.Fecha1.Focus()
                Return False
            End If
            Select Case Me.Fecha2.FechaDate.Month
                Case 1, 3, 5, 7, 8, 10, 12
                    If Me.Fecha2.FechaDate.Day <> 31 Then
                        mensaje("La fecha Hasta debe terminar el 31 del Mes ingresado")
                        Me.Fecha2.Focus()
                        Return False
                    End If
                Case 4, 6, 9, 11
                    If Me.Fecha2.FechaDate.Day <> 30 Then
                        mensaje("La fecha Hasta debe terminar el 30 del Mes ingresado")
                        Me.Fecha2.Focus()
                        Return False
                    End If
                Case 2
                    ' February depends on the leap year. In 2024 the end must be the 29th, and in
                    ' 2023 the 28th.
                    If DateTime.IsLeapYear(Me.Fecha2.FechaDate.Year) Then
                        If Me.Fecha2.FechaDate.Day <> 29 Then
                            mensaje("La fecha Hasta debe terminar el 29 del Mes ingresado")
                            Me.Fecha2.Focus()
                            Return False
                        End If

                    Else
                        If Me.Fecha2.FechaDate.Day <> 28 Then
                            mensaje("La fecha Hasta debe terminar el 28 del Mes ingresado")
                            Me.Fecha2.Focus()
                            Return False
                        End If
                    End If
            End Select


        Else
            mensaje("Ingrese las Fechas...")
            Me.Fecha1.Focus()
            Return False
        End If
        Return True

    End Function

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        If Me.Fecha1.FechaCadena = "" Then
            mensaje("Debe Indicar la Fecha Inicial en el que se efectuará el cierre")
            Me.Fecha1.Focus()
        Else
        End If
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        If Me.Fecha2.FechaCadena = "" Then
            mensaje("Debe Indicar la Fecha Fin en el que se efecutara el cierre ")
            Me.Fecha2.Focus()
        Else
        End If
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.keyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = Asc(e.keyChar)
        ' StringCadena acts as the list of allowed characters. A character not in it sets key to
        ' 0, and e.Handled then suppresses it.
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then Fecha2.Focus()
            ' 42 is the asterisk. It fills the start date with the first day of the current month.
            If key = 42 Then
                Fecha1.FechaDate = New Date(Now.Year, Now.Month, 1)
            End If

        End If
        ' Only suppressed characters are marked handled. Enter and the asterisk still pass on to
        ' the control.
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.keyPressEventArgs) Handles Fecha2.KeyPress
        Dim key As Short = Asc(e.keyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox1.Focus()
            If key = 42 Then
                ' The asterisk fills the last day of the current month, built as a day/month/year
                ' string and parsed by CDate. In April that is "30/4/" plus the year.
                Select Case Now.Month
                    Case 1, 3, 5, 7, 8, 10, 12
                        Fecha2.Text = CDate("31" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                    Case 2
                        Fecha2.Text = CDate("28" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                        ' February is first set to the 28th so that FechaDate has a year to test.
                        ' It is replaced by the 29th in a leap year.
                        If DateTime.IsLeapYear(Fecha2.FechaDate.Year) Then
                            Fecha2.Text = CDate("29" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                        End If
                    Case 4, 6, 9, 11
                        Fecha2.Text = CDate("30" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                End Select
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.keyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short = Asc(e.keyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox2.Focus()

            If key = 42 Then
                ' The asterisk opens the branch search. The chosen row comes back through the
                ' shared Campo_clave_tablas, Campo_numero_tablas and Campo_descripcion_tablas
                ' values.
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A key of 0 means nothing was chosen, so the box and label keep their previous
                ' content.
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    label8.Text = Campo_descripcion_tablas
                End If
                ' Clearing key marks the asterisk handled, so it is not typed into the box.
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.keyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.keyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox4.Focus()
            If key = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    label7.Text = Campo_descripcion_tablas


                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up and Down move between the date fields. Pressing Up on the first date keeps focus where it
    ''' is.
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

    ''' <summary>
    ''' Down on the second date also keeps focus here. Arrow navigation stops at the date pair, and
    ''' Enter moves on to the branch box.
    ''' </summary>
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True

            Case Keys.Down
                Me.Fecha2.Focus()
                e.Handled = True

        End Select
    End Sub

    Private Sub textbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha2.Focus()
                e.Handled = True

            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down keeps focus on the upper branch box. Enter, handled in TextBox2_KeyPress, moves on to
    ''' the lower employee box.
    ''' </summary>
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

    Private Sub cmdrevertir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdrevertir.Click
        Dim _fechadesde, _fechahasta As String
        _fechadesde = Me.Fecha1.FechaCadena
        _fechahasta = Me.Fecha2.FechaCadena

        ' Reversal applies the same one-month date rules as processing before it builds any
        ' filters.
        If validaciones() Then
            Dim id As Long
            ArmarCondicion()
            ' Unlike processing, reversal needs exactly one closing-type option. The
            ' CheckedChanged handlers keep at most one checked, and this rejects none.
            If Me.CheckBox5.Checked = False And Me.CheckBox1.Checked = False And Me.CheckBox2.Checked = False Then
                mensaje("Seleccione una opción para revertir.. Atención")
                Me.CheckBox5.Focus()
                Exit Sub
            End If
            ' Looks up the closing code for the company with the current filters appended to the
            ' WHERE text. The fragment ends in "fechadesde", and Fecha1's displayed text is passed
            ' as the value to match against that column.
            id = funcion.Validar_Tabla2("CODCIERRE", "PROCESOCIERRE p inner join empleado e on p.codempleado=e.codempleado inner join sucursal ss on p.codsucursal = ss.codsucursal", " p.codempresa=" & EmpCodigo & "  " & condi & " " & condiciones & " and  fechadesde", Me.Fecha1.Text, EmpCodigo)
            ' A count above zero means that closing is already referenced by accounting entries in
            ' MOVIASIENTOMOVI, and the reversal stops before the confirmation prompt.
            If funcion.Validar_Tabla_Sin_Empresa("CODCIERRESUELDO", "MOVIASIENTOMOVI", "CODCIERRESUELDO", id) > 0 Then
                MsgBox("Este periodo ya fue Integrado", MsgBoxStyle.Information, "Recursos Humanos")
                Me.Fecha1.Focus()
                Exit Sub
            End If

            If MsgBox("Esta Seguro que desea Continuar con la Reversión?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Proceso Cierre") = MsgBoxResult.Yes Then
                ' The same filters are passed to the delete as were used to find the closing.
                ' condicionAfectada limits the employee range separately from condiciones.
                mensaje(sentgenerar.Eliminarprocesocierre(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, condiciones, EmpCodigo, condi, condi2, UsuCodigo, Principal.MDI.ProgressBar1, condicionAfectada))

                limpiar() : Label11.Text = "" : Label12.Text = ""
                Me.Fecha1.Focus()
            Else
            End If
        End If
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' The range helper gets the box and its label. Whatever text it returns is shown to the
        ' user.
        mensaje(funcion.descripcion_rango(TextBox1, label8, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        mensaje(funcion.descripcion_rango(TextBox2, label7, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))

    End Sub

    Private Sub ArmarCondicion()
        ' Every fragment is reset first, so filters from an earlier run never leak into the next.
        ' Each added piece starts with AND, so the caller can append it after an existing
        ' condition.
        condiciones = "" : condi = "" : condi2 = "" : condi3 = "" : condicionAfectada = ""
        ' Branch bounds are compared as quoted text on the SS alias. An empty box leaves that side
        ' open, and quotes are doubled so a typed apostrophe stays inside the literal. For
        ' example, "001" with an empty upper box gives "AND SS.NUMSUCURSAL >= '001'".
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            Me.condiciones = condiciones & "AND SS.NUMSUCURSAL >= '" & TextBox1.Text.Replace("'", "''") & "' AND SS.NUMSUCURSAL <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condiciones = condiciones & "AND SS.NUMSUCURSAL >= '" & TextBox1.Text.Replace("'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condiciones = condiciones & "AND SS.NUMSUCURSAL <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        ' ISNULL treats a missing TIPOCIERRE as 0. The three options therefore select rows other
        ' than 7, only 7, or 0 and 7.
        If Me.CheckBox5.Checked = True Then
            condiciones = condiciones & " AND ISNULL(TIPOCIERRE,0) <> 7 "
        End If
        If Me.CheckBox1.Checked = True Then
            condiciones = condiciones & " AND ISNULL(TIPOCIERRE,0) = 7 "
        End If
        If Me.CheckBox2.Checked = True Then
            condiciones = condiciones & " AND ISNULL(TIPOCIERRE,0) in (0,7)  "
        End If
        ' TextBox4 holds the lower employee bound and TextBox3 the upper one, on the E alias. Only
        ' these employee bounds are copied into condicionAfectada.
        If TextBox4.Text.Length <> 0 And TextBox3.Text.Length <> 0 Then
            Me.condiciones = condiciones & "AND E.NUMEMPLEADO >= '" & TextBox4.Text.Replace("'", "''") & "' AND E.NUMEMPLEADO <= '" & TextBox3.Text.Replace("'", "''") & "' "
            Me.condicionAfectada = condicionAfectada & "AND E.NUMEMPLEADO >= '" & TextBox4.Text.Replace("'", "''") & "' AND E.NUMEMPLEADO <= '" & TextBox3.Text.Replace("'", "''") & "' "

        End If
        ' When only one employee bound is set, the filter is open on the other side, as with
        ' branches.
        If TextBox4.Text.Length <> 0 And TextBox3.Text.Length = 0 Then

            condiciones = condiciones & "AND E.NUMEMPLEADO >= '" & TextBox4.Text.Replace("'", "''") & "'"
            condicionAfectada = condicionAfectada & "AND E.NUMEMPLEADO >= '" & TextBox4.Text.Replace("'", "''") & "'"
        End If
        If TextBox4.Text.Length = 0 And TextBox3.Text.Length <> 0 Then
            condiciones = condiciones & "AND E.NUMEMPLEADO <= '" & TextBox3.Text.Replace("'", "''") & "' "
            condicionAfectada = condicionAfectada & "AND E.NUMEMPLEADO <= '" & TextBox3.Text.Replace("'", "''") & "' "

        End If

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown

    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.keyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short = Asc(e.keyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox3.Focus()

            If key = 42 Then
                ' The employee search lists only employees with no exit date or an exit on or
                ' after the start date's text. The company code is appended after "CODEMPRESA=" by
                ' the search helper.
                Buscar_Tabla("EMPLEADO", "RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleados de la Empresa", "(FECHASALIDA IS NULL  OR FECHASALIDA >= '" & Me.Fecha1.Text.Replace("'", "''") & "'   ) AND CODEMPRESA=", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    label12.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated

        ' The first lookup turns the typed employee number into its code in Tag. The second uses
        ' that Tag, so the order of these two lines matters.
        TextBox4.Tag = funcion.Descripcion_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox4.Text, EmpCodigo)
        ' Reads the employee's trimmed surname and name by code into the label beside the box.
        Label12.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", TextBox4.Tag, EmpCodigo)


    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.keyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.keyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then cmdprocesar.Focus()

            If key = 42 Then
                Buscar_Tabla("EMPLEADO", "RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleados de la Empresa", "(FECHASALIDA IS NULL  OR FECHASALIDA >= '" & Me.Fecha1.Text.Replace("'", "''") & "' " & "" & " ) AND CODEMPRESA=", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    label11.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub


    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        TextBox3.Tag = funcion.Descripcion_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox3.Text, EmpCodigo)
        Label11.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", TextBox3.Tag, EmpCodigo)

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged
    End Sub

    ''' <summary>
    ''' The three option boxes act as radio buttons: checking one clears the other two.
    ''' </summary>
    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        ' Unchecking returns at once. This also stops the cascade, because clearing a sibling
        ' raises its handler, which then exits here.
        If Not Me.CheckBox5.Checked Then Exit Sub
        Me.CheckBox1.Checked = False
        Me.CheckBox2.Checked = False
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If Not Me.CheckBox1.Checked Then Exit Sub
        Me.CheckBox2.Checked = False
        Me.CheckBox5.Checked = False
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If Not Me.CheckBox2.Checked Then Exit Sub
        Me.CheckBox1.Checked = False
        Me.CheckBox5.Checked = False
    End Sub


End Class
