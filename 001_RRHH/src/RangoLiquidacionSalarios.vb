' Collects a date range inside one month plus optional from/to bounds on department, division and
' employee, and either previews or prints a report built by the informe calls. On load the form
' resets the criteria to the current month, sets its captions and reads its window state and
' gradient colours from ElriVo.xml; closing writes those values back. Each range box moves focus
' on Enter and opens a lookup on '*', and the arrow keys cycle focus through the fields. Both
' output buttons run Validaciones, then ArmarCondicion to store the SQL filter in condicion, and
' then a report call that reads condicion, tipo and canDecimales.
Option Strict Off
Option Explicit On 
Imports WinPopup
Imports System.Xml
Public Class RangoLiquidacionSalarios
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the SQL filter fragment. ArmarCondicion rebuilds it and the report calls read it, so
    ''' it must be rebuilt after each validation and before each report call, or the last filter
    ''' would be used.
    ''' </summary>
    Private condicion As String
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Decimal places passed to the report builders. DecimalMoneda sets it just before each report
    ''' call.
    ''' </summary>
    Private canDecimales As Integer
    Private porcentaje As Decimal
    Private importe As Decimal
    ''' <summary>
    ''' Report variant sent to the builders as CByte(tipo). It starts at 0, only a right click on
    ''' cmdGenerar changes it, and Limpiar does not reset it, so it keeps the last choice for the
    ''' life of the form.
    ''' </summary>
    Private tipo As Integer

    ''' <summary>
    ''' Repaints with the new gradient and keeps the colour names.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the plain background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim b As Brush
        ' LinearGradientBrush throws on a rectangle of zero width or height, as when the form is
        ' minimized, so the brush is built inside the Try. The Finally block disposes it only if
        ' it was created.
        Try
            b = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub
    'Redibuja todo de nuevo el formulario.
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A full Refresh repaints the gradient at the new size. Otherwise only the newly exposed
        ' strips would be painted, and they would not match the rest.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml beside the executing assembly. Under configuration/Usuario, the entry
    ''' whose key is the form name selects Maximized when its value is "1" and Normal otherwise. The
    ''' keys name &amp; "Color1" and name &amp; "Color2" hold colour names. If a key is absent, the
    ''' designer default stays.
    ''' </summary>
    Private Sub Configuraciones()
        ' The settings file is found next to the running assembly, not in the current directory,
        ' so it is the same wherever the program is started from.
        Dim executingAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim exePath As String = executingAssembly.Location
        Dim dirExe As String = System.IO.Path.GetDirectoryName(exePath)

        Dim xmlFile As IO.FileInfo
        xmlFile = New IO.FileInfo(dirExe & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        ' XmlDocument.Load raises if ElriVo.xml is missing or malformed, and nothing here catches
        ' it, so the exception leaves the Load handler.
        xmlDoc.Load(xmlFile.FullName)
        Dim xnx As XmlNode
        ' Every add node under configuration/Usuario is checked against the three keys. If a key
        ' occurs more than once, the last matching entry wins.
        For Each xnx In xmlDoc("configuration")("Usuario")
            If xnx.Name = "add" Then
                If xnx.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If xnx.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else : Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If xnx.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(xnx.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xnx.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(xnx.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones with the same three keys. It only overwrites values of entries that
    ''' already exist; a missing key is not added, so that setting is never stored.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim executingAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim exePath As String = executingAssembly.Location
        Dim dirExe As String = System.IO.Path.GetDirectoryName(exePath)

        Dim xmlFile As IO.FileInfo
        xmlFile = New IO.FileInfo(dirExe & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(xmlFile.FullName)
        Dim xnx As XmlNode
        For Each xnx In xmlDoc("configuration")("Usuario")
            If xnx.Name = "add" Then
                If xnx.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        xnx.Attributes.GetNamedItem("value").Value = "1"
                    Else : xnx.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xnx.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives a known colour name, or eight ARGB hex digits for any other
                    ' colour, so the next load passes that same text to ColorDesdeNombre.
                    xnx.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If xnx.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    xnx.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saves the whole document again, keeping the entries that belong to other forms as they
        ' were.
        xmlDoc.Save(xmlFile.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Attached to the form's KeyPress in Texto, not through Handles. A key code of 27 is
        ' Escape, which closes the form and so also runs _Closing.
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 27 Then
            Me.Close()
        End If

    End Sub

    Private Sub Limpiar()
        ' Clears condicion so a filter from an earlier run cannot reach a new report, then clears
        ' every range code and its description label.
        condicion = ""
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""
        Me.TextBox3.Text = ""
        Me.TextBox4.Text = ""
        Me.TextBox5.Text = ""
        Me.TextBox6.Text = ""
        Me.Label2.Text = ""
        Me.Label4.Text = ""
        Me.Label6.Text = ""
        Me.Label8.Text = ""
        Me.Label11.Text = ""
        Me.Label13.Text = ""
        ' RadioButton1 is the monthly option, so after clearing the report again defaults to
        ' infLiquidacionMensual.
        Me.RadioButton1.Checked = True
        ' Default range is the current month, from day 1 to DaysInMonth, so a leap-year February
        ' ends on 29. The dates are built from their parts, so any culture gives the same days.
        Me.Fecha1.FechaDate = New Date(Now.Year, Now.Month, 1)
        Me.Fecha2.FechaDate = New Date(Now.Year, Now.Month, DateTime.DaysInMonth(Now.Year, Now.Month))
    End Sub


    Private Sub Texto()
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        RadioButton1.Text = "Mensual"
        RadioButton2.Text = "Por Salida del Empleado"
        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Tool.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' AddHandler runs each time Texto is called. Texto is only called from _Load, so Salir is
        ' attached once.
        AddHandler KeyPress, AddressOf Me.Salir

    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order matters: Limpiar sets the default dates, Texto sets the captions and the
        ' Escape handler, and Configuraciones runs last so that the saved window state and colours
        ' override the designer values.
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Configuraciones()

    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            Call ArmarCondicion()
            Call infLiquidacion()
        End If
    End Sub

    ''' <summary>
    ''' A right click asks for the report type. Entering "2" sets tipo to 1. Any other answer,
    ''' including an empty one from Cancel, sets tipo to 0.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim valor As String
            valor = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados")
            If valor = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        ' Enter moves focus along the same path as the down arrow: Fecha1, Fecha2, TextBox1,
        ' TextBox2, TextBox5, TextBox6, TextBox3, TextBox4, and then cmdGenerar.
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If

        ' A character code of 42 is '*', which shows the date control's own message.
        If KeyAscii = 42 Then
            Call Mensaje(Fecha1.Mensaje)
        End If

    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            TextBox1.Focus()
        End If

        If KeyAscii = 42 Then
            Call Mensaje(Fecha2.Mensaje)
        End If

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Any character not in StringCadena is rejected through e.Handled. Enter and '*' are
        ' handled only in the Else branch, so they work only if StringCadena contains them.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                ' After Buscar_Tabla returns, a Campo_clave_tablas that is not zero means a row
                ' was chosen. The key goes into Tag, the visible number into Text and the
                ' description into Label2.
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", _
           "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    Me.TextBox1.Tag = Campo_clave_tablas
                    Me.TextBox1.Text = Campo_numero_tablas
                    Me.Label2.Text = Campo_descripcion_tablas
                End If
                ' Setting KeyAscii to 0 marks the '*' as handled, so it is not typed into the box
                ' after the lookup.
                KeyAscii = 0
            End If

        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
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
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", _
           "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    Me.TextBox2.Tag = Campo_clave_tablas
                    Me.TextBox2.Text = Campo_numero_tablas
                    Me.Label4.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If

        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If
            If KeyAscii = 42 Then
                ' Same pattern as the department boxes, but the lookup searches the division table
                ' and the result goes to Label11.
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", _
           "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    Me.TextBox5.Tag = Campo_clave_tablas
                    Me.TextBox5.Text = Campo_numero_tablas
                    Me.Label11.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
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
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", _
           "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    Me.TextBox6.Tag = Campo_clave_tablas
                    Me.TextBox6.Text = Campo_numero_tablas
                    Me.Label13.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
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
                ' The employee lookup searches on APELLIDO. The label is then filled by a separate
                ' query that joins the trimmed surname and name for the chosen CODEMPLEADO.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", _
           "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    Me.TextBox3.Tag = Campo_clave_tablas
                    Me.TextBox3.Text = Campo_numero_tablas
                    ' Val turns the key returned by the lookup into a number for the CODEMPLEADO
                    ' match.
                    Me.Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If

        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdGenerar.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", _
          "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    Me.TextBox4.Tag = Campo_clave_tablas
                    Me.TextBox4.Text = Campo_numero_tablas
                    Me.Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The arrow keys move focus through the fields in a ring: Up from Fecha1 goes to TextBox4, and
    ''' Down from TextBox4 goes back to Fecha1. Setting e.Handled stops the date control from also
    ''' acting on the arrow.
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
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                ' This closes the ring back to the first date, so Down never lands on the buttons.
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated

        ' Whatever message Fecha1 holds after validation is passed to Mensaje when focus leaves
        ' the date.
        Call Mensaje(Fecha1.Mensaje)

    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Call Mensaje(Fecha2.Mensaje)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' descripcion_rango receives the code box and its label together with the number column,
        ' table and description column, and its return value is shown through Mensaje.
        Call Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' The description column is given as an SQL expression that joins the surname and the name
        ' with a space.
        Call Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Returns False at the first failed rule and moves focus to the field at fault. Both dates
    ''' must be filled, in the same month and year, and not reversed.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If
        If Fecha1.FechaCadena <> "" Then
            ' If the dates fall in different months or years, Fecha2 is cleared and focused. For
            ' example, 2/15 to 3/1 is rejected here, before the order check below.
            If Not (Fecha1.FechaDate.Month = Fecha2.FechaDate.Month) Or Not (Fecha1.FechaDate.Year = Fecha2.FechaDate.Year) Then
                Call Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If

        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Call Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If


        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' The codes are compared as text, not as numbers. With "9" as from and "10" as to,
            ' "10" sorts before "9", so the pair is rejected. This matches the quoted string
            ' comparison that ArmarCondicion writes into the SQL.
            If TextBox2.Text < TextBox1.Text Then
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False

            End If
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False

            End If
        End If


        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            If TextBox4.Text < TextBox3.Text Then
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False

            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Starts from an empty string and adds a clause for each bound that was entered: both bounds
    ''' give a closed range, only one gives a single comparison, and none adds nothing. When every
    ''' box is empty, condicion stays empty.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' Each fragment begins with AND, so condicion is text to append after other
            ' conditions. Replace doubles any single quote so each value stays inside one SQL
            ' string literal.
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(Me.TextBox1.Text, "'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & Replace(Me.TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            ' For example, TextBox1 "3" with TextBox2 empty adds AND D.NUMDEPARTAMENTO >= '3'.
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(Me.TextBox1.Text, "'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Replace(Me.TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            ' The division bounds use the DI alias and the employee bounds use the E alias. The
            ' query that receives condicion must define D, DI and E.
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(Me.TextBox5.Text, "'", "''") & "' AND DI.NUMDIVISION <= '" & Replace(Me.TextBox6.Text, "'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(Me.TextBox5.Text, "'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & Replace(Me.TextBox6.Text, "'", "''") & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(Me.TextBox3.Text, "'", "''") & "' AND E.NUMEMPLEADO <= '" & Replace(Me.TextBox4.Text, "'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(Me.TextBox3.Text, "'", "''") & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & Replace(Me.TextBox4.Text, "'", "''") & "' "
        End If


    End Sub
    Private Sub DecimalMoneda()
        ' If the DECIMALES value for currency MONEDA1 is 0, amounts use 0 decimals. Any other
        ' value uses CANDECIMALESIMPORTE, not the stored number itself.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' Builds the report for on-screen viewing. The monthly option uses infLiquidacionMensual, the
    ''' other option uses infLiquidacionTotal, and both receive the same arguments.
    ''' </summary>
    Private Sub infLiquidacion()
        Ver = New VerInformes
        reporte = New Reportes.ImprimirReciboAsociacion
        ' Must run before the data is requested, because canDecimales is an argument of both
        ' builders.
        DecimalMoneda()

        If Me.RadioButton1.Checked = True Then
            reporte.SetDataSource(informe.infLiquidacionMensual(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, CStr(DIASLABORALES), CStr(HORASLABORALES), AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, AGUINALDO, VACACIONES, CByte(tipo), IPS, Me.canDecimales, condicion))
        Else
            reporte.SetDataSource(informe.infLiquidacionTotal(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, CStr(DIASLABORALES), CStr(HORASLABORALES), AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, AGUINALDO, VACACIONES, CByte(tipo), IPS, Me.canDecimales, condicion))
        End If

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ' Show does not block, so the viewer stays open on its own after this form is closed.
        Ver.Show()

    End Sub
    ''' <summary>
    ''' Same validation and filter steps as cmdGenerar_Click, but the report goes straight to the
    ''' printer with no preview.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Validaciones() Then
            Call ArmarCondicion()
            Call impresiondirecta()
        End If
    End Sub
    Private Sub impresiondirecta()

        Dim directorio As String
        Dim nomreporte As String
        Dim rutaRPT As String
        Dim Sistema As New Funcion.Sistema
        directorio = Sistema.AppPath(False)
        Try
            ' If the application folder ends in "bin", the last four characters (the backslash and
            ' bin) are removed. For example, C:\App\bin becomes C:\App, so the .rpt file is looked
            ' for in the parent folder.
            Dim p As String = directorio.Substring(directorio.Length - 3, 3)
            If p = "bin" Then
                directorio = directorio.Substring(0, directorio.Length - 4)
            End If
        Finally
        End Try
        nomreporte = "ImprimirReciboAsociacion"

        rutaRPT = directorio
        rutaRPT = rutaRPT & "\" & nomreporte & ".rpt"
        Dim documento As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        ' The report file is loaded from disk by name, unlike infLiquidacion, which uses the
        ' report class.
        documento.Load(rutaRPT)
        directorio = directorio & "\" & "DsBalance.xsd"
        ' As in infLiquidacion, this runs before the data source is built so the current currency
        ' decides canDecimales.
        DecimalMoneda()
        If Me.RadioButton1.Checked = True Then
            documento.SetDataSource(informe.infLiquidacionMensual(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, CStr(DIASLABORALES), CStr(HORASLABORALES), AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, AGUINALDO, VACACIONES, CByte(tipo), IPS, Me.canDecimales, condicion))
        Else
            documento.SetDataSource(informe.infLiquidacionTotal(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, CStr(DIASLABORALES), CStr(HORASLABORALES), AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, AGUINALDO, VACACIONES, CByte(tipo), IPS, Me.canDecimales, condicion))

        End If
        ' Prints one copy, not collated. A start and end page of 0 print every page.
        documento.PrintToPrinter(1, False, 0, 0)
        ' Close and Dispose free the loaded report once printing is done, since this document is
        ' never shown in a viewer.
        documento.Close()
        documento.Dispose()

    End Sub

End Class
