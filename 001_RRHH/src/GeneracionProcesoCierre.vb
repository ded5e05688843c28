Option Strict Off
Option Explicit On
Imports System.Xml
Public Class GeneracionProcesoCierre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared generation object: it checks date overlap with existing closings, inserts a closing
    ''' and removes one. Both the process and revert buttons use it.
    ''' </summary>
    Dim sentgenerar As New MireVia.Generacion
    ''' <summary>
    ''' Set by DecimalMoneda and passed to Insertarprocesocierre. It is 0 when the currency lookup
    ''' reports no decimals; otherwise it takes Principal.CANDECIMALESIMPORTE.
    ''' </summary>
    Private canDecimales As Integer
    ''' <summary>
    ''' Code of the default currency, read from the first row MonedaPredeterminada gets.
    ''' MonedaCotizacion uses it to fetch that currency's exchange rates.
    ''' </summary>
    Private codmoneda As Long
    ''' <summary>
    ''' Sale rates from MonedaCotizacion's first row, kept as text and passed as-is to
    ''' Insertarprocesocierre. When no rate row exists for the end date, only a message is shown and
    ''' the previous values stay.
    ''' </summary>
    Private cotizacion1 As String
    Private cotizacion2 As String
    ''' <summary>
    ''' Gradient colour names: refreshed on every colour change and again on closing, then written
    ''' back into the XML settings file.
    ''' </summary>
    Private color1 As String
    Private color2 As String
    ''' <summary>
    ''' SQL filter fragment built by ArmarCondicion. It is appended to the closing checks and passed
    ''' to the insert and delete calls so they only affect the chosen branch and employee ranges.
    ''' </summary>
    Dim condiciones As String
    Dim condi As String

    ''' <summary>
    ''' Both colour pickers share this handler. Refresh repaints the gradient at once, and the names
    ''' are kept so _Closing can persist them.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Refresh()
        color1 = Me.TopLeftColor.Color.Name.ToString
        color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from the top-left picker colour to the
    ''' bottom-right one, instead of a flat background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As System.Drawing.Brush = Nothing
        ' LinearGradientBrush throws for a zero-size rectangle, such as a minimised window. The
        ' empty Catch skips painting in that case instead of failing.
        Try
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            ' The brush is a GDI+ resource, so it is disposed on every path, including when the
            ' constructor or fill failed.
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is computed from ClientRectangle, so a resize must repaint the whole form or
    ''' stale bands remain.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

    ''' <summary>
    ''' Reads per-form preferences from ElriVo.xml next to the running assembly. The XML is
    ''' configuration/Usuario/add entries with key and value attributes.
    ''' </summary>
    Private Sub Configuraciones()
        Dim _asm As System.Reflection.Assembly
        Dim _AsmPath As String
        Dim _DirInfo As IO.FileInfo
        Dim _Directorio As String

        _asm = System.Reflection.Assembly.GetExecutingAssembly
        _AsmPath = _asm.Location()
        _Directorio = System.IO.Path.GetDirectoryName(_AsmPath)
        ' The settings file is located relative to the executable, not the current directory, so
        ' the form finds it wherever it is launched from.
        _DirInfo = New IO.FileInfo(_Directorio & "\ElriVo.xml")

        Dim Doc As New XmlDocument
        Doc.Load(_DirInfo.FullName)
        ' Each key is matched against the form's Name. Renaming the form in the designer would
        ' stop it finding its own settings.
        For Each Nodo As XmlNode In Doc.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only the value "1" maximises. Any other value, for example "0", gives a
                    ' normal window.
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                ' Colour keys are the form name plus the suffix Color1 or Color2. The stored names
                ' are turned back into colours with ColorDesdeNombre.
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirror of Configuraciones: it writes the current window state and colour names back into the
    ''' same XML entries.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        color1 = Me.TopLeftColor.Color.Name.ToString
        color2 = Me.BottomRightColor.Color.Name.ToString
        Dim _asm As System.Reflection.Assembly
        Dim _AsmPath As String
        Dim _DirInfo As IO.FileInfo
        Dim _Directorio As String

        _asm = System.Reflection.Assembly.GetExecutingAssembly
        _AsmPath = _asm.Location()
        _Directorio = System.IO.Path.GetDirectoryName(_AsmPath)
        _DirInfo = New IO.FileInfo(_Directorio & "\ElriVo.xml")

        Dim Doc As New XmlDocument
        Doc.Load(_DirInfo.FullName)
        ' Only add entries that already exist are updated. If a key is missing from the file,
        ' nothing is added, so that preference is silently not saved.
        For Each Nodo As XmlNode In Doc.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Stored as "1" for maximised and "0" for anything else, the same values
                    ' Configuraciones reads back.
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Nodo.Attributes.GetNamedItem("value").Value = color1
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Nodo.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        ' The whole document is saved over the original file, so every other entry is written back
        ' unchanged.
        Doc.Save(_DirInfo.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in texto, not through Handles. Escape, character 27, closes
    ''' the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Order matters: limpiar empties the inputs, texto sets captions and attaches the Escape
    ''' handler, then focus goes to the start date.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call limpiar()
        Call texto()
        Fecha1.Focus()

        ' Makes CheckBox1 the default choice, so a reversal uses proceso 2 unless CheckBox2 is
        ' also checked.
        CheckBox1.Checked = True
    End Sub
    ''' <summary>
    ''' Clears both dates, the branch and employee range boxes, and their description labels, then
    ''' leaves the caret in the start date.
    ''' </summary>
    Private Sub limpiar()
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""

        Me.TextBox3.Text = ""
        Me.TextBox4.Text = ""
        Me.Label8.Text = ""
        Me.Label7.Text = ""

        Me.Label11.Text = ""
        Me.Label12.Text = ""
        Me.Fecha1.Select()
    End Sub
    ''' <summary>
    ''' Sets all captions and tooltips in code. Since it also calls AddHandler, it must run only
    ''' once per form instance, or Escape would be handled more than once.
    ''' </summary>
    Private Sub texto()
        Me.Label2.Text = "Proceso - Cierre de Liquidación" & vbCrLf & _
                         "Recuerde que una vez realizado este proceso ya no es posible " & vbCrLf & _
                         "modificar los movimientos afectados"
        Me.Label4.Text = "Fecha de Inicio"
        Me.Label3.Text = "Fecha Fin"
        Me.Label6.Text = "Desde Sucursal*"
        Me.Label5.Text = "Hasta Sucursal*"
        Me.Label10.Text = "Desde Empleado*"
        Me.Label9.Text = "Hasta Empleado*"
        Me.Label2.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        Me.Label2.ForeColor = Color.Black
        Tool.SetToolTip(Me.cmdprocesar, "Procesa los Recibos en Cta.Cte, hasta la fecha indicada")
        Tool.SetToolTip(Me.cmdrevertir, "Revierte el ultimo cierre")
        Tool.SetToolTip(Me.Label4, "La Fecha apartir de la cual se tomara en cuenta para el cierre")
        Tool.SetToolTip(Me.Label3, "La Fecha hasta la cual se tendra en cuenta para el cierre")

        AddHandler MyBase.KeyPress, AddressOf Salir

    End Sub
    ''' <summary>
    ''' Loads the default currency via funcion.Predeterminado and takes the first row. Then it loads
    ''' decimals and rates in that order, because MonedaCotizacion needs codmoneda already set.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim tablaMoneda As New DataTable
            tablaMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", Principal.EmpCodigo, "PRIORIDAD").Tables("Table")
            If tablaMoneda.Rows.Count <> 0 Then
                codmoneda = tablaMoneda.Rows(0).Item("CODMONEDA")
                Call DecimalMoneda()
                Call MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch
            ' Rethrows to the caller. cmdprocesar_Click catches the exception, shows its message
            ' and abandons the process.
            Throw
        End Try
    End Sub
    Private Sub DecimalMoneda()
        ' The lookup is keyed by Principal.MONEDA1, not by codmoneda. A stored DECIMALES of 0
        ' forces whole amounts; any other value uses the global import precision.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", Principal.MONEDA1, Principal.EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = Principal.CANDECIMALESIMPORTE
        End If
    End Sub
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            ' Rates are fetched for the end date, Fecha2. The closing is valued at the rate in
            ' force on the last day of the period.
            dt = funcion.Moneda_Cotizacion(Principal.EmpCodigo, codmoneda, Me.Fecha2.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dt.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha2.Text)
            End If
        Catch ex As Exception
            Throw
        Finally
            ' Runs whether or not the query threw, so the DataTable is released even when the
            ' exception is rethrown.
            dt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Main closing flow. It checks the end date, loads currency data, rejects overlapping
    ''' closings, requires working days, validates the period, rejects an already processed period,
    ''' confirms with the user and finally inserts.
    ''' </summary>
    Private Sub cmdprocesar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdprocesar.Click
        Dim dias As String
        Dim FecFin As Date
        ' First checks that the end date parses, because MonedaPredeterminada needs it for the
        ' rate lookup before the full validaciones check runs.
        If Not Date.TryParse(Me.Fecha2.FechaCadena, FecFin) Then
            Mensaje("Debe Ingresar la Fecha Fin en el que se efectuará el cierre ")
            Me.Fecha2.Focus()
            Exit Sub
        End If

        Try
            Call MonedaPredeterminada()
        Catch ex As Exception
            Mensaje(ex.Message)
            Exit Sub
        End Try
        ' The filter must be built before the overlap check, so only closings inside the chosen
        ' branch and employee ranges count as overlapping.
        Call ArmarCondicion()
        'revisamos si los rangos de fechas no coinciden con cierres existentes
        If sentgenerar.validarfechaingresada(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Principal.EmpCodigo, condiciones) = True Then
            ' A True result from validarfechaingresada is taken as a clash with an existing
            ' closing. The dates and employee range are cleared, but the branch range is kept.
            Mensaje("Verifique.... Una o ambas fechas coincide con un cierre existente, Recuerde que no puede haber mas de un cierre en un mismo periodo de tiempo")
            Me.Fecha1.ResetText()
            Me.Fecha2.ResetText()

            Me.TextBox3.Text = ""
            Me.TextBox4.Text = ""

            Me.Label11.Text = ""
            Me.Label12.Text = ""
            Me.Fecha1.Focus()
        Else
            'verificamos el valor dias catalu, que debe estar ingresado 
            'para continuar
            dias = CStr(DIASLABORALES)
            ' DIASLABORALES converted to text. Both an empty value and "0" block the process,
            ' because a period must have working days.
            If dias = "" Or dias = "0" Then
                Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Else
                If validaciones() Then
                    ' Rebuilt here so the filter matches the range boxes as they are now, in case
                    ' they changed while the earlier messages were shown.
                    ArmarCondicion()
                    Dim cierre As Long
                    ' Looks for a closing of type 1 or 3 starting on the same date within the
                    ' filtered branches and employees. The aliases SS and E in the join must match
                    ' those ArmarCondicion writes into the filter.
                    cierre = funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL INNER JOIN EMPLEADO E ON P.CODEMPLEADO=E.CODEMPLEADO ", "fechadesde = '" & Replace(Me.Fecha1.Text, "'", "''") & "'  and tipocierre IN (1,3) " & Me.condiciones & "---", Me.Fecha1.Text, Principal.EmpCodigo)
                    If cierre > 0 Then 'Validamos que el proceso no se haya hecho previamente 
                        MsgBox("Este periodo ya fue Procesado/Cerrado", MsgBoxStyle.Information, "Recursos Humanos")
                        Me.Fecha1.Focus()
                    Else
                        If MsgBox("Esta Seguro que desea Continuar con el Proceso?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Proceso Cierre") = MsgBoxResult.Yes Then
                            Dim resultado As String
                            ' Passes the period, the payroll concepts and working days, the
                            ' currency data computed above, the user, the company and the filter.
                            ' The MDI progress bar is handed over so the insertion can report
                            ' progress.
                            resultado = CStr(sentgenerar.Insertarprocesocierre(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, _
                                        SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, _
                                        HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, FAENA, CLng(dias), CByte(IPS), canDecimales, codmoneda, _
                                        cotizacion1, cotizacion2, UsuCodigo, EmpCodigo, Me.condiciones, MDI.ProgressBar1))
                            ' The returned text is shown as is. All inputs are then cleared and
                            ' focus moves to the exit button, so the same period is not sent twice
                            ' by accident.
                            Mensaje(resultado)
                            Me.Fecha1.ResetText()
                            Me.Fecha2.ResetText()
                            Me.TextBox1.Text = ""
                            Me.TextBox2.Text = ""
                            Me.TextBox3.Text = ""
                            Me.TextBox4.Text = ""
                            Me.Label8.Text = ""
                            Me.Label7.Text = ""
                            Me.Label11.Text = ""
                            Me.Label12.Text = ""
                            Me.cmdsalir.Focus()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Accepts only a whole calendar month. Both dates must be set, in the same year and month, the
    ''' start must be day 1 and the end must be that month's last day. For example,
    ''' 01/02/2024–29/02/2024 passes, while 01/02/2023 needs an end date of 28/02/2023.
    ''' </summary>
    Public Function validaciones() As Boolean
        ' Each failure shows a message, puts focus on the field at fault and returns False, so
        ' callers just stop.
        If Me.Fecha1.FechaCadena = "" Then
            Mensaje("Debe Ingresar la Fecha Inicial en el que se efectuará el cierre")
            Me.Fecha1.Focus()
            Return False
        Else
            If Me.Fecha2.FechaCadena = "" Then
                Mensaje("Debe Ingresar la Fecha Fin en el que se efectuará el cierre ")
                Me.Fecha2.Focus()
                Return False
            Else
                If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena <> "" Then
                    ' Validamos Fecha en rango
                    If Fecha2.FechaDate < Fecha1.FechaDate Then
                        Mensaje("La fecha desde debe ser Menor")
                        Me.Fecha2.Focus()
                        Return False
                    Else
                        If Fecha2.FechaDate.Year <> Fecha1.FechaDate.Year Then
                            Mensaje("Las fechas deber ser del mismo Año...")
                            Me.Fecha1.Focus()
                            Return False
                        Else
                            If Fecha2.FechaDate.Month <> Fecha1.FechaDate.Month Then
                                Mensaje("Las fechas deben ser del mismo Mes... ")
                                Me.Fecha1.Focus()
                                Return False
                            Else
                                ' Validamos los días
                                If Fecha1.FechaDate.Day <> 1 Then
                                    Mensaje("La fecha desde debe empezar el 1º de cada Mes...")
                                    Me.Fecha1.Focus()
                                    Return False
                                Else
                                    ' The expected last day is fixed per month. February depends
                                    ' on Date.IsLeapYear for the end date's year.
                                    Select Case Fecha2.FechaDate.Month
                                        Case 1, 3, 5, 7, 8, 10, 12
                                            If Fecha2.FechaDate.Day <> 31 Then
                                                Mensaje("La fecha Hasta debe terminar el 31 del Mes ingresado")
                                                Me.Fecha2.Focus()
                                                Return False
                                            End If
                                        Case 4, 6, 9, 11
                                            If Fecha2.FechaDate.Day <> 30 Then
                                                Mensaje("La fecha Hasta debe terminar el 30 del Mes ingresado")
                                                Me.Fecha2.Focus()
                                                Return False
                                            End If
                                        Case 2
                                            If Date.IsLeapYear(Fecha2.FechaDate.Year) Then
                                                If Fecha2.FechaDate.Day <> 29 Then
                                                    Mensaje("La fecha Hasta debe terminar el 29 del Mes ingresado")
                                                    Me.Fecha2.Focus()
                                                    Return False
                                                End If
                                            Else
                                                If Fecha2.FechaDate.Day <> 28 Then
                                                    Mensaje("La fecha Hasta debe terminar el 28 del Mes ingresado")
                                                    Me.Fecha2.Focus()
                                                    Return False
                                                End If
                                            End If
                                    End Select
                                End If
                            End If
                        End If
                    End If
                    ' Fin validaciones de fechas
                Else
                    Mensaje("Ingrese las Fechas...")
                    Me.Fecha1.Focus()
                    Return False
                End If
                ' Reached only when no check above returned False, so the period is a complete
                ' month.
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Warns as soon as the start date is left empty and sends focus back to it.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        If Me.Fecha1.FechaCadena = "" Then
            Mensaje("Debe Indicar la Fecha Inicial en el que se efectuará el cierre")
            Me.Fecha1.Focus()
        End If
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        If Me.Fecha2.FechaCadena = "" Then
            Mensaje("Debe Indicar la Fecha Fin en el que se efecutara el cierre ")
            Me.Fecha2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' StringCadena is the set of allowed characters. Anything outside it is swallowed through
    ''' e.Handled. Enter moves to the end date, and an asterisk fills in the first day of the
    ''' current month.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then Me.Fecha2.Focus()
            ' The text is built day first, for example "01/3/2025". It relies on the current
            ' culture reading dates as day/month/year.
            If Keyascii = 42 Then Me.Fecha1.Text = CDate("01" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as the start date. Enter moves to the first branch box, and an asterisk fills in
    ''' the last day of the current month.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then Me.TextBox1.Focus()
            If Keyascii = 42 Then
                Select Case Now.Month
                    Case 1, 3, 5, 7, 8, 10, 12
                        Me.Fecha2.Text = CDate("31" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                    Case 2
                        ' February is first set to the 28th, and that new date's year is tested.
                        ' In a leap year such as 2024 it is then replaced with the 29th.
                        Me.Fecha2.Text = CDate("28" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                        If Date.IsLeapYear(Fecha2.FechaDate.Year) Then
                            Me.Fecha2.Text = CDate("29" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                        End If
                    Case 4, 6, 9, 11
                        Me.Fecha2.Text = CDate("30" & "/" & Now.Month & "/" & Now.Year).ToShortDateString
                End Select
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An asterisk opens the generic SUCURSAL search. The chosen row comes back through the shared
    ''' Campo_*_tablas values.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then Me.TextBox2.Focus()
            If Keyascii = 42 Then

                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

                ' A key of 0 means nothing was chosen, so the box keeps its old value. Otherwise
                ' the code goes into Tag, the number into Text and the name into Label8.
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox1.Tag = Campo_clave_tablas
                    Me.TextBox1.Text = Campo_numero_tablas
                    Me.Label8.Text = Campo_descripcion_tablas
                End If
                ' The asterisk itself is swallowed, so it never ends up in the branch number.
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as TextBox1, but for the upper end of the branch range. Its description goes to
    ''' Label7 and Enter moves to the first employee box.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then Me.TextBox3.Focus()
            If Keyascii = 42 Then

                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    Me.TextBox2.Tag = Campo_clave_tablas
                    Me.TextBox2.Text = Campo_numero_tablas
                    Me.Label7.Text = Campo_descripcion_tablas
                End If
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys move through the inputs in order: Fecha1, Fecha2, TextBox1, TextBox2, TextBox3,
    ''' TextBox4. Up here keeps focus on the first field.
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
                Me.TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub textbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub textbox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub cmdsalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdsalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reverses a closing for the entered period and filter, unless it was already posted to
    ''' accounting.
    ''' </summary>
    Private Sub cmdrevertir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdrevertir.Click
        Dim proceso As Long
        Dim resultado As String
        Dim desde As String
        Dim hasta As String


        Try
            proceso = 0 'porque lo anulamos y nunca debe tener un cierre por tipover, si un cierre definitivo por tipover = 1
            desde = Me.Fecha1.FechaCadena
            hasta = Me.Fecha2.FechaCadena


            ' Uses the same whole-month validation as processing, so only a full month can be
            ' reversed.
            If validaciones() Then
                Call ArmarCondicion()

                Dim cierre As Long
                ' Finds the closing of type 3 or 7 for this start date within the filter. Its code
                ' is then searched for in MOVIASIENTOMOVI.
                cierre = funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL INNER JOIN EMPLEADO E ON P.CODEMPLEADO=E.CODEMPLEADO", "fechadesde = '" & Replace(Me.Fecha1.Text, "'", "''") & "' AND  TIPOCIERRE IN(3,7) " & Me.condiciones & "---", Me.Fecha1.Text, Principal.EmpCodigo)
                ' A closing referenced by posted entries, either as CODCIERRESUELDO or as
                ' CODCIERRESUELDOLIQ, cannot be reversed. Each check stops the reversal on its
                ' own.
                If funcion.Validar_Tabla_Sin_Empresa("CODCIERRESUELDO", "MOVIASIENTOMOVI", "CODCIERRESUELDO", CStr(cierre)) > 0 Then
                    MsgBox("Este periodo ya fue Integrado", MsgBoxStyle.Information, "Recursos Humanos")
                    Me.Fecha1.Focus()
                    Exit Sub
                End If
                If funcion.Validar_Tabla_Sin_Empresa("CODCIERRESUELDOLIQ", "MOVIASIENTOMOVI", "CODCIERRESUELDOLIQ", CStr(cierre)) > 0 Then
                    MsgBox("Este periodo ya fue Integrado", MsgBoxStyle.Information, "Recursos Humanos")
                    Me.Fecha1.Focus()
                    Exit Sub
                End If

                ' CheckBox2 takes priority. If both are checked proceso is 1, with only CheckBox1
                ' it is 2, and with neither it stays 0.
                If Me.CheckBox2.Checked = True Then
                    proceso = 1
                ElseIf Me.CheckBox1.Checked = True Then
                    proceso = 2
                End If

                If MsgBox("Esta Seguro que desea Continuar con la Reversión?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Proceso Cierre") = MsgBoxResult.Yes Then
                    ' The delete call receives the same dates and filter as the checks above, plus
                    ' the company and the proceso chosen by the checkboxes.
                    resultado = CStr(sentgenerar.Eliminarprocesocierre(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, Me.condiciones, Principal.EmpCodigo, proceso))
                    Mensaje(resultado)
                    Call limpiar()
                End If
            End If
        Catch ex As Exception
            ' Any failure in validation, lookup or deletion is reported here instead of escaping
            ' the click handler.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' descripcion_rango fills Label8 from the branch number typed in. Its returned text is
        ' passed straight to Mensaje.
        Mensaje(funcion.descripcion_rango(Me.TextBox1, Me.Label8, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", CStr(Principal.EmpCodigo)))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox2, Me.Label7, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", CStr(Principal.EmpCodigo)))
    End Sub


    ''' <summary>
    ''' Builds the SQL filter from the four range boxes. Quotes are doubled, and each bound is used
    ''' alone when the other is empty. For example, branches "2" to "" gives " AND SS.NUMSUCURSAL
    ''' &gt;= '2'", and both boxes empty gives no branch condition at all.
    ''' </summary>
    Private Sub ArmarCondicion()
        ' Reset first, so filters from an earlier click never carry over.
        condiciones = ""
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL >= '" & Replace(Me.TextBox1.Text, "'", "''") & "' AND SS.NUMSUCURSAL <= '" & Replace(Me.TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL >= '" & Replace(Me.TextBox1.Text, "'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condiciones = condiciones & " AND SS.NUMSUCURSAL <= '" & Replace(Me.TextBox2.Text, "'", "''") & "' "
        End If

        ' Employee bounds use the alias E, so any query this fragment is appended to must join
        ' EMPLEADO as E.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condiciones = condiciones & "AND E.NUMEMPLEADO >= '" & Replace(Me.TextBox3.Text, "'", "''") & "' AND E.NUMEMPLEADO <= '" & Replace(Me.TextBox4.Text, "'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condiciones = condiciones & "AND E.NUMEMPLEADO >= '" & Replace(Me.TextBox3.Text, "'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condiciones = condiciones & "AND E.NUMEMPLEADO <= '" & Replace(Me.TextBox4.Text, "'", "''") & "' "

        End If

    End Sub
    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' Same as the branch checks, but for employees. The description is surname and first name
        ' joined, and it is shown in Label11.
        Mensaje(funcion.descripcion_rango(Me.TextBox3, Me.Label11, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(Principal.EmpCodigo)))
    End Sub
    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(Me.TextBox4, Me.Label12, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(Principal.EmpCodigo)))
    End Sub
    ''' <summary>
    ''' An asterisk opens the employee search with extra columns for first name, identity document
    ''' and IPS number. Enter moves to the upper employee box.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then Me.TextBox4.Focus()
            If Keyascii = 42 Then

                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    Me.TextBox3.Tag = Campo_clave_tablas
                    Me.TextBox3.Text = Campo_numero_tablas
                    ' The label is filled by a separate lookup of the trimmed surname and first
                    ' name by employee code, not from the search's returned description.
                    Me.Label11.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), Principal.EmpCodigo)
                End If
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            ' Enter on the last range field moves to the process button, so the form can be filled
            ' in and run from the keyboard.
            If Keyascii = 13 Then Me.cmdprocesar.Focus()
            If Keyascii = 42 Then

                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    Me.TextBox4.Tag = Campo_clave_tablas
                    Me.TextBox4.Text = Campo_numero_tablas
                    Me.Label12.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), Principal.EmpCodigo)
                End If
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

    End Sub
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged

    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Down on the last field keeps focus where it is, and Up returns to the lower employee bound.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

End Class
