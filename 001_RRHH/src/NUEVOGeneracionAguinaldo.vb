' Drives a Windows Forms screen that prepares and starts the aguinaldo movement generation through
' sentGenerar.AguinaldoTorvelixNUEVO. On load, AsignarEventos, Limpiar, Texto and Configuraciones
' run in that order. This sets defaults and captions first, then applies the window state and
' gradient colours saved in ElriVo.xml, which _Closing writes back. The user enters a movement
' type, two dates and optional from/to ranges for sucursal, departamento, división and empleado;
' '*' opens lookups, and Enter or the arrow keys move through a fixed field order. Validating a
' date refreshes the default currency and its rates. cmdgenerar_Click checks the chosen
' installment against the month of Fecha2, then Validaciones and ArmarCondicion pass the shared
' fields condicion, canDecimales, control and tipo into the generation call.
Imports System.Xml
Public Class NUEVOGeneracionAguinaldo
    ''' <summary>
    ''' One instance is reused for every generation of this form. Texto copies SUELDO into it once
    ''' at load, before any call to AguinaldoTorvelixNUEVO.
    ''' </summary>
    Dim sentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' SQL fragment of AND clauses. ArmarCondicion rebuilds it just before each generation, and
    ''' Limpiar clears it. It stays empty when no range box is filled.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda to 0 or CANDECIMALESIMPORTE and passed to the generation. As an Integer
    ''' field it starts at 0 until a currency has been loaded.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    ''' <summary>
    ''' 0 or 1, chosen by right-clicking cmdgenerar. It starts at 0 and keeps its last value across
    ''' generations of the same form instance.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Installment number 1 to 4, set in cmdgenerar_Click from the checked radio button and passed
    ''' to the generation call.
    ''' </summary>
    Dim control As Integer

    ''' <summary>
    ''' Color1 and Color2 are assigned only here.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        ' Refresh repaints at once, so OnPaintBackground redraws the gradient with the newly
        ' picked colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub

    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor over the client area. Any exception while building or filling the brush is
    ''' swallowed, for instance when the client area has zero size. In that case no gradient is
    ''' painted for that pass, and the Finally block still runs.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Declared before the Try so the Finally block can reach it even when the constructor
        ' throws. In that case it stays Nothing.
        Dim lgFondo As System.Drawing.Brush = Nothing

        Try

            lgFondo = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(lgFondo, Me.ClientRectangle)

        Catch

        Finally
            ' The brush is Nothing when construction failed, so only a brush that was really
            ' created is disposed.
            If Not lgFondo Is Nothing Then
                lgFondo.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The gradient is stretched over the whole client size, so a resize must repaint the entire
    ''' form, not only the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly. It applies the window state and
    ''' the two gradient colours saved under configuration/Usuario for this form. The file and both
    ''' elements must exist, and every add element needs a key attribute. Nothing in this method
    ''' catches a failure.
    ''' </summary>
    Private Sub Configuraciones()
        ' The settings file is looked for next to the executing assembly, so it does not depend on
        ' the current working directory.
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim AsmPath As String = asm.Location

        Dim appPath As String
        Dim miConfiguracion As System.IO.FileInfo

        appPath = System.IO.Path.GetDirectoryName(AsmPath)

        miConfiguracion = New System.IO.FileInfo(appPath & "\ElriVo.xml")

        Dim docXML As New Xml.XmlDocument
        ' With no resolver, external DTDs or entities referenced by the file are not fetched while
        ' it loads.
        docXML.XmlResolver = Nothing

        ' Carga el archivo de la configuracion del Proyecto ..
        docXML.Load(miConfiguracion.FullName)

        Dim miNodo As Xml.XmlNode

        ' Only add elements are considered, and other child nodes such as comments are skipped by
        ' the Name check. Three keys are matched for this form: its Name for the window state, and
        ' Name plus Color1 or Color2 for the gradient. Entries for other forms are ignored.
        For Each miNodo In docXML.Item("configuration").Item("Usuario")

            If miNodo.Name = "add" Then
                ' A value of exactly "1" maximises the form. Any other value, including an empty
                ' one, restores the normal state.
                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If miNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' Colours are stored by Color.Name; a name that is not a known colour is read back
                ' as its hex ARGB value.
                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(miNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(miNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Writes the current window state and both gradient colours back into the same ElriVo.xml
    ''' entries that Configuraciones reads. Only existing add elements are updated. If a key for
    ''' this form is absent, no element is created, so that setting is not kept. Nothing here
    ''' catches a failure to load or save, so it propagates out of the Closing handler.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim AsmPath As String = asm.Location

        Dim appPath As String
        Dim miConfiguracion As System.IO.FileInfo

        appPath = System.IO.Path.GetDirectoryName(AsmPath)

        miConfiguracion = New System.IO.FileInfo(appPath & "\ElriVo.xml")

        Dim docXML As New Xml.XmlDocument
        docXML.XmlResolver = Nothing

        ' Carga el archivo de la configuracion del Proyecto ..
        docXML.Load(miConfiguracion.FullName)

        Dim miNodo As Xml.XmlNode

        For Each miNodo In docXML.Item("configuration").Item("Usuario")

            If miNodo.Name = "add" Then
                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Stored as "1" or "0", the two values Configuraciones distinguishes. A
                    ' minimised form is not Maximized, so it is saved as "0" and reopens in the
                    ' normal state.
                    If Me.WindowState = FormWindowState.Maximized Then
                        miNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        miNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives a known colour name, or the hex ARGB text for a custom
                    ' colour. This is the form Configuraciones reads back.
                    miNodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If

                If miNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    miNodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If

        Next
        ' The whole document is saved after all entries are updated, so the file is rewritten on
        ' every close even if nothing changed.
        docXML.Save(miConfiguracion.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress by AddHandler in Texto, not by Handles. Keys.Escape has the
    ''' value 27, the ASCII code of the Esc character, so comparing it with Asc of the typed
    ''' character detects Escape.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears every range box, description label, Fecha1 and both rate boxes, then sets the
    ''' defaults again. These are the rate boxes' decimals from the company setting, the movement
    ''' type from AGUINALDO, and the first installment. Fecha2 and the currency box TextBox8 are not
    ''' cleared. So after a first use, a movement date that is still filled reloads the default
    ''' currency here.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        TextBox1.Text = "" : TextBox2.Text = "" : TextBox3.Text = ""
        TextBox4.Text = "" : TextBox5.Text = "" : TextBox6.Text = ""
        TextBox7.Text = "" : TextBox8.Text = "" : TextBox9.Text = ""
        TextBox10.Text = ""

        Label2.Text = "" : Label4.Text = "" : Label6.Text = ""

        Label8.Text = "" : Label11.Text = "" : Label13.Text = ""

        Label15.Text = "" : Label19.Text = ""

        Label22.Text = "" : Label21.Text = ""

        TxtMoneda1.Text = "" : TxtMoneda2.Text = ""

        ' Both rate boxes get CANDECIMALESIMPORTE in TxtMonedaDecimales when DecimalPrincipal is
        ' true for the company, and 0 otherwise.
        If funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If

        ' AGUINALDO equal to 0 leaves the movement type free for the user to choose. Any other
        ' value locks TextBox7 to that type. Its code goes into Tag, which is what the generation
        ' uses, and its number and description are filled from TIPOMOVIMIENTOSUELDO.
        If AGUINALDO = 0 Then
            TextBox7.ReadOnly = False
        Else
            TextBox7.ReadOnly = True
            TextBox7.Tag = AGUINALDO
            TextBox7.Text = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", AGUINALDO, EmpCodigo)
            Label15.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", AGUINALDO, EmpCodigo)
        End If

        ' Each clear returns to the first installment. Enabled is not touched, so buttons disabled
        ' earlier by cmdgenerar_Click stay disabled. RadioButton3 is checked here even when it is
        ' disabled.
        RadioButton3.Checked = True : RadioButton4.Checked = False : RadioButton5.Checked = False : RadioButton6.Checked = False

        ' The currency is refreshed only while a movement date remains. MonedaCotizacion itself
        ' still skips the rates when Fecha1 is empty.
        If Fecha2.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If

        Fecha1.Focus()
    End Sub

    ''' <summary>
    ''' Sets captions, tooltips and the bold green style of RadioButton1 and RadioButton2. It also
    ''' copies SUELDO into sentGenerar and attaches Salir with AddHandler. Because of that, it must
    ''' run once per form instance, since a second call would attach Salir a second time.
    ''' </summary>
    Private Sub Texto()

        sentGenerar.SUELDO = SUELDO

        Label23.Text = "Desde Sucursal" : Label20.Text = "Hasta Sucursal" : Label1.Text = "Desde Departamento" : Label3.Text = "Hasta Departamento" : Label5.Text = "Desde Empleado" : Label7.Text = "Hasta Empleado"

        Label9.Text = "Fecha a Considerar" : Label25.Text = "Fecha Movimiento" : Label10.Text = "Desde División" : Label12.Text = "Hasta División" : Label14.Text = "Movimiento" : Label16.Text = "Moneda"

        Label17.Text = "Cotización 1" : Label18.Text = "Cotización 2"

        RadioButton1.Text = "Simple  Anual" : RadioButton2.Text = "Simple  Semestral"

        RadioButton1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        RadioButton1.ForeColor = System.Drawing.Color.Green
        RadioButton2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        RadioButton2.ForeColor = System.Drawing.Color.Green
        ' RadioButton1 is checked on every load, and Limpiar never resets it.
        RadioButton1.Checked = True

        cmdgenerar.Text = "&Generar" : cmdLimpiar.Text = "&Limpiar" : RadioButton3.Text = "1er Pago" : RadioButton4.Text = "2do Pago" : RadioButton5.Text = "3er Pago" : RadioButton6.Text = "4to Pago"

        Tool1.SetToolTip(RadioButton3, "Calcula el Promedio del Aguinaldo Parcial en base a los 11 meses del año")
        Tool1.SetToolTip(RadioButton4, "Calcula el Promedio del Aguinaldo Neto en base a los 12 meses del año")

        Tool1.SetToolTip(Label25, "Fecha de Generacion del Movimiento")
        Tool1.SetToolTip(Label9, "La fecha hasta la cual se tendra en cuenta para el calculo ")

        Tool1.SetToolTip(cmdgenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Limpiar runs before Texto, and Configuraciones runs last, so the saved window state and
    ''' colours override the designer values. An exception from Configuraciones, such as a missing
    ''' ElriVo.xml, leaves the Load handler after the fields are already prepared.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)

        Limpiar()
        Texto()
        Configuraciones()

    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click

        Limpiar()

    End Sub
    ''' <summary>
    ''' Pattern shared by the lookup boxes. A character absent from StringCadena is swallowed by
    ''' setting KeyAscii to 0, which marks the event handled. Enter (13) moves focus on but still
    ''' lets the key through. '*' (42), here only while the box is editable, opens Buscar_Tabla on
    ''' TIPOMOVIMIENTOSUELDO, then the '*' is swallowed. Enter and '*' are seen only when
    ''' StringCadena contains them.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha2.Focus()
            End If

            If KeyAscii = 42 And TextBox7.ReadOnly = False Then
                Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A Campo_clave_tablas of 0 is taken as no selection, so the box, its Tag and
                ' Label15 keep their previous values.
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
    ''' Enter jumps to Fecha1, and '*' shows the date control's own Mensaje text. Unlike the text
    ''' boxes, no character is filtered or swallowed here.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            Fecha1.Focus()
        End If

        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Enter continues the field order TextBox7, Fecha2, Fecha1, TextBox10, TextBox9, TextBox1,
    ''' TextBox2, TextBox5, TextBox6, TextBox3, TextBox4, and finally cmdgenerar.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            TextBox10.Focus()
        End If

        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Lower sucursal bound for ArmarCondicion. It uses the same filtering and lookup as
    ''' TextBox7_KeyPress, without the ReadOnly test, and writes the description to Label22.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox9.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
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
    ''' Upper sucursal bound for ArmarCondicion. The lookup fills Tag, Text and Label21.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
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
    ''' Lower departamento bound. The lookup on DEPARTAMENTOEMPRESA writes its description to
    ''' Label2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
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

    ''' <summary>
    ''' Upper departamento bound. The lookup writes its description to Label4, and Enter moves on to
    ''' the división range.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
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
    ''' Lower división bound. The lookup on DIVISIONEMPRESA writes its description to Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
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

    ''' <summary>
    ''' Upper división bound. The lookup writes its description to Label13, and Enter moves on to
    ''' the empleado range.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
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
    ''' Lower empleado bound. The lookup searches EMPLEADO, also offering name, document and IPS
    ''' number columns. The label is then filled with the trimmed surname and first name, fetched
    ''' again by CODEMPLEADO rather than taken from the lookup's own description.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If

        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Upper empleado bound. Enter leaves the fields and moves focus to cmdgenerar.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdgenerar.Focus()
            End If

            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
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
    ''' The arrow keys walk the fields in a loop. Up from TextBox7 wraps to TextBox4, and Down from
    ''' TextBox4 wraps back to TextBox7, so cmdgenerar is not on the arrow path. e.Handled stops the
    ''' key from acting further in the control.
    ''' </summary>
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Up from Fecha1 goes to TextBox7, not to Fecha2, so this step differs from the Enter order.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to Fecha1, and Down moves to the upper sucursal bound.
    ''' </summary>
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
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
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Runs each time TextBox7 passes validation on losing focus, including when it is locked by
    ''' AGUINALDO. cmdgenerar and Label15 are handed to the check, and its returned text is shown
    ''' through Mensaje.
    ''' </summary>
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated

        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdgenerar, TextBox7, Label15, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo, 0), Nothing)

    End Sub

    ''' <summary>
    ''' Rates are looked up by the Fecha1 date, so both dates must be filled here. Fecha2_Validated
    ''' only needs Fecha2, because MonedaCotizacion itself skips the rate query while Fecha1 is
    ''' empty.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje, Nothing)
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje, Nothing)
        If Fecha2.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If
    End Sub
    ''' <summary>
    ''' Each range box is checked by number against its own table, its description label is updated,
    ''' and the returned text goes to Mensaje.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo), Nothing)
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' The description expression joins APELLIDO and NOMBRE without RTRIM, unlike the text the
        ' lookup handlers put in the label.
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
    End Sub

    ''' <summary>
    ''' Returns False at the first failing rule, after showing a message and focusing the field at
    ''' fault. The order is movement type, movement date Fecha2, cut-off date Fecha1, then each
    ''' from/to pair for sucursal, departamento, división and empleado. A pair is compared only when
    ''' both boxes are filled.
    ''' </summary>
    Public Function Validaciones() As Boolean

        If TextBox7.Text = "" Then
            Mensaje("Ingrese un tipo de Movimiento", Nothing)
            TextBox7.Focus()
            Return False
        End If

        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha del Movimiento", Nothing)
            Fecha2.Focus()
            Return False
        End If

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha, indicando hasta q fecha se calculará el movimiento", Nothing)
            Fecha1.Focus()
            Return False
        End If

        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            ' This is a string comparison, not a numeric one. For a range from 9 to 10, "10" < "9"
            ' is True, so it is rejected, while a range from 10 to 9 passes.
            If TextBox9.Text < TextBox10.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox9.Focus()
                Return False
            End If
        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox2.Focus()
                Return False
            End If
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox6.Focus()
                Return False
            End If
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            If TextBox4.Text < TextBox3.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox4.Focus()
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds condicion from scratch, and every clause begins with "AND ". A filled pair gives a
    ''' closed range, one filled box an open-ended one, and two empty boxes nothing. Single quotes
    ''' are doubled so typed text stays inside the SQL literals. Example: TextBox1 "03" and TextBox2
    ''' empty give AND D.NUMDEPARTAMENTO &gt;= '03'.
    ''' </summary>
    Private Sub ArmarCondicion()

        condicion = ""
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Replace(TextBox10.Text, "'", "''") & "' AND SS.NUMSUCURSAL <= '" & Replace(TextBox9.Text, "'", "''") & "' "
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Replace(TextBox10.Text, "'", "''") & "'"
        If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then condicion = condicion & "AND SS.NUMSUCURSAL <= '" & Replace(TextBox9.Text, "'", "''") & "' "

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "'"
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "' AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "'"
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then condicion = condicion & "AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "' AND E.NUMEMPLEADO <= '" & Replace(TextBox4.Text, "'", "''") & "' "
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "'"
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then condicion = condicion & "AND E.NUMEMPLEADO <= '" & Replace(TextBox4.Text, "'", "''") & "' "

    End Sub
    ''' <summary>
    ''' Takes the first row returned for the company's default currency. DecimalMoneda must run
    ''' before MonedaCotizacion, because both depend on TextBox8.Tag set just above. An exception
    ''' is shown and leaves the previous currency on screen.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtMoneda As New DataTable
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            ' An empty result only shows a message. TextBox8 and its Tag keep the previous
            ' currency, and the rate boxes keep their earlier values.
            If dtMoneda.Rows.Count <> 0 Then
                TextBox8.Tag = dtMoneda.Rows(0)("CODMONEDA")
                TextBox8.Text = dtMoneda.Rows(0)("NUMMONEDA")
                Label19.Text = dtMoneda.Rows(0)("DESMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch ex As Exception
            Mensaje(ex.Message, Nothing)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Copies the first row's COTIZACION1VENTA and COTIZACION2VENTA into the two rate boxes. The
    ''' row is for the currency in TextBox8.Tag on the Fecha1 date. With Fecha1 empty it returns
    ''' before querying, and Finally still runs on that early exit. A DBNull rate makes the Decimal
    ''' conversion throw, which is caught and shown.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtCotizacion As New DataTable

        Try

            If Fecha1.FechaCadena = "" Then Exit Sub
            dtCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, CLng(TextBox8.Tag), Fecha1.FechaCadena).Tables("Table")

            If dtCotizacion.Rows.Count <> 0 Then

                TxtMoneda1.TextoSQL(CType(dtCotizacion.Rows(0)("COTIZACION1VENTA"), Decimal))
                TxtMoneda2.TextoSQL(CType(dtCotizacion.Rows(0)("COTIZACION2VENTA"), Decimal))

            Else
                ' The message shows Fecha1.Text, while the query used Fecha1.FechaCadena.
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text, Nothing)
            End If

        Catch expt As Exception
            Mensaje(expt.Message, Nothing)
        Finally
            dtCotizacion.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' A DECIMALES value of 0 for the currency generates amounts without decimals. Any other value
    ''' uses the global CANDECIMALESIMPORTE rather than the currency's own count.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox8.Tag), EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Each installment is tied to one month of Fecha2: 1st to September, 2nd to October, 3rd to
    ''' November, 4th to December. January is rejected with a message. Any other month leaves
    ''' silently without generating. These month checks run before Validaciones; an empty Fecha2
    ''' goes straight to Validaciones instead.
    ''' </summary>
    Private Sub cmdgenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdgenerar.Click

        ' Validaciones can only return False here, because Fecha2 is empty. It is called just to
        ' show the first message and focus the field, and generation stops.
        If Fecha2.FechaCadena = "" Then
            Validaciones()
            Exit Sub
        End If

        If RadioButton3.Checked = True Then

            control = 1

            If CType(Fecha2.FechaCadena, Date).Month = 1 Then
                Mensaje("Verifique.. Para este Periodo de Fecha. No es posible Generar el movimiento como 1ra. Etapa", Nothing)
                Fecha2.Focus()
                Exit Sub
            Else
                If CType(Fecha2.FechaCadena, Date).Month = 9 Then
                    ' The WHERE text given to Validar_Tabla ends in CODTIPOMOV, followed by the
                    ' movement-type code from TextBox7.Tag. A positive result is treated as an
                    ' existing PROCESOCIERRE closing with TIPOCIERRE 1 covering this date for this
                    ' type. This button is then disabled and the next installment checked, so the
                    ' user must press Generar again. Example: a September date with RadioButton3
                    ' runs this check, while the same date with RadioButton4 leaves silently.
                    If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", "CAST('" & Fecha2.FechaCadena & "' AS DATETIME) BETWEEN FECHADESDE AND FECHAHASTA AND MONTH(CAST('" & Fecha2.FechaCadena & "' AS DATETIME)) = 9 and TIPOCIERRE=1  AND  CODTIPOMOV ", Val(TextBox7.Tag), EmpCodigo) > 0 Then
                        RadioButton3.Enabled = False
                        Mensaje("Este Periodo de Fecha se realizó el pago de aguinaldo. Favor verificar.", Nothing)
                        RadioButton4.Checked = True
                        Fecha2.Focus()
                        Exit Sub
                    Else
                        ' RadioButton3 can be checked while disabled, because Limpiar checks it. A
                        ' September date that passes the closing check enables it again here.
                        RadioButton3.Enabled = True
                    End If
                Else
                    ' Months 2 to 8 and 10 to 12 end here without a message and without
                    ' generating.
                    Exit Sub
                End If
            End If

        ElseIf RadioButton4.Checked = True Then

            control = 2

            If CType(Fecha2.FechaCadena, Date).Month = 1 Then
                Mensaje("Verifique.. Para este Periodo de Fecha. No es posible Generar el movimiento como 2ra. Etapa", Nothing)
                Fecha2.Focus()
                Exit Sub
            Else
                If CType(Fecha2.FechaCadena, Date).Month = 10 Then
                    If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", "CAST('" & Fecha2.FechaCadena & "' AS DATETIME) BETWEEN FECHADESDE AND FECHAHASTA AND MONTH(CAST('" & Fecha2.FechaCadena & "' AS DATETIME)) = 10 and TIPOCIERRE=1 AND CODTIPOMOV ", Val(TextBox7.Tag), EmpCodigo) > 0 Then
                        RadioButton3.Enabled = False : RadioButton4.Enabled = False
                        Mensaje("Este Periodo de Fecha se realizó el pago de aguinaldo. Favor verificar.", Nothing)
                        RadioButton5.Checked = True
                        Fecha2.Focus()
                        Exit Sub
                    Else
                        ' Once the second installment passes, RadioButton3 is disabled. It returns
                        ' only through Limpiar checking it and a September run reaching the first
                        ' branch.
                        RadioButton3.Enabled = False
                        RadioButton4.Enabled = True
                    End If
                Else
                    Exit Sub
                End If
            End If

        ElseIf RadioButton5.Checked = True Then

            control = 3

            If CType(Fecha2.FechaCadena, Date).Month = 1 Then
                Mensaje("Verifique.. Para este Periodo de Fecha. No es posible Generar el movimiento como 3ra. Etapa", Nothing)
                Fecha2.Focus()
                Exit Sub
            Else
                If CType(Fecha2.FechaCadena, Date).Month = 11 Then
                    If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", "CAST('" & Fecha2.FechaCadena & "' AS DATETIME) BETWEEN FECHADESDE AND FECHAHASTA AND MONTH(CAST('" & Fecha2.FechaCadena & "' AS DATETIME)) = 11 and TIPOCIERRE=1  AND CODTIPOMOV ", Val(TextBox7.Tag), EmpCodigo) > 0 Then
                        RadioButton3.Enabled = False : RadioButton4.Enabled = False : RadioButton5.Enabled = False
                        Mensaje("Este Periodo de Fecha se realizó el pago de aguinaldo. Favor verificar.", Nothing)
                        RadioButton6.Checked = True
                        Fecha2.Focus()
                        Exit Sub
                    Else
                        RadioButton3.Enabled = False : RadioButton4.Enabled = False : RadioButton5.Enabled = True
                    End If
                Else
                    Exit Sub
                End If
            End If

        ElseIf RadioButton6.Checked = True Then

            control = 4

            If CType(Fecha2.FechaCadena, Date).Month = 1 Then
                Mensaje("Verifique.. Para este Periodo de Fecha. No es posible Generar el movimiento como 3ra. Etapa", Nothing)
                Fecha2.Focus()
                Exit Sub
            Else
                If CType(Fecha2.FechaCadena, Date).Month = 12 Then
                    ' For the fourth installment a positive check leaves no later button to
                    ' select. All four buttons stay disabled, and no radio button is checked
                    ' differently.
                    If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", "CAST('" & Fecha2.FechaCadena & "' AS DATETIME) BETWEEN FECHADESDE AND FECHAHASTA AND MONTH(CAST('" & Fecha2.FechaCadena & "' AS DATETIME)) = 12 and TIPOCIERRE=1 AND CODTIPOMOV ", Val(TextBox7.Tag), EmpCodigo) > 0 Then
                        RadioButton3.Enabled = False : RadioButton4.Enabled = False : RadioButton5.Enabled = False : RadioButton6.Enabled = False
                        Mensaje("Este Periodo de Fecha se realizó el pago de aguinaldo. Favor verificar.", Nothing)
                        Fecha2.Focus()
                        Exit Sub
                    Else
                        RadioButton3.Enabled = False : RadioButton4.Enabled = False : RadioButton5.Enabled = False : RadioButton6.Enabled = True
                    End If
                Else
                    Exit Sub
                End If
            End If
        End If

        ' Generation runs only after the month rules pass and Validaciones returns True.
        ' ArmarCondicion is rebuilt right before the call, so condicion matches the boxes as they
        ' are now. The result of AguinaldoTorvelixNUEVO is shown through Mensaje, and
        ' MDI.ProgressBar1 is passed along with the other values.
        If Validaciones() = True Then
            ArmarCondicion()
            Mensaje(sentGenerar.AguinaldoTorvelixNUEVO(CLng(Val(TextBox7.Tag)), Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion, canDecimales, HORASLABORALES, DIASLABORALES, MENSUAL, DESTAJO, JORNAL, control, tipo, MDI.ProgressBar1), Nothing)
        End If
    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    ''' <summary>
    ''' Right-clicking Generar asks for the report kind. An answer of "2" sets tipo to 1. Any other
    ''' answer, including "1" or Cancel (which returns an empty string), sets tipo to 0. A left
    ''' click leaves tipo unchanged, so the choice holds for later generations of this form
    ''' instance.
    ''' </summary>
    Private Sub cmdgenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdgenerar.MouseDown

        Dim Resp As String

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Resp = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados", "", "", -1, -1)
            If Resp = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If

    End Sub

End Class
