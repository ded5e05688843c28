' Drives a report form: it collects a date range plus optional department, division and employee
' ranges, checks them, turns them into an SQL filter and opens the receipt report in a maximized
' viewer. Load runs AsignarEventos, Limpiar, Texto and then Configuraciones, so the window state
' and gradient colours saved in ElriVo.xml override the defaults. Closing writes them back to the
' same file. The Generar button runs Validaciones, then ArmarCondicion, then infLiquidacion. The
' fields condicion, tipo and canDecimales and the Tags of TextBox3 and TextBox4 carry state
' between these steps.
Imports System.Xml
Imports System.Reflection
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing

Public Class RangoReciboPremios
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Filter fragment of "AND ..." clauses. Limpiar and ArmarCondicion reset it to empty,
    ''' ArmarCondicion rebuilds it, and infLiquidacion passes it to RECIBOPREMIOS.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal count passed to the report. DecimalMoneda sets it on every generation from the
    ''' decimals configured for MONEDA1.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Report type chosen by right-clicking Generar. It starts at 0 and Limpiar does not reset it,
    ''' so a choice lasts until the next right-click.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Both colour pickers share this handler, and Refresh repaints the whole form so
    ''' OnPaintBackground draws the gradient with the new colour.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        ' Color1 and Color2 are set only here. _Closing writes the pickers' current colours.
        ' Configuraciones later passes the stored colour name to ColorGuardado.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of calling the base background painting.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim LGBrush As System.Drawing.Brush
        Try
            ' If the brush cannot be built, for example over an empty client area, the empty Catch
            ' skips painting that frame, and Finally disposes the brush only when one was created.
            LGBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(LGBrush, Me.ClientRectangle)
        Catch
        Finally
            If LGBrush IsNot Nothing Then
                LGBrush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so a resize must repaint everything or stale bands
    ''' of the old gradient would remain.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. The file must exist and contain
    ''' configuration/Usuario, and each add element there needs key and value attributes, or Load or
    ''' the loop throws. Keys used are the form Name ("1" maximized, anything else normal), Name
    ''' &amp; "Color1" and Name &amp; "Color2".
    ''' </summary>
    Private Sub Configuraciones()
        Dim elemento As XmlNode
        Dim objeto As Assembly = Assembly.GetExecutingAssembly
        Dim ruta As String = objeto.Location
        Dim carpeta As String = Path.GetDirectoryName(ruta)

        ' The settings file is looked up next to the running assembly, not in the working
        ' directory, so it moves with the installed program.
        Dim archivoXML As New FileInfo(carpeta & "\ElriVo.xml")
        Dim doc As New XmlDocument()

        doc.Load(archivoXML.FullName)

        ' Each add entry is tested against all three keys independently. If a key appears more
        ' than once, the last matching entry wins.
        For Each elemento In doc("configuration")("Usuario")
            If elemento.Name = "add" Then
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If elemento.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorGuardado(elemento.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorGuardado(elemento.Attributes.GetNamedItem("value").Value.ToString)
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Passes the stored name to Color.FromName. A name that is not a known colour is read as the
    ''' hexadecimal ARGB value that Color.Name gives for custom colours.
    ''' </summary>
    Private Function ColorGuardado(ByVal nombre As String) As Color
        Dim c As Color = Color.FromName(nombre)
        If Not c.IsKnownColor Then
            Dim argb As Integer
            ' For example, a stored custom name "ff336699" parses as hexadecimal into a negative
            ' Integer, and FromArgb rebuilds the same colour with alpha ff. If parsing fails, the
            ' unknown named colour from FromName is returned unchanged.
            If Integer.TryParse(nombre, System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, argb) Then
                c = Color.FromArgb(argb)
            End If
        End If
        Return c
    End Function
    ''' <summary>
    ''' Writes window state and colours back into ElriVo.xml. Only add entries that already exist
    ''' are updated. A missing key is not created, so that setting is not kept.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim elemento As XmlNode
        Dim objeto As Assembly = Assembly.GetExecutingAssembly
        Dim ruta As String = objeto.Location
        Dim carpeta As String = Path.GetDirectoryName(ruta)

        Dim archivoXML As New FileInfo(carpeta & "\ElriVo.xml")
        Dim doc As New XmlDocument()

        doc.Load(archivoXML.FullName)

        ' Uses the same traversal and key names as Configuraciones, so the two stay symmetric: "1"
        ' or "0" for the window state and Color.Name strings for the colours.
        For Each elemento In doc("configuration")("Usuario")

            If elemento.Name = "add" Then
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        elemento.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        elemento.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If


                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    elemento.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    elemento.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The file is loaded and rewritten on every close, even when nothing changed, replacing
        ' its whole content.
        doc.Save(archivoXML.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form when Escape (27) arrives. Texto attaches it to the form's KeyPress, not to
    ''' any single control.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
        If KeyAscii = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Resets the form to its initial criteria. The Tags of TextBox3 and TextBox4 are cleared
    ''' because Validaciones compares them, and a leftover key would block a valid range.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox3.Tag = Nothing
        TextBox4.Tag = Nothing
        TextBox5.Text = ""
        TextBox6.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        ' Fecha1 becomes day 01 and Fecha2 the last day of the current month, with the month not
        ' zero-padded. For a 30-day month, Fecha2 gets "30/" followed by the month number and the
        ' year.
        Fecha1.Text = "01/" & Now.Month.ToString & "/" & Now.Year.ToString
        Fecha2.Text = DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips in code. The asterisk in a caption marks a field where pressing *
    ''' opens a lookup.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde División/Área*"
        Label3.Text = "Hasta División/Área*"
        Label5.Text = "Desde Empleado*"
        Label7.Text = "Hasta Empleado*"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde Departamento*"
        Label12.Text = "Hasta Departamento*"

        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")

        ' Runs once per Load, so Salir is attached a single time for the form's life.
        AddHandler KeyPress, AddressOf Salir

    End Sub

    ''' <summary>
    ''' Configuraciones runs last so the saved window state and colours replace what the designer
    ''' and Limpiar set. It throws if ElriVo.xml is missing.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' ArmarCondicion must run after validation and before infLiquidacion, because infLiquidacion
    ''' reads the condicion field it builds.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            ArmarCondicion()
            infLiquidacion()
        End If

    End Sub

    ''' <summary>
    ''' Only "2" selects tipo 1. Any other answer, including an empty string from a cancelled
    ''' InputBox, sets tipo to 0.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim valor As String
            valor = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados")
            If valor = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Enter (13) moves focus to Fecha2. Asterisk (42) shows the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
        If KeyAscii = 13 Then Fecha2.Focus()
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox1.Focus()
            TextBox1.SelectAll()
            TextBox1.Select()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Every text KeyPress handler follows one pattern: filter the key, move focus on Enter, open a
    ''' lookup on asterisk, and swallow the key by setting Handled when KeyAscii ends up 0.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
        ' A character missing from StringCadena is rejected. Enter and asterisk must be in
        ' StringCadena, or their branches below are never reached.
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa")
                ' A zero key leaves the box as it was. Otherwise the key goes to Tag, the visible
                ' number to Text and the description to the label, and the asterisk itself is
                ' swallowed.
                If CDbl(Campo_clave_tablas) <> 0 Then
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
    ''' Same lookup on DEPARTAMENTOEMPRESA as TextBox1, filling the upper bound. Enter jumps to
    ''' TextBox5, not TextBox3, following the on-screen order.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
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
    ''' TextBox5 and TextBox6 look up DIVISIONEMPRESA and feed the DI.NUMDIVISION clauses in
    ''' ArmarCondicion.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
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
    ''' Employee lookup. The visible text is CODEMPLEADO, and the label is filled by a second query
    ''' that joins trimmed surname and name.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CAST(CODEMPLEADO AS CHAR(10))", "CODEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "CODIGO", "DNI", "NUMEROIPS", "Número IPS")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' Val turns the returned key into a number before it is rebuilt as a string,
                    ' so a key such as "12 " is passed as "12".
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter on the last range field jumps to cmdGenerar, so a further Enter can start generation.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
        If InStr(StringCadena, CStr(Chr(KeyAscii))) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdGenerar.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CAST(CODEMPLEADO AS CHAR(10))", "CODEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "CODIGO", "DNI", "NUMEROIPS", "Número IPS")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The arrow handlers form a ring in the same order as Enter: Fecha1, Fecha2, TextBox1,
    ''' TextBox2, TextBox5, TextBox6, TextBox3, TextBox4, back to Fecha1.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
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
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
                Fecha2.Select()
                Fecha2.SelectAll()
            Case Keys.Down
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
                e.Handled = True
            Case Keys.Down
                ' Down from the last field wraps to the first, matching Up on Fecha1, which goes
                ' to TextBox4.
                Fecha1.Focus()
                Fecha1.Select()
                Fecha1.SelectAll()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Shows whatever message the date control left after validating its own text.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' descripcion_rango refreshes the label from the typed number and returns a message that
    ''' Mensaje displays.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(EmpCodigo)))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(EmpCodigo)))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(EmpCodigo)))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(EmpCodigo)))
    End Sub
    ''' <summary>
    ''' Besides the message, Tag is set from Validar_Tabla on the typed code, so typing a code
    ''' without using the lookup still gives Validaciones a key to compare.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Dim descripcion As Object
        descripcion = funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo))
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo)))
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox3.Text, CStr(EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim descripcion As Object
        descripcion = funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo))
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo)))
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox4.Text, CStr(EmpCodigo))
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, focusing the offending field. An empty
    ''' range side skips its comparison.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If
        ' Equal dates pass. Only a Fecha2 earlier than Fecha1 is rejected.
        If DateTime.Compare(Fecha2.FechaDate, Fecha1.FechaDate) < 0 Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' Compares text, not numbers, in line with the quoted string comparison in
            ' ArmarCondicion. For example, "9" to "10" is rejected because "10" sorts before "9".
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If

        ' Employee bounds are compared through their Tags, the keys from the lookup or
        ' Validar_Tabla, and only when both are above zero.
        If TextBox3.Tag > 0 And TextBox4.Tag > 0 Then
            If TextBox3.Tag > TextBox4.Tag Then
                Mensaje("El Hasta no puede ser menor al Desde. Favor verifique.")
                TextBox4.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays one SQL literal: a'b becomes a''b.
    ''' </summary>
    Private Function ValorSql(ByVal valor As String) As String
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' For each of the three ranges, exactly one of three cases applies: both bounds, lower only or
    ''' upper only. Each clause starts with AND and refers to aliases D, DI and E, which the query
    ''' receiving it has to define.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & ValorSql(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & ValorSql(TextBox2.Text) & "' "
        End If


        ' For example, TextBox1 "3" with TextBox2 empty adds only "AND D.NUMDEPARTAMENTO >= '3'".
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then

            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & ValorSql(TextBox1.Text) & "'"

        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then

            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & ValorSql(TextBox2.Text) & "' "

        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & ValorSql(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & ValorSql(TextBox6.Text) & "' "
        End If


        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then

            condicion = condicion & "AND DI.NUMDIVISION >= '" & ValorSql(TextBox5.Text) & "'"

        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then

            condicion = condicion & "AND DI.NUMDIVISION <= '" & ValorSql(TextBox6.Text) & "' "

        End If
        ' Employee codes are quoted like the other values, so the bounds are compared as text
        ' literals.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.CODEMPLEADO >= '" & ValorSql(TextBox3.Text) & "' AND E.CODEMPLEADO <= '" & ValorSql(TextBox4.Text) & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then

            condicion = condicion & "AND E.CODEMPLEADO >= '" & ValorSql(TextBox3.Text) & "'"

        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then

            condicion = condicion & "AND E.CODEMPLEADO <= '" & ValorSql(TextBox4.Text) & "' "

        End If

    End Sub

    ''' <summary>
    ''' A currency with zero decimals forces 0. Any other value uses the global CANDECIMALESIMPORTE,
    ''' not the currency's own count.
    ''' </summary>
    Private Sub DecimalMoneda()
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Each call creates a new viewer and report object, so several reports can stay open at once.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim fechaHasta As DateTime = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.ImpresionReciboPremiosNuevo
        ' Must run before the data source is built, because canDecimales is one of the arguments.
        DecimalMoneda()
        ' The two dates are passed as the strings the date controls hold, along with tipo as a
        ' Byte, the filter and the main form's progress bar.
        reporte.SetDataSource(informe.RECIBOPREMIOS(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, CStr(DIASLABORALES), CStr(HORASLABORALES), HORASLABORALES, CStr(ANTICIPO), AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, 30, CByte(tipo), CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, 1, CStr(1), CStr(1), CStr(1), canDecimales, condicion, CStr(1), 1, CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, CStr(PREMIO)))
        ' Hides the group tree and opens the viewer maximized with the filled report.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub
End Class
