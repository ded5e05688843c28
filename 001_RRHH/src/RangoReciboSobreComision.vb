' Collects a date range, two code ranges and an employee range, turns them into a SQL filter and
' shows a report built from them in a viewer. The form paints its own gradient background and
' keeps its window state and colors in ElriVo.xml. On load it clears the criteria to the current
' month, sets captions and reads ElriVo.xml, and on closing it writes the same keys back. Each
' criteria box filters keystrokes, moves focus on Enter or the arrow keys, opens a table lookup on
' '*', and is checked when the user leaves it. A Generar click runs Validaciones, then
' ArmarCondicion fills condicion, then infLiquidacion passes condicion, tipo and canDecimales to
' the report data call.
Option Strict Off
Option Explicit On 
Imports WinPopup

Public Class RangoReciboSobreComision
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SQL filter fragment built by ArmarCondicion and emptied by Limpiar. It is passed as is to
    ''' IMPRIMIRSOBRESCOMISION, and only a Generar click that passes Validaciones rebuilds it.
    ''' </summary>
    Private condicion As String
    Private Color1, Color2 As String

    ''' <summary>
    ''' Decimal places passed to the report. DecimalMoneda recomputes it right before each report,
    ''' so the value it holds between reports has no effect.
    ''' </summary>
    Private canDecimales As Integer
    Private porcentaje As Decimal
    Private importe As Decimal
    ''' <summary>
    ''' Report variant passed to IMPRIMIRSOBRESCOMISION. As an Integer field it starts at 0, so the
    ''' report runs with 0 until the user right-clicks Generar.
    ''' </summary>
    Private tipo As Integer

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' _Closing stores the pickers' color names and Configuraciones rebuilds them with
    ''' ColorDesdeNombre, for known color names and for custom colors alike.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Invalidates the whole form so that OnPaintBackground redraws the gradient with the new
        ' color.
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the client area with a diagonal gradient from TopLeftColor to BottomRightColor in
    ''' place of the base solid background, so the picker colors show behind every control.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gBrush As System.Drawing.Brush
        ' A zero-width or zero-height client rectangle, as when the form is minimized, makes the
        ' LinearGradientBrush constructor throw. The empty Catch then leaves the background
        ' unpainted instead of raising from a paint event, and Finally disposes the brush only if
        ' one was created.
        Try
            gBrush = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal)
            e.Graphics.FillRectangle(gBrush, ClientRectangle)
        Catch
        Finally
            If Not gBrush Is Nothing Then
                gBrush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is stretched over ClientRectangle, so any size change must repaint everything.
    ''' Without Refresh, only the newly exposed strip would be redrawn and the gradient would show
    ''' seams.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub
    ''' <summary>
    ''' Reads per-form settings from ElriVo.xml next to the executing assembly. The key equal to
    ''' the form name holds the window state, with "1" meaning maximized. The form name plus
    ''' "Color1" or "Color2" holds a gradient color. The file must exist and contain
    ''' configuration/Usuario, and every add element there needs key and value attributes, or this
    ''' throws.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Lnodo As Xml.XmlNode
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim file As IO.FileInfo = New IO.FileInfo(IO.Path.GetDirectoryName(ensamblado.Location) & _
          "\ElriVo.xml")
        Dim doc As New Xml.XmlDocument
        doc.Load(file.FullName)
        ' The indexer returns the first child element with that name. Keys are tested
        ' independently in one pass over every child, so if a key appears twice, the later add
        ' element wins.
        For Each Lnodo In doc("configuration")("Usuario")
            If Lnodo.Name = "add" Then
                If Lnodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than "1", including "0" or an empty string, gives the Normal
                    ' state.
                    If Lnodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Lnodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Assigning a color fires ColorChanged, which repaints the form and records
                    ' the color names in Color1 and Color2.
                    TopLeftColor.Color = ColorDesdeNombre(Lnodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Lnodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(Lnodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only add elements already in the file are updated, and a missing key is not created, so a
    ''' form with no entries never has its settings stored. The same file and structure
    ''' preconditions as Configuraciones apply, and a failure throws from the Closing event.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Lnodo As Xml.XmlNode
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim file As IO.FileInfo = New IO.FileInfo(IO.Path.GetDirectoryName(ensamblado.Location) & _
          "\ElriVo.xml")
        Dim doc As New Xml.XmlDocument
        doc.Load(file.FullName)
        For Each Lnodo In doc("configuration")("Usuario")
            If Lnodo.Name = "add" Then
                If Lnodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        Lnodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Lnodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Lnodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name is a known color name or, for a custom color, hexadecimal ARGB
                    ' text.
                    Lnodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If Lnodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Lnodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saves to the same path it was loaded from, rewriting the whole document.
        doc.Save(file.FullName)
    End Sub

#End Region

    ''' <summary>
    ''' Texto attaches this to the form's KeyPress with AddHandler rather than with Handles.
    ''' Character 27 is Escape, and closing runs _Closing, so Escape saves the settings like any
    ''' other close.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets every criterion to empty and the date range to the current month. Only the Tags of
    ''' TextBox3 and TextBox4 are cleared, because those are the only Tags that Validaciones
    ''' compares.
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
        ' Builds day-first text: month 4, for example, becomes "01/4/<year>".
        Fecha1.Text = "01/" + Now.Month.ToString + "/" + _
        Now.Year.ToString
        ' DaysInMonth gives the last day, for example 30 for month 4 or 29 for month 2 of a leap
        ' year. CDate parses the day/month/year text under the current culture, so that culture
        ' must read the day first, and ToShortDateString formats the result back in the same
        ' culture.
        Fecha2.Text = CDate(System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" _
                    & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    End Sub
    ''' <summary>
    ''' Sets captions and tooltips in code. It must run only once, as it does from _Load, because
    ''' each call adds another Salir handler to KeyPress.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde División*"
        Label3.Text = "Hasta División*"
        Label5.Text = "Desde Empleado*"
        Label7.Text = "Hasta Empleado*"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde Departamento*"
        Label12.Text = "Hasta Departamento*"
        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        'Mensajes
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Configuraciones runs last, so the saved window state and colors replace the designer values
    ''' and the defaults set just before.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RRHH.Principal.AsignarEventos(Me)
        Me.Limpiar()
        Me.Texto()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' When Validaciones fails it has already shown a message and moved focus, and nothing is built
    ''' or shown.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        'Validar
        If Validaciones() Then
            'Cambia el valor de la variable 'condicion' 
            ArmarCondicion()
            ' infLiquidacion reads condicion, so ArmarCondicion has to run first.
            infLiquidacion()
        End If
    End Sub
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        ' Right-button press only. Answering "2" sets
        ' tipo to 1; any other reply, including Cancel's empty string, sets 0. The value stays for
        ' later Generar clicks and is passed to the report as is.
        If e.Button = MouseButtons.Right Then
            Dim respuesta As String
            respuesta = InputBox("Ingrese el tipo de reporte" & vbCrLf & _
                            "1 De todos los Empleados con IPS" & vbCrLf & _
                            "2 De todos los Empleados")
            If respuesta = "2" Then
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
    ''' Character 13 is Enter. It moves focus through the order Fecha1, Fecha2, TextBox1, TextBox2,
    ''' TextBox5, TextBox6, TextBox3, TextBox4, Generar. Character 42 is '*', which shows the
    ''' control's Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            Fecha2.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            TextBox1.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Any character not found in StringCadena is swallowed by setting e.Handled, so Enter and '*'
    ''' act only if StringCadena contains them. '*' opens a lookup on DEPARTAMENTOEMPRESA, whose
    ''' results come back in Campo_clave_tablas, Campo_numero_tablas and Campo_descripcion_tablas.
    ''' Only a nonzero key is copied into Tag, Text and Label2, and the '*' itself is then
    ''' swallowed, so it never reaches the text.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox2.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filtering and lookup as TextBox1, for the upper bound of the range, writing the
    ''' description to Label4.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox5.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same pattern over DIVISIONEMPRESA: the number goes into TextBox5 and the description into
    ''' Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox6.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper bound of the DIVISIONEMPRESA range. Enter passes on to the employee range at TextBox3.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox3.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The employee lookup fills Text with the CODEMPLEADO key, not NUMEMPLEADO. This matches
    ''' ArmarCondicion and the Validated lookup, which both work on CODEMPLEADO. The name label is
    ''' fetched separately as APELLIDO and NOMBRE with trailing blanks trimmed.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox4.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                'consultar
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_clave_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper employee bound. Here Enter moves focus to Generar.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                cmdGenerar.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                'consultar
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_clave_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Up and Down walk the same order as Enter but wrap around: Up from Fecha1 goes to TextBox4.
    ''' Setting e.Handled keeps the control from also acting on the arrow key.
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
    ''' <summary>
    ''' Down wraps back to Fecha1, closing the cycle that Fecha1_KeyDown opens upward.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Leaving a date control shows its Mensaje text.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' descripcion_rango receives the box, its label, the number column, the table and the
    ''' description column, and its returned text is shown through Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", _
                "DESDEPARTAMENTO", EmpCodigo))

    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", _
            "DESDEPARTAMENTO", EmpCodigo))

    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", _
                "DESDIVISION", EmpCodigo))

    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", _
            "DESDIVISION", EmpCodigo))

    End Sub
    ''' <summary>
    ''' Besides showing the message, this stores in Tag what Validar_Tabla returns for the typed
    ''' CODEMPLEADO. Validaciones compares these Tags, so a typed code joins the order check only
    ''' after the user has left the box.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Dim tmp = funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", _
                "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", _
                    "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim tmp = funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", _
        "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", _
                "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox4.Text, EmpCodigo)
    End Sub
    ''' <summary>
    ''' Returns False at the first failed check, after showing a message and focusing the box at
    ''' fault. Equal dates pass, since only a Fecha2 earlier than Fecha1 is refused.
    ''' </summary>
    Public Function Validaciones() As Boolean
        'Fecha
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
            'si la fecha es mayor a la anterior
        ElseIf Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If
        'Division
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' The codes are compared as strings, not numbers. "09" to "10" passes, but "9" to "10"
            ' is refused because "1" sorts before "9". A range with only one side filled is not
            ' checked.
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If
        'departamento
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If
        ' Compares the Tags set by the Validated handlers, late-bound under Option Strict Off. A
        ' Tag still Nothing from Limpiar does not exceed 0, so the check is skipped.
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
    ''' Each clause begins with AND, and single quotes in the input are doubled inside the literals;
    ''' with every box empty, condicion stays empty. For example, TextBox1 "05" with TextBox2 empty
    ''' gives "AND D.NUMDEPARTAMENTO &gt;= '05'". With "05" and "07" it gives both a &gt;= and a
    ''' &lt;= clause.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        'division
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + Replace(TextBox1.Text, "'", "''") + "' " _
            + "AND D.NUMDEPARTAMENTO <= '" + Replace(TextBox2.Text, "'", "''") + "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + Replace(TextBox1.Text, "'", "''") + "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO <= '" + Replace(TextBox2.Text, "'", "''") + "' "
        End If
        'departamento
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" + Replace(TextBox5.Text, "'", "''") + "' " _
            + "AND DI.NUMDIVISION <= '" + Replace(TextBox6.Text, "'", "''") + "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" + Replace(TextBox5.Text, "'", "''") + "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION <= '" + Replace(TextBox6.Text, "'", "''") + "' "
        End If
        'empleado
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.CODEMPLEADO >= '" + Replace(TextBox3.Text, "'", "''") + "' " _
            + "AND E.CODEMPLEADO <= '" + Replace(TextBox4.Text, "'", "''") + "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion + "AND E.CODEMPLEADO >= '" + Replace(TextBox3.Text, "'", "''") + "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.CODEMPLEADO <= '" + Replace(TextBox4.Text, "'", "''") + "' "
        End If
    End Sub
    ''' <summary>
    ''' Reads DECIMALES from the MONEDA row for MONEDA1. A stored 0 gives 0 decimals; any other
    ''' stored value, 2 for example, gives CANDECIMALESIMPORTE rather than the stored count.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' Creates a new viewer and a new report on each call and shows the viewer without waiting for
    ''' it to close.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim fec2 As Date
        fec2 = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.ImpresionSobreComision

        ' Sets canDecimales, which the data call below takes as an argument, so it has to run
        ' first.
        Call DecimalMoneda()

        'Mostrar el siguiente reporte
        reporte.SetDataSource(informe.IMPRIMIRSOBRESCOMISION(Fecha1.FechaCadena, Fecha2.FechaCadena, _
                                  SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, _
                                  ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, _
                                  HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, _
                                  SEMANAL, FAENA, 0, MONEDA2, 30, tipo, SALARIOPROPORCIONAL, _
                                  PRESTAMOS, IPS, 1, 1, 1, COMISION, canDecimales, condicion, 1, _
                                  1, MUTUAL, TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, PREMIO))

        ' The report source is set before the viewer is shown maximized with its group tree
        ' hidden.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
End Class
