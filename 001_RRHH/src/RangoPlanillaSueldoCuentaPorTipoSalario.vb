' Collects filter ranges for a payroll summary and shows it as a Crystal report: branch,
' department, division, salary type, payment type, and a date span that must lie within one month.
' On load, _Load wires events, sets the defaults, sets the captions and then restores the window
' state and gradient colours from ElriVo.xml; _Closing writes the same keys back. A Mostrar click
' runs three steps in order: Validaciones, then ArmarCondicion, then InfResumenLiquidacionSalario.
' ArmarCondicion builds SQL fragments in the form-level fields condicion, condiciones1 and
' condiciones2, and the report step reads them. Each code box filters keystrokes, opens a lookup
' on asterisk, and shows the matching description once the box is validated.
Option Strict Off
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Xml
Imports System.IO
Public Class RangoPlanillaSueldoCuentaPorTipoSalario
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' condicion, condiciones1 and condiciones2 are rebuilt on every Mostrar click. Color1 and
    ''' Color2 hold the colour names of the last change and are assigned only in ColorChanged.
    ''' </summary>
    Dim condicion, condiciones1, condiciones2, Color1, Color2 As String
    ''' <summary>
    ''' Decimal count for amounts. DecimalMoneda sets it each time a report is built: 0 when the
    ''' currency has no decimals, otherwise CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        'Este evento se producirá cada vez que cambie el color,
        'cuando esto ocurra, se forzará a que el formulario se redibuje
        'y, por lo tanto, ejecutar nuevamente el método del evento
        'Paint.
        Me.Refresh()
        ' The colour names are read after Refresh, so they reflect the colour that was just
        ' chosen. They are known colour names or hex ARGB text, as Color.Name returns.
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient, from TopLeftColor at the top-left
    ''' corner to BottomRightColor at the bottom-right. Because the brush is sized to
    ''' ClientRectangle, every resize and every colour change must call Refresh, or the old gradient
    ''' stays stretched.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        'Este evento se crea con el objetivo de pintar el fondo 
        'del formulario usando un degradé. 
        'Para ello usamos las propiedades Color de los objetos TopLeftColor 
        'y BottomRightColor.
        Dim laSombra As Brush
        Try
            ' LinearGradientBrush throws when the rectangle has zero width or height, for example
            ' while the form is minimised. The empty Catch skips painting in that case rather than
            ' raising the error.
            laSombra = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(laSombra, Me.ClientRectangle)
        Catch m As Exception
        Finally
            ' The brush is disposed only when it was created. If the constructor threw, laSombra
            ' is still Nothing here.
            If Not laSombra Is Nothing Then laSombra.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The gradient depends on the client size, so the whole form is repainted after every resize.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads window state and gradient colours from ElriVo.xml. Only "add" entries under
    ''' configuration/Usuario whose key is this form's Name, Name+"Color1" or Name+"Color2" are
    ''' used. Keys that are absent leave the designer defaults in place.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensambladoActual As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly() 
        Dim rutaCompletaAssemblyActual As String = ensambladoActual.Location 
        Dim rutaDirectorioAssemblyActual As String = System.IO.Path.GetDirectoryName(rutaCompletaAssemblyActual)
        ' The settings file is expected next to the running assembly, not in the current working
        ' directory. If it is missing, Load throws and the exception leaves Configuraciones.
        Dim file As New FileInfo(rutaDirectorioAssemblyActual + "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(file.FullName)
        Dim nodo As XmlNode
        ' Iterates the children of configuration/Usuario. If either element is absent, the indexer
        ' yields Nothing and the loop fails.
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                ' The window state key is the bare form Name. The value "1" means maximised, and
                ' any other value, including "0", gives Normal.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' GetNamedItem returns Nothing for an "add" node that has no key or value
                    ' attribute, so every "add" node here needs both attributes.
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' Colour keys are the form Name with the suffix Color1 or Color2. ColorDesdeNombre
                ' turns the stored name back into a Color, mirroring the Color.Name text that
                ' _Closing saves.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones. Only "add" entries that already exist are overwritten; no key is
    ''' created, so a form without entries in the file persists nothing. The file is rewritten on
    ''' every close.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim ensambladoActual As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly() 
        Dim rutaCompletaAssemblyActual As String = ensambladoActual.Location 
        Dim rutaDirectorioAssemblyActual As String = System.IO.Path.GetDirectoryName(rutaCompletaAssemblyActual)
        Dim file As New FileInfo(rutaDirectorioAssemblyActual + "\ElriVo.xml")
        Dim doc As New XmlDocument
        Dim nodo As XmlNode
        doc.Load(file.FullName)
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimised window is saved as "0", so it reopens as Normal.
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
        ' Saving rewrites the whole document, including nodes this form did not touch.
        doc.Save(file.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Escape (code 27) closes the form, which then runs
    ''' _Closing and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Restores every criterion to its default. It runs on load and on the Limpiar button, so it
    ''' must leave the form in a state that Validaciones accepts once the date boxes are filled.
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
        ' RadioButton3 is the default choice for the liquidation kind. In the report step it maps
        ' to tipin 3, and in ArmarCondicion it maps to tipoliq 1.
        RadioButton3.Checked = True
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        ' RadioButton9 selects the PORTIPOSALARIO report; clearing it switches to the
        ' InfResumenPlanillaSalarioRe report.
        RadioButton9.Checked = True
        RadioButton10.Checked = False
        ' The default span starts on day 1 of the current month. The text is built day first, then
        ' month, then year, and parsed by CDate.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        ' The end day comes from DaysInMonth, so a 31-day month gives 31 and February of a leap
        ' year gives 29. This keeps both defaults in the same month, as Validaciones requires.
        Fecha2.Text = CDate(DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        ' Checked by default, so orden is 1 and the report title repeats on every page.
        FlatCheckBox1.Checked = True
    End Sub
    ''' <summary>
    ''' Sets captions and tooltips. The ampersands make Alt+M and Alt+L the access keys.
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
        Tool1.SetToolTip(cmdMostrar, "Muestra el Informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' Texto is called only from _Load, so Salir is attached once. A second call would attach
        ' it again and run it twice per key.
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: AsignarEventos first, then Limpiar to set the defaults, then Texto for the
    ''' captions. Configuraciones runs last so that the stored window state and colours override the
    ''' designer values.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' Validaciones must succeed before ArmarCondicion runs. Otherwise the SQL fragments would be
    ''' built from inconsistent ranges.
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
    ''' Enter moves on to the hasta date. Asterisk shows the control's own Mensaje text, and the key
    ''' is not filtered against StringCadena here.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox7.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' This pattern repeats in every code box. A character that is missing from StringCadena is
    ''' swallowed. Enter moves focus along the chain TextBox7, 8, 1, 2, 5, 6, 3, 4, 9, 10 and then
    ''' to cmdMostrar. Asterisk opens the lookup.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (13) and asterisk (42) are tested only inside the Else branch. They therefore work
        ' only if StringCadena contains those characters.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox8.Focus()
            End If
            If KeyAscii = 42 Then
                ' Buscar_Tabla gets the table, the description, key and number columns, and a
                ' title. The trailing empty strings fill its remaining parameters.
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                ' The lookup results come back through the shared variables Campo_clave_tablas,
                ' Campo_numero_tablas and Campo_descripcion_tablas. A zero key leaves the box as
                ' it was. The key goes to Tag, the visible number to Text, and the description to
                ' the paired label.
                If Campo_clave_tablas <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label18.Text = Campo_descripcion_tablas
                End If
                ' The asterisk itself is never typed into the box, whether or not a value was
                ' picked.
                KeyAscii = 0
            End If
        End If
        ' Setting Handled with KeyAscii at 0 is what drops the character. Assigning the local
        ' variable alone would not stop the key.
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Sucursal hasta box. It works like TextBox7, and its description goes to Label17.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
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
                    TextBox8.Tag = Campo_clave_tablas
                    TextBox8.Text = Campo_numero_tablas
                    Label17.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Departamento desde and hasta (TextBox1 and TextBox2) use DEPARTAMENTOEMPRESA, with
    ''' descriptions in Label2 and Label4.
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' División desde and hasta (TextBox5 and TextBox6) use DIVISIONEMPRESA, with descriptions in
    ''' Label11 and Label13.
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub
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
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
            If KeyAscii = 42 Then
                ' For salary types the description and number columns are wrapped in RTRIM, so the
                ' text placed in the box and label carries no trailing padding.
                Buscar_Tabla("TIPOSALARIO", "RTRIM(DESTIPOSALARIO)", "CODTIPOSALARIO", "RTRIM(NUMTIPOSALARIO)", "Buscar Tipo Salario", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label6.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox9.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("TIPOSALARIO", "RTRIM(DESTIPOSALARIO)", "CODTIPOSALARIO", "RTRIM(NUMTIPOSALARIO)", "Buscar Tipo Salario", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox10.Focus()
            End If
            If KeyAscii = 42 Then
                ' Payment type lookups for TextBox9 and TextBox10 use TIPOPAGO, also trimmed with
                ' RTRIM.
                Buscar_Tabla("TIPOPAGO", "RTRIM(DESTIPOPAGO)", "CODTIPOPAGO", "RTRIM(NUMTIPOPAGO)", "Buscar Tipo Pago", "", "", "", "", "", "", "", "", "", "", "", "")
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
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdMostrar.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("TIPOPAGO", "RTRIM(DESTIPOPAGO)", "CODTIPOPAGO", "RTRIM(NUMTIPOPAGO)", "Buscar Tipo Pago", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label19.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Up and Down walk the same chain as Enter, but as a loop. Up from Fecha1 goes to TextBox10,
    ''' and Down from TextBox10 returns to Fecha1. Handled stops the date control from also treating
    ''' the arrow key itself.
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
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                ' Closes the arrow-key loop back to the first date.
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' After each date is validated, the control's Mensaje text is shown.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje, Nothing)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje, Nothing)
    End Sub
    ''' <summary>
    ''' When a code box loses focus, descripcion_rango receives the box, the label, the number
    ''' column, the table, the description column and EmpCodigo. Whatever it returns is passed to
    ''' Mensaje.
    ''' </summary>
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.descripcion_rango(TextBox7, Label18, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        Mensaje(funcion.descripcion_rango(TextBox8, Label17, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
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
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMTIPOSALARIO", "TIPOSALARIO", "DESTIPOSALARIO", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMTIPOSALARIO", "TIPOSALARIO", "DESTIPOSALARIO", EmpCodigo))
    End Sub
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label21, "NUMTIPOPAGO", "TIPOPAGO", "DESTIPOPAGO", EmpCodigo))
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Label19, "NUMTIPOPAGO", "TIPOPAGO", "DESTIPOPAGO", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Returns False at the first failing check, after showing a message and focusing the offending
    ''' box. Both dates must be filled and in the same month and year, the hasta date must not be
    ''' earlier, and each code pair with both ends filled must be in order.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then 'Comprueba Control Fecha
            Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Validaciones = False
            Exit Function
        End If
        If Fecha2.FechaCadena = "" Then 'Comprueba Control Fecha
            Mensaje("Ingrese una fecha", Nothing)
            Fecha2.Focus()
            Validaciones = False
            Exit Function
        End If

        'Validaciones de Fechas
        If Fecha1.FechaCadena <> "" Then
            ' Compares month and year separately. For example, the last day of one month against
            ' the first day of the next month fails on the month, and the same month in two
            ' different years fails on the year.
            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", Nothing)
                Fecha2.ResetText()
                Fecha2.Focus()
                Validaciones = False
                Exit Function
            End If
        End If
        ' With month and year already equal, only the day can differ here. For example, desde day
        ' 15 and hasta day 10 are rejected.
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor", Nothing)
            Fecha2.Focus()
            Validaciones = False
            Exit Function
        End If

        'Validaciones de Códigos
        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length <> 0 Then
            ' The codes are compared as strings, not as numbers. So "10" sorts before "9", and
            ' desde 9 with hasta 10 is rejected, while desde 09 with hasta 10 passes.
            If TextBox8.Text < TextBox7.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox8.Focus()
                Validaciones = False
                Exit Function
            End If
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox2.Focus()
                Validaciones = False
                Exit Function
            End If
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox6.Focus()
                Validaciones = False
                Exit Function
            End If
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            If TextBox4.Text < TextBox3.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox4.Focus()
                Validaciones = False
                Exit Function
            End If
        End If
        If TextBox9.Text.Length <> 0 And TextBox10.Text.Length <> 0 Then
            If TextBox10.Text < TextBox9.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox10.Focus()
                Validaciones = False
                Exit Function
            End If
        End If

        Validaciones = True
    End Function
    ''' <summary>
    ''' Rebuilds the three SQL fragments from scratch. Each fragment starts with AND so that the
    ''' report query can append it after its own conditions, and an empty box leaves that side of
    ''' the range open.
    ''' </summary>
    Private Sub ArmarCondicion()
        Dim Asientos As Long = 0
        Dim tipoliq As Integer = 0
        ' Clearing first matters because every branch below appends with &. Without this, a second
        ' Mostrar click would repeat the previous filters.
        condicion = "" : condiciones1 = "" : condiciones2 = ""

        'Arma Condiciones de sucursal
        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length <> 0 Then
            ' Both ends are given, so this adds a closed range. condiciones1 receives the same
            ' bounds written against the SSS, DD and DII aliases.
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Comillas(TextBox7.Text) & "' AND SS.NUMSUCURSAL <= '" & Comillas(TextBox8.Text) & "' "
            condiciones1 = condiciones1 & "AND SSS.NUMSUCURSAL >= '" & Comillas(TextBox7.Text) & "' AND SSS.NUMSUCURSAL <= '" & Comillas(TextBox8.Text) & "' "
        End If
        ' Only desde is given. For TextBox7 = 01 this yields AND SS.NUMSUCURSAL >= '01' and leaves
        ' the upper side open.
        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Comillas(TextBox7.Text) & "'"
            condiciones1 = condiciones1 & "AND SSS.NUMSUCURSAL >= '" & Comillas(TextBox7.Text) & "'"
        End If
        ' Only hasta is given, so only the upper bound is added.
        If TextBox7.Text.Length = 0 And TextBox8.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & Comillas(TextBox8.Text) & "' "
            condiciones1 = condiciones1 & "AND SSS.NUMSUCURSAL <= '" & Comillas(TextBox8.Text) & "' "
        End If

        'Arma condiciones de departamento
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Comillas(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & Comillas(TextBox2.Text) & "' "
            condiciones1 = condiciones1 & "AND DD.NUMDEPARTAMENTO >= '" & Comillas(TextBox1.Text) & "' AND DD.NUMDEPARTAMENTO <= '" & Comillas(TextBox2.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Comillas(TextBox1.Text) & "'"
            condiciones1 = condiciones1 & "AND DD.NUMDEPARTAMENTO >= '" & Comillas(TextBox1.Text) & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Comillas(TextBox2.Text) & "' "
            condiciones1 = condiciones1 & "AND DD.NUMDEPARTAMENTO <= '" & Comillas(TextBox2.Text) & "' "
        End If

        'Arma condiciones de división
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Comillas(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & Comillas(TextBox6.Text) & "' "
            condiciones1 = condiciones1 & "AND DII.NUMDIVISION >= '" & Comillas(TextBox5.Text) & "' AND DII.NUMDIVISION <= '" & Comillas(TextBox6.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Comillas(TextBox5.Text) & "'"
            condiciones1 = condiciones1 & "AND DII.NUMDIVISION >= '" & Comillas(TextBox5.Text) & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & Comillas(TextBox6.Text) & "' "
            condiciones1 = condiciones1 & "AND DII.NUMDIVISION <= '" & Comillas(TextBox6.Text) & "' "
        End If

        'Arma Condiciones de Rango Tipo Salario
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length > 0 Then
            condicion = condicion & " AND TS.NUMTIPOSALARIO >='" & Comillas(TextBox3.Text.Trim) & "' AND TS.NUMTIPOSALARIO <='" & Comillas(TextBox4.Text.Trim) & "'"
        End If
        If TextBox3.Text.Trim.Length = 0 And TextBox4.Text.Trim.Length > 0 Then
            condicion = condicion & " AND TS.NUMTIPOSALARIO <='" & Comillas(TextBox4.Text.Trim) & "'"
        End If
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length = 0 Then
            condicion = condicion & " AND TS.NUMTIPOSALARIO >='" & Comillas(TextBox3.Text.Trim) & "'"
        End If

        'Arma condiciones de forma de pago
        If TextBox9.Text.Trim.Length > 0 And TextBox10.Text.Trim.Length > 0 Then
            ' Maps the liquidation kind to tipoliq: RadioButton1 gives 2, RadioButton3 gives 1,
            ' RadioButton4 gives 3 and RadioButton5 gives 5. With RadioButton2 or RadioButton6,
            ' tipoliq stays 0. These codes differ from tipin in InfResumenLiquidacionSalario.
            If RadioButton1.Checked = True Then
                tipoliq = 2
            ElseIf RadioButton3.Checked = True Then
                tipoliq = 1
            ElseIf RadioButton4.Checked = True Then
                tipoliq = 3
            ElseIf RadioButton5.Checked = True Then
                tipoliq = 5
            End If
            ' The filter text ends at YEAR(FECHADESDE), and the year is passed as the next
            ' argument. The returned value becomes the CODLIQUIDACION used in the subqueries
            ' below. Month and year come from Fecha2, which Validaciones has forced to match
            ' Fecha1.
            Asientos = funcion.Validar_Tabla("CODLIQUIDACION", "LIQUIDACIONBANCO", "TIPO = " & tipoliq & " AND MONTH(FECHADESDE) = " & Month(Fecha2.Text) & " AND YEAR(FECHADESDE)", Year(Fecha2.Text), EmpCodigo)
            ' The "from" payment code decides the bank rule. The boxes force upper case, so
            ' typing "db" also matches. Only the exact texts DB and TAR count; any other code,
            ' including one with spaces, selects the NOT IN branch. The payment type must then
            ' also lie between TextBox9 and TextBox10.
            If TextBox9.Text = "DB" Or TextBox9.Text = "TAR" Then
                ' Asientos is concatenated without quotes, so it is inserted as a bare numeric
                ' literal.
                condicion = condicion & "AND PC.CODEMPLEADO IN (SELECT L.CODEMPLEADO FROM LIQUIDACIONBANCO L WHERE L.CODEMPLEADO = PC.CODEMPLEADO AND L.CODLIQUIDACION = " & Asientos & ") "
                condiciones2 = "AND TP.NUMTIPOPAGO IN ('DB', 'TAR') "
            Else
                condicion = condicion & "AND PC.CODEMPLEADO NOT IN (SELECT L.CODEMPLEADO FROM LIQUIDACIONBANCO L WHERE L.CODEMPLEADO = PC.CODEMPLEADO AND L.CODLIQUIDACION = " & Asientos & ") "
                condiciones2 = "AND TP.NUMTIPOPAGO NOT IN ('DB', 'TAR') "
            End If
            ' The payment type range is added after the IN or NOT IN clause, so both conditions
            ' must hold.
            condiciones2 = condiciones2 & "AND TP.NUMTIPOPAGO >= '" & Comillas(TextBox9.Text.Trim) & "' AND TP.NUMTIPOPAGO <= '" & Comillas(TextBox10.Text.Trim) & "' "
        End If


    End Sub

    ''' <summary>
    ''' Doubles every single quote so that a typed value stays inside its SQL literal. For example,
    ''' O'B becomes O''B.
    ''' </summary>
    Private Function Comillas(ByVal valor As String) As String
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Reads the DECIMALES column of the MONEDA row whose NUMMONEDA is MONEDA1, for the current
    ''' company.
    ''' </summary>
    Private Sub DecimalMoneda()
        Dim Decimales As Double
        Decimales = funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)
        ' Any non-zero value, not just a particular count, selects CANDECIMALESIMPORTE.
        If Decimales = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' Turns the check boxes into 0/1 flags and the liquidation radio buttons into tipin. It then
    ''' picks one of two reports, fills it from the matching informe method and shows it in a new
    ''' VerInformes window.
    ''' </summary>
    Private Sub InfResumenLiquidacionSalario()
        Dim orden As Byte
        Dim div As Integer = 0
        Dim tipin As Integer = 0
        Dim depin As Integer = 0
        Dim sinin As Integer = 0

        ' The four flags default to 0 and become 1 only when their box is checked. orden is a
        ' Byte, while the other three are Integer.
        If FlatCheckBox1.Checked Then orden = 1
        If CheckBox1.Checked Then sinin = 1
        If CheckBox2.Checked Then depin = 1
        If CheckBox3.Checked Then div = 1

        ' A new viewer is created on every click, so earlier report windows stay open alongside
        ' it.
        Ver = New VerInformes
        ' canDecimales is refreshed before the data is built.
        DecimalMoneda()
        ' The mapping is RadioButton1 to 2, RadioButton3 to 3, RadioButton4 to 4, RadioButton5 to
        ' 5 and RadioButton2 to 6. Any other choice, including RadioButton6, gives 7.
        If RadioButton1.Checked = True Then
            tipin = 2
        ElseIf RadioButton3.Checked = True Then
            tipin = 3
        ElseIf RadioButton4.Checked = True Then
            tipin = 4
        ElseIf RadioButton5.Checked = True Then
            tipin = 5
        ElseIf RadioButton2.Checked = True Then
            tipin = 6
        Else
            tipin = 7
        End If


        ' Both branches pass the same arguments and differ only in the report class and the
        ' informe method used.
        If RadioButton9.Checked = True Then
            reporte = New Reportes.infResumenPlanillaSalarioCuentasPORTIPOSALARIO
            ' Each range end is passed as its code, two spaces and the label description, so code
            ' 5 with description X arrives as "5  X". The three condition strings built in
            ' ArmarCondicion are passed through unchanged.
            reporte.SetDataSource(informe.InfResumenLiquidacionSalarioCuentasPORTIPOSALARIO(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox7.Text & "  " & Label18.Text, TextBox8.Text & "  " & Label17.Text, TextBox1.Text & "  " & Label2.Text, TextBox2.Text & "  " & Label4.Text, TextBox5.Text & "  " & Label11.Text, TextBox6.Text & "  " & Label13.Text, SUELDO, IPS, BONIFICACIONFAMILIAR, condicion, condiciones1, orden, sinin, depin, div, tipin, condiciones2))
        Else
            reporte = New Reportes.InfResumenPlanillaSalarioRe
            reporte.SetDataSource(informe.InfResumenLiquidacionSalarioReResumen1(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox7.Text & "  " & Label18.Text, TextBox8.Text & "  " & Label17.Text, TextBox1.Text & "  " & Label2.Text, TextBox2.Text & "  " & Label4.Text, TextBox5.Text & "  " & Label11.Text, TextBox6.Text & "  " & Label13.Text, SUELDO, IPS, BONIFICACIONFAMILIAR, condicion, condiciones1, orden, sinin, depin, div, tipin, condiciones2))
        End If
        ' The group tree is hidden, and the report fills a maximised viewer window.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
End Class
