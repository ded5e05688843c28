' Builds and launches a birthday-list report from a date range and optional from/to codes for
' branch, department, division and employee, each typed or chosen through an asterisk lookup. On
' load the form wires events, resets the criteria to the current month, sets captions and then
' applies stored window state and gradient colours, which _Closing writes back to the same XML
' file. Generar runs Validaciones, then ArmarCondicion rebuilds the shared condicion string, and
' InfListadoEmpleado passes that string, the description labels and both date strings to
' informe.InfListadoCumple. The result opens in a new viewer window.
Imports System.IO
Imports MetroFramework
Imports System.Reflection
Imports System.Xml
Imports System.Drawing.Drawing2D

''' <summary>
''' Dialog that collects a birth-date range and optional branch, department, division and employee
''' ranges, then opens the birthday list report. Window state and the two gradient colours persist
''' in ElriVo.xml next to the assembly.
''' </summary>
Public Class RangoEmpleadoCumple

    ''' <summary>
    ''' SQL filter fragment. Limpiar empties it, ArmarCondicion rebuilds it from scratch on each
    ''' Generar, and only InfListadoEmpleado reads it.
    ''' </summary>
    Private condicion As String
    Private Color1 As String
    Private Color2 As String
    Private canDecimales As Integer
    Private porcentaje As Decimal
    Private importe As Decimal
    ''' <summary>
    ''' Never changed in this form, so the report always receives 0, narrowed to a Byte by CByte.
    ''' </summary>
    Private tipo As Integer = 0


    ''' <summary>
    ''' Color1 and Color2 are assigned only here. _Closing saves the pickers' current colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' OnPaintBackground reads the pickers' colours directly rather than these fields, so the
        ' repaint can run before the fields are updated.
        Me.Refresh()
        Me.Color1 = TopLeftColor.Color.Name.ToString
        Me.Color2 = BottomRightColor.Color.Name.ToString

    End Sub

    ''' <summary>
    ''' Replaces the default background fill with a forward-diagonal gradient across the whole
    ''' client area, from TopLeftColor in the top-left corner to BottomRightColor in the
    ''' bottom-right.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim relleno As Brush = Nothing
        Try
            ' LinearGradientBrush throws on a rectangle with zero width or height, as happens when
            ' the window is minimized; the empty Catch then leaves that paint undone instead of
            ' raising from the paint cycle.
            relleno = New LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(relleno, Me.ClientRectangle)
        Catch ex As Exception

        Finally
            ' Runs on both the normal and the failed path. If the constructor threw, relleno is
            ' still Nothing and nothing is disposed.
            If Not (relleno Is Nothing) Then relleno.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The gradient depends on the client size, so the whole form is repainted on every resize;
    ''' otherwise only newly exposed strips would be drawn, using a gradient sized for the new area.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Requires ElriVo.xml beside the executing assembly with a configuration/Usuario element. Keys
    ''' are matched against the form's Name, so a renamed form finds none of its settings and keeps
    ''' the designer's state and colours.
    ''' </summary>
    Private Sub Configuraciones()
        Dim Ensambl As [Assembly] = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Nombre As String = Ensambl.Location
        Dim Path As String = System.IO.Path.GetDirectoryName(Nombre)
        Dim archivoXml As New System.IO.FileInfo(Path + "\ElriVo.xml")
        Dim objXml As New XmlDocument

        objXml.Load(archivoXml.FullName)

        Dim objNodo As XmlNode
        ' The Name check keeps only add elements, so comments or other nodes under Usuario are
        ' passed over.
        For Each objNodo In objXml.Item("configuration").Item("Usuario")
            If objNodo.Name = "add" Then
                If objNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than "1" means Normal. If no node has this key, WindowState
                    ' stays as the designer set it.
                    If objNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If objNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The value is a colour name, such as "Ivory", or the hex ARGB name of a
                    ' custom colour.
                    Me.TopLeftColor.Color = ColorDesdeNombre(objNodo.Attributes.GetNamedItem("value").Value.ToString)

                End If


                If objNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(objNodo.Attributes.GetNamedItem("value").Value.ToString)

                End If


            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks the same add nodes as Configuraciones and overwrites only values that already exist. A
    ''' key with no node is not created, so that setting is simply not stored. The whole document is
    ''' then saved back to the file.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim Ensambl As [Assembly] = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Nombre As String = Ensambl.Location
        Dim Path As String = System.IO.Path.GetDirectoryName(Nombre)
        Dim archivoXml As New System.IO.FileInfo(Path + "\ElriVo.xml")
        Dim objXml As New XmlDocument

        objXml.Load(archivoXml.FullName)

        Dim objNodo As XmlNode
        For Each objNodo In objXml.Item("configuration").Item("Usuario")
            If objNodo.Name = "add" Then
                If objNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        objNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        objNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If objNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name is the same text that Configuraciones passes to ColorDesdeNombre
                    ' on the next load, so each colour round-trips through this file.
                    objNodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If

                If objNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    objNodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If

            End If
        Next
        objXml.Save(archivoXml.FullName)

    End Sub

    ''' <summary>
    ''' Attached in Texto with AddHandler rather than Handles. Escape is compared by character code
    ''' against Keys.Escape, whose value is 27.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim intKey As Short = Asc(e.KeyChar)
        If intKey = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Clears the filter, every code box and every description label, then sets the date range to
    ''' the whole current month. The Tag values set by the lookups are left as they are.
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
        ' The date is built from its year, month and day parts and written through FechaDate, which
        ' shows it day first as the box reads it, so it is the first of the month under any culture.
        Fecha1.FechaDate = New Date(Now.Year, Now.Month, 1)
        ' DaysInMonth supplies the last day, so Fecha2 gets day 30 in a 30-day month and day 29 in
        ' a leap-year February.
        Fecha2.FechaDate = New Date(Now.Year, Now.Month, DateTime.DaysInMonth(Now.Year, Now.Month))
    End Sub

    ''' <summary>
    ''' Sets captions, button texts and tooltips. The AddHandler at the end attaches Salir once per
    ''' call, so a second call would make Escape run Close twice.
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

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Order matters: Limpiar runs before Configuraciones so the dates are set, and
        ' Configuraciones runs last so stored window state and colours replace the designer
        ' defaults.
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()

    End Sub

    ''' <summary>
    ''' ArmarCondicion must run after a successful Validaciones and before InfListadoEmpleado,
    ''' because the report reads condicion as it stands at that moment.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            Call ArmarCondicion()
            Call InfListadoEmpleado()
        End If

    End Sub


    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click

        Call Limpiar()

    End Sub

    ''' <summary>
    ''' Enter moves to the next field, and an asterisk (character code 42) shows the date box's own
    ''' Mensaje text. Date boxes have no character filter.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim intkey As Short = Asc(e.KeyChar)
        If intkey = System.Windows.Forms.Keys.Enter Then Fecha2.Focus()
        If intkey = 42 Then Call Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim intkey As Short = Asc(e.KeyChar)
        If intkey = System.Windows.Forms.Keys.Enter Then TextBox10.Focus()
        If intkey = 42 Then Call Mensaje(Fecha2.Mensaje, Nothing)
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim intKey As Short = Asc(e.KeyChar)
        ' StringCadena is the whitelist: any character missing from it is swallowed by e.Handled.
        ' Enter and the asterisk are tested only in the Else branch, so they act only if
        ' StringCadena contains them.
        If InStr(StringCadena, Chr(intKey)) = 0 Then
            intKey = 0
        Else
            If intKey = System.Windows.Forms.Keys.Enter Then TextBox9.Focus()
            If intKey = 42 Then
                ' Opens the branch lookup. A nonzero Campo_clave_tablas means a row was picked;
                ' its key goes to Tag, its number to the box and its description to the label
                ' beside it.
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                ' The asterisk is swallowed whether or not the lookup returned a row, so it never
                ' appears in the code box.
                intKey = 0
            End If
        End If
        ' Setting Handled stops both rejected characters and the consumed asterisk from reaching
        ' the text box.
        If intKey = 0 Then e.Handled = True
    End Sub


    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim intKey As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(intKey)) = 0 Then
            intKey = 0
        Else
            If intKey = System.Windows.Forms.Keys.Enter Then TextBox1.Focus()
            If intKey = 42 Then
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox9.Tag = Campo_clave_tablas
                    TextBox9.Text = Campo_numero_tablas
                    Label21.Text = Campo_descripcion_tablas
                End If
                intKey = 0
            End If
        End If
        If intKey = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim intKey As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(intKey)) = 0 Then
            intKey = 0
        Else
            If intKey = System.Windows.Forms.Keys.Enter Then TextBox2.Focus()
            If intKey = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                intKey = 0
            End If
        End If
        If intKey = 0 Then e.Handled = True
    End Sub


    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim intKey As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(intKey)) = 0 Then
            intKey = 0
        Else
            If intKey = System.Windows.Forms.Keys.Enter Then TextBox5.Focus()
            If intKey = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                intKey = 0
            End If
        End If
        If intKey = 0 Then e.Handled = True
    End Sub


    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim intKey As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(intKey)) = 0 Then
            intKey = 0
        Else
            If intKey = System.Windows.Forms.Keys.Enter Then TextBox6.Focus()
            If intKey = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                intKey = 0
            End If
        End If
        If intKey = 0 Then e.Handled = True
    End Sub


    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim intKey As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(intKey)) = 0 Then
            intKey = 0
        Else
            If intKey = System.Windows.Forms.Keys.Enter Then TextBox3.Focus()
            If intKey = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                intKey = 0
            End If
        End If

        If intKey = 0 Then e.Handled = True
    End Sub


    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim intKey As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(intKey)) = 0 Then
            intKey = 0
        Else
            If intKey = System.Windows.Forms.Keys.Enter Then TextBox4.Focus()
            If intKey = 42 Then
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' The lookup lists apellido with nombre and DNI and IPS columns. The label is
                    ' filled by a separate query on the returned key, so it shows the trimmed
                    ' surname and first name together instead of Campo_descripcion_tablas.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                intKey = 0
            End If
        End If
        If intKey = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim intKey As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(intKey)) = 0 Then
            intKey = 0
        Else
            If intKey = System.Windows.Forms.Keys.Enter Then cmdMostrar.Focus()
            If intKey = 42 Then
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")

                If Not Campo_clave_tablas = 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                intKey = 0
            End If
        End If
        If intKey = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up and Down form one ring: Fecha1, Fecha2, TextBox10, TextBox9, TextBox1, TextBox2,
    ''' TextBox5, TextBox6, TextBox3, TextBox4 and back to Fecha1. The Enter chain follows the same
    ''' order but ends at cmdMostrar. Any new field must be linked in both neighbours' handlers.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Is = Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Is = Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' After the date box passes validation, its Mensaje text is shown through the shared Mensaje
    ''' routine.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Call Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Call Mensaje(Fecha2.Mensaje, Nothing)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Runs on leaving the box. It passes the box, its description label, the code column,
        ' table, description expression and company code to funcion.descripcion_rango, and
        ' whatever text that returns is shown with Mensaje.
        Call Mensaje(funcion.descripcion_rango(Me.TextBox1, Me.Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox2, Me.Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox5, Me.Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox6, Me.Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub


    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox3, Me.Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox4, Me.Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox9, Me.Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Call Mensaje(funcion.descripcion_rango(Me.TextBox10, Me.Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub


    ''' <summary>
    ''' Checks run in a fixed order, date first, then branch, department, division and employee. The
    ''' first failure shows a message, focuses the offending box and returns False. A range with one
    ''' side empty is not checked, because ArmarCondicion turns it into a one-sided bound.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Call Mensaje("La fecha debe ser mayor", Nothing)
            Fecha2.Focus()
            Return False
        Else
            ' TextBox10 is the starting branch code and TextBox9 the ending one, matching the >=
            ' and <= that ArmarCondicion writes for them.
            If (TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0) Then
                ' The operands are Strings, so this is a text comparison under the project's
                ' Option Compare setting, not a numeric one. The codes also enter the SQL as
                ' quoted literals.
                If (TextBox9.Text < TextBox10.Text) Then
                    Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox9.Focus()
                    Return False
                End If
            End If

            If (TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0) Then
                If (TextBox2.Text < TextBox1.Text) Then
                    Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox2.Focus()
                    Return False
                End If
            End If

            If (TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0) Then
                If (TextBox6.Text < TextBox5.Text) Then
                    Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox6.Focus()
                    Return False
                End If
            End If

            If (TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0) Then
                If (TextBox4.Text < TextBox3.Text) Then
                    Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox4.Focus()
                    Return False
                End If
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' Doubles each single quote so a value stays inside its SQL literal: O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SinComillas(ByVal texto As String) As String
        Return Replace(texto, "'", "''")
    End Function

    ''' <summary>
    ''' Each filled range adds a fragment that begins with AND, so condicion is either empty or a
    ''' chain of AND terms, for branch, department, division and employee in that order. With both
    ''' sides set the fragment has two bounds; with one side set it has a single &gt;= or &lt;=
    ''' bound. With all boxes empty condicion stays empty.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""

        If (TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0) Then
            ' For example, from 2 and to 5 gives "AND SS.NUMSUCURSAL >= '2' AND SS.NUMSUCURSAL <=
            ' '5' ".
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & SinComillas(TextBox10.Text) & "' AND SS.NUMSUCURSAL <= '" & SinComillas(TextBox9.Text) & "' "
        End If

        If (TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0) Then
            ' From 2 with no upper value gives "AND SS.NUMSUCURSAL >= '2'", which is open above.
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & SinComillas(TextBox10.Text) & "'"
        End If

        If (TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0) Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & SinComillas(TextBox9.Text) & "' "
        End If

        If (TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0) Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "
        End If

        If (TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0) Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "'"
        End If

        If (TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0) Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "
        End If

        If (TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0) Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "
        End If

        If (TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0) Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "'"
        End If

        If (TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0) Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "
        End If

        If (TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0) Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "
        End If

        If (TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0) Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "'"
        End If

        If (TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0) Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "
        End If

    End Sub

    ''' <summary>
    ''' Each call creates a new VerInformes and a new report, assigned to the shared Ver and reporte
    ''' variables, so every Generar opens another viewer window. Show is non-modal, so the dialog
    ''' stays usable.
    ''' </summary>
    Private Sub InfListadoEmpleado()
        Ver = New VerInformes
        reporte = New Reportes.InfListadoCumple
        ' Descriptions are passed in from/to pairs: branch Label22/Label21, department
        ' Label2/Label4, division Label11/Label13 and employee Label6/Label8. The dates go as
        ' FechaCadena strings, while Validaciones compared them through FechaDate.
        reporte.SetDataSource(informe.InfListadoCumple(Label22.Text, Label21.Text, Label2.Text, Label4.Text, Label11.Text, Label13.Text, Label6.Text, Label8.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, condicion, CByte(tipo)))
        ' The viewer opens maximized with its group tree pane hidden.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub


End Class
