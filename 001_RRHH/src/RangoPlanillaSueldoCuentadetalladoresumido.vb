' Builds SQL filter fragments from a one-month date range and optional from/to ranges of branch,
' department, division, salary type and payment type, then passes them to one of two Crystal
' Reports data sources and shows the result in a viewer. On load the form clears its inputs, sets
' captions, and restores window state and gradient colors from ElriVo.xml, which it writes back on
' closing. Each range box takes codes that are typed or picked through a '*' lookup. Enter and the
' arrow keys step through a fixed focus chain. Pressing Mostrar runs Validaciones first, then
' ArmarCondicion fills the shared condicion, condiciones1 and condiciones2 strings, and only then
' does InfResumenLiquidacionSalario read them to build the report.
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.CrystalReports

Public Class RangoPlanillaSueldoCuentadetalladoresumido
    ''' <summary>
    ''' Filter fragments rebuilt from scratch by ArmarCondicion on every Mostrar click and passed
    ''' unchanged to the report data source. condicion uses the aliases SS, D, DI, TS and PC.
    ''' condiciones1 repeats the branch, department and division ranges with the aliases SSS, DD and
    ''' DII. condiciones2 holds only the payment-type filter.
    ''' </summary>
    Dim condicion As String
    Dim condiciones1 As String
    Dim condiciones2 As String
    ''' <summary>
    ''' Set from the pickers' color names whenever either color changes; _Closing and
    ''' OnPaintBackground read the pickers directly rather than these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda before each report run: 0 when the currency's DECIMALES lookup returns
    ''' 0, otherwise CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    Private porcentaje As Decimal
    Private importe As Decimal

#Region " CODE "

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints the gradient with the new colors. _Closing saves the pickers' current color names
        ' and Configuraciones restores them on the next load.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' in place of the default background, so the base implementation is not called.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As Brush
        ' br starts as Nothing; if the brush constructor throws, for example on a zero-width or
        ' zero-height client rectangle while minimized, the empty Catch skips the fill and the
        ' Finally has nothing to dispose.
        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' Disposing here releases the GDI+ brush after each paint, whether or not the fill
            ' succeeded.
            If Not br Is Nothing Then br.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Refresh invalidates the whole form so the gradient is recomputed over the new client
    ''' rectangle instead of only the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Applies per-form settings stored as add entries whose key is the form's Name, optionally
    ''' suffixed with Color1 or Color2. It runs last in _Load so the stored values override what
    ''' Limpiar and the designer set.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim ruta As String = ensamblado.Location
        Dim rutap As String

        rutap = System.IO.Path.GetDirectoryName(ruta)
        Dim file As New System.IO.FileInfo(rutap & "\ElriVo.xml")
        Dim xmlconf As New Xml.XmlDocument
        xmlconf.Load(file.FullName)
        Dim xmlnode As Xml.XmlNode
        ' Reads ElriVo.xml from the folder of the running assembly. XmlDocument.Load throws if
        ' the file is missing, and keys not found in the Usuario section leave the designer
        ' defaults in place.
        For Each xmlnode In xmlconf.Item("configuration").Item("Usuario")
            If xmlnode.Name = "add" Then
                ' Value 1 maximizes the form; any other value, such as the 0 written by _Closing,
                ' leaves it in Normal state.
                If xmlnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If xmlnode.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If

                ' The stored value is a Color.Name string written by _Closing: a known color's
                ' name or, for other colors, its ARGB value as hex digits, which ColorDesdeNombre
                ' turns back into a Color.
                If xmlnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(xmlnode.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If xmlnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(xmlnode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the current window state and both picker colors back into ElriVo.xml on every close,
    ''' including one triggered by Escape through Salir. Only existing add entries are updated, so a
    ''' missing key gets no new entry, and a missing file makes Load throw while closing.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim ruta As String = ensamblado.Location
        Dim rutap As String

        rutap = System.IO.Path.GetDirectoryName(ruta)
        Dim file As New System.IO.FileInfo(rutap & "\ElriVo.xml")
        Dim xmlconf As New Xml.XmlDocument
        xmlconf.Load(file.FullName)
        Dim xmlnode As Xml.XmlNode
        For Each xmlnode In xmlconf.Item("configuration").Item("Usuario")
            If xmlnode.Name = "add" Then
                ' Keys must match exactly those Configuraciones reads, or the saved values are not
                ' picked up on the next load.
                If xmlnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Minimized counts as not maximized and is stored as 0.
                    If WindowState = FormWindowState.Maximized Then
                        xmlnode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xmlnode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xmlnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    xmlnode.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If xmlnode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    xmlnode.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is saved back, so entries for other forms are written with the values
        ' they had when loaded.
        xmlconf.Save(file.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character code 27 is Escape, which closes the form
    ''' and so runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)
        If key = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Restores the default criteria: range boxes and description labels empty, grouping boxes
    ''' unchecked, RadioButton3 and RadioButton9 selected, dates set to the current month and the
    ''' title-on-every-page option on. Tag values left by earlier lookups are not cleared, and
    ''' ArmarCondicion reads only Text.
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
        Label17.Text = ""
        Label18.Text = ""
        Label19.Text = ""
        Label21.Text = ""

        CheckBox1.Checked = False
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        ' RadioButton3 is the default, giving Tipo 1 in ArmarCondicion and tipliq 3 in
        ' InfResumenLiquidacionSalario; RadioButton9 selects the detailed report.
        RadioButton3.Checked = True
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        RadioButton9.Checked = True
        RadioButton10.Checked = False

        ' The strings are built as day/month/year, so CDate reads them as the first and last day
        ' of the current month only under a day-first culture. For a 30-day month Fecha2 receives
        ' day 30. The default pair already passes the same-month rule in Validaciones.
        Fecha1.Text = CDate("01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Fecha2.Text = CDate(DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        FlatCheckBox1.Checked = True
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips at run time and attaches Salir. Texto runs once from _Load, so
    ''' the Escape handler is added once.
    ''' </summary>
    Private Sub Texto()
        Label16.Text = "Desde Sucursal"
        Label15.Text = "Hasta Sucursal"
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Tipo Salario"
        Label7.Text = "Hasta Tipo Salario"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label22.Text = "Desde Forma Pago"
        Label20.Text = "Hasta Forma Pago"
        FlatCheckBox1.Text = "Título en Todas las Páginas"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"

        Tool1.SetToolTip(Me.cmdMostrar, "Muestra el Informe")
        Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Me.Salir
    End Sub

    ''' <summary>
    ''' Order matters: AsignarEventos runs first, and Limpiar fills defaults before Texto sets
    ''' captions. Configuraciones runs last so saved window state and colors take effect. If
    ''' ElriVo.xml cannot be loaded, the exception is raised from Load after the other steps have
    ''' run.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' A failed check returns before any query is built. Otherwise ArmarCondicion resets and
    ''' rebuilds all three filters from the current text, so the report gets fragments from this
    ''' click only.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            ArmarCondicion()
            InfResumenLiquidacionSalario()
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter moves to Fecha2 and '*' (code 42) shows the control's own Mensaje text; other keys
    ''' reach the date control unchanged.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = 13 Then
            Fecha2.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = 13 Then
            TextBox7.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Every range box uses this pattern. A character not found in StringCadena is swallowed, Enter
    ''' (13) moves focus to the next box in the chain, and '*' (42) opens a lookup on the box's
    ''' table. Enter and '*' must themselves appear in StringCadena, or they are swallowed before
    ''' either branch is checked.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox8.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("SUCURSAL",
                                 "DESSUCURSAL",
                                 "CODSUCURSAL",
                                 "NUMSUCURSAL",
                                 "Buscar Sucursal de la Empresa",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                ' A Campo_clave_tablas of 0 is taken as no selection and leaves the box as it was.
                ' Otherwise the key goes to Tag, the visible number to Text and the description to
                ' the label beside the box.
                If Not Campo_clave_tablas = 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label18.Text = Campo_descripcion_tablas
                End If
                ' Setting key to 0 marks the '*' as handled so it is not typed into the box.
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as TextBox7, for the Hasta branch; Enter continues to the department range.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox1.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("SUCURSAL",
                                 "DESSUCURSAL",
                                 "CODSUCURSAL",
                                 "NUMSUCURSAL",
                                 "Buscar Sucursal de la Empresa",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox8.Tag = Campo_clave_tablas
                    TextBox8.Text = Campo_numero_tablas
                    Label17.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Desde department; Enter moves to TextBox2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox2.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA",
                                 "DESDEPARTAMENTO",
                                 "CODDEPARTAMENTO",
                                 "NUMDEPARTAMENTO",
                                 "Buscar Departamento de la Empresa",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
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
    ''' Hasta department; Enter jumps to TextBox5, the division range, so the chain visits division
    ''' before salary type rather than following the box numbers.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox5.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA",
                                 "DESDEPARTAMENTO",
                                 "CODDEPARTAMENTO",
                                 "NUMDEPARTAMENTO",
                                 "Buscar Departamento de la Empresa",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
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
    ''' Desde division; Enter moves to TextBox6.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox6.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA",
                                 "DESDIVISION",
                                 "CODDIVISION",
                                 "NUMDIVISION",
                                 "Buscar División de la Empresa",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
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
    ''' Hasta division; Enter continues to TextBox3, the salary-type range.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox3.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA",
                                 "DESDIVISION",
                                 "CODDIVISION",
                                 "NUMDIVISION",
                                 "Buscar División de la Empresa",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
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
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox4.Focus()
            End If
            If key = 42 Then
                ' This lookup passes RTRIM expressions for the description and number columns,
                ' while the branch, department and division lookups pass bare columns.
                Buscar_Tabla("TIPOSALARIO",
                                 "RTRIM(DESTIPOSALARIO)",
                                 "CODTIPOSALARIO",
                                 "RTRIM(NUMTIPOSALARIO)",
                                 "Buscar Tipo Salario",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label6.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to TextBox9, the payment-type range.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox9.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("TIPOSALARIO",
                                 "RTRIM(DESTIPOSALARIO)",
                                 "CODTIPOSALARIO",
                                 "RTRIM(NUMTIPOSALARIO)",
                                 "Buscar Tipo Salario",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Payment-type Desde; its exact text also decides in ArmarCondicion whether employees found in
    ''' LIQUIDACIONBANCO are included or excluded.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox10.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("TIPOPAGO",
                                 "RTRIM(DESTIPOPAGO)",
                                 "CODTIPOPAGO",
                                 "RTRIM(NUMTIPOPAGO)",
                                 "Buscar Tipo Pago",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox9.Tag = Campo_clave_tablas
                    TextBox9.Text = Campo_numero_tablas
                    Label21.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Last box in the chain: Enter moves to cmdMostrar instead of another box.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                cmdMostrar.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("TIPOPAGO",
                                 "RTRIM(DESTIPOPAGO)",
                                 "CODTIPOPAGO",
                                 "RTRIM(NUMTIPOPAGO)",
                                 "Buscar Tipo Pago",
                                 "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label19.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down walk the same chain as Enter in both directions and wrap between Fecha1 and
    ''' TextBox10. Handled stops the control from also acting on the arrow itself.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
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
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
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
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Down from the last box wraps back to Fecha1, closing the loop that Fecha1's Up handler
    ''' opens.
    ''' </summary>
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' On leaving a date box, its Mensaje value is passed to the shared Mensaje routine with no
    ''' owner.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje, Nothing)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' On leaving a range box, descripcion_rango receives the box, its description label, the
    ''' number column, the table, the description column and EmpCodigo, and its result goes to
    ''' Mensaje. Every range repeats this call shape with its own table and label.
    ''' </summary>
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.descripcion_rango(TextBox7, Label18, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        Mensaje(funcion.descripcion_rango(TextBox8, Label17, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo), Nothing)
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

    ''' <summary>
    ''' Salary-type boxes use the bare column names here, while their '*' lookup uses RTRIM
    ''' expressions.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMTIPOSALARIO", "TIPOSALARIO", "DESTIPOSALARIO", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMTIPOSALARIO", "TIPOSALARIO", "DESTIPOSALARIO", EmpCodigo), Nothing)
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label21, "NUMTIPOPAGO", "TIPOPAGO", "DESTIPOPAGO", EmpCodigo), Nothing)
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Label19, "NUMTIPOPAGO", "TIPOPAGO", "DESTIPOPAGO", EmpCodigo), Nothing)
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, showing a message and moving
    ''' focus to the box to correct. Both dates are required, must fall in the same month and year,
    ''' and Fecha2 must not be earlier than Fecha1. Each range with both ends filled must have Hasta
    ''' not below Desde; a range with one or no end filled passes.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        Else
            If Fecha2.FechaCadena = "" Then
                Mensaje("Ingrese una fecha", Nothing)
                Fecha2.Focus()
                Return False
            Else
                If Fecha1.FechaCadena <> "" Then
                    ' Both month and year are compared, so a range that starts on one month's last
                    ' day and ends on the next month's first day fails here, and Fecha2 is
                    ' cleared.
                    If (Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month) Or (Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year) Then
                        Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", Nothing)
                        Fecha2.ResetText()
                        Fecha2.Focus()
                        Return False
                    End If
                End If

                ' Dates are compared as dates here, while the range checks below compare text.
                If Fecha2.FechaDate < Fecha1.FechaDate Then
                    Mensaje("La fecha debe ser mayor", Nothing)
                    Fecha2.Focus()
                    Return False
                Else
                    If TextBox7.Text.Length <> 0 And Me.TextBox8.Text.Length <> 0 Then
                        ' The comparison is of strings, not numbers, so codes order character by
                        ' character. Desde '9' with Hasta '10' is rejected because '10' sorts
                        ' before '9'. The SQL from ArmarCondicion also compares these values as
                        ' quoted text.
                        If Me.TextBox8.Text < Me.TextBox7.Text Then
                            Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                            TextBox8.Focus()
                            Return False
                        End If
                    End If
                    If TextBox1.Text.Length <> 0 And Me.TextBox2.Text.Length <> 0 Then
                        If Me.TextBox2.Text < Me.TextBox1.Text Then
                            Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                            TextBox2.Focus()
                            Return False
                        End If
                    End If
                    If TextBox5.Text.Length <> 0 And Me.TextBox6.Text.Length <> 0 Then
                        If Me.TextBox6.Text < Me.TextBox5.Text Then
                            Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                            TextBox6.Focus()
                            Return False
                        End If
                    End If

                    If Me.TextBox3.Text.Length <> 0 And Me.TextBox4.Text.Length <> 0 Then
                        If Me.TextBox4.Text < Me.TextBox3.Text Then
                            Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                            TextBox4.Focus()
                            Return False
                        End If
                    End If
                    If Me.TextBox9.Text.Length <> 0 And Me.TextBox10.Text.Length <> 0 Then
                        If Me.TextBox10.Text < Me.TextBox9.Text Then
                            Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                            TextBox10.Focus()
                            Return False
                        End If
                    End If
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Doubles each apostrophe so a value can sit inside a single-quoted SQL literal, so a'b
    ''' becomes a''b. Every user-typed range value passes through it in ArmarCondicion.
    ''' </summary>
    Private Function TextoSql(ByVal valor As String) As String
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Turns each filled range into SQL fragments that start with AND so they can be appended to an
    ''' existing WHERE clause. For each range, both ends give &gt;= and &lt;=, only Desde gives
    ''' &gt;=, only Hasta gives &lt;=, and none adds nothing. Values are quoted, so the database
    ''' compares them as text.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        condiciones1 = ""
        condiciones2 = ""
        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length <> 0 Then
            ' With Desde 01 and Hasta 05, condicion gets AND SS.NUMSUCURSAL >= '01' AND
            ' SS.NUMSUCURSAL <= '05', and condiciones1 gets the same with SSS.
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextoSql(TextBox7.Text) & "' AND SS.NUMSUCURSAL <= '" & TextoSql(TextBox8.Text) & "' "
            condiciones1 = condiciones1 & "AND SSS.NUMSUCURSAL >= '" & TextoSql(TextBox7.Text) & "' AND SSS.NUMSUCURSAL <= '" & TextoSql(TextBox8.Text) & "' "
        End If
        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextoSql(TextBox7.Text) & "'"
            condiciones1 = condiciones1 & "AND SSS.NUMSUCURSAL >= '" & TextoSql(TextBox7.Text) & "'"
        End If
        If TextBox7.Text.Length = 0 And TextBox8.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & TextoSql(TextBox8.Text) & "' "
            condiciones1 = condiciones1 & "AND SSS.NUMSUCURSAL <= '" & TextoSql(TextBox8.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextoSql(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & TextoSql(TextBox2.Text) & "' "
            condiciones1 = condiciones1 & "AND DD.NUMDEPARTAMENTO >= '" & TextoSql(TextBox1.Text) & "' AND DD.NUMDEPARTAMENTO <= '" & TextoSql(TextBox2.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextoSql(TextBox1.Text) & "'"
            condiciones1 = condiciones1 & "AND DD.NUMDEPARTAMENTO >= '" & TextoSql(TextBox1.Text) & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & TextoSql(TextBox2.Text) & "' "
            condiciones1 = condiciones1 & "AND DD.NUMDEPARTAMENTO <= '" & TextoSql(TextBox2.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextoSql(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & TextoSql(TextBox6.Text) & "' "
            condiciones1 = condiciones1 & "AND DII.NUMDIVISION >= '" & TextoSql(TextBox5.Text) & "' AND DII.NUMDIVISION <= '" & TextoSql(TextBox6.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & TextoSql(TextBox5.Text) & "'"
            condiciones1 = condiciones1 & "AND DII.NUMDIVISION >= '" & TextoSql(TextBox5.Text) & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & TextoSql(TextBox6.Text) & "' "
            condiciones1 = condiciones1 & "AND DII.NUMDIVISION <= '" & TextoSql(TextBox6.Text) & "' "
        End If

        ' Salary-type values are trimmed first and go only into condicion; condiciones1 has no
        ' salary-type term.
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length > 0 Then
            condicion = condicion & " AND TS.NUMTIPOSALARIO >='" & TextoSql(TextBox3.Text.Trim) & "' AND TS.NUMTIPOSALARIO <='" & TextoSql(TextBox4.Text.Trim) & "'"
        End If
        If TextBox3.Text.Trim.Length = 0 And TextBox4.Text.Trim.Length > 0 Then
            condicion = condicion & " AND TS.NUMTIPOSALARIO <='" & TextoSql(TextBox4.Text.Trim) & "'"
        End If
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length = 0 Then
            condicion = condicion & " AND TS.NUMTIPOSALARIO >='" & TextoSql(TextBox3.Text.Trim) & "'"
        End If

        ' Tipo stays 0 when RadioButton2, RadioButton6 or none of the listed options is checked.
        ' These codes differ from tipliq in InfResumenLiquidacionSalario; RadioButton3, for
        ' instance, gives Tipo 1 here but tipliq 3 there.
        Dim Tipo As Integer = 0
        Dim codliquidacion As Int64 = 0
        ' The payment-type filter, including the LIQUIDACIONBANCO test, is built only when both
        ' ends are filled. With one end or none, condiciones2 stays empty and PC.CODEMPLEADO is
        ' not filtered.
        If TextBox9.Text.Trim.Length > 0 And TextBox10.Text.Trim.Length > 0 Then
            If Me.RadioButton1.Checked = True Then
                Tipo = 2
            ElseIf Me.RadioButton3.Checked = True Then
                Tipo = 1
            ElseIf Me.RadioButton4.Checked = True Then
                Tipo = 3
            ElseIf Me.RadioButton5.Checked = True Then
                Tipo = 5
            End If

            ' Validar_Tabla is given CODLIQUIDACION, LIQUIDACIONBANCO, a condition on TIPO and the
            ' month of FECHADESDE, the year of Fecha2, and EmpCodigo. Validaciones keeps both
            ' dates in one month, so Fecha2 stands for the whole period. The Int64 result goes
            ' unquoted into the subqueries below.
            codliquidacion = funcion.Validar_Tabla("CODLIQUIDACION", "LIQUIDACIONBANCO", "TIPO = " & Tipo & " AND MONTH(FECHADESDE) = " & Month(CDate(Fecha2.Text)) & " AND YEAR(FECHADESDE)", Year(CDate(Fecha2.Text)), EmpCodigo)
            ' Only the Desde value decides the branch, and it must be exactly DB or TAR. The
            ' payment type must then also lie between TextBox9 and TextBox10.
            If TextBox9.Text = "DB" Or TextBox9.Text = "TAR" Then
                ' Keeps only employees with a LIQUIDACIONBANCO row under that code; the Else
                ' branch keeps only those without one.
                condicion = condicion & "AND PC.CODEMPLEADO IN (SELECT L.CODEMPLEADO FROM LIQUIDACIONBANCO L WHERE L.CODEMPLEADO = PC.CODEMPLEADO AND L.CODLIQUIDACION = " & codliquidacion & ") "
                ' condiciones2 is assigned, not appended, so it restarts here before the range is
                ' added.
                condiciones2 = "AND TP.NUMTIPOPAGO IN ('DB', 'TAR') "
            Else
                condicion = condicion & "AND PC.CODEMPLEADO NOT IN (SELECT L.CODEMPLEADO FROM LIQUIDACIONBANCO L WHERE L.CODEMPLEADO = PC.CODEMPLEADO AND L.CODLIQUIDACION = " & codliquidacion & ") "
                condiciones2 = "AND TP.NUMTIPOPAGO NOT IN ('DB', 'TAR') "
            End If
            ' With Desde DB and Hasta TAR, condiciones2 ends as AND TP.NUMTIPOPAGO IN ('DB',
            ' 'TAR') AND TP.NUMTIPOPAGO >= 'DB' AND TP.NUMTIPOPAGO <= 'TAR'.
            condiciones2 = condiciones2 & "AND TP.NUMTIPOPAGO >= '" & TextoSql(TextBox9.Text.Trim) & "' AND TP.NUMTIPOPAGO <= '" & TextoSql(TextBox10.Text.Trim) & "' "
        End If

    End Sub

    ''' <summary>
    ''' Descripcion_Tabla is asked for the DECIMALES column of MONEDA for currency MONEDA1 and
    ''' company EmpCodigo. A result of 0 means amounts without decimals; anything else uses the
    ''' shared CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            Me.canDecimales = 0
        Else
            Me.canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Converts the form options into numeric flags, creates a new viewer and picks the detailed or
    ''' summary report by RadioButton9. It then binds the report to data built from the dates, the
    ''' range labels and the three filter strings. It must run after ArmarCondicion because it only
    ''' reads those fields.
    ''' </summary>
    Private Sub InfResumenLiquidacionSalario()
        ' The title and grouping flags are 1 when checked and 0 otherwise; the three Integer flags
        ' start at 0, so unchecked boxes need no Else.
        Dim tittodaspaginas As Byte
        Dim agruptipamo As Integer = 0
        Dim tipliq As Integer = 0
        Dim sucur As Integer = 0
        Dim depto As Integer = 0
        If FlatCheckBox1.Checked = True Then
            tittodaspaginas = 1
        Else
            tittodaspaginas = 0
        End If
        If CheckBox1.Checked = True Then
            sucur = 1
        End If
        If CheckBox2.Checked = True Then
            depto = 1
        End If
        If CheckBox3.Checked = True Then
            agruptipamo = 1
        End If
        ' A new viewer is created on each run; the previous one is not closed here.
        Ver = New VerInformes
        DecimalMoneda()
        ' tipliq codes sent to the report: RadioButton1 gives 2, RadioButton3 gives 3,
        ' RadioButton4 gives 4, RadioButton5 gives 5 and RadioButton2 gives 6. The code is 7 when
        ' none of these is checked, as with RadioButton6.
        If RadioButton1.Checked = True Then
            tipliq = 2
        ElseIf RadioButton3.Checked = True Then
            tipliq = 3
        ElseIf RadioButton4.Checked = True Then
            tipliq = 4
        ElseIf RadioButton5.Checked = True Then
            tipliq = 5
        ElseIf RadioButton2.Checked = True Then
            tipliq = 6
        Else
            tipliq = 7
        End If

        ' Both report paths receive the same arguments in the same order; only the report class
        ' and the informe method differ. Each range bound is sent as its code and description
        ' joined by two spaces, so an empty box sends just the two spaces.
        If Me.RadioButton9.Checked = True Then
            reporte = New Reportes.infResumenDetalladoPlanillaSueldoCuenta()
            reporte.SetDataSource(informe.InfResumenDetalladoLiquidacionSalarioCuentas(Fecha1.FechaCadena, Fecha2.FechaCadena,
                                                                                 Me.TextBox7.Text & "  " & Me.Label18.Text,
                                                                                 Me.TextBox8.Text & "  " & Me.Label17.Text,
                                                                                 Me.TextBox1.Text & "  " & Me.Label2.Text,
                                                                                 Me.TextBox2.Text & "  " & Me.Label4.Text,
                                                                                 Me.TextBox5.Text & "  " & Me.Label11.Text,
                                                                                 Me.TextBox6.Text & "  " & Me.Label13.Text,
                                                                                 SUELDO,
                                                                                 IPS, BONIFICACIONFAMILIAR, condicion, condiciones1, tittodaspaginas, sucur, depto, agruptipamo, tipliq, condiciones2))
        Else
            reporte = New Reportes.InfResumenPlanillaSalarioRe()
            reporte.SetDataSource(informe.InfResumenLiquidacionSalarioReResumen1(Fecha1.FechaCadena, Fecha2.FechaCadena, Me.TextBox7.Text & "  " & Me.Label18.Text, Me.TextBox8.Text & "  " & Me.Label17.Text, Me.TextBox1.Text & "  " & Me.Label2.Text, Me.TextBox2.Text & "  " & Me.Label4.Text, Me.TextBox5.Text & "  " & Me.Label11.Text, Me.TextBox6.Text & "  " & Me.Label13.Text, SUELDO, IPS, BONIFICACIONFAMILIAR, condicion, condiciones1, tittodaspaginas, sucur, depto, agruptipamo, tipliq, condiciones2))

        End If
        ' The group tree is hidden, and the viewer opens maximized and non-modal, so this form
        ' stays usable while the report is open.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

#End Region

End Class
