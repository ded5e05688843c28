' Collects a date range plus optional department, division and employee-code ranges, then shows a
' commission receipt report built from them in a maximised report viewer. On load the form wires
' shared events, clears the fields, sets captions and restores its saved window state and gradient
' colours from the XML file. Key handlers filter typed characters, move focus on Enter and the
' arrow keys, and open a lookup on '*'; Validated handlers fill each description label. Generar
' runs Validaciones, then ArmarCondicion, then infLiquidacion, and a right-click on the same
' button picks the report type. Closing writes the window state and colours back to the same XML
' entries.
Imports System.IO
Imports System.Xml
Imports Reportes

''' <summary>
''' Criteria window for the commission receipt report. Window state and the two gradient colours
''' persist in ElriVo.xml beside the executing assembly, under configuration/Usuario "add" entries
''' keyed by the form name, the name plus "Color1" and the name plus "Color2".
''' </summary>
Public Class RangoReciboComision
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SQL fragment built by ArmarCondicion from the range boxes and passed unchanged to the report
    ''' data call; Limpiar resets it to empty.
    ''' </summary>
    Dim condicion As String
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Decimal places handed to the report, set by DecimalMoneda just before the data call.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Report type flag sent to RECIBOCOMISION; it starts at 0, only the right-click on Generar
    ''' changes it, and Limpiar does not reset it.
    ''' </summary>
    Dim tipo As Integer

    ''' <summary>
    ''' Colours are kept by name. _Closing
    ''' writes the pickers' current colours back.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints first so the gradient picks up the new picker colour at once, then stores both
        ' colour names.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area as a diagonal gradient from the top-left picker colour to the
    ''' bottom-right one, in place of the default solid background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Create a Brush for painting the window background
        Dim bg As Brush

        ' The brush constructor can throw, for example on a zero-sized client area when the form
        ' is minimised; bg then stays Nothing and the Finally block skips Dispose.
        Try

            ' Instantiate the Brush to fill the ClientRectangle
            bg = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            ' Fill the ClientRectangle with the Brush
            e.Graphics.FillRectangle(bg, Me.ClientRectangle)

        Catch

            ' we want to swallow any painting errors so the form will 
            ' not disappear if there are sizing problems

        Finally

            ' we aren't done until we dispose of the bg Brush
            If Not bg Is Nothing Then
                bg.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' A gradient is stretched over the full ClientRectangle, so any size change alters every
    ''' pixel; refreshing the whole form keeps the bands from being painted at the old size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' ElriVo.xml must exist and contain configuration/Usuario; otherwise Load or the loop throws.
    ''' Keys are matched by exact, case-sensitive equality with Me.Name, and a missing entry leaves
    ''' the designer default.
    ''' </summary>
    Private Sub Configuraciones()
        ' The settings file is looked up in the folder of the running assembly, not the current
        ' directory.
        Dim myAssembly As Reflection.Assembly
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ruta As String = myAssembly.Location
        ruta = System.IO.Path.GetDirectoryName(ruta)
        Dim file As New System.IO.FileInfo(ruta & "\ElriVo.xml")

        Dim xmldoc As New XmlDocument()
        ' With no resolver the document loads without fetching external resources such as a DTD.
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(file.FullName)

        ' Only "add" children are looked at, and each is tested against all three keys, so entry
        ' order in the file does not matter.
        For Each nodo As XmlNode In xmldoc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than "1" restores a normal window.
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' A name that is not a known colour is read as the hexadecimal ARGB value that
                    ' Color.Name gives for custom colours.
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Reloads the file from disk rather than keeping the copy read at load, and only rewrites
    ''' entries that already exist; if a key is absent nothing is added for it, and a missing file
    ''' or node makes closing throw.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim myAssembly As Reflection.Assembly
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ruta As String = myAssembly.Location
        ruta = System.IO.Path.GetDirectoryName(ruta)
        Dim file As New System.IO.FileInfo(ruta & "\ElriVo.xml")

        Dim xmldoc As New XmlDocument()
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(file.FullName)

        For Each nodo As XmlNode In xmldoc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimised form is saved as "0", so it reopens normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If

        Next
        ' Overwrites the file in place with every other entry kept as read.
        xmldoc.Save(file.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character code 27 is Escape, which closes the form
    ''' and so triggers _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)
        Select Case key
            Case 27 : Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Restores the blank criteria state: empty ranges and labels, no SQL fragment, and a date
    ''' range covering the whole current month.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        ' Dates are built day/month/year without zero-padding the month; DaysInMonth gives the
        ' last day, so in February of a leap year Fecha2 becomes 29/2 followed by the year.
        Fecha1.Text = "01" & "/" & CStr(Now.Month) & "/" & CStr(Now.Year)
        Fecha2.Text = CStr(DateTime.DaysInMonth(Now.Year, Now.Month)) & "/" & CStr(Now.Month) & "/" & CStr(Now.Year)

    End Sub

    ''' <summary>
    ''' Captions are set in code rather than relying on the designer text; the Escape handler is
    ''' added here, and since Load runs once per form it is attached once.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde División*"
        Label3.Text = "Hasta División*"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde Departamento*"
        Label12.Text = "Hasta Departamento*"
        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")

        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters: Limpiar fills the default dates before any saved settings are read, and
    ''' Configuraciones runs last so saved window state and colours win over designer defaults.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' condicion is rebuilt only after the fields pass validation, and infLiquidacion reads it, so
    ''' the order of these two calls must stay.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() = True Then
            ArmarCondicion()
            infLiquidacion()
        End If


    End Sub

    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown

        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Right
                Dim pregunta As String
                ' The prompt is in Spanish; answering "2" selects type 1, and any other answer,
                ' including an empty one from Cancel, selects type 0.
                pregunta = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados")

                If pregunta = "2" Then
                    tipo = 1
                Else
                    tipo = 0
                End If
        End Select

    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Character 13 is Enter and 42 is '*'; Enter moves on to the next field and '*' shows the
    ''' control's own message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress

        Dim key As Short = Asc(e.KeyChar)

        If key = 13 Then Fecha2.Focus()
        If key = 42 Then Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress

        Dim key As Short = Asc(e.KeyChar)

        If key = 13 Then TextBox1.Focus()
        If key = 42 Then Mensaje(Fecha2.Mensaje, Nothing)

    End Sub

    ''' <summary>
    ''' Characters absent from StringCadena are swallowed by setting key to 0, so Enter and '*' only
    ''' act when they are part of that string.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then TextBox2.Focus()

            If key = 42 Then
                ' The lookup reports its choice through shared fields; a zero key means nothing
                ' was chosen, and the box keeps its text.
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    ' Tag keeps the record key while Text shows the visible number, which is what
                    ' ArmarCondicion filters on.
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                ' Zeroing the key marks the '*' as handled so it is not typed into the box.
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            ' Enter walks the fields in the same order as the Down arrow: the second department
            ' box moves to the first division box.
            If key = 13 Then TextBox5.Focus()

            If key = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress

        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then TextBox6.Focus()

            If key = 42 Then
                ' These boxes search the division table, and ArmarCondicion filters their text
                ' against DI.NUMDIVISION.
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress

        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then TextBox3.Focus()

            If key = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then TextBox4.Focus()

            If key = 42 Then
                ' The employee lookup adds name, identity document and IPS number columns to the
                ' search grid.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    ' Text gets the employee key, not the visible number, because ArmarCondicion
                    ' and Validaciones treat this box as a numeric CODEMPLEADO.
                    TextBox3.Text = Campo_clave_tablas
                    ' The label is filled by a separate query joining trimmed surname and name for
                    ' the chosen key within the current company.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress

        Dim key As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else

            ' The last range box hands Enter to the Generar button instead of wrapping round.
            If key = 13 Then cmdGenerar.Focus()

            If key = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_clave_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                key = 0
            End If

        End If

        If key = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up and Down arrows cycle Fecha1, Fecha2, TextBox1, TextBox2, TextBox5, TextBox6, TextBox3,
    ''' TextBox4 and back to Fecha1; each handler links one box to its two neighbours in that ring.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                ' Marking the key handled stops the control from acting on the arrow itself after
                ' focus has moved.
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
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                ' Down from the last box wraps to the first date, closing the ring.
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Whatever message the date control holds is shown when the user leaves it.
        Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje, Nothing)
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' descripcion_rango is given the box, its label and the column, table and description
        ' column to look up for the current company, and its result is passed to Mensaje.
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
        ' The employee boxes look up by CODEMPLEADO and describe with surname and name joined by a
        ' space.
        Dim j As Object = funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
        ' Tag is set from a lookup of the typed code, so a code typed by hand gets its key through
        ' this path rather than through the '*' search.
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim j As Object = funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox4.Text, EmpCodigo)
    End Sub

    ''' <summary>
    ''' Returns False at the first failed check, after showing a message and focusing the field to
    ''' fix; each range is only checked when both its ends are filled, so one open end always
    ''' passes.
    ''' </summary>
    Public Function Validaciones() As Boolean

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", Nothing)
            Fecha2.Focus()
            Return False
        End If
        'fecha
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor", Nothing)
            Fecha2.Focus()
            Return False
        End If

        'divcion area
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' Department numbers are compared as strings, matching the quoted comparison in
            ' ArmarCondicion; for example "10" counts as less than "9".
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox2.Focus()
                Return False
            End If
        End If


        'departamento
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox6.Focus()
                Return False
            End If
        End If

        'empleado
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            ' Employee codes are compared here as numbers through Val, as ArmarCondicion does.
            If Val(TextBox4.Text) < Val(TextBox3.Text) Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox4.Focus()
                Return False
            End If
        End If


        Return True
    End Function

    ''' <summary>
    ''' Builds one fragment per range: both ends give a between pair, one end gives a single bound,
    ''' neither adds nothing, so condicion stays empty when no range is filled.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' Single quotes are doubled so typed text stays inside the SQL string literal; with
            ' "01" and "05" this adds AND D.NUMDEPARTAMENTO >= '01' AND D.NUMDEPARTAMENTO <= '05'.
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If


        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "' AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            ' Val keeps only the leading number, so "12abc" becomes 12 and text with no leading
            ' digits becomes 0; the value is written unquoted as a number.
            condicion = condicion & "AND E.CODEMPLEADO >= " & Val(TextBox3.Text) & " AND E.CODEMPLEADO <= " & Val(TextBox4.Text) & " "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.CODEMPLEADO >= " & Val(TextBox3.Text) & ""
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.CODEMPLEADO <= " & Val(TextBox4.Text) & " "
        End If

    End Sub


    ''' <summary>
    ''' Looks up the DECIMALES value of the currency MONEDA1 for the current company; zero gives a
    ''' report without decimals, anything else uses the shared CANDECIMALESIMPORTE setting.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Each run creates a new viewer and a new report object, so earlier report windows stay open
    ''' beside the new one.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim fecha5 As Date = Fecha2.FechaCadena
        Ver = New VerInformes

        reporte = New Reportes.ImpresionReciboComision
        ' canDecimales must be set before the data call below, which receives it as an argument.
        DecimalMoneda()
        ' The data set is built from the two date strings, many shared concept codes, the report
        ' type, the decimal count and the condition fragment, with the main form's progress bar
        ' passed in, presumably to show progress.
        reporte.SetDataSource(informe.RECIBOCOMISION(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, 30, tipo, SALARIOPROPORCIONAL, PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, MUTUAL, TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, mdi.ProgressBar1, COMISION))
        ' The group tree is hidden and the viewer opened maximised before it is shown.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub
End Class
