' Collects a movement type, a date range, optional from/to bounds for department, division and
' employee, a day count, and a currency with two rates, then hands them to the MireVia.Generacion
' object held in sentGenerar. Load fixes the movement type from TIPOMOVIMIENTOSUELDO, presets the
' current month and loads the default currency. The chosen currency code lives in TextBox8.Tag and
' its decimal count in canDecimales. Each lookup box keeps its database key in Tag and its number
' in Text, and ArmarCondicion turns those numbers into the SQL fragment kept in condicion.
' cmdGenerar_Click must rebuild that fragment and refresh the rates before the existence query and
' the generation call read them.
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO
Imports WinPopup
Imports System.ComponentModel
Imports LaMarvin.Windows.Forms
''' <summary>
''' Generates advance vacation movements for a date range, optionally filtered by department,
''' division and employee. Generation is refused for a closed period, an existing movement in the
''' range, or an empty or zero day count. Window state and gradient colours persist in ElriVo.xml.
''' </summary>
Public Class GenerarVacacionesAnticipadas

    ''' <summary>
    ''' Texto sets its SUELDO to CUOTA on load. cmdGenerar_Click calls its generation method and
    ''' passes the returned value to Mensaje.
    ''' </summary>
    Private sentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' SQL fragment of AND clauses that filters by department, division and employee. It is empty
    ''' when no bound is given, rebuilt by ArmarCondicion and reset by Limpiar.
    ''' </summary>
    Private condicion As String
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Decimal places sent to the generation call. DecimalMoneda sets it to 0 when the chosen
    ''' currency has DECIMALES = 0, and to CANDECIMALESIMPORTE otherwise.
    ''' </summary>
    Private canDecimales As Integer
    Private porcentaje As Decimal
    Private importe As Decimal
    Private codmoneda As Long
    Private cotizacion1 As String
    Private cotizacion2 As String
    Private cotizacion3 As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Color1 and Color2 are assigned only here.
    ''' Color.Name returns the known name for predefined colours and a hex ARGB string
    ''' otherwise.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor across the whole client area. The base class background is not drawn.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim lgBrush As System.Drawing.Brush
        ' An empty client rectangle, as when the form is minimised, makes the LinearGradientBrush
        ' constructor throw. The empty Catch then skips painting for that pass.
        Try
            lgBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not (lgBrush Is Nothing) Then
                lgBrush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Refresh repaints the whole form, because the gradient is stretched over ClientRectangle and
    ''' must be redrawn for the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from beside the executing assembly. Under configuration/Usuario, the add
    ''' entry whose key is the form Name holds "1" for maximised, and any other value means normal.
    ''' Keys Name &amp; "Color1" and Name &amp; "Color2" hold colour names. A missing file makes
    ''' Load throw; a missing Usuario element makes the loop throw, because the indexer returns
    ''' Nothing.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Ruta As String
        Dim ArchivoInfo As System.IO.FileInfo
        Ruta = Ensamblado.Location
        ArchivoInfo = New IO.FileInfo(Path.GetDirectoryName(Ruta) + "\ElriVo.xml")
        Dim getNod As Xml.XmlNode
        Dim Doc As New Xml.XmlDocument
        Doc.Load(ArchivoInfo.FullName)
        For Each getNod In Doc("configuration")("Usuario")
            If getNod.Name = "add" Then
                If getNod.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If getNod.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If getNod.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' A custom colour is saved as its hexadecimal ARGB name, which ColorDesdeNombre reads back.
                    TopLeftColor.Color = ColorDesdeNombre(getNod.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If getNod.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(getNod.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Does the reverse of Configuraciones. The same ElriVo.xml is loaded, the existing add entries
    ''' for this form get "1" or "0" for the window state and Color.Name for each colour, and the
    ''' whole document is saved. Only entries already in the file are updated; none are created.
    ''' Because this runs in Closing, a missing file or Usuario element throws while the form
    ''' closes.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Ruta As String
        Dim ArchivoInfo As System.IO.FileInfo
        Ruta = Ensamblado.Location
        ArchivoInfo = New IO.FileInfo(Path.GetDirectoryName(Ruta) + "\ElriVo.xml")
        Dim getNod As Xml.XmlNode
        Dim Doc As New Xml.XmlDocument
        Doc.Load(ArchivoInfo.FullName)
        For Each getNod In Doc("configuration")("Usuario")
            If getNod.Name = "add" Then
                If getNod.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        getNod.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        getNod.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If getNod.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    getNod.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If getNod.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    getNod.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        'Grabar configuracion actual
        Doc.Save(ArchivoInfo.FullName)
    End Sub
    ''' <summary>
    ''' Texto attaches this to the form's KeyPress. Character code 27 is Esc, which closes the form
    ''' and so triggers _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Returns the form to its starting state: filters, labels and rate boxes are emptied, the date
    ''' range is reset to the current month and the default currency is reloaded. TextBox7 and its
    ''' Tag are not touched, so the movement type set on load survives every clear.
    ''' </summary>
    Private Sub Limpiar()
        Me.condicion = ""
        Fecha1.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label19.Text = ""

        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""

        ' The rate boxes show CANDECIMALESIMPORTE decimals only when DecimalPrincipal returns true
        ' for the company; otherwise they show whole numbers.
        If funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If
        ' The month is not zero-padded, so for the third month the text starts "01/3/". Fecha3
        ' takes its day from DaysInMonth, so February gives 28 or 29 depending on the leap year.
        Fecha1.Text = "01/" & Now.Month.ToString & "/" & Now.Year.ToString
        Fecha3.Text = System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString
        CheckBox1.Checked = True

        ' The default currency and its rates are loaded only once Fecha1 yields a non-empty
        ' FechaCadena, because MonedaCotizacion looks up the rate for that date.
        If Fecha1.FechaCadena <> "" Then
            Call MonedaPredeterminada()
        End If
    End Sub
    ''' <summary>
    ''' Called once from _Load after Limpiar. Sets captions and tooltips, primes the generator, and
    ''' sets both dates again through CDate so they show in the short-date format.
    ''' </summary>
    Private Sub Texto()
        ' Set before any generation so the generator has the value when cmdGenerar_Click calls it.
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
        '-------------------------------
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        ' CDate parses with the current culture, so these day-first strings are read as intended
        ' where the culture puts the day first. ToShortDateString then formats them back in that
        ' culture.
        Fecha3.Text = CDate(System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        '-------------------------------

        ' Set up the ToolTip text for the Object
        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        ' Texto runs once per form instance, so Salir is attached once. Calling Texto again would
        ' attach it a second time.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' The order matters. Limpiar presets the dates and loads the currency, Texto rewrites the
    ''' dates and captions, Configuraciones applies the saved window state and colours, and finally
    ''' the movement type is fixed.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Call Texto()
        Call Configuraciones()
        ' Fixes the movement type code that the three queries below look up. TextBox7 therefore
        ' starts filled and the user need not pick a type.
        VACACIONESANTICIPADAS = 29
        ' Each result gets vbCrLf appended. Where the value is read back, the existence query
        ' trims TextBox7.Text, and Val on TextBox7.Tag stops at the first non-digit, so a code
        ' followed by a line break still yields the code.
        TextBox7.Text = funcion.ExecuteScalar(" SELECT NUMTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & VACACIONESANTICIPADAS & " ") & vbCrLf
        TextBox7.Tag = funcion.ExecuteScalar(" SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & VACACIONESANTICIPADAS & " ") & vbCrLf
        Label15.Text = funcion.ExecuteScalar(" SELECT DESTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & VACACIONESANTICIPADAS & " ") & vbCrLf

    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order: form validations, closed-period check, rate refresh,
    ''' filter rebuild, reading type settings, existence check, day-count checks, and only then the
    ''' generation call. Any failed check returns without calling the generator.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click

        ' Validaciones reports its own failure and moves focus, so a False result simply ends the
        ' click.
        If Validaciones() Then
            ' Verificar si la fecha no está dentro de un cierre 
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                ' Reached when Validar_Tabla returns a positive value for the fragment above. That
                ' fragment asks for a PROCESOCIERRE row of TIPOCIERRE 1 for this company whose
                ' FECHADESDE to FECHAHASTA span contains Fecha1.
                MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbCrLf & " NO es posible Generar..", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Refreshes the rate boxes for the current Fecha1. A missing rate only produces a
            ' message, and generation continues with the rates already in the boxes.
            Call MonedaCotizacion()
            ' Must run before the existence query, which appends condicion. This way the check and
            ' the generation both use the filter as currently typed.
            Call ArmarCondicion()

            Dim Existe As Object

            ' tipo comes from CONCEPTOSFIJOS for the movement code and is passed to the generator.
            ' CDec makes it a Decimal before it is held as Object.
            Dim tipo As Object = CDec(funcion.Descripcion_Tabla("''), ISNULL(tipo, 0", "CONCEPTOSFIJOS", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo))
            porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo)
            importe = funcion.Descripcion_Tabla("''), ISNULL(IMPORTE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo)

            ' Verificar si ya existe movimiento de vacaciones en el periodo
            Existe = funcion.ExecuteScalar("select M.CODMOVI from MOVISUELDO m  inner join TIPOMOVIMIENTOSUELDO t on m.CODTIPOMOV=t.CODTIPOMOV " & vbCrLf & _
                   " inner join MOVISUELDODETALLE md on m.CODMOVI=md.CODMOVI  inner join EMPLEADO e on md.CODEMPLEADO=e.CODEMPLEADO " & vbCrLf & _
                   " inner join DEPARTAMENTOEMPRESA d on e.CODDEPARTAMENTO=d.CODDEPARTAMENTO inner join DIVISIONEMPRESA DI on e.CODDIVISION=DI.CODDIVISION " & vbCrLf & _
                   " where FECHAMOVI between CAST('" & Fecha1.Text.Replace("'", "''") & "' AS DATETIME) and CAST('" & Fecha3.Text.Replace("'", "''") & "' AS DATETIME) and t.NUMTIPOMOV= '" & TextBox7.Text.Trim.Replace("'", "''") & "' " & vbCrLf & _
                   " " & condicion & " ")

            ' Existe is Nothing when no movement matches, and comparing that with "0" is a text
            ' comparison of an empty string, which is false. A numeric CODMOVI such as 15 is
            ' compared as a number with 0, so any positive code stops generation.
            If Existe > "0" Then
                ' Substring(3, 7) skips the first three characters and takes seven, so a
                ' ten-character day/month/year string yields its month/year part. A shorter
                ' FechaCadena makes it throw.
                Mensaje("Ya existe un movimiento generado en el periodo. " & Fecha1.FechaCadena.Substring(3, 7) & "")
                Exit Sub
            End If

            ' The day count is checked only here, after the database checks; Validaciones does not
            ' look at TextBox9.
            If TextBox9.Text = "" Then
                Mensaje("El campo Días de Vacaciones no puede estar Vacío")
                TextBox9.Focus()
                Exit Sub
            End If

            ' CDbl accepts any numeric text the key filter let through. The value is later passed
            ' through CInt, which rounds to the nearest integer with halves going to even, so 2.5
            ' becomes 2 and 3.5 becomes 4.
            If CDbl(TextBox9.Text) = 0 Then
                Mensaje("El campo Días de Vacaciones no puede ser  0")
                TextBox9.Focus()
                Exit Sub
            End If


            ' The filter sent here adds E.FECHASALIDA IS NULL, so generation covers only employees
            ' without an exit date, while the existence query checks the same ranges without that
            ' clause. The rate boxes pass their TxtMonedaBase values, and the currency code comes
            ' from TextBox8.Tag as set by MonedaPredeterminada.
            Mensaje(sentGenerar.GenerarVacacionesaAnticipadas(CType(Val(TextBox7.Tag), Long), Fecha1.FechaCadena, Fecha3.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & "AND E.FECHASALIDA IS NULL  ", canDecimales, MDI.ProgressBar1, tipo, CInt(TextBox9.Text)))

            ' Clearing after a run also reloads the default currency and its rates, ready for the
            ' next period.
            Call Limpiar()
        End If


    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Call Limpiar()
    End Sub
    ''' <summary>
    ''' Same pattern as the other lookup boxes. Characters not found in StringCadena are swallowed,
    ''' Enter moves on to Fecha1, and '*' (code 42) opens the lookup unless TextBox7 is read-only.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha1.Focus()
            End If

            If KeyAscii = 42 And TextBox7.ReadOnly = False Then
                '--------- Textbox de Tabla y campo de BD, CodigoTabla y CodigoBD,numerocodigo,&Descripcion
                Call Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")

                ' A non-zero Campo_clave_tablas after Buscar_Tabla counts as a pick: the key goes
                ' to Tag, the visible number to Text and the description to the label. Zero leaves
                ' the previous values in place.
                If Campo_clave_tablas <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label15.Text = Campo_descripcion_tablas
                End If
                ' Zeroing KeyAscii marks the '*' as handled, so it never reaches the text.
                KeyAscii = 0
            End If
        End If
        ' Only zeroed keys are suppressed; Enter is passed on after focus has moved.
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter moves to Fecha3, and '*' passes the date control's own Mensaje on. No key is
    ''' suppressed here.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            Fecha3.Focus()
        End If

        If KeyAscii = 42 Then
            ' Mensaje de Error al cargar la Fecha Inferior a la Fecha Actual
            Call Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then

            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas <> 0 Then

                End If

                KeyAscii = 0
            End If

        End If

        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter moves to TextBox2, and '*' looks up DEPARTAMENTOEMPRESA to fill the lower department
    ''' bound.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If

            If KeyAscii = 42 Then
                '--------- Textbox de Tabla y campo de BD, CodigoTabla y CodigoBD,numerocodigo,&Descripcion
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter moves to TextBox5, and '*' fills the upper department bound from DEPARTAMENTOEMPRESA.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If

            If KeyAscii = 42 Then
                '--------- Textbox de Tabla y campo de BD, CodigoTabla y CodigoBD,numerocodigo,&Descripcion
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter moves to TextBox6, and '*' fills the lower division bound from DIVISIONEMPRESA.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If

            If KeyAscii = 42 Then
                '--------- Textbox de Tabla y campo de BD, CodigoTabla y CodigoBD,numerocodigo,&Descripcion
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter moves to TextBox3, and '*' fills the upper division bound from DIVISIONEMPRESA.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If

            If KeyAscii = 42 Then
                '--------- Textbox de Tabla y campo de BD, CodigoTabla y CodigoBD,numerocodigo,&Descripcion
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The employee lookup adds columns for name, identity document and IPS number. Enter moves to
    ''' TextBox4.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If

            If KeyAscii = 42 Then
                '--------- Textbox de Tabla y campo de BD, CodigoTabla y CodigoBD,numerocodigo,&Descripcion
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "CODEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' The label is read back from EMPLEADO as the trimmed surname and name joined
                    ' by a space.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Upper employee bound. Enter moves to TextBox9, the day count.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox9.Focus()
            End If

            If KeyAscii = 42 Then
                '--------- Textbox de Tabla y campo de BD, CodigoTabla y CodigoBD,numerocodigo,&Descripcion
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "CODEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")

                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up goes to TextBox4 and Down to Fecha1. The arrow chain TextBox7, Fecha1, Fecha3 stops at
    ''' Fecha3, whose Down key is swallowed. Setting Handled keeps the arrow from also moving the
    ''' caret.
    ''' </summary>
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down

                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Top of the filter chain: Up is swallowed without moving focus and Down goes to TextBox2.
    ''' From here the arrows run TextBox1, TextBox2, TextBox5, TextBox6, TextBox3, TextBox4,
    ''' TextBox9 and cmdGenerar.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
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
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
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
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
    End Sub

    ''' <summary>
    ''' Leaving Fecha1 reloads the default currency, so the decimals and rates follow the new date.
    ''' An empty date skips the reload.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Mensaje de Error al cargar la Fecha Inferior a la Fecha Actual
        Call Mensaje(Fecha1.Mensaje)

        If Fecha1.FechaCadena <> "" Then
            Call MonedaPredeterminada()
        End If
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' descripcion_rango receives the box, its label and the table details, and whatever text it
    ''' returns is passed to Mensaje. Each bound uses the same call with its own table and columns.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox1, Me.Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox2, Me.Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox5, Me.Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox6, Me.Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Employee bounds use CODEMPLEADO as the number column and APELLIDO +' '+ NOMBRE as the
    ''' description expression.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox3, Me.Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))

    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox4, Me.Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Returns False at the first failing check, after reporting it and focusing the box to
    ''' correct. The day count, the closed-period check and the duplicate check are left to
    ''' cmdGenerar_Click.
    ''' </summary>
    Public Function Validaciones() As Boolean

        If TextBox7.Text = "" Then
            Call Mensaje("Ingrese un tipo de Movimiento")
            TextBox7.Focus()
            Return False
        End If
        If Fecha1.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' Department and division bounds are compared as text, character by character. So "10"
            ' sorts before "9" and a range from 9 to 10 is refused, while "09" to "10" passes.
            If TextBox2.Text < TextBox1.Text Then
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If


        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If


        ' Employee bounds are compared through the lookup keys in Tag. A Tag that is still Nothing
        ' compares as zero, so this check runs only when both bounds came from a lookup.
        If TextBox3.Tag > 0 And TextBox4.Tag > 0 Then
            If TextBox3.Tag > TextBox4.Tag Then
                Call Mensaje("El Hasta no puede ser menor al Desde. Favor verifique.")
                TextBox4.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Each bound pair gives a closed range when both boxes are filled, a one-sided range when only
    ''' one is, and nothing when both are empty. For example, a lower department bound of "3" with
    ''' no upper bound yields AND D.NUMDEPARTAMENTO &gt;= '3'. Values are quoted as text with single
    ''' quotes doubled, and every clause starts with AND so the fragment can follow an existing
    ''' WHERE.
    ''' </summary>
    Private Sub ArmarCondicion()

        Me.condicion = ""
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            Me.condicion = Me.condicion & "AND D.NUMDEPARTAMENTO >= '" & Me.TextBox1.Text.Replace("'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & Me.TextBox2.Text.Replace("'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            Me.condicion = Me.condicion & "AND D.NUMDEPARTAMENTO >= '" & Me.TextBox1.Text.Replace("'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            Me.condicion = Me.condicion & "AND D.NUMDEPARTAMENTO <= '" & Me.TextBox2.Text.Replace("'", "''") & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            Me.condicion = Me.condicion & "AND DI.NUMDIVISION >= '" & Me.TextBox5.Text.Replace("'", "''") & "' AND DI.NUMDIVISION <= '" & Me.TextBox6.Text.Replace("'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            Me.condicion = Me.condicion & "AND DI.NUMDIVISION >= '" & Me.TextBox5.Text.Replace("'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            Me.condicion = Me.condicion & "AND DI.NUMDIVISION <= '" & Me.TextBox6.Text.Replace("'", "''") & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            Me.condicion = Me.condicion & "AND E.CODEMPLEADO >= '" & Me.TextBox3.Text.Replace("'", "''") & "' AND E.CODEMPLEADO <= '" & Me.TextBox4.Text.Replace("'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            Me.condicion = Me.condicion & "AND E.CODEMPLEADO >= '" & Me.TextBox3.Text.Replace("'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            Me.condicion = Me.condicion & "AND E.CODEMPLEADO <= '" & Me.TextBox4.Text.Replace("'", "''") & "' "
        End If
        ' When the movement type's Tag equals IPS, only employees with a FECHAINGRESOIPS are
        ' included.
        If TextBox7.Tag = IPS Then
            'Ips
            condicion = condicion & "AND E.FECHAINGRESOIPS IS NOT NULL"
        End If

    End Sub
    ''' <summary>
    ''' TextBox8.Tag must be set before DecimalMoneda and MonedaCotizacion, since both read it. An
    ''' empty result only shows a message and keeps the previous currency. Any exception is
    ''' shown, with the same effect.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try

            Dim dtMoneda As New DataTable
            ' Predeterminado receives the code, number and description columns of MONEDA plus
            ' PRIORIDAD. Only the first row of the result is used.
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")

            If dtMoneda.Rows.Count <> 0 Then
                TextBox8.Tag = dtMoneda.Rows(0).Item("CODMONEDA")
                TextBox8.Text = dtMoneda.Rows(0).Item("NUMMONEDA")
                Label19.Text = dtMoneda.Rows(0).Item("DESMONEDA")
                Call DecimalMoneda()
                Call MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If

        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Takes the first rate row for the currency in TextBox8.Tag on Fecha1. If there is no row, it
    ''' shows a message and leaves the rate boxes as they were. Exceptions are shown.
    ''' </summary>
    Private Sub MonedaCotizacion()

        Dim dtCotizacionMoneda As New DataTable

        Try
            dtCotizacionMoneda = funcion.Moneda_Cotizacion(EmpCodigo, TextBox8.Tag, Fecha1.FechaCadena).Tables("Table")

            If dtCotizacionMoneda.Rows.Count <> 0 Then
                ' Both sale rates go in through TextoSQL after CDec, so a DBNull in either column
                ' throws and the Catch reports it.
                TxtMoneda1.TextoSQL(CDec(dtCotizacionMoneda.Rows(0).Item("COTIZACION1VENTA")))
                TxtMoneda2.TextoSQL(CDec(dtCotizacionMoneda.Rows(0).Item("COTIZACION2VENTA")))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "")

            End If

        Catch ex As Exception
            Mensaje(ex.Message)

        Finally

            ' Disposes the table whether or not the lookup succeeded.
            dtCotizacionMoneda.Dispose()

        End Try
    End Sub
    ''' <summary>
    ''' Reads DECIMALES for the currency in TextBox8.Tag. Zero gives generation 0 decimals, and any
    ''' other value gives CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()

        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox8.Tag), EmpCodigo) = 0 Then
            Me.canDecimales = 0
        Else
            Me.canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    ''' <summary>
    ''' Leaving Fecha3 only passes its Mensaje on; unlike Fecha1, it does not reload the currency.
    ''' </summary>
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Call Mensaje(Fecha3.Mensaje)
    End Sub

    ''' <summary>
    ''' Enter moves on to TextBox1, which joins the Enter chain from the dates to the filter boxes.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox1.Focus()
        End If

        If KeyAscii = 42 Then
            ' Mensaje de Error al cargar la Fecha Inferior a la Fecha Actual
            Call Mensaje(Fecha3.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Up returns to Fecha1. Down is swallowed, so the arrow keys do not cross from the dates into
    ''' the filter boxes.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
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
    ''' Every key that passes the StringCadena filter is also zeroed after the Enter check, so this
    ''' handler lets no character into the box. Enter still moves focus to cmdGenerar.
    ''' </summary>
    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdGenerar.Focus()
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True

            Case Keys.Down
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Letters are refused with a message box even when StringCadena allows them, and Enter moves
    ''' to cmdGenerar. Any other character found in StringCadena goes through.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If (KeyAscii >= Asc("a") And KeyAscii <= Asc("z")) Or (KeyAscii >= Asc("A") And KeyAscii <= Asc("Z")) Then
                MsgBox("Nada de letras")
                KeyAscii = 0
                TextBox9.Focus()
            ElseIf KeyAscii = 13 Then

                cmdGenerar.Focus()

            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up returns to TextBox4 and Down goes to cmdGenerar, the end of the filter chain.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                cmdGenerar.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub
End Class
