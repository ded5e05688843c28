' Collects a date range that must fall inside one month, plus optional from/to ranges for branch,
' department, division and employee. It then either shows a report in a viewer window or writes a
' semicolon-separated text file to a folder the user picks. On load the form wires events, clears
' the criteria, sets captions and reads window state and gradient colours from an XML settings
' file beside the assembly; on closing it writes them back. Generating runs Validaciones, then
' ArmarCondicion, then InfPlanillaIPS. ArmarCondicion fills the shared condicion string and the
' sucursalexiste and departamentoexiste flags, and InfPlanillaIPS reads them, so the order
' matters. Each lookup text box filters keystrokes, moves focus in a fixed chain and can open a
' search dialog that fills the box, its Tag and a description label.
Imports Reportes

Public Class CopiaRangoPlanillaIPSREIWIN
    ''' <summary>
    ''' SQL text of extra filter clauses, rebuilt from empty by ArmarCondicion on every generate and
    ''' passed unchanged to the informe calls; every clause it appends begins with AND.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Holds the scalar result of the branch query in ArmarCondicion; it is kept as a String but
    ''' compared numerically with zero there.
    ''' </summary>
    Dim codsucursal As String
    ''' <summary>
    ''' Set to 1 by ArmarCondicion only when the branch query returned a code above zero, otherwise
    ''' 0; only the simple report call receives it.
    ''' </summary>
    Dim sucursalexiste As Long = 0
    Dim coddepartamento As String
    ''' <summary>
    ''' Same rule as sucursalexiste, driven by the department query; the null department code is
    ''' turned into 0 by ISNULL, which leaves this at 0.
    ''' </summary>
    Dim departamentoexiste As Long = 0
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Number of decimals passed to the report and export calls; DecimalMoneda sets it to either 0
    ''' or CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    ''' <summary>
    ''' Chooses the report built by InfPlanillaIPS when the export box is unchecked: 0 selects the
    ''' simple report, any other value the alternative one.
    ''' </summary>
    Dim tipo As Integer = 0
    ''' <summary>
    ''' Used as the text buffer for the export file; it is cleared before each export and saved as
    ''' plain text.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Table returned by the export query; each of its rows becomes one line of the export file.
    ''' </summary>
    Dim dtIPS As DataTable
    ''' <summary>
    ''' Loop index over dtIPS rows in the export loop.
    ''' </summary>
    Dim i As Integer

    ''' <summary>
    ''' Color1 and Color2 are set only here. _Closing writes the names of the colours shown to the
    ''' XML file.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repainting first makes OnPaintBackground redraw the gradient from the newly chosen
        ' colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the default background. Any exception while drawing is swallowed, so a failed
    ''' paint leaves the area as it was rather than stopping the form.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim lgBrush As System.Drawing.Drawing2D.LinearGradientBrush
        Try

            ' The brush is built for the current ClientRectangle on every paint, so the gradient
            ' always spans the window at its present size.
            lgBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            ' Fill the diagonal gradient region 
            e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)
        Catch

        Finally
            ' The brush is released in Finally, so it is freed whether or not the fill succeeded.
            If Not (lgBrush Is Nothing) Then
                lgBrush.Dispose()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Without this refresh a resized window would show a gradient sized for the old client
    ''' rectangle in the newly exposed area.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from beside the executing assembly. Under configuration/Usuario, the add
    ''' entry whose key is the form name gives the window state ("1" means maximized, anything else
    ''' normal). The keys ending in Color1 and Color2 give the gradient colour names.
    ''' </summary>
    Private Sub Configuraciones()
        Dim NewXmlnode As Xml.XmlNode
        Dim Asem As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim strAssemblyLocation As String = Asem.Location
        Dim strCurrentDirectory As String = System.IO.Path.GetDirectoryName(strAssemblyLocation)
        Dim archAsem As New IO.FileInfo(strCurrentDirectory & "\ElriVo.xml")
        Dim NewProcessXmlDocument As New Xml.XmlDocument()
        ' XmlDocument.Load throws if the file is missing or is not well-formed XML; nothing here
        ' catches it, so the exception reaches _Load.
        NewProcessXmlDocument.Load(archAsem.FullName)

        ' Item returns Nothing when either element is absent, and the loop then fails, so the file
        ' must contain configuration with a Usuario child.
        For Each NewXmlnode In NewProcessXmlDocument.Item("configuration").Item("Usuario")
            If NewXmlnode.Name = "add" Then
                ' Every add element must carry both key and value attributes, because GetNamedItem
                ' returns Nothing for a missing one and .Value on it throws.
                If NewXmlnode.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    If NewXmlnode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' The keys are built from the form's Name: for a form whose Name is Frm, the
                ' entries matched are Frm, FrmColor1 and FrmColor2.
                If NewXmlnode.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(NewXmlnode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If NewXmlnode.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(NewXmlnode.Attributes.GetNamedItem("value").Value.ToString)
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the current window state and colours back into ElriVo.xml. Only existing add entries
    ''' are updated, so all three keys must already be present in the file for their values to be
    ''' saved.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim NewXmlnode As Xml.XmlNode
        Dim Asem As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim strAssemblyLocation As String = Asem.Location
        Dim strCurrentDirectory As String = System.IO.Path.GetDirectoryName(strAssemblyLocation)
        Dim archAsem As New IO.FileInfo(strCurrentDirectory & "\ElriVo.xml")

        Dim NewProcessXmlDocument As New Xml.XmlDocument()
        ' The file is reloaded from disk rather than reused from Configuraciones, so entries for
        ' other forms are written back exactly as they are on disk now.
        NewProcessXmlDocument.Load(archAsem.FullName)

        For Each NewXmlnode In NewProcessXmlDocument.Item("configuration").Item("Usuario")

            If NewXmlnode.Name = "add" Then
                If NewXmlnode.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    ' Any state other than maximized, including minimized, is stored as 0, and
                    ' Configuraciones later restores that as Normal.
                    If WindowState = FormWindowState.Maximized Then
                        NewXmlnode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        NewXmlnode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If NewXmlnode.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    ' Color.Name yields a known colour name or, for other colours, the ARGB value
                    ' in hex; ColorDesdeNombre reads this text back on the next load.
                    NewXmlnode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If NewXmlnode.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    NewXmlnode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Save rewrites the whole file, including the untouched entries.
        NewProcessXmlDocument.Save(archAsem.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form on Escape; it is attached by AddHandler in Texto, not by a Handles clause,
    ''' so it is attached once for each call of Texto.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim key As Short = Asc(e.KeyChar)
        If key = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Resets all criteria and descriptions, then fills the default period from the first to the
    ''' last day of the current month, which already passes the same-month check in Validaciones.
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
        ' The day/month/year string is parsed by CDate under the current culture; with a day-first
        ' culture the string 01/m/y gives the first day of month m.
        Fecha1.Text = CDate("01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        ' DaysInMonth returns 28 to 31, so in a 30-day month under a day-first culture the string
        ' is 30/m/y, the month's last day.
        Fecha2.Text = CDate(String.Concat(New String() {DateTime.DaysInMonth(Now.Year, Now.Month), "/", Now.Month.ToString, "/", Now.Year.ToString})).ToShortDateString

    End Sub
    ''' <summary>
    ''' Sets captions, button texts and tooltips, and attaches the Escape handler; because of that
    ''' AddHandler it should run only once, as _Load does.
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
        AddHandler Me.KeyPress, AddressOf Salir

    End Sub
    ''' <summary>
    ''' Limpiar fills the default dates before Texto and Configuraciones run; Configuraciones runs
    ''' last, so a missing settings file fails only after the fields and captions are ready.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()

    End Sub

    ''' <summary>
    ''' ArmarCondicion must run before InfPlanillaIPS because the report call reads condicion and
    ''' the two existence flags it sets; nothing runs when Validaciones returns False.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click

        If Validaciones() Then
            ArmarCondicion()
            InfPlanillaIPS()
        End If

    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

#Region " controles "

    ''' <summary>
    ''' Enter moves on to Fecha2; key code 42 shows the date field's own Mensaje text through
    ''' mensaje.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Select Case Asc(e.KeyChar)
            Case Keys.Enter
                Fecha2.Focus()
            Case 42
                mensaje((Fecha1.Mensaje))
        End Select

    End Sub

    ''' <summary>
    ''' Enter continues the chain to the first branch box, TextBox10.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Select Case Asc(e.KeyChar)
            Case Keys.Enter
                TextBox10.Focus()
            Case 42
                mensaje((Fecha2.Mensaje))
        End Select
    End Sub

    ''' <summary>
    ''' Any character InStr cannot find in StringCadena gives 0, which equals False here, so key
    ''' becomes 0 and the keystroke is discarded. Enter moves to TextBox9. Key code 42 opens
    ''' Buscar_Tabla on SUCURSAL; when a row was chosen, meaning Campo_clave_tablas is not 0, its
    ''' key goes to Tag, its number to Text and its description to Label22. The 42 itself is then
    ''' swallowed. The lookup boxes below follow this pattern with their own table, label and next
    ''' field.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = False Then
            key = 0
        Else
            Select Case key
                Case Keys.Enter
                    TextBox9.Focus()
                Case 42
                    Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
                    If Campo_clave_tablas <> 0 Then
                        TextBox10.Tag = Campo_clave_tablas
                        TextBox10.Text = Campo_numero_tablas
                        Label22.Text = Campo_descripcion_tablas
                    End If
                    key = 0
            End Select
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper branch bound; Enter moves to the lower department box TextBox1 and a search fills
    ''' Label21.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = False Then
            key = 0
        Else
            Select Case key
                Case Keys.Enter
                    TextBox1.Focus()
                Case 42
                    Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
                    If Campo_clave_tablas <> 0 Then
                        TextBox9.Tag = Campo_clave_tablas
                        TextBox9.Text = Campo_numero_tablas
                        Label21.Text = Campo_descripcion_tablas
                    End If
                    key = 0
            End Select
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Lower department bound; searches DEPARTAMENTOEMPRESA and shows the description in Label2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = False Then
            key = 0
        Else
            Select Case key
                Case Keys.Enter
                    TextBox2.Focus()
                Case 42
                    Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                    If Campo_clave_tablas <> 0 Then
                        TextBox1.Tag = Campo_clave_tablas
                        TextBox1.Text = Campo_numero_tablas
                        Label2.Text = Campo_descripcion_tablas
                    End If
                    key = 0
            End Select
        End If
        If key = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Upper department bound; Enter skips to the division boxes, whose order is TextBox5 then
    ''' TextBox6.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = False Then
            key = 0
        Else
            Select Case key
                Case Keys.Enter
                    TextBox5.Focus()
                Case 42
                    Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                    If Campo_clave_tablas <> 0 Then
                        TextBox2.Tag = Campo_clave_tablas
                        TextBox2.Text = Campo_numero_tablas
                        Label4.Text = Campo_descripcion_tablas
                    End If
                    key = 0
            End Select
        End If
        If key = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Lower division bound; searches DIVISIONEMPRESA and shows the description in Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = False Then
            key = 0
        Else
            Select Case key
                Case Keys.Enter
                    TextBox6.Focus()
                Case 42
                    Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                    If Campo_clave_tablas <> 0 Then
                        TextBox5.Tag = Campo_clave_tablas
                        TextBox5.Text = Campo_numero_tablas
                        Label11.Text = Campo_descripcion_tablas
                    End If
                    key = 0
            End Select
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Upper division bound; Enter moves on to the employee boxes, TextBox3 then TextBox4.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = False Then
            key = 0
        Else
            Select Case key
                Case Keys.Enter
                    TextBox3.Focus()
                Case 42
                    Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                    If Campo_clave_tablas <> 0 Then
                        TextBox6.Tag = Campo_clave_tablas
                        TextBox6.Text = Campo_numero_tablas
                        Label13.Text = Campo_descripcion_tablas
                    End If
                    key = 0
            End Select
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The employee search adds name, identity document and IPS number columns to the dialog. The
    ''' label is filled from a second lookup giving the trimmed surname and first name, not from
    ''' Campo_descripcion_tablas.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = False Then
            key = 0
        Else
            Select Case key
                Case Keys.Enter
                    TextBox4.Focus()
                Case 42
                    Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                    If Campo_clave_tablas <> 0 Then
                        TextBox3.Tag = Campo_clave_tablas
                        TextBox3.Text = Campo_numero_tablas
                        Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                    End If
                    key = 0
            End Select
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Upper employee bound and end of the Enter chain, which stops on the generate button.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = False Then
            key = 0
        Else
            Select Case key
                Case Keys.Enter
                    cmdMostrar.Focus()
                Case 42
                    Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                    If Campo_clave_tablas <> 0 Then
                        TextBox4.Tag = Campo_clave_tablas
                        TextBox4.Text = Campo_numero_tablas
                        Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                    End If
                    key = 0
            End Select
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The Up and Down arrows walk the same field order as Enter and wrap around: Up from Fecha1
    ''' goes to TextBox4, the last box.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down from the last employee box wraps back to Fecha1, closing the arrow-key cycle.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' On leaving a date field, its Mensaje text is shown through mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        mensaje((Fecha1.Mensaje))
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        mensaje((Fecha2.Mensaje))
    End Sub

    ''' <summary>
    ''' On leaving a lookup box, descripcion_rango is given the box, its label, the number column,
    ''' the table and the description expression, and whatever text it returns is passed to mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        mensaje((funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo)))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        mensaje((funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo)))
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        mensaje((funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo)))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        mensaje((funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo)))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        mensaje((funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        mensaje((funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)))
    End Sub
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        mensaje((funcion.descripcion_rango(TextBox9, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo)))
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        mensaje((funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo)))
    End Sub

#End Region

    ''' <summary>
    ''' Checks run in a fixed order, and the first failure shows a message, focuses the field at
    ''' fault and returns False. Both dates are required, must share month and year, and Fecha2 may
    ''' not precede Fecha1. For each range pair with both bounds filled, the upper bound may not
    ''' sort before the lower one.
    ''' </summary>
    Function Validaciones() As Boolean

        If Fecha1.FechaCadena = "" Then
            mensaje("Ingrese una fecha")
            Me.Fecha1.Focus()
            Return False
        Else
            If Fecha2.FechaCadena = "" Then
                mensaje("Ingrese una fecha")
                Me.Fecha2.Focus()
                Return False
            Else
                If Fecha1.FechaCadena <> "" Then
                    ' Day 15 of one month and day 2 of the next fail here because the months
                    ' differ, and Fecha2 is also cleared.
                    If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                        mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                        Fecha2.ResetText()
                        Fecha2.Focus()
                        Return False
                    End If
                End If
                ' Reached only when both dates are in the same month, so this catches a reversed
                ' order such as day 20 to day 5.
                If Fecha2.FechaDate < Fecha1.FechaDate Then
                    mensaje("La fecha debe ser mayor")
                    Fecha2.Focus()
                    Return False
                End If
            End If
        End If
        ' TextBox10 is the lower branch bound and TextBox9 the upper one, matching how
        ' ArmarCondicion uses them; the values are compared as strings, not numbers, so from 05 to
        ' 12 passes and from 12 to 05 fails.
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            If TextBox9.Text < TextBox10.Text Then
                mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox9.Focus()
                Return False
            End If
        End If

        ' Departments use TextBox1 as the lower bound and TextBox2 as the upper one.
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If TextBox2.Text < TextBox1.Text Then
                mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If

        ' Divisions use TextBox5 as the lower bound and TextBox6 as the upper one.
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If

        ' Employees use TextBox3 as the lower bound and TextBox4 as the upper one.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            If TextBox4.Text < TextBox3.Text Then
                mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Doubles every single quote so the value stays inside one SQL string literal: ab'c becomes
    ''' ab''c.
    ''' </summary>
    Private Function EscaparComillas(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Builds condicion from the four range pairs and sets the two existence flags from scalar
    ''' queries on PROCESOCIERRE. condicion only refers to the aliases SS, D, DI and E and defines
    ''' no tables. For example, departments 02 to 04 with everything else empty give AND
    ''' D.NUMDEPARTAMENTO &gt;= '02' AND D.NUMDEPARTAMENTO &lt;= '04' followed by a space.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        ' Looks for PROCESOCIERRE rows whose period lies inside the chosen dates and whose branch
        ' number is in range. An empty bound makes its test true through '' = '', so with
        ' TextBox10 empty only the upper bound filters. The dates go in as the text of the fields
        ' and are CAST to DATETIME by the server.
        codsucursal = funcion.ExecuteScalar(" select p.codsucursal from PROCESOCIERRE p " & _
                                            " inner join SUCURSAL ss on p.CODSUCURSAL=ss.CODSUCURSAL " & _
                                            " where P.FECHADESDE >= CAST('" & EscaparComillas(Fecha1.Text) & "' AS DATETIME) " & _
                                            " and P.FECHAHASTA <= CAST('" & EscaparComillas(Fecha2.Text) & "' AS DATETIME) " & _
                                            " and ('" & EscaparComillas(TextBox10.Text) & "'='' or ss.NUMSUCURSAL>='" & EscaparComillas(TextBox10.Text) & "') and ('" & EscaparComillas(TextBox9.Text) & "'='' or ss.NUMSUCURSAL<='" & EscaparComillas(TextBox9.Text) & "') group by p.CODSUCURSAL")


        ' The flag is reset first so a previous run's value cannot survive a query that finds
        ' nothing.
        sucursalexiste = 0
        ' Both branches of this If append the same branch clauses, so the query result affects
        ' only sucursalexiste.
        If codsucursal > 0 Then
            sucursalexiste = 1
            ' Three cases per pair: both bounds give a closed range, only one gives a one-sided
            ' test, and none adds nothing.
            If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
                condicion = condicion & "AND SS.NUMSUCURSAL >= '" & EscaparComillas(TextBox10.Text) & "' AND SS.NUMSUCURSAL <= '" & EscaparComillas(TextBox9.Text) & "' "
            End If

            If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
                condicion = condicion & "AND SS.NUMSUCURSAL >= '" & EscaparComillas(TextBox10.Text) & "'"
            End If

            If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
                condicion = condicion & "AND SS.NUMSUCURSAL <= '" & EscaparComillas(TextBox9.Text) & "' "
            End If
        Else
            If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
                condicion = condicion & "AND SS.NUMSUCURSAL >= '" & EscaparComillas(TextBox10.Text) & "' AND SS.NUMSUCURSAL <= '" & EscaparComillas(TextBox9.Text) & "' "
            End If

            If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
                condicion = condicion & "AND SS.NUMSUCURSAL >= '" & EscaparComillas(TextBox10.Text) & "'"
            End If

            If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
                condicion = condicion & "AND SS.NUMSUCURSAL <= '" & EscaparComillas(TextBox9.Text) & "' "
            End If
        End If

        ' Same test for departments; ISNULL turns a null department code into 0, which leaves
        ' departamentoexiste at 0.
        coddepartamento = funcion.ExecuteScalar(" select isnull(p.coddepartamento,0) from PROCESOCIERRE p " & _
                                            " inner join DEPARTAMENTOEMPRESA D on p.CODDEPARTAMENTO=D.CODDEPARTAMENTO " & _
                                            " where P.FECHADESDE >= CAST('" & EscaparComillas(Fecha1.Text) & "' AS DATETIME) " & _
                                            " and P.FECHAHASTA <= CAST('" & EscaparComillas(Fecha2.Text) & "' AS DATETIME) " & _
                                            " and ('" & EscaparComillas(TextBox1.Text) & "'='' or D.NUMDEPARTAMENTO>='" & EscaparComillas(TextBox1.Text) & "') and ('" & EscaparComillas(TextBox2.Text) & "'='' or D.NUMDEPARTAMENTO<='" & EscaparComillas(TextBox2.Text) & "') group by p.CODDEPARTAMENTO")

        departamentoexiste = 0
        If coddepartamento > 0 Then
            departamentoexiste = 1
            If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
                condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & EscaparComillas(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & EscaparComillas(TextBox2.Text) & "' "
            End If

            If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
                condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & EscaparComillas(TextBox1.Text) & "'"
            End If

            If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
                condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & EscaparComillas(TextBox2.Text) & "' "
            End If
        Else
            If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
                condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & EscaparComillas(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & EscaparComillas(TextBox2.Text) & "' "
            End If

            If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
                condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & EscaparComillas(TextBox1.Text) & "'"
            End If

            If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
                condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & EscaparComillas(TextBox2.Text) & "' "
            End If
        End If


        ' Division bounds have no existence query and always add their clauses when filled.
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & EscaparComillas(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & EscaparComillas(TextBox6.Text) & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & EscaparComillas(TextBox5.Text) & "'"
        End If

        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & EscaparComillas(TextBox6.Text) & "' "
        End If


        ' Employee bounds likewise go straight into condicion, filtering on E.NUMEMPLEADO.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & EscaparComillas(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & EscaparComillas(TextBox4.Text) & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & EscaparComillas(TextBox3.Text) & "'"
        End If

        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & EscaparComillas(TextBox4.Text) & "' "
        End If
    End Sub

    ''' <summary>
    ''' Reads DECIMALES for the currency whose NUMMONEDA is MONEDA1; a value of 0 gives no decimals,
    ''' and any other value gives CANDECIMALESIMPORTE rather than the table's own value.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Runs after ArmarCondicion. With FlatCheckBox1 unchecked it shows a report in the viewer
    ''' form, choosing the report by tipo. With it checked it asks for a folder and writes the
    ''' export file there, reporting the summed SALARIO.
    ''' </summary>
    Private Sub InfPlanillaIPS()
        Dim codigo1 As String
        Dim fechaHasta = CDate(Fecha2.FechaCadena)
        Dim total As Decimal = 0
        Ver = New VerInformes
        reporte = New InfPlanillaIPsCaldaLio


        ' canDecimales must be set before either branch, since both pass it on.
        DecimalMoneda()
        If FlatCheckBox1.Checked = False Then
            If tipo = 0 Then
                reporte = New InfPLanillaIPSMolinoSimple
                ' Each range bound is passed as its number, two spaces and its label text. The
                ' simple report call also receives SUELDO, sucursalexiste, departamentoexiste and
                ' CONFIGMEN, which the other call does not.
                reporte.SetDataSource(informe.InfPlanillaIPSCALDALIOSIMPLEcopiaREIWIN(Fecha1.FechaCadena, Fecha2.FechaCadena, (TextBox10.Text + "  " + Label22.Text), (TextBox9.Text + "  " + Label21.Text), (TextBox1.Text + "  " + Label2.Text), (TextBox2.Text + "  " + Label4.Text), (TextBox5.Text + "  " + Label11.Text), (TextBox6.Text + "  " + Label13.Text), (TextBox3.Text + "  " + Label6.Text), (TextBox4.Text + "  " + Label8.Text), DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, _
                                                                              HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, IPS, ANTICIPO, INDEMNIZACION, PREAVISO, VACACIONESCAUSADAS, VACACIONESVENCIDAS, REPOSO, LLEGADASTARDIAS, HORASEXTRAS30, MENSUAL, DESTAJO, JORNAL, AGUINALDOPROPORCIONAL, SUELDO, CLng(codigo1), canDecimales.ToString, condicion, sucursalexiste, departamentoexiste, CONFIGMEN))

            Else
                reporte = New InfPlanillaIPsCaldaLio
                reporte.SetDataSource(informe.InfPlanillaIPSCALDALIOcopia(Fecha1.FechaCadena, Fecha2.FechaCadena, (TextBox10.Text + "  " + Label22.Text), (TextBox9.Text + "  " + Label21.Text), (TextBox1.Text + "  " + Label2.Text), (TextBox2.Text + "  " + Label4.Text), (TextBox5.Text + "  " + Label11.Text), (TextBox6.Text + "  " + Label13.Text), (TextBox3.Text + "  " + Label6.Text), (TextBox4.Text + "  " + Label8.Text), DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, _
                                                                              HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, IPS, ANTICIPO, INDEMNIZACION, PREAVISO, VACACIONESCAUSADAS, VACACIONESVENCIDAS, REPOSO, LLEGADASTARDIAS, HORASEXTRAS30, MENSUAL, DESTAJO, JORNAL, AGUINALDOPROPORCIONAL, CLng(codigo1), canDecimales.ToString, condicion))
            End If
            ' The viewer is shown modelessly, so this method returns while the report stays open.
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        Else
            ' Export path: nothing is queried or written unless the user confirms a folder.
            Dim FolderBrowserDialog1 As New FolderBrowserDialog
            FolderBrowserDialog1.Description = "Seleccione una carpeta para exportar el Archivo"
            FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
            ' Shows the dialog and checks if the DialogResult is OK.
            If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
                Dim Dir As String = FolderBrowserDialog1.SelectedPath
                ' The dialog is disposed once the selected path has been copied into Dir.
                FolderBrowserDialog1.Dispose()
                ' Clearing the buffer keeps lines from an earlier export out of this file.
                archivo.Clear()

                ' The export query receives the same condicion as the report calls, so the file
                ' honours the same range filters.
                dtIPS = informe.infRegistroSueldoJornalesArchivoREIWIN(Fecha1.FechaCadena, Fecha2.FechaCadena, condicion, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, _
                                                                       DESTAJO, JORNAL, AGUINALDOPROPORCIONAL, IPS, CDec(codigo1), canDecimales, SUELDO, CONFIGMEN, AUSENCIACONAVISO)
                ' Each row becomes one line of eleven semicolon-separated fields, with SALARIO
                ' both eighth and last, and surname and first name trimmed on the right.
                For i = 0 To dtIPS.Rows.Count - 1
                    archivo.AppendText(dtIPS.Rows(i).Item("PATRONAL") & ";" & dtIPS.Rows(i).Item("SEGURO") & ";" & dtIPS.Rows(i).Item("CEDULA") & ";" & RTrim(dtIPS.Rows(i).Item("APELLIDO")) & ";" & RTrim(dtIPS.Rows(i).Item("NOMBRE")) & ";" & dtIPS.Rows(i).Item("CATEGORIA") & ";" & dtIPS.Rows(i).Item("DIAS") & ";" & dtIPS.Rows(i).Item("SALARIO") & ";" & dtIPS.Rows(i).Item("FECHA") & ";" & dtIPS.Rows(i).Item("ACTIVIDAD") & ";" & dtIPS.Rows(i).Item("SALARIO") & vbNewLine)
                    ' CDec of a DBNull SALARIO throws. For two rows with SALARIO 100.50 and 200,
                    ' the message reports 300.50.
                    total = total + CDec(dtIPS.Rows(i).Item("SALARIO"))
                Next
                ' PlainText writes the bare text without rich-text markup to a fixed file name in
                ' the chosen folder; a table with no rows gives an empty file and a total of 0.
                archivo.SaveFile(IO.Path.Combine(Dir, "ATDISKET[1].txt"), RichTextBoxStreamType.PlainText)
                mensaje("Exportación finalizada; Total Imponible = " & total & " ")
            Else
                ' Cancelling the dialog writes nothing and only repeats the prompt as a message.
                mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If
    End Sub
End Class
