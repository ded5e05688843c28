' A Windows form that collects ranges for dates, branch, department, division, salary type and
' payment type, turns them into SQL condition text, and shows a Crystal Reports payroll report
' built from them. Loading runs AsignarEventos, then Limpiar for the defaults, then Texto for
' captions and the Escape handler, then Configuraciones, which restores the window state and the
' two gradient colours from ElriVo.xml. Closing writes those same values back to the file. Each
' range box accepts only characters found in StringCadena, moves focus on Enter or the arrow keys,
' and opens a table lookup on key code 42. The Mostrar button runs Validaciones, then
' ArmarCondicion to fill the three condition fields, then InfResumenLiquidacionSalario, which
' reads those fields, so this order of calls must hold.
Option Explicit On 

Imports System
Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient
Imports funcion
Imports TextConta
Imports Crystaldecisions.shared


Public Class RangoPlanillaSueldoDetalle
    ''' <summary>
    ''' Filter text for the aliases SS, D, DI, TS and PC. ArmarCondicion rebuilds it on every
    ''' Mostrar, Limpiar clears it, and it is passed to both report data calls.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Holds the same branch, department and division ranges as condicion, but for the aliases SSS,
    ''' DD and DII. It carries no salary type or payment type filter.
    ''' </summary>
    Dim condiciones1 As String
    ''' <summary>
    ''' Stays empty unless both payment boxes, TextBox9 and TextBox10, are filled. Its conditions
    ''' use the alias TP.
    ''' </summary>
    Dim condiciones2 As String 'para filtrar a los empleados por tipo de pago
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' DecimalMoneda sets this before each report is built.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Handles both colour pickers. Refresh makes OnPaintBackground redraw the gradient with the
    ''' new colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        ' Color1 and Color2 are only assigned here. _Closing writes the pickers' current colours.
        ' Color.Name gives a name for known colours and a hexadecimal ARGB value for others;
        ' Configuraciones reads both back.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the base background. Any exception while drawing is swallowed, so a failure
    ''' leaves the background unpainted instead of stopping the form.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As Brush = Nothing
        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch ex As Exception
        Finally
            ' Releases the brush whether or not the fill succeeded. The Nothing check covers a
            ' failure inside the brush constructor, where br was never assigned.
            If br IsNot Nothing Then br.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' The gradient is stretched over the current client rectangle, so any change of size needs a
    ''' full repaint.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. It uses the entries under
    ''' configuration/Usuario whose keys are the form name, the form name plus "Color1", and the
    ''' form name plus "Color2". A missing file, section or attribute raises an exception here.
    ''' </summary>
    Private Sub Configuraciones()
        Dim LineaItem As XmlNode
        Dim Asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Ruta As String = Asm.Location
        Dim carpeta As String = System.IO.Path.GetDirectoryName(Ruta)
        Dim fi As New System.IO.FileInfo(carpeta & "\" & "ElriVo.xml")
        Dim xmlC As New System.Xml.XmlDocument
        xmlC.Load(fi.FullName)
        ' Walks the child nodes of configuration/Usuario and skips every node that is not an "add"
        ' element. Each entry is tested against all three keys, so the order of entries in the
        ' file does not matter.
        For Each LineaItem In xmlC.Item("configuration").Item("Usuario")
            If LineaItem.Name = "add" Then
                If LineaItem.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A stored "1" maximises the form. Any other value, including "0", restores
                    ' the normal state.
                    If LineaItem.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                End If

                If LineaItem.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The stored string goes through ColorDesdeNombre before it is assigned. It
                    ' has the same format that _Closing writes from Color.Name.
                    Me.TopLeftColor.Color = ColorDesdeNombre(LineaItem.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If LineaItem.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(LineaItem.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones. It reloads the file, overwrites the value of each matching entry
    ''' with the form's current state, and saves. Keys that are missing from the file are not
    ''' created, so nothing is stored for a form that has no entries. Only a maximised window is
    ''' written as "1"; a minimised window is written as "0".
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim LineaItem As XmlNode
        Dim Asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Ruta As String = Asm.Location
        Dim carpeta As String = System.IO.Path.GetDirectoryName(Ruta)
        Dim fi As New System.IO.FileInfo(carpeta & "\" & "ElriVo.xml")
        Dim xmlC As New System.Xml.XmlDocument
        xmlC.Load(fi.FullName)
        For Each LineaItem In xmlC.Item("configuration").Item("Usuario")
            If LineaItem.Name = "add" Then
                If LineaItem.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        LineaItem.Attributes.GetNamedItem("value").Value = "1"

                    Else
                        LineaItem.Attributes.GetNamedItem("value").Value = "0"

                    End If

                End If
                If LineaItem.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Reads the pickers directly, not the Color1 and Color2 fields, so the saved
                    ' colours always match what is on screen.
                    LineaItem.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If LineaItem.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    LineaItem.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Rewrites the whole file at the same path. Entries for other keys are kept as they were
        ' loaded.
        xmlC.Save(fi.FullName)

    End Sub

    ''' <summary>
    ''' Texto attaches this handler with AddHandler, not with Handles. The typed character's code is
    ''' compared with Keys.Escape.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns every range box, description label, check box and radio button to its default, then
    ''' sets the dates to the first and last day of the current month. It clears condicion but not
    ''' condiciones1 or condiciones2; ArmarCondicion rebuilds all three before any report uses them.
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
        ' Defaults are RadioButton3 and RadioButton9. This gives TIPO 1 in ArmarCondicion,
        ' TipoLiquid 3 in InfResumenLiquidacionSalario, and the detail report.
        RadioButton3.Checked = True
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        RadioButton9.Checked = True
        RadioButton10.Checked = False

        ' Builds a day/month/year string such as "01/3/yyyy" and parses it with CDate, which
        ' follows the current culture. The result is the first of the month only where the culture
        ' reads the day first.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString

        ' DaysInMonth supplies the last day, for example 30 in a 30-day month or 29 for February
        ' of a leap year. The default range therefore spans one whole month and passes the
        ' same-month rule in Validaciones.
        Fecha2.Text = CDate(Date.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        FlatCheckBox1.Checked = True
    End Sub
    ''' <summary>
    ''' Sets the captions and tool tips, then attaches Salir to the form's KeyPress. Calling Texto a
    ''' second time would attach Salir again.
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
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Configuraciones runs last so that the saved window state and colours replace the values set
    ''' earlier. It throws if ElriVo.xml or its Usuario section is missing.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' Conditions are rebuilt and the report is shown only when Validaciones returns True. On
    ''' False, Validaciones has already moved focus to the control at fault.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() = True Then

            ArmarCondicion()
            InfResumenLiquidacionSalario()

        End If

    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Enter moves to Fecha2, and key code 42 passes the control's Mensaje property to Mensaje. The
    ''' keystroke is never marked handled, so the date control still receives it.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            Fecha2.Focus()
        End If

        If key = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim key As Short = Asc(e.KeyChar)

        If key = Keys.Enter Then
            TextBox7.Focus()
        End If

        If key = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Pattern shared by all ten range boxes. A character not found in StringCadena is swallowed by
    ''' setting key to 0 and Handled to True, so Enter and code 42 act only if they also occur in
    ''' StringCadena. Enter moves to the next box. Code 42 runs Buscar_Tabla on SUCURSAL and, when
    ''' Campo_clave_tablas comes back non-zero, stores that key in Tag, the number in Text and the
    ''' description in Label18. A zero key leaves the box unchanged. Code 42 itself is always
    ''' swallowed.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox8.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label18.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper branch bound. The lookup's description goes to Label17, and Enter continues to
    ''' TextBox1.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox1.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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
    ''' Lower department bound, paired with Label2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox2.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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
    ''' Upper department bound. Enter jumps to TextBox5, the division box, so focus follows the
    ''' layout order, not the box numbers.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox5.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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
    ''' Lower division bound, looked up in DIVISIONEMPRESA, with its description in Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox6.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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
    ''' Upper division bound. Enter continues to TextBox3, the first salary type box.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox3.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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
    ''' Lower salary type bound. This lookup passes RTRIM expressions as the description and number
    ''' columns, unlike the branch, department and division lookups.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox4.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("TIPOSALARIO", "RTRIM(DESTIPOSALARIO)", "CODTIPOSALARIO", "RTRIM(NUMTIPOSALARIO)", "Buscar Tipo Salario", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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
    ''' Upper salary type bound. Enter continues to TextBox9, the first payment type box.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox9.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("TIPOSALARIO", "RTRIM(DESTIPOSALARIO)", "CODTIPOSALARIO", "RTRIM(NUMTIPOSALARIO)", "Buscar Tipo Salario", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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
    ''' Lower payment type bound. Besides the range, its exact text decides in ArmarCondicion
    ''' whether employees from the bank liquidation are kept or excluded.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox10.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("TIPOPAGO", "RTRIM(DESTIPOPAGO)", "CODTIPOPAGO", "RTRIM(NUMTIPOPAGO)", "Buscar Tipo Pago", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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
    ''' Last box of the chain. Enter moves to cmdMostrar, while the Down arrow wraps to Fecha1
    ''' instead.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                cmdMostrar.Focus()
            End If
            If key = 42 Then
                Buscar_Tabla("TIPOPAGO", "RTRIM(DESTIPOPAGO)", "CODTIPOPAGO", "RTRIM(NUMTIPOPAGO)", "Buscar Tipo Pago", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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
    ''' The arrow handlers walk the same cycle as Enter, in both directions and with wrap-around: Up
    ''' from Fecha1 goes to TextBox10. Setting Handled stops the arrow from also acting inside the
    ''' control.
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
    ''' Down wraps back to Fecha1, which closes the arrow cycle.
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
    ''' After focus leaves a date control, the control's own message text is shown through Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.mensaje, Nothing)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.mensaje, Nothing)
    End Sub
    ''' <summary>
    ''' Passes the box, its description label, the SUCURSAL table and column names and EmpCodigo to
    ''' funcion.descripcion_rango, and shows the returned text. The box and label are paired the
    ''' same way as in the KeyPress lookup.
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
    ''' Checks in a fixed order and stops at the first failure, focusing the offending control and
    ''' returning False. First both dates must be present, then they must share a month and year,
    ''' then Fecha2 must not be earlier. Finally each desde/hasta pair with both sides filled must
    ''' be in order. A pair with only one side filled is not checked.
    ''' </summary>
    Public Function Validaciones() As Boolean

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha", Nothing)
            Fecha2.Focus()
            Return False
        End If
        If Fecha1.FechaCadena <> "" Then
            ' When the months or years differ, the message is shown, Fecha2 is cleared and the
            ' validation fails.
            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", Nothing)
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If
        ' With month and year already equal, this compares the days. For example, desde day 15 and
        ' hasta day 10 fails.
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor", Nothing)
            Fecha2.Focus()
            Return False
        End If
        ' Codes are compared as text. For example, desde "B" with hasta "A" is rejected. This
        ' matches the quoted >= and <= string filters that ArmarCondicion builds from the same
        ' boxes.
        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length <> 0 Then
            If TextBox8.Text < TextBox7.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox8.Focus()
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

        If TextBox9.Text.Length <> 0 And TextBox10.Text.Length <> 0 Then
            If TextBox10.Text < TextBox9.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                TextBox10.Focus()
                Return False

            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Doubles every single quote so that a typed value stays inside its quoted SQL literal. For
    ''' example, A'B becomes A''B.
    ''' </summary>
    Private Function ComillaSql(ByVal valor As String) As String
        Return valor.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Clears and rebuilds all three condition strings. For each range, both sides filled gives
    ''' &gt;= and &lt;=, only desde gives &gt;=, only hasta gives &lt;=, and neither adds nothing.
    ''' For example, TextBox7 = "01" with TextBox8 empty adds "AND SS.NUMSUCURSAL &gt;= '01'" to
    ''' condicion and the same with SSS to condiciones1. Every piece starts with AND, so it can only
    ''' follow an existing condition.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        condiciones1 = ""
        condiciones2 = ""

        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & ComillaSql(TextBox7.Text) & "' AND SS.NUMSUCURSAL <= '" & ComillaSql(TextBox8.Text) & "' "
            condiciones1 = condiciones1 & "AND SSS.NUMSUCURSAL >= '" & ComillaSql(TextBox7.Text) & "' AND SSS.NUMSUCURSAL <= '" & ComillaSql(TextBox8.Text) & "' "
        End If
        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & ComillaSql(TextBox7.Text) & "'"
            condiciones1 = condiciones1 & "AND SSS.NUMSUCURSAL >= '" & ComillaSql(TextBox7.Text) & "'"
        End If


        If TextBox7.Text.Length = 0 And TextBox8.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & ComillaSql(TextBox8.Text) & "' "
            condiciones1 = condiciones1 & "AND SSS.NUMSUCURSAL <= '" & ComillaSql(TextBox8.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & ComillaSql(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & ComillaSql(TextBox2.Text) & "' "
            condiciones1 = condiciones1 & "AND DD.NUMDEPARTAMENTO >= '" & ComillaSql(TextBox1.Text) & "' AND DD.NUMDEPARTAMENTO <= '" & ComillaSql(TextBox2.Text) & "' "


        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & ComillaSql(TextBox1.Text) & "'"
            condiciones1 = condiciones1 & "AND DD.NUMDEPARTAMENTO >= '" & ComillaSql(TextBox1.Text) & "'"
        End If


        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & ComillaSql(TextBox2.Text) & "' "
            condiciones1 = condiciones1 & "AND DD.NUMDEPARTAMENTO <= '" & ComillaSql(TextBox2.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & ComillaSql(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & ComillaSql(TextBox6.Text) & "' "
            condiciones1 = condiciones1 & "AND DII.NUMDIVISION >= '" & ComillaSql(TextBox5.Text) & "' AND DII.NUMDIVISION <= '" & ComillaSql(TextBox6.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & ComillaSql(TextBox5.Text) & "'"
            condiciones1 = condiciones1 & "AND DII.NUMDIVISION >= '" & ComillaSql(TextBox5.Text) & "'"
        End If


        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & ComillaSql(TextBox6.Text) & "' "
            condiciones1 = condiciones1 & "AND DII.NUMDIVISION <= '" & ComillaSql(TextBox6.Text) & "' "
        End If
        ' The salary type range uses trimmed text and goes only into condicion, under the alias
        ' TS. condiciones1 gets no salary type filter.
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length > 0 Then
            condicion = condicion & " AND TS.NUMTIPOSALARIO >='" & ComillaSql(TextBox3.Text.Trim) & "' AND TS.NUMTIPOSALARIO <='" & ComillaSql(TextBox4.Text.Trim) & "'"
        End If

        If TextBox3.Text.Trim.Length = 0 And TextBox4.Text.Trim.Length > 0 Then
            condicion = condicion & " AND TS.NUMTIPOSALARIO <='" & ComillaSql(TextBox4.Text.Trim) & "'"
        End If
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length = 0 Then
            condicion = condicion & " AND TS.NUMTIPOSALARIO >='" & ComillaSql(TextBox3.Text.Trim) & "'"

        End If
        Dim TIPO As Integer = 0
        Dim codLiquidacion As Long = 0
        ' The payment filter applies only when both payment boxes are filled. Unlike the other
        ' ranges, one side alone adds nothing.
        If TextBox9.Text.Trim.Length > 0 And TextBox10.Text.Trim.Length > 0 Then
            ' TIPO comes from the radio buttons: RadioButton1 gives 2, RadioButton3 gives 1,
            ' RadioButton4 gives 3 and RadioButton5 gives 5. Any other selection leaves 0. This
            ' mapping is separate from TipoLiquid in InfResumenLiquidacionSalario, so changing one
            ' does not change the other.
            If RadioButton1.Checked Then
                TIPO = 2
            ElseIf RadioButton3.Checked Then
                TIPO = 1
            ElseIf RadioButton4.Checked Then
                TIPO = 3
            ElseIf RadioButton5.Checked Then
                TIPO = 5
            End If
            ' Looks up CODLIQUIDACION in LIQUIDACIONBANCO for this TIPO and for the month and year
            ' of Fecha2. The condition text ends with "AND YEAR(FECHADESDE)", and the year follows
            ' as a separate argument. The returned code is inserted unquoted into the subqueries
            ' below.
            codLiquidacion = funcion.Validar_Tabla("CODLIQUIDACION", "LIQUIDACIONBANCO", "TIPO = " & TIPO & " AND MONTH(FECHADESDE) = " & Month(CDate(Fecha2.Text)) & " AND YEAR(FECHADESDE)", Year(CDate(Fecha2.Text)), EmpCodigo)
            ' TextBox9 chooses the rule: "DB" or "TAR" keeps employees found in that bank
            ' liquidation, any other value excludes them. The payment type must then also lie
            ' between TextBox9 and TextBox10.
            If TextBox9.Text = "DB" Or TextBox9.Text = "TAR" Then
                condicion = condicion & "AND PC.CODEMPLEADO IN (SELECT L.CODEMPLEADO FROM LIQUIDACIONBANCO L WHERE L.CODEMPLEADO = PC.CODEMPLEADO AND L.CODLIQUIDACION = " & codLiquidacion & ") "
                condiciones2 = "AND TP.NUMTIPOPAGO IN ('DB', 'TAR') "
            Else
                condicion = condicion & "AND PC.CODEMPLEADO NOT IN (SELECT L.CODEMPLEADO FROM LIQUIDACIONBANCO L WHERE L.CODEMPLEADO = PC.CODEMPLEADO AND L.CODLIQUIDACION = " & codLiquidacion & ") "
                condiciones2 = "AND TP.NUMTIPOPAGO NOT IN ('DB', 'TAR') "
            End If
            ' Example: TextBox9 = "DB" and TextBox10 = "TAR" give "AND TP.NUMTIPOPAGO IN ('DB',
            ' 'TAR') AND TP.NUMTIPOPAGO >= 'DB' AND TP.NUMTIPOPAGO <= 'TAR' ".
            condiciones2 = condiciones2 & "AND TP.NUMTIPOPAGO >= '" & ComillaSql(TextBox9.Text.Trim) & "' AND TP.NUMTIPOPAGO <= '" & ComillaSql(TextBox10.Text.Trim) & "' "
        End If
    End Sub
    ''' <summary>
    ''' Reads the DECIMALES value of the MONEDA1 currency. Zero gives 0 decimals; any other value
    ''' gives the shared CANDECIMALESIMPORTE, not the stored number.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' Turns the check boxes and radio buttons into numeric flags, opens a new viewer, and uses
    ''' RadioButton9 to pick the report class and the data method. It passes the dates, the range
    ''' captions, SUELDO, IPS, BONIFICACIONFAMILIAR, the three condition fields and the flags. It
    ''' relies on ArmarCondicion having just run.
    ''' </summary>
    Private Sub InfResumenLiquidacionSalario()
        Dim TipoLiquid As Integer = 0
        Dim diviL As Integer = 0
        Dim sucuL As Integer = 0
        Dim deptoL As Integer = 0
        Dim k As Byte

        ' k is 1 when FlatCheckBox1, the option for a title on every page, is checked, and 0
        ' otherwise.
        If FlatCheckBox1.Checked Then
            k = 1
        Else
            k = 0
        End If
        ' sucuL, deptoL and diviL each become 1 only when their check box is checked, and
        ' otherwise stay 0.
        If CheckBox1.Checked Then
            sucuL = 1
        End If
        If CheckBox2.Checked Then
            deptoL = 1
        End If
        If CheckBox3.Checked Then
            diviL = 1
        End If
        ' A new VerInformes is created on every call, so each Mostrar opens another viewer window.
        Ver = New VerInformes
        DecimalMoneda()
        ' TipoLiquid mapping: RadioButton1 gives 2, RadioButton3 gives 3, RadioButton4 gives 4,
        ' RadioButton5 gives 5 and RadioButton2 gives 6. Anything else gives 7. With the Limpiar
        ' defaults it is 3.
        If RadioButton1.Checked Then
            TipoLiquid = 2
        ElseIf RadioButton3.Checked Then
            TipoLiquid = 3
        ElseIf RadioButton4.Checked Then
            TipoLiquid = 4
        ElseIf RadioButton5.Checked Then
            TipoLiquid = 5
        ElseIf RadioButton2.Checked Then
            TipoLiquid = 6
        Else
            TipoLiquid = 7
        End If
        ' RadioButton9, the default, gives the detail report and
        ' InfResumenLiquidacionSalarioDetalle. Any other choice gives the summary report. Both
        ' calls take the same arguments in the same order.
        If RadioButton9.Checked Then
            reporte = New Reportes.InfPreplanillaTorvelixControl
            reporte.SetDataSource(informe.InfResumenLiquidacionSalarioDetalle(Fecha1.FechaCadena, Fecha2.FechaCadena, _
                                                         TextBox7.Text + "  " + Label18.Text, _
                                                         TextBox8.Text + "  " + Label17.Text, _
                                                         TextBox1.Text + "  " + Label2.Text, _
                                                         TextBox2.Text + "  " + Label4.Text, _
                                                         TextBox5.Text + "  " + Label11.Text, _
                                                         TextBox6.Text + "  " + Label13.Text, _
                                                         SUELDO, _
                                                         IPS, _
                                                         BONIFICACIONFAMILIAR, condicion, condiciones1, k, sucuL, deptoL, diviL, TipoLiquid, condiciones2))
        Else
            reporte = New Reportes.InfResumenPlanillaSalarioRe
            reporte.SetDataSource(informe.InfResumenLiquidacionSalarioReResumen1(Fecha1.FechaCadena, Fecha2.FechaCadena, _
                                                         TextBox7.Text + "  " + Label18.Text, _
                                                         TextBox8.Text + "  " + Label17.Text, _
                                                         TextBox1.Text + "  " + Label2.Text, _
                                                         TextBox2.Text + "  " + Label4.Text, _
                                                         TextBox5.Text + "  " + Label11.Text, _
                                                         TextBox6.Text + "  " + Label13.Text, _
                                                         SUELDO, _
                                                         IPS, _
                                                         BONIFICACIONFAMILIAR, condicion, condiciones1, k, sucuL, deptoL, diviL, TipoLiquid, condiciones2))
        End If
        ' Hides the group tree, attaches the report, and shows the viewer maximised with Show.
        ' Because Show does not block, this form stays usable while the report is open.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()


    End Sub
End Class
