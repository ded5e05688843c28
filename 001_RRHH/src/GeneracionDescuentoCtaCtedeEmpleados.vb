''' <summary>
''' Screen that generates salary deductions from employees' current-account balances. The filters
''' become a SQL fragment, and generation is delegated to sentGenerar.
''' </summary>
Public Class GeneracionDescuentoCtaCtedeEmpleados
    ''' <summary>
    ''' One generator per form. Texto sets its SUELDO during Load, before any Generar click can use
    ''' it.
    ''' </summary>
    Private sentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' Color1 and Color2 hold the colour names of the last change. condicion
    ''' is rebuilt on every Generar click.
    ''' </summary>
    Dim condicion, Color1, Color2 As String
    ''' <summary>
    ''' Decimal places passed to the generator: 0 for a currency with no decimals, otherwise
    ''' CANDECIMALESIMPORTE. Set by DecimalMoneda.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' The background gradient is drawn from these two pickers, so the form is repainted as
        ' soon as either changes.
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'this method paints the form's background
        Dim brocha As Brush
        ' LinearGradientBrush throws on an empty rectangle, for example a minimized form. The
        ' exception is dropped so painting just skips that pass.
        Try
            brocha = New System.Drawing.Drawing2D.LinearGradientBrush( _
            ClientRectangle, _
            TopLeftColor.Color, _
            BottomRightColor.Color, _
            System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brocha, ClientRectangle)
        Catch ex As Exception
        Finally
            ' brocha stays Nothing if the constructor threw, so it is disposed only when it was
            ' created.
            If Not brocha Is Nothing Then
                brocha.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient spans ClientRectangle, so a resize needs a full repaint rather than just
        ' the newly exposed strip.
        Refresh()
    End Sub
    ''' <summary>
    ''' Restores window state and gradient colours from ElriVo.xml beside the executing assembly.
    ''' </summary>
    Private Sub Configuraciones()
        Dim obj As System.Reflection.Assembly
        Dim Archivo As System.IO.FileInfo
        Dim ArchivoElriVo As System.Xml.XmlDocument
        Dim Nodo As System.Xml.XmlNode
        Dim file As String

        obj = System.Reflection.Assembly.GetExecutingAssembly
        file = obj.Location

        Dim directorio As String = System.IO.Path.GetDirectoryName(file)
        ' The file must exist next to the assembly. Load throws otherwise, and that happens inside
        ' the form's Load.
        Archivo = New System.IO.FileInfo(directorio & "\ElriVo.xml")
        ArchivoElriVo = New System.Xml.XmlDocument
        ' With no resolver, external DTDs and entities in the file are not fetched.
        ArchivoElriVo.XmlResolver = Nothing
        ArchivoElriVo.Load(Archivo.FullName)

        ' Every "add" node under configuration/Usuario must carry both key and value. GetNamedItem
        ' returns Nothing for a missing attribute, and the .Value access then fails.
        For Each Nodo In ArchivoElriVo("configuration")("Usuario")
            If Nodo.Name = "add" Then
                ' Keys are built from the form's Name, which the designer sets to
                ' "GeneracionDescuentoCtaCte", not the class name. Renaming the form orphans its
                ' saved settings.
                If Nodo.Attributes.GetNamedItem("key").Value = Name.ToString Then

                    ' "1" means maximized. Any other value, including an empty one, means normal.
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    ' ColorDesdeNombre reads the names Color.Name produces in ColorChanged, known or
                    ' hexadecimal.
                    TopLeftColor.Color = ColorDesdeNombre(CType(Nodo.Attributes.GetNamedItem("value").Value.ToString, System.String))
                End If

                If Nodo.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(CType(Nodo.Attributes.GetNamedItem("value").Value.ToString, System.String))
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes window state and colours back to ElriVo.xml on every close. Only keys already in the
    ''' file are updated; missing keys are not added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim obj As System.Reflection.Assembly
        Dim Archivo As System.IO.FileInfo
        Dim ArchivoElriVo As System.Xml.XmlDocument
        Dim Nodo As System.Xml.XmlNode
        Dim file As String

        obj = System.Reflection.Assembly.GetExecutingAssembly
        file = obj.Location

        Dim directorio As String = System.IO.Path.GetDirectoryName(file)
        Archivo = New System.IO.FileInfo(directorio & "\ElriVo.xml")
        ArchivoElriVo = New System.Xml.XmlDocument
        ArchivoElriVo.XmlResolver = Nothing
        ArchivoElriVo.Load(Archivo.FullName)

        For Each Nodo In ArchivoElriVo("configuration")("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    ' Stored as "1"/"0", the same encoding Configuraciones reads.
                    If WindowState = FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If

                If Nodo.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is saved over the original file.
        ArchivoElriVo.Save(Archivo.FullName)

    End Sub
    ''' <summary>
    ''' Wired to the form's KeyPress in Texto. KeyPreview is on, so Escape closes the form whichever
    ''' control has focus.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then 'Verifica si hay escape
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Resets every filter and recalculates defaults. Called on Load and by the Limpiar button.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""

        Fecha2.ResetText()
        Fecha3.ResetText()
        Fecha4.ResetText()

        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox9.Text = ""
        TextBox8.Text = ""

        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label19.Text = ""
        Label22.Text = ""
        Label21.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""

        ' Display decimals follow the company's main-currency setting. canDecimales, which follows
        ' the selected currency, is set separately.
        If funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If

        ' Default mode is "Pendientes a la Fecha", so Fecha2 is not required until the user picks
        ' a date range.
        RadioButton1.Checked = True
        ' Hasta Fecha defaults to the last day of the current month. In a 30-day month, for
        ' example, that is day 30.
        Fecha3.Text = DateSerial(Now.Year, Now.Month, DateTime.DaysInMonth(Now.Year, Now.Month)).ToShortDateString

        CheckBox1.Checked = True
        CheckBox2.Checked = True
        ' The exchange rate is looked up by Fecha3, so the currency is only loaded once that date
        ' has a value.
        If Not Fecha3.FechaCadena = "" Then Me.MonedaPredeterminada()

    End Sub

    ''' <summary>
    ''' Sets captions and tooltips and hooks Escape. Must run only once, because AddHandler would
    ''' otherwise attach Salir again.
    ''' </summary>
    Private Sub Texto()
        sentGenerar.SUELDO = SUELDO

        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label16.Text = "Moneda"
        Label17.Text = "Cotización 1"
        Label18.Text = "Cotización 2"
        Label20.Text = "Desde Fecha"
        Label23.Text = "Hasta Fecha"

        Label24.Text = "Fecha Movimiento"

        Label15.Text = "Desde Sucursal"
        Label14.text = "Hasta Sucursal"
        cmdLimpiar.Text = "&Limpiar"
        cmdctacte.Text = "&Generar"


        ''''Tooltip''''''
        Tool.SetToolTip(cmdctacte, "Genera el Movimiento  a los Descuentos de Cuenta Corriente")
        Tool.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir

    End Sub

    ''' <summary>
    ''' Order matters: Limpiar fills dates and currency first, Texto then sets captions and the
    ''' generator's SUELDO, and Configuraciones applies the saved window settings last.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub

#Region " Propiedades "
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Enter moves through the fields in this order: Fecha2, Fecha3, Fecha4, TextBox9, TextBox7,
    ''' TextBox1, TextBox2, TextBox5, TextBox6, TextBox3, TextBox4, then the Generar button. '*'
    ''' (42) shows the date control's message.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            Fecha3.Focus()
        End If

        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            Fecha4.Focus()
        End If

        If KeyAscii = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox9.Focus()
        End If

        If KeyAscii = 42 Then
            Mensaje(Fecha4.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Any character not in StringCadena is swallowed. Enter and '*' only act if StringCadena
    ''' contains them, because they are handled in the Else branch.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii), CompareMethod.Binary) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox7.Focus()
            End If

            If KeyAscii = 42 Then
                ' The lookup returns its choice through Campo_clave_tablas, Campo_numero_tablas
                ' and Campo_descripcion_tablas. A key of 0 means nothing was chosen, and the field
                ' is left as it was.
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    ' Tag keeps the internal code while Text shows the visible number. The filters
                    ' in ArmarCondicion use Text.
                    TextBox9.Tag = Campo_clave_tablas
                    TextBox9.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                ' Cleared so the '*' that opened the lookup is not typed into the box.
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii), CompareMethod.Binary) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label21.Text = campo_descripcion_tablas
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii), CompareMethod.Binary) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii), CompareMethod.Binary) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii), CompareMethod.Binary) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii), CompareMethod.Binary) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0

            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii), CompareMethod.Binary) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' The label shows the employee's surname and first name, fetched again by code
                    ' rather than taken from the lookup's description.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii), CompareMethod.Binary) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdctacte.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Up and Down arrows step through the same field order as Enter. Fecha2 and TextBox4 wrap
    ''' around to each other.
    ''' </summary>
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
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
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
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
#End Region
#Region " Validaciones "

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
        ' Changing Hasta Fecha reloads the default currency and its rate for the new date.
        If Not Fecha3.FechaCadena = "" Then Me.MonedaPredeterminada()
    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje)
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' descripcion_rango fills the label next to the box from the typed number and returns a
        ' message for Mensaje.
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.descripcion_rango(TextBox7, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Checks required dates and range order. Returns False after focusing the first offending
    ''' field.
    ''' </summary>
    Public Function Validaciones() As Boolean
        'validar fechas
        If Fecha3.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha3.Focus()
            Return False
        End If
        ' Fecha4 becomes the movement date, so it is required in every mode.
        If Fecha4.FechaCadena = "" Then
            Mensaje("Indique una fecha para el movimiento")
            Fecha4.Focus()
            Return False
        End If
        ' Only date-range mode needs a start date.
        If RadioButton3.Checked Then
            If Fecha2.FechaCadena = "" Then
                Mensaje("Indique una fecha desde para la generación")
                Fecha2.Focus()
                Return False
            End If
        End If
        ' Range order is checked only when both bounds are filled. The comparison is textual, to
        ' match the quoted values in ArmarCondicion: "10" sorts before "9", so a range from "9" to
        ' "10" is rejected.
        If Not TextBox9.Text.Length = 0 And Not TextBox7.Text.Length = 0 Then
            If TextBox7.Text < TextBox9.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox7.Focus()
                Return False
            End If
        End If

        If Not TextBox1.Text.Length = 0 And Not TextBox2.Text.Length = 0 Then
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If

        If Not TextBox5.Text.Length = 0 And Not TextBox6.Text.Length = 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If
        If Not TextBox3.Text.Length = 0 And Not TextBox4.Text.Length = 0 Then
            If TextBox4.Text < TextBox3.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False
            End If
        End If
        Return True


    End Function
    ''' <summary>
    ''' Builds the filter from the range boxes. Each clause begins with "AND", so the result must be
    ''' appended to an existing WHERE. SS, D, DI and E must be aliases in the query that receives
    ''' it.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If Not TextBox9.Text.Length = 0 And Not TextBox7.Text.Length = 0 Then
            ' Quotes are doubled so a value typed with an apostrophe stays inside its SQL literal.
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextBox9.Text.Replace("'", "''") & "' AND SS.NUMSUCURSAL <= '" & TextBox7.Text.Replace("'", "''") & "' "
        End If
        ' A single filled bound gives an open-ended range on that side.
        If Not TextBox9.Text.Length = 0 And TextBox7.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextBox9.Text.Replace("'", "''") & "'"
        End If
        If TextBox9.Text.Length = 0 And Not TextBox7.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & TextBox7.Text.Replace("'", "''") & "' "
        End If
        If Not TextBox1.Text.Length = 0 And Not TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If Not TextBox1.Text.Length = 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And Not TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If Not TextBox5.Text.Length = 0 And Not TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text.Replace("'", "''") & "' AND DI.NUMDIVISION <= '" & TextBox6.Text.Replace("'", "''") & "' "
        End If
        If Not TextBox5.Text.Length = 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text.Replace("'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And Not TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & TextBox6.Text.Replace("'", "''") & "' "
        End If
        If Not TextBox3.Text.Length = 0 And Not TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "' AND E.NUMEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If
        If Not TextBox3.Text.Length = 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And Not TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If

    End Sub

#Region " Pedir Moneda predeterminada "
    ''' <summary>
    ''' Loads the company's default currency, chosen by PRIORIDAD, into TextBox8, then its decimals
    ''' and exchange rates.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New DataTable
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                TextBox8.Tag = dt.Rows(0)("CODMONEDA")
                TextBox8.Text = CStr(dt.Rows(0)("NUMMONEDA"))
                Label19.Text = dt.Rows(0)("DESMONEDA")
                ' DecimalMoneda and MonedaCotizacion both read TextBox8.Tag, so they must run
                ' after it is set.
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Mensaje(ex.Message)
        Finally

        End Try
    End Sub
    Private Sub MonedaCotizacion()
        ' dt starts as a new table, so Finally has an object to dispose even when the lookup
        ' throws before assignment.
        Dim dt As New DataTable
        Try
            ' Rates are taken for Hasta Fecha (Fecha3). If none are loaded for that date, the two
            ' rate boxes keep their previous values.
            dt = funcion.Moneda_Cotizacion(EmpCodigo, CLng(TextBox8.Tag), Fecha3.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                TxtMoneda1.TextoSQL(CStr(CDec(dt.Rows(0)("COTIZACION1VENTA"))))
                TxtMoneda2.TextoSQL(CStr(CDec(dt.Rows(0)("COTIZACION2VENTA"))))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Fecha3.Text & "")
            End If
        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
            dt.Dispose()
        End Try
    End Sub
    Private Sub DecimalMoneda()
        ' A currency with DECIMALES = 0 is generated without decimals. Any other value uses
        ' CANDECIMALESIMPORTE, not the currency's own count.
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", CStr(Val(TextBox8.Tag)), EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
#End Region


    Private Sub cmdctacte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdctacte.Click
        ' Generation is refused when Fecha3 falls inside a closed payroll period (TIPOCIERRE = 1)
        ' for this company. This check runs before the other validations.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha3.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", CStr(EmpCodigo), CStr(EmpCodigo)) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbCrLf & " NO es posible Generar..", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim item As Integer

        ' condicion is rebuilt from the current boxes before validation, so an aborted click
        ' leaves it matching the screen.
        ArmarCondicion()
        If validaciones() = False Then Exit Sub


        ' Generation mode: 2 for pending up to the date, 3 for date range, and 1 only if neither
        ' radio button is checked.
        If RadioButton1.Checked Then
            item = 2
        ElseIf RadioButton3.Checked Then
            item = 3
        Else
            item = 1
        End If

        ' Central staff are filtered with SS.TIPO = 0 and interior staff with SS.TIPO = 1. With
        ' neither box checked, no TIPO filter is added.
        If CheckBox1.Checked And CheckBox2.Checked Then

            ' Each generation call returns a text result that is shown through Mensaje. Progress
            ' is reported on the MDI parent's progress bar.
            Mensaje(sentGenerar.MovimientoCtaCteClientes(CTACTE, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 0 ", canDecimales, item, MDI.ProgressBar1))

            Mensaje(sentGenerar.MovimientoCtaCteClientes(CTACTE, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 1 ", canDecimales, item, MDI.ProgressBar1))

        ElseIf CheckBox1.Checked And Not CheckBox2.Checked Then
            'traigo a los empleados centrales
            Mensaje(sentGenerar.MovimientoCtaCteClientes(CTACTE, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 0 ", canDecimales, item, MDI.ProgressBar1))

        ElseIf CheckBox2.Checked And Not CheckBox1.Checked Then
            Mensaje(sentGenerar.MovimientoCtaCteClientes(CTACTE, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 1 ", canDecimales, item, MDI.ProgressBar1))

        Else
            Mensaje(sentGenerar.MovimientoCtaCteClientes(CTACTE, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion, canDecimales, item, MDI.ProgressBar1))
        End If

    End Sub

#End Region

End Class
