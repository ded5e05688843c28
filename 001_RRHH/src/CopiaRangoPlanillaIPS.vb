' Collects the criteria for a payroll report and opens that report in a viewer. On load the form
' clears its fields to the current month, sets captions and key handling, and restores its window
' state and gradient colours from the settings file. It writes those settings back when it closes.
' Each range box takes a number that is either typed or picked through a '*' lookup, and Enter and
' the arrow keys move focus in a fixed order. Generating runs Validaciones, then ArmarCondicion,
' which fills the shared condicion string, then InfPlanillaIPS, which reads condicion, the dates
' and the labels.
Imports Funcion.Funcion
Imports System.Data.SqlClient

''' <summary>
''' Criteria screen for the social-security payroll sheet: a one-month date range plus optional
''' branch, department, division and employee ranges. Window state and gradient colours are kept per
''' form in ElriVo.xml.
''' </summary>
Public Class CopiaRangoPlanillaIPS
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL filter text rebuilt by ArmarCondicion on every Generate and read by InfPlanillaIPS, and
    ''' emptied by Limpiar. It stays empty when no range box has text, so then no branch,
    ''' department, division or employee test is added.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Number of decimal places passed to the report, set by DecimalMoneda just before each report
    ''' is built.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Selects the report layout in InfPlanillaIPS: 0, its initial value, gives the simple sheet
    ''' that also receives SUELDO, and any other value gives the detailed sheet.
    ''' </summary>
    Dim tipo As Integer = 0

    ''' <summary>
    ''' Runs for either picker. The whole form must be refreshed because the gradient spans the
    ''' entire client area, so changing one end colour alters every pixel.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
 Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        'Repaint
        Me.Refresh()

        ' Color1 and Color2 hold the colour names of the last change.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub


    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' The base method is never called, so this gradient is the only background drawn.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim brocha As Brush

        Try
            ' The gradient brush constructor throws on a zero-width or zero-height rectangle, as
            ' when the form is minimised; the Catch then skips the fill for that paint.
            brocha = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
       TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brocha, Me.ClientRectangle)

        Catch

        Finally

            ' brocha stays Nothing if the constructor threw, so this check keeps Finally from
            ' disposing a brush that was never created.
            If Not brocha Is Nothing Then
                brocha.Dispose()
            End If

        End Try


    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' The gradient depends on the full client size, so the whole form is invalidated. Without
        ' this, only newly exposed strips would repaint and bands of the old gradient would
        ' remain.
        Me.Refresh()

    End Sub


    Private Sub Configuraciones()

        ' The settings file is looked up beside the running assembly, not in the working
        ' directory, so it must be deployed next to the executable.
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim rutaEnsamblado, directorio As String

        rutaEnsamblado = ensamblado.Location
        directorio = System.IO.Path.GetDirectoryName(rutaEnsamblado)

        Dim informacion As New System.IO.FileInfo(directorio + "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        Dim n As System.Xml.XmlNode

        ' With no resolver, loading does not fetch external DTDs or entities referenced by the
        ' file.
        documento.XmlResolver = Nothing
        documento.Load(informacion.FullName)

        ' Every add child of configuration/Usuario is checked against three keys: the form name
        ' for window state, and the form name with Color1 or Color2 appended for the pickers. Each
        ' add element needs key and value attributes, because GetNamedItem returns Nothing for a
        ' missing one and reading its Value then throws. Keys that are absent leave the designer
        ' defaults in place.
        For Each n In documento("configuration")("Usuario")
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only the exact text "1" maximises; any other stored value gives a normal
                    ' window.
                    If n.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' A custom colour's name is its ARGB value in hexadecimal, which ColorDesdeNombre
                    ' also reads.
                    TopLeftColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones: it reloads the file, overwrites the values of entries whose keys
    ''' match this form, and saves the whole document, so entries for other forms are kept. Only
    ''' existing entries are updated; if the file has no add elements for this form, nothing is
    ''' written for it.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim rutaEnsamblado, directorio As String

        rutaEnsamblado = ensamblado.Location
        directorio = System.IO.Path.GetDirectoryName(rutaEnsamblado)

        Dim informacion As New System.IO.FileInfo(directorio + "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        Dim n As System.Xml.XmlNode

        documento.XmlResolver = Nothing
        documento.Load(informacion.FullName)

        For Each n In documento("configuration")("Usuario")
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Every state other than Maximized, including Minimized, is saved as "0", so a
                    ' form closed while minimised reopens as a normal window.
                    If Me.WindowState = FormWindowState.Maximized Then
                        n.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        n.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' Color.Name is stored exactly as returned, either a known colour's name such
                    ' as Red or hexadecimal text for a custom colour, and ColorDesdeNombre must
                    ' parse whichever it is on the next load.
                    n.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    n.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next

        ' The file is saved to the same path it was loaded from, so the executable's folder must
        ' be writable or closing the form throws.
        documento.Save(informacion.FullName)

    End Sub

    ''' <summary>
    ''' Closes the form on Escape, character code 27. It is attached to the form's KeyPress by Texto
    ''' rather than through Handles.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns the form to its starting criteria: every range box and its description label
    ''' emptied, condicion cleared and both dates set to the current month.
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
        TextBox9.Text = ""
        TextBox10.Text = ""

        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label21.Text = ""
        Label22.Text = ""

        ' The date text is built day first, as day/month/year, so CDate reads it correctly only
        ' under a culture whose short date starts with the day. Fecha2 takes the last day from
        ' DaysInMonth: for a 30-day month the range runs from day 1 to day 30, and for February in
        ' a leap year to day 29.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Fecha2.Text = CDate(System.DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString

    End Sub

    ''' <summary>
    ''' Sets the captions in code, with &amp; marking G and L as the access keys of the two buttons,
    ''' adds the tooltips, and registers Salir for Escape.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label20.Text = "Desde Sucursal"
        Label19.Text = "Hasta Sucursal"
        cmdMostrar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"

        Tool.SetToolTip(Me.cmdMostrar, "Muestra el Informe")
        Tool.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' AsignarEventos gets the whole form first, so its handlers are attached before Limpiar fills
    ''' the default dates and Texto the captions. The saved window state and colours are applied
    ''' last.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ''''Procedimientos Generales
        AsignarEventos(Me) ''''Eventos: Enter, GotFocus, LostFocus
        Limpiar()
        Texto()
        ' Setting the pickers here raises ColorChanged, which is the only place Color1 and Color2
        ' get filled.
        Configuraciones()

    End Sub


    ''' <summary>
    ''' Nothing is built unless every check passes. ArmarCondicion must run before InfPlanillaIPS,
    ''' which reads condicion; without it, the filter from the previous Generate would be reused.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            ArmarCondicion()
            InfPlanillaIPS()
        End If
    End Sub

    ''' <summary>
    ''' Only the criteria are reset; the window state and gradient colours are left as they are.
    ''' </summary>
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    'Eventos MaskInput
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        ' Enter (13) moves on to Fecha2, and '*' (42) shows the text in the date control's own
        ' Mensaje. Other keys reach the control unchanged.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then Fecha2.Focus()
        If KeyAscii = 42 Then Mensaje(Fecha1.Mensaje)
    End Sub


    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Enter on the last date continues into the branch range at its lower bound, TextBox10.
        If KeyAscii = 13 Then TextBox10.Focus()
        If KeyAscii = 42 Then Mensaje(Fecha2.Mensaje)

    End Sub


    'Eventos TextBox
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' All eight range boxes follow this pattern. A character not found in StringCadena is
        ' zeroed and swallowed through e.Handled, and Enter and '*' are tested only in the Else,
        ' so they work only if StringCadena contains them. After the '*' lookup, a non-zero
        ' Campo_clave_tablas means a row was picked: its key goes to Tag, its number to Text and
        ' its description to the label. The '*' itself is then swallowed so it never lands in the
        ' box.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter moves from the lower branch bound, TextBox10, to the upper one, TextBox9.
            If KeyAscii = 13 Then TextBox9.Focus()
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter leaves the branch range for the lower department bound, TextBox1.
            If KeyAscii = 13 Then TextBox1.Focus()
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' TextBox1 is the lower department bound and TextBox2 the upper, as ArmarCondicion
            ' uses them.
            If KeyAscii = 13 Then TextBox2.Focus()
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter goes from the upper department bound to the lower division bound, TextBox5.
            If KeyAscii = 13 Then TextBox5.Focus()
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' TextBox5 is the lower division bound and TextBox6 the upper.
            If KeyAscii = 13 Then TextBox6.Focus()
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter goes from the upper division bound to the lower employee bound, TextBox3.
            If KeyAscii = 13 Then TextBox3.Focus()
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox4.Focus()
            If KeyAscii = 42 Then
                ' The employee search passes extra column and caption pairs for NOMBRE,
                ' DOCUMENTOIDENTIDAD and NUMEROIPS; the other lookups leave these arguments empty.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' The label is filled by a separate query, not from Campo_descripcion_tablas,
                    ' so that it shows the trimmed surname and name joined by one space, found by
                    ' the picked key through Val.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter on the last box goes to the Generate button instead of wrapping back to
            ' Fecha1.
            If KeyAscii = 13 Then cmdMostrar.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    ' Same composed surname and name as for the lower bound, written to Label8.
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up and Down move around a ring: Fecha1, Fecha2, TextBox10, TextBox9, TextBox1, TextBox2,
    ''' TextBox5, TextBox6, TextBox3, TextBox4 and back to Fecha1. Setting Handled stops the arrow
    ''' key from also reaching the control.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                ' Up from the first field wraps to the upper employee bound.
                TextBox4.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                Fecha2.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                Fecha1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                Fecha2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                TextBox10.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                TextBox9.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                TextBox1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                TextBox2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                TextBox5.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                TextBox6.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up 'Cursor hacia Arriba
                TextBox3.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down 'Cursor hacia Abajo
                ' Down from the last box wraps to Fecha1, unlike Enter, which stops at cmdMostrar.
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    'Validated
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Validated fires after focus leaves the control, so any message in the date control's
        ' Mensaje appears as the user moves on.
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' descripcion_rango receives the box, its label, the number column, the table and the
        ' description column, and whatever text it returns goes to Mensaje.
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
        ' For employees the description argument is an expression joining APELLIDO and NOMBRE,
        ' unlike the single columns used for the other tables.
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Returns False at the first failing check, after showing a message and focusing the field to
    ''' correct. Each range pair is checked only when both of its bounds have text.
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

        If Fecha1.FechaCadena <> "" Then
            ' Both dates must fall in the same month of the same year, so Fecha2 alone identifies
            ' the period for the working-days lookup in InfPlanillaIPS. On a mismatch Fecha2 is
            ' cleared.
            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If

        ' Dates in the same month can still be reversed, for example day 20 to day 5, and that is
        ' rejected here; equal dates pass.
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If

        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            ' Bounds are compared as text, not as numbers: lower "9" and upper "10" are rejected
            ' because "10" sorts before "9", while "09" and "10" pass. ArmarCondicion also writes
            ' the values as quoted strings.
            If TextBox9.Text < TextBox10.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox9.Focus()
                Return False
            End If
        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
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

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            If TextBox4.Text < TextBox3.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds condicion from four optional ranges, and each pair adds both bounds, only the lower,
    ''' only the upper, or nothing. Every fragment starts with AND, so condicion must follow an
    ''' existing WHERE, and the aliases SS, D, DI and E must match the query that receives it.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""

        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            ' Single quotes are doubled before the text goes inside a literal. For example, lower
            ' "3" and upper "7" give AND SS.NUMSUCURSAL >= '3' AND SS.NUMSUCURSAL <= '7'.
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Replace(TextBox10.Text, "'", "''") & "' AND SS.NUMSUCURSAL <= '" & Replace(TextBox9.Text, "'", "''") & "' "
        End If
        ' With only a lower bound, everything from that number upward is kept.
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Replace(TextBox10.Text, "'", "''") & "'"
        End If
        If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & Replace(TextBox9.Text, "'", "''") & "' "
        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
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

        ' TextBox3 is the lower employee bound and TextBox4 the upper.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "' AND E.NUMEMPLEADO <= '" & Replace(TextBox4.Text, "'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(TextBox3.Text, "'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & Replace(TextBox4.Text, "'", "''") & "' "
        End If

    End Sub

    ''' <summary>
    ''' Looks up DECIMALES for the currency MONEDA1. A non-zero value sets canDecimales to
    ''' CANDECIMALESIMPORTE, and otherwise the report gets 0 decimal places.
    ''' </summary>
    Private Sub DecimalMoneda()

        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) <> 0 Then canDecimales = CANDECIMALESIMPORTE Else canDecimales = 0

    End Sub


    ''' <summary>
    ''' Fetches the working days for the month of Fecha2 and stops with a message when none are
    ''' recorded. Otherwise it binds the chosen report to the data from informe and shows it.
    ''' </summary>
    Private Sub InfPlanillaIPS()
        Dim DiasHabiles As String

        ' fechaMasInte supplies only the year for the lookup; Validaciones has already ensured
        ' that Fecha1 falls in the same month and year.
        Dim fechaMasInte As Date = CDate(Fecha2.FechaCadena)

        Ver = New VerInformes
        Reporte = New Reportes.InfPlanillaIPsCaldaLio

        DecimalMoneda()
        ' The key-column argument carries a month test ahead of ANUAL, and the year is passed as
        ' the key value, so the row found depends on both the month and the year of Fecha2.
        DiasHabiles = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CStr(fechaMasInte.Year), EmpCodigo)

        ' A missing count or zero means no working days are set for the period; only a message is
        ' shown and no viewer opens.
        If DiasHabiles = "" Or DiasHabiles = "0" Then
            Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
        Else
            ' Apart from the report class and the informe method, the two argument lists differ
            ' only in that the simple one also passes SUELDO before the working days.
            If tipo = 0 Then
                Reporte = New Reportes.InfPLanillaIPSMolinoSimple
                ' Each range header is the number and its label joined by two spaces: department
                ' "3" with label "Sales" gives "3  Sales", and an empty range gives just the two
                ' spaces. CLng turns the working-days text into a number.
                Reporte.SetDataSource(informe.InfPlanillaIPSCALDALIOSIMPLEcopia(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox10.Text & "  " & Label22.Text, TextBox9.Text & "  " & Label21.Text, TextBox1.Text & "  " & Label2.Text, TextBox2.Text & "  " & Label4.Text, TextBox5.Text & "  " & Label11.Text, TextBox6.Text & "  " & Label13.Text, TextBox3.Text & "  " & Label6.Text, TextBox4.Text & "  " & Label8.Text, DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, IPS, ANTICIPO, INDEMNIZACION, PREAVISO, VACACIONESCAUSADAS, VACACIONESVENCIDAS, REPOSO, LLEGADASTARDIAS, HORASEXTRAS30, MENSUAL, DESTAJO, JORNAL, AGUINALDOPROPORCIONAL, SUELDO, CLng(DiasHabiles), canDecimales, condicion))
            Else
                Reporte = New Reportes.InfPlanillaIPsCaldaLio
                Reporte.SetDataSource(informe.InfPlanillaIPSCALDALIOcopia(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox10.Text & "  " & Label22.Text, TextBox9.Text & "  " & Label21.Text, TextBox1.Text & "  " & Label2.Text, TextBox2.Text & "  " & Label4.Text, TextBox5.Text & "  " & Label11.Text, TextBox6.Text & "  " & Label13.Text, TextBox3.Text & "  " & Label6.Text, TextBox4.Text & "  " & Label8.Text, DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, IPS, ANTICIPO, INDEMNIZACION, PREAVISO, VACACIONESCAUSADAS, VACACIONESVENCIDAS, REPOSO, LLEGADASTARDIAS, HORASEXTRAS30, MENSUAL, DESTAJO, JORNAL, AGUINALDOPROPORCIONAL, CLng(DiasHabiles), canDecimales, condicion))
            End If

            ' The group tree is hidden and the viewer opens maximised and modeless, so this form
            ' stays usable and each Generate opens another viewer.
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = Reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()


        End If

    End Sub

End Class
