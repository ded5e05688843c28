' Collects the settings for a commission-based bonus movement run, passes them to
' sentGenerar.AguinaldoPORcomision and shows the string it returns. The user enters three dates
' (movement, from, until), a movement type and optional from/to ranges for branch, department,
' division and employee. Each text box opens a lookup on '*', and Enter and the arrow keys move
' focus along a fixed chain of fields. The from/to numbers become an SQL filter fragment in the
' shared condicion field, built only after Validaciones passes. Validating the until date loads
' the default currency, its decimal count and its two selling rates for that date, while window
' state and gradient colors are read from and written back to ElriVo.xml beside the assembly.
Imports System.Xml
Imports TxtMoneda
Imports Reportes
Public Class GeneracionAguinaldoComision
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Generator object that receives every run. Texto gives it the global SUELDO value at load,
    ''' before any generation call can happen.
    ''' </summary>
    Dim sentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' SQL filter fragment. ArmarCondicion rebuilds it from scratch just before each generation,
    ''' and Limpiar clears it.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal places sent to the generator. DecimalMoneda sets it to 0 or to CANDECIMALESIMPORTE,
    ''' depending on the selected currency.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    ''' <summary>
    ''' Report type, set only by a right-click on the generate button: 1 when the user typed "2",
    ''' otherwise 0. Limpiar does not reset it, so one choice carries over to later runs.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Average mode sent to the generator: 1 for RadioButton3, 2 for RadioButton4. It is reassigned
    ''' on each click of the generate button.
    ''' </summary>
    Dim control As Integer
    ''' <summary>
    ''' Keeps the color names of the last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints at once so the new colors show in the gradient background.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the plain background color.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim oGradientBrush As Brush
        ' An exception while building the brush or drawing is swallowed, so a failed paint leaves
        ' the background unpainted instead of breaking the form. The Finally disposes the brush
        ' whenever one was created.
        Try
            oGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(oGradientBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not oGradientBrush Is Nothing Then oGradientBrush.Dispose()
            oGradientBrush = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Repaints on every resize so the gradient is recomputed for the new ClientRectangle.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the assembly's folder. Entries under configuration/Usuario are
    ''' matched by the form's Name. The bare name holds "1" for maximized, and Name + "Color1" /
    ''' "Color2" hold the gradient color names. A missing file or node throws out of _Load.
    ''' </summary>
    Private Sub Configuraciones()
        ' The settings file is looked up in the folder of the running assembly, not in the current
        ' directory.
        Dim AssemblyObject As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim fiArchivo As IO.FileInfo
        Dim strPath As String = AssemblyObject.Location
        Dim strPath2 As String = IO.Path.GetDirectoryName(strPath)
        fiArchivo = New IO.FileInfo(strPath2 & "\ElriVo.xml")
        Dim osXMLdocument As XmlDocument = New XmlDocument
        osXMLdocument.Load(fiArchivo.FullName)
        Dim nodo As XmlNode
        ' Only child nodes named "add" are read. Each of them must carry both a key and a value
        ' attribute, or GetNamedItem returns Nothing and reading Value throws.
        For Each nodo In osXMLdocument("configuration")("Usuario")
            'Obtener el valor
            If nodo.Name = "add" Then
                ' The bare form name holds the window state: "1" maximizes, and any other value
                ' restores Normal.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' Color names go through ColorDesdeNombre. If several entries share a key, the
                ' last one in the file wins.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirror of Configuraciones: it rewrites the same three entries with the current window state
    ''' and color names, then saves the whole file. Only entries that already exist are updated, so
    ''' if the keys are absent nothing is stored for this form. A missing or unreadable file throws
    ''' out of this closing handler.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim AssemblyObject As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim fiArchivo As IO.FileInfo
        Dim strPath As String = AssemblyObject.Location
        Dim strPath2 As String = IO.Path.GetDirectoryName(strPath)
        fiArchivo = New IO.FileInfo(strPath2 & "\ElriVo.xml")
        Dim osXMLdocument As XmlDocument = New XmlDocument
        osXMLdocument.Load(fiArchivo.FullName)
        Dim nodo As XmlNode
        For Each nodo In osXMLdocument("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only maximized is kept. A minimized window is written as "0" and reopens as
                    ' Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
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
        ' Saves back to the same path it loaded from, overwriting the file together with every
        ' other entry in it.
        osXMLdocument.Save(fiArchivo.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form on Escape (character 27). It is wired to the form's KeyPress by AddHandler
    ''' in Texto, not by a Handles clause.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets every criterion, description label and rate box to its starting state, then puts
    ''' focus on the movement date. It also runs once at load, before Texto and Configuraciones.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label15.Text = ""
        Label19.Text = ""
        Label22.Text = ""
        Label21.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        ' The rate boxes show CANDECIMALESIMPORTE decimals when funcion.DecimalPrincipal is true
        ' for the company. Otherwise they show whole numbers.
        If funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If

        ' A nonzero global AGUINALDO fixes the movement type: the box is locked, its Tag holds the
        ' code, and its text and label hold that type's number and description. With 0 the user
        ' must pick a type, and Validaciones rejects an empty box.
        If AGUINALDO = 0 Then
            TextBox7.ReadOnly = False
        Else
            TextBox7.ReadOnly = True
            TextBox7.Tag = AGUINALDO
            TextBox7.Text = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", AGUINALDO, EmpCodigo)
            Label15.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", AGUINALDO, EmpCodigo)
        End If
        ' Default average mode, which cmdgenerar_Click turns into control = 1.
        RadioButton3.Checked = True
        ' The currency and rates are reloaded here only if Fecha2 still reports a date after
        ' ResetText.
        If Fecha2.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If
        Fecha3.Focus()
    End Sub
    ''' <summary>
    ''' Sets captions, tooltips and the generator's SUELDO value, and attaches the Escape handler.
    ''' It is called only from _Load, so the handler is attached once per form.
    ''' </summary>
    Private Sub Texto()
        sentGenerar.SUELDO = SUELDO
        Label23.Text = "Desde Sucursal"
        Label20.Text = "Hasta Sucursal"
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label24.Text = "Fecha Movimiento"
        Label25.Text = "Fecha Desde a Considerar"
        Label9.Text = "Fecha Hasta a Considerar"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label14.Text = "Movimiento"
        Label16.Text = "Moneda"
        Label17.Text = "Cotización 1"
        Label18.Text = "Cotización 2"
        RadioButton1.Text = "Simple  Anual"
        RadioButton2.Text = "Simple  Semestral"
        RadioButton1.Font = New Font("Microsoft Sans Serif", (8), FontStyle.Bold)
        RadioButton1.ForeColor = Color.Green
        RadioButton2.Font = New Font("Microsoft Sans Serif", (8), FontStyle.Bold)
        RadioButton2.ForeColor = Color.Green
        RadioButton1.Checked = True
        cmdgenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        ' The tooltips describe the two average modes behind control: RadioButton3 averages the
        ' partial bonus over 11 months, and RadioButton4 averages the net bonus over 12.
        Tool1.SetToolTip(RadioButton3, "Calcula el Promedio del Aguinaldo Parcial en base a los 11 meses del año")
        Tool1.SetToolTip(RadioButton4, "Calcula el Promedio del Aguinaldo Neto en base a los 12 meses del año")
        Tool1.SetToolTip(Label25, "Fecha de Generacion del Movimiento")
        Tool1.SetToolTip(Label9, "La fecha hasta la cual se tendra en cuenta para el calculo ")
        Tool1.SetToolTip(cmdgenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters here. AsignarEventos runs first, Limpiar sets defaults, Texto sets captions,
    ''' and Configuraciones runs last so the saved window state and colors override the designer
    ''' values. A missing or malformed ElriVo.xml throws from this load handler.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Typing rule shared by every criterion box. Characters not found in the global StringCadena
    ''' are swallowed. Enter moves focus to the next field (Fecha3 here) and is still passed on. '*'
    ''' (42) opens the lookup and is swallowed, so it never lands in the box.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha3.Focus()
            End If
            ' The lookup is skipped while the box is locked to a fixed AGUINALDO type.
            If KeyAscii = 42 And TextBox7.ReadOnly = False Then
                Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento")
                ' Buscar_Tabla reports the pick through the globals Campo_clave_tablas,
                ' Campo_numero_tablas and Campo_descripcion_tablas. A key of 0 means nothing was
                ' chosen, so the box keeps its old value. The key goes into Tag, which the
                ' generator reads, and Text shows the visible number.
                If Campo_clave_tablas <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label15.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter chains focus from Fecha3 to Fecha2 to Fecha1, then to the first branch box. '*' shows
    ''' the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha3.Mensaje, )
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha1.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje, )
        End If
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox10.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje, )
        End If
    End Sub

    ''' <summary>
    ''' Branch "from" box: Enter goes to TextBox9, and '*' searches SUCURSAL and fills Label22.
    ''' </summary>
    Private Sub TextBox10_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox9.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
                If Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If


    End Sub
    ''' <summary>
    ''' Branch "to" box: Enter goes on to the department "from" box, TextBox1.
    ''' </summary>
    Private Sub TextBox9_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
                If Campo_clave_tablas <> 0 Then
                    TextBox9.Tag = Campo_clave_tablas
                    TextBox9.Text = Campo_numero_tablas
                    Label21.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If


    End Sub
    ''' <summary>
    ''' Department "from" box: '*' searches DEPARTAMENTOEMPRESA, and Enter goes to TextBox2.
    ''' </summary>
    Private Sub TextBox1_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                If Campo_clave_tablas <> 0 Then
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
    Private Sub TextBox2_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                If Campo_clave_tablas <> 0 Then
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
    ''' <summary>
    ''' Division "from" box: '*' searches DIVISIONEMPRESA, and Enter goes to TextBox6.
    ''' </summary>
    Private Sub TextBox5_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                If Campo_clave_tablas <> 0 Then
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
    Private Sub TextBox6_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                If Campo_clave_tablas <> 0 Then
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
    ''' <summary>
    ''' Employee "from" box: the search also lists name, identity document and IPS number columns
    ''' alongside the surname.
    ''' </summary>
    Private Sub TextBox3_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' The label is fetched again by the chosen code as trimmed surname plus name,
                    ' instead of using Campo_descripcion_tablas.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If


    End Sub
    Private Sub TextBox4_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                ' Enter on the last criterion moves focus to the generate button.
                cmdgenerar.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down walk between the fields. The key is marked handled so the box does not also act
    ''' on it.
    ''' </summary>
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus() : e.Handled = True
            Case Keys.Down
                Fecha3.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus() : e.Handled = True
            Case Keys.Down
                Fecha1.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus() : e.Handled = True
            Case Keys.Down
                Fecha1.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus() : e.Handled = True
            Case Keys.Down
                TextBox10.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus() : e.Handled = True
            Case Keys.Down
                TextBox9.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus() : e.Handled = True
            Case Keys.Down
                TextBox1.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus() : e.Handled = True
            Case Keys.Down
                TextBox2.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus() : e.Handled = True
            Case Keys.Down
                TextBox5.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus() : e.Handled = True
            Case Keys.Down
                TextBox6.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus() : e.Handled = True
            Case Keys.Down
                TextBox3.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus() : e.Handled = True
            Case Keys.Down
                TextBox4.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus() : e.Handled = True
            Case Keys.Down
                TextBox7.Focus() : e.Handled = True
        End Select
    End Sub
    Private Sub TextBox7_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        ' Checks the typed movement number against TIPOMOVIMIENTOSUELDO and fills Label15. The
        ' returned text is shown through Mensaje.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdgenerar, TextBox7, Label15, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo, 0))
    End Sub
    ''' <summary>
    ''' The until date drives the currency rates. Each time it validates with a value, the default
    ''' currency and its rates for that date are reloaded.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
        If Fecha1.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' Looks up the typed branch number and refreshes its description label. The same call
        ' serves every from/to box, each with its own table and label.
        Mensaje(funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox9_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' For employees, the description shown is the surname and name joined by a space.
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which focuses the offending field
    ''' and returns False. The order is movement type, movement date, from date, until date, then
    ''' each from/to pair. A pair is compared only when both bounds are filled, so one-sided or
    ''' empty ranges pass.
    ''' </summary>
    Function Validaciones() As Boolean
        If TextBox7.Text = "" Then
            Mensaje("Ingrese un tipo de Movimiento", )
            TextBox7.Focus() : Return (False)
        End If

        If Fecha3.FechaCadena = "" Then
            Mensaje("Ingrese La Fecha del Movimiento a Generar", )
            Fecha3.Focus() : Return (False)
        End If

        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha, indicando desde que fecha se calculará el movimiento", )
            Fecha2.Focus() : Return (False)
        End If
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha, indicando hasta que fecha se calculará el movimiento", )
            Fecha1.Focus() : Return (False)
        End If

        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            If TextBox9.Text < TextBox10.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", )
                TextBox9.Focus() : Return (False)
            End If
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", )
                TextBox2.Focus() : Return (False)
            End If
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", )
                TextBox6.Focus() : Return (False)
            End If
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            If TextBox4.Text < TextBox3.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", )
                TextBox4.Focus() : Return (False)
            End If
        End If
        Return (True)
    End Function
    ''' <summary>
    ''' Doubles each single quote so the typed text stays inside the quoted SQL literal it is placed
    ''' in. For example, a'b becomes a''b.
    ''' </summary>
    Private Function SinComillas(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function
    ''' <summary>
    ''' Every clause starts with AND and uses the aliases SS, D, DI and E, so the receiving query
    ''' must define those aliases and have a condition before this fragment. With branch from "01"
    ''' and to "05", the fragment is "AND SS.NUMSUCURSAL &gt;= '01' AND SS.NUMSUCURSAL &lt;= '05' ".
    ''' With only "from" filled, it is just the &gt;= clause. All boxes empty gives an empty string.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & SinComillas(TextBox10.Text) & "' AND SS.NUMSUCURSAL <= '" & SinComillas(TextBox9.Text) & "' "
        End If
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & SinComillas(TextBox10.Text) & "'"
        End If
        If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & SinComillas(TextBox9.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "
        End If


    End Sub

    ''' <summary>
    ''' Takes the first row of the table named "Table" returned by funcion.Predeterminado for
    ''' MONEDA. TextBox8.Tag must be set before DecimalMoneda and MonedaCotizacion run, because both
    ''' read it.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim tab As New DataTable
        ' Errors are shown to the user; a failed lookup still leaves the previous currency,
        ' decimals and rates on screen.
        Try
            With tab
                tab = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
                If tab.Rows.Count <> 0 Then
                    TextBox8.Tag = tab.Rows(0).Item("CODMONEDA")
                    TextBox8.Text = tab.Rows(0).Item("NUMMONEDA")
                    Label19.Text = tab.Rows(0).Item("DESMONEDA")
                    DecimalMoneda()
                    MonedaCotizacion()
                Else
                    Mensaje("No existe una moneda predeterminada", )
                End If
            End With
        Catch ex As Exception
            Mensaje(ex.Message, )
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fetches the selling rates for the company, the currency code in TextBox8.Tag and the until
    ''' date in Fecha1. Only the first returned row is used.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim tabla As New DataTable
        ' Any exception is shown to the user. The rate boxes then keep whatever they held before.
        Try
            With tabla
                tabla = funcion.Moneda_Cotizacion(EmpCodigo, TextBox8.Tag, Fecha1.FechaCadena).Tables("Table")
                If tabla.Rows.Count <> 0 Then
                    ' A null rate column makes CDec throw, which lands in the Catch and leaves
                    ' both rate boxes unchanged.
                    TxtMoneda1.TextoSQL(CDec(tabla.Rows(0).Item("COTIZACION1VENTA")))
                    TxtMoneda2.TextoSQL(CDec(tabla.Rows(0).Item("COTIZACION2VENTA")))
                Else
                    Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "", )
                End If
            End With
        Catch ex As Exception
            Mensaje(ex.Message, )
        Finally
            ' The table is disposed whether the lookup succeeds or fails.
            tabla.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The currency's DECIMALES value only decides between two cases. Zero gives whole amounts, and
    ''' any other count gives CANDECIMALESIMPORTE places.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox8.Tag), EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' control is set from the radio buttons before validation, and if neither is checked it keeps
    ''' its earlier value. condicion is built and the generator is called only when Validaciones
    ''' passes.
    ''' </summary>
    Private Sub cmdgenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdgenerar.Click
        If RadioButton3.Checked = True Then
            control = 1
        ElseIf RadioButton4.Checked = True Then
            control = 2
        End If
        If Validaciones() = True Then
            ArmarCondicion()
            ' The dates go in a different order from the screen: movement date Fecha3, then until
            ' Fecha1, then from Fecha2. Type, currency and bounds come from the Tag codes via Val,
            ' rates are passed through TxtMonedaBase, and control, tipo and the MDI progress bar
            ' go along too.
            Mensaje(sentGenerar.AguinaldoPORcomision(Val(TextBox7.Tag), Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion, canDecimales, HORASLABORALES, DIASLABORALES, MENSUAL, DESTAJO, JORNAL, control, tipo, MDI.ProgressBar1, COMISION))
        End If
    End Sub
    ''' <summary>
    ''' A right-click opens a prompt. Answering "2" sets tipo to 1, and any other answer, including
    ''' cancel or an empty reply, sets it to 0. The right-click does not start a generation.
    ''' </summary>
    Private Sub cmdgenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdgenerar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String
            respuesta = InputBox("Ingrese el tipo de reporte" + vbNewLine + _
                                "1 De todos los Empleados con IPS" + vbNewLine + _
                                "2 De todos los Empleados", , )
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
End Class
