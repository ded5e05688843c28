' Lets the user choose a date span inside one calendar month and optional from/to codes for
' department, division and employee. It turns those codes into an SQL filter and shows the
' commission-advance receipt report in a maximized viewer. On Load the fields are reset to the
' current month, captions are set, and window state and gradient colours are restored from
' ElriVo.xml; Closing writes them back. Enter and the arrow keys move focus along a fixed chain,
' and * opens a lookup or shows help. Generar runs Validaciones, then ArmarCondicion, then
' infLiquidacionAnticipo, which read the shared condicion, canDecimales and tipo fields.
Imports Reportes

''' <summary>
''' Dialog that collects a date range inside one month plus optional department, division and
''' employee ranges, then opens the commission-advance receipt report. Window state and gradient
''' colours are stored per form name in ElriVo.xml.
''' </summary>
Public Class RangoImpresionAnticipo
	Inherits System.Windows.Forms.Form
#Region " Código generado por el Diseñador de Windows Forms "

	Public Sub New()
		MyBase.New()

		'El Diseñador de Windows Forms requiere esta llamada.
		InitializeComponent()

		'Agregar cualquier inicialización después de la llamada a InitializeComponent()

	End Sub

#End Region

    ''' <summary>
    ''' Filter text built by ArmarCondicion and passed unchanged to InfReciboComision. Limpiar
    ''' empties it. When it is not empty it always begins with "AND ", because every fragment starts
    ''' that way.
    ''' </summary>
    Dim condicion As String

	Dim Color1 As String
	Dim Color2 As String

	Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
		'Cada vez que se elige un nuevo Color se llama al formulario para su repintado
		Me.Refresh()
		' Color1 and Color2 are only assigned here. _Closing writes the pickers' colours back to the
		' settings file by Name, and Configuraciones restores them with LeerColor.
		Color1 = TopLeftColor.Color.Name.ToString
		Color2 = BottomRightColor.Color.Name.ToString
	End Sub

	Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
		'Definimos un rectangulo, con el tamaño del formulario, para dibujar dentro
		Dim b As Brush = Nothing
		' The brush constructor throws when the client rectangle has zero width or height, for
		' example while the form is minimized. The empty Catch then leaves the background
		' unpainted for that pass, and Finally still disposes any brush that was created.
		Try
			' The ForwardDiagonal gradient runs from TopLeftColor in the top-left corner to
			' BottomRightColor in the bottom-right, across the whole client area.
			b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
			e.Graphics.FillRectangle(b, Me.ClientRectangle)
		Catch
		Finally
			If b IsNot Nothing Then b.Dispose()
		End Try
	End Sub

	Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		' The gradient is computed from ClientRectangle, so a full repaint on every resize keeps
		' it stretched to the new size rather than repainting only the newly exposed strip.
		Me.Refresh()
	End Sub

	''' <summary>
	''' Reads ElriVo.xml from the folder of the executing assembly. It expects
	''' configuration/Usuario with add elements carrying key and value attributes. If the file or
	''' either element is missing, this throws and the rest of the Load handler does not run.
	''' </summary>
	Private Sub Configuraciones()
		Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
		Dim camino As String = ensamblado.Location
		' The file is looked up next to the running assembly, not in the working directory, so
		' ElriVo.xml has to travel with the executable.
		Dim info As New System.IO.FileInfo(System.IO.Path.GetDirectoryName(camino) + "\" + "ElriVo.xml")
		Dim xmlDoc As New System.Xml.XmlDocument
		' With the resolver cleared, Load does not fetch any external DTD or entity that the file
		' refers to.
		xmlDoc.XmlResolver = Nothing
		xmlDoc.Load(info.FullName)
		' Every add child of Usuario is tested against three keys built from the form's Name: for
		' a Name X, they are X, XColor1 and XColor2. A child that lacks a key or value attribute
		' makes GetNamedItem return Nothing, and the .Value access then throws.
		For Each nodo As System.Xml.XmlNode In xmlDoc("configuration")("Usuario")
			If nodo.Name = "add" Then
				If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
					' Only the value "1" maximizes. Any other value, including "0", gives a normal
					' window.
					If nodo.Attributes.GetNamedItem("value").Value = "1" Then
						Me.WindowState = FormWindowState.Maximized
					Else
						Me.WindowState = FormWindowState.Normal
					End If
				End If
				If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
					TopLeftColor.Color = LeerColor(nodo.Attributes.GetNamedItem("value").Value.ToString)
				End If
				If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
					BottomRightColor.Color = LeerColor(nodo.Attributes.GetNamedItem("value").Value.ToString)
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Known colours come back by name. A custom colour is stored as its hex ARGB Name, so it is
	''' read back from that hex value.
	''' </summary>
	Private Function LeerColor(ByVal valor As String) As System.Drawing.Color
		' FromName returns a colour even for a name it does not recognise, with IsKnownColor
		' False, and that is the cue to try the hex form.
		Dim c As System.Drawing.Color = System.Drawing.Color.FromName(valor)
		Dim argb As Integer
		' HexNumber parsing reads the eight-digit Name of a custom colour, e.g. "ff336699", as a
		' signed Integer (negative, since the top byte is above 7F). FromArgb then rebuilds alpha
		' FF, red 33, green 66, blue 99. If parsing fails, the colour from FromName is returned as
		' is.
		If Not c.IsKnownColor AndAlso Integer.TryParse(valor, System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, argb) Then
			c = System.Drawing.Color.FromArgb(argb)
		End If
		Return c
	End Function

	''' <summary>
	''' Only keys that already exist in the file are rewritten; a key absent for this form is
	''' neither stored nor added. The file is reloaded here rather than kept from Load, and a
	''' missing file or element throws during Closing as it does during Load.
	''' </summary>
	Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
		Dim camino As String = ensamblado.Location
		Dim info As New System.IO.FileInfo(System.IO.Path.GetDirectoryName(camino) + "\" + "ElriVo.xml")
		Dim xmlDoc As New System.Xml.XmlDocument
		xmlDoc.XmlResolver = Nothing
		xmlDoc.Load(info.FullName)
		For Each nodo As System.Xml.XmlNode In xmlDoc("configuration")("Usuario")
			If nodo.Name = "add" Then
				If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
					If Me.WindowState = FormWindowState.Maximized Then
						' "1" is stored for maximized and "0" for both normal and minimized, which
						' matches what Configuraciones reads back.
						nodo.Attributes.GetNamedItem("value").Value = "1"
					Else
						nodo.Attributes.GetNamedItem("value").Value = "0"
					End If
				End If
				If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
					' Color.Name gives a known colour's name or, for a custom colour, its hex ARGB
					' text: exactly the two forms LeerColor accepts.
					nodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
				End If
				If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
					nodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
				End If
			End If
		Next
		' Save overwrites the whole file with the edited document, keeping every other form's
		' entries as loaded.
		xmlDoc.Save(info.FullName)
	End Sub

	''' <summary>
	''' Attached to the form's KeyPress by Texto rather than through Handles. Code 27 is Esc, which
	''' closes the form and so runs _Closing.
	''' </summary>
	Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
		Select Case KeyAscii
			Case 27
				Me.Close()
		End Select
	End Sub

	Private Sub Limpiar()
		' Clearing condicion here leaves no stale filter after a reset; ArmarCondicion rebuilds it
		' before each report in any case.
		condicion = ""
		Me.Fecha1.ResetText()
		Me.Fecha2.ResetText()
		Me.TextBox1.Text = ""
		Me.TextBox2.Text = ""
		Me.TextBox3.Text = ""
		Me.TextBox4.Text = ""
		Me.TextBox5.Text = ""
		Me.TextBox6.Text = ""
		' These labels hold descriptions filled by the * lookup and by the Validated handlers, so
		' they are emptied together with their code boxes.
		Me.Label2.Text = ""
		Me.Label4.Text = ""
		Me.Label6.Text = ""
		Me.Label8.Text = ""
		Me.Label11.Text = ""
		Me.Label13.Text = ""
        ' CDate parses these day/month/year strings with the current culture, so they assume
        ' day-first order. For a 30-day month such as April, Fecha1 becomes day 1 and Fecha2 day
        ' 30 of that month, which already satisfies the same-month rule in Validaciones.
        Me.Fecha1.Text = CDate("01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        Me.Fecha2.Text = CDate(Date.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
	End Sub

	Private Sub Texto()
		Me.Label1.Text = "Desde Departamento"
		Me.Label3.Text = "Hasta Departamento"
		Me.Label5.Text = "Desde Empleado"
		Me.Label7.Text = "Hasta Empleado"
		Me.Label14.Text = "Desde Fecha"
		Me.Label9.Text = "Hasta Fecha"

		Me.Label10.Text = "Desde División"
		Me.Label12.Text = "Hasta División"

		' The ampersand makes Alt+G and Alt+L the access keys for the two buttons.
		Me.cmdGenerar.Text = "&Generar"
		Me.cmdLimpiar.Text = "&Limpiar"

		Me.Tool.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
		Me.Tool.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
		' Texto runs once from _Load, so Salir is attached a single time; calling Texto again
		' would attach it a second time.
		AddHandler Me.KeyPress, AddressOf Me.Salir
	End Sub

    Private Sub _Load(ByVal Sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        ' Configuraciones runs last, so if it throws, the fields and captions have already been
        ' set by the earlier calls.
        Call Configuraciones()
    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        'Procedimiento en donde ejecuto Todo 
        If Validaciones() Then
            ' ArmarCondicion has to run after Validaciones passes and before the report call,
            ' because infLiquidacionAnticipo reads condicion as it stands at that moment.
            Call ArmarCondicion()
            Call infLiquidacionAnticipo() 'Se llama al Procedimiento 
        End If

    End Sub

    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown

        Dim respuesta As String
        ' The right button does not raise Click, so no report starts here; this prompt is the only
        ' place tipo changes. Answer "2" sets tipo to 1, and any other answer, including the empty
        ' string from Cancel, sets it to 0. The choice stays in effect for later runs.
        If e.Button = MouseButtons.Right Then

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
        'Procedimiento en donde se Limpia Todo 
        Call Limpiar()
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        'Funcion para activar los mensajes de comentario
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Select Case KeyAscii
            Case 13
                Me.Fecha2.Focus()
            Case 42
                Call Mensaje(Me.Fecha1.Mensaje)
        End Select
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        'Funcion para activar los mensajes de comentario
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Select Case KeyAscii
            Case 13
                Me.TextBox1.Focus()
            Case 42
                Call Mensaje(Me.Fecha2.Mensaje)
        End Select
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Any character not found in StringCadena is swallowed by setting KeyAscii to 0, which
        ' leads to e.Handled below. Enter and * are acted on only when StringCadena contains them.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13
                    Me.TextBox2.Focus()
                Case 42
                    ' Buscar_Tabla reports its pick through Campo_clave_tablas,
                    ' Campo_numero_tablas and Campo_descripcion_tablas. A key of 0 is treated as
                    ' no selection and leaves the box unchanged; otherwise the key goes to Tag and
                    ' the visible number to Text.
                    Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        Me.TextBox1.Tag = Campo_clave_tablas
                        Me.TextBox1.Text = Campo_numero_tablas
                        Me.Label2.Text = Campo_descripcion_tablas
                    End If
                    ' The * itself is swallowed so it never lands in the code box.
                    KeyAscii = 0
            End Select
        End If
        ' Setting Handled stops the control from inserting the character.
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13
                    ' The Enter order is Fecha1, Fecha2, department from/to, division from/to
                    ' (TextBox5, TextBox6), employee from/to (TextBox3, TextBox4), then Generar.
                    Me.TextBox5.Focus()
                Case 42
                    Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        Me.TextBox2.Tag = Campo_clave_tablas
                        Me.TextBox2.Text = Campo_numero_tablas
                        Me.Label4.Text = Campo_descripcion_tablas
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13
                    Me.TextBox6.Focus()
                Case 42
                    ' Same lookup pattern as the department boxes, but on the division table, with
                    ' the description shown in Label11.
                    Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        Me.TextBox5.Tag = Campo_clave_tablas
                        Me.TextBox5.Text = Campo_numero_tablas
                        Me.Label11.Text = Campo_descripcion_tablas
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13
                    Me.TextBox3.Focus()
                Case 42
                    Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        Me.TextBox6.Tag = Campo_clave_tablas
                        Me.TextBox6.Text = Campo_numero_tablas
                        Me.Label13.Text = Campo_descripcion_tablas
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13
                    Me.TextBox4.Focus()
                Case 42
                    Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        Me.TextBox3.Tag = Campo_clave_tablas
                        Me.TextBox3.Text = Campo_numero_tablas
                        ' The label is rebuilt from the employee row as trimmed surname plus name,
                        ' looked up by the chosen key, instead of using Campo_descripcion_tablas.
                        Me.Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case 13
                    Me.cmdGenerar.Focus()
                Case 42
                    Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        Me.TextBox4.Tag = Campo_clave_tablas
                        Me.TextBox4.Text = Campo_numero_tablas
                        ' Same surname-plus-name lookup as TextBox3, for the upper bound.
                        Me.Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                    End If
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'Funcion para poder desplazarme en los Text de la pantalla
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        'Funcion para poder desplazarme en los Text de la pantalla
        Select Case e.KeyCode
            Case Keys.Up
                ' Up on the first field keeps focus where it is instead of wrapping around.
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        'Funcion para poder desplazarme en los Text de la pantalla
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        'Funcion para poder desplazarme en los Text de la pantalla
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        'Funcion para poder desplazarme en los Text de la pantalla
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        'Funcion para poder desplazarme en los Text de la pantalla
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        'Funcion para poder desplazarme en los Text de la pantalla
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        'Funcion para poder desplazarme en los Text de la pantalla
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        'Funcion para poder desplazarme en los Text de la pantalla
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                ' Down on the last employee box wraps to Fecha1, which closes the arrow-key cycle.
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Leaving a date field shows that control's own Mensaje text.
        Call Mensaje(Me.Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Call Mensaje(Me.Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' descripcion_rango receives the code box, its label, the code column, the table and the
    ''' description column, and its returned text is shown through Mensaje. The employee boxes pass
    ''' the concatenated APELLIDO and NOMBRE expression as the description column.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        'Funcion para activar los mensajes de comentario
        Call Mensaje(funcion.descripcion_rango(Me.TextBox1, Me.Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(EmpCodigo)))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        'Funcion para activar los mensajes de comentario
        Call Mensaje(funcion.descripcion_rango(Me.TextBox2, Me.Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(EmpCodigo)))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        'Funcion para activar los mensajes de comentario
        Call Mensaje(funcion.descripcion_rango(Me.TextBox5, Me.Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(EmpCodigo)))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        'Funcion para activar los mensajes de comentario
        Call Mensaje(funcion.descripcion_rango(Me.TextBox6, Me.Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(EmpCodigo)))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        'Funcion para activar los mensajes de comentario
        Call Mensaje(funcion.descripcion_rango(Me.TextBox3, Me.Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo)))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        'Funcion para activar los mensajes de comentario
        Call Mensaje(funcion.descripcion_rango(Me.TextBox4, Me.Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo)))
    End Sub

    ''' <summary>
    ''' Checks stop at the first failure: each one shows a message, moves focus to the offending
    ''' field and returns False.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Me.Fecha1.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha")
            Call Me.Fecha1.Focus()
            Return (False)
        End If
        If Me.Fecha2.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha")
            Call Me.Fecha2.Focus()
            Return (False)
        End If
        If Me.Fecha1.FechaCadena <> "" Then
            ' Both dates must share month and year. For example, day 28 of one month to day 3 of
            ' the next fails here, which clears Fecha2 and refocuses it.
            If Me.Fecha1.FechaDate.Month <> Me.Fecha2.FechaDate.Month Or Me.Fecha1.FechaDate.Year <> Me.Fecha2.FechaDate.Year Then
                Call Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Me.Fecha2.ResetText()
                Call Me.Fecha2.Focus()
                Return (False)
            End If
        End If
        ' With the same month already guaranteed, this catches only a Hasta day earlier than the
        ' Desde day.
        If Me.Fecha2.FechaDate < Me.Fecha1.FechaDate Then
            Call Mensaje("La fecha debe ser mayor")
            Call Me.Fecha2.Focus()
            Return (False)
        End If

		' A range is checked only when both bounds are filled. The comparison is on the text, so
		' "10" counts as lower than "9", and a range from 9 to 10 is rejected here.
		If Me.TextBox1.Text.Length <> 0 And Me.TextBox2.Text.Length <> 0 Then
			If Me.TextBox2.Text < Me.TextBox1.Text Then
				Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
				Me.TextBox2.Focus()
				Return (False)
			End If
		End If
		If Me.TextBox5.Text.Length <> 0 And Me.TextBox6.Text.Length <> 0 Then
			If Me.TextBox6.Text < Me.TextBox5.Text Then
				Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
				Me.TextBox6.Focus()
				Return (False)
			End If
		End If
		If Me.TextBox3.Text.Length <> 0 And Me.TextBox4.Text.Length <> 0 Then
			If Me.TextBox4.Text < Me.TextBox3.Text Then
				Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
				Me.TextBox4.Focus()
				Return (False)
			End If
		End If
		Return (True)
	End Function

	''' <summary>
	''' For each pair, two bounds give a &gt;= and a &lt;= clause, one bound gives a single clause,
	''' and no bounds add nothing. Single quotes are doubled so a typed ' stays inside the SQL
	''' literal. For example, department from "05" with an empty to gives "AND D.NUMDEPARTAMENTO
	''' &gt;= '05'".
	''' </summary>
	Private Sub ArmarCondicion()
		condicion = ""

		If Me.TextBox1.Text.Length <> 0 And Me.TextBox2.Text.Length <> 0 Then
			condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(Me.TextBox1.Text, "'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & Replace(Me.TextBox2.Text, "'", "''") & "' "
		End If
		If Me.TextBox1.Text.Length <> 0 And Me.TextBox2.Text.Length = 0 Then
			condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(Me.TextBox1.Text, "'", "''") & "'"
		End If
		If Me.TextBox1.Text.Length = 0 And Me.TextBox2.Text.Length <> 0 Then
			condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Replace(Me.TextBox2.Text, "'", "''") & "' "
		End If
		If Me.TextBox5.Text.Length <> 0 And Me.TextBox6.Text.Length <> 0 Then
			condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(Me.TextBox5.Text, "'", "''") & "' AND DI.NUMDIVISION <= '" & Replace(Me.TextBox6.Text, "'", "''") & "' "
		End If
		If Me.TextBox5.Text.Length <> 0 And Me.TextBox6.Text.Length = 0 Then
			condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(Me.TextBox5.Text, "'", "''") & "'"
		End If
		If Me.TextBox5.Text.Length = 0 And Me.TextBox6.Text.Length <> 0 Then
			condicion = condicion & "AND DI.NUMDIVISION <= '" & Replace(Me.TextBox6.Text, "'", "''") & "' "
		End If
		' Employee bounds compare NUMEMPLEADO as quoted text, like the department and division
		' pairs.
		If Me.TextBox3.Text.Length <> 0 And Me.TextBox4.Text.Length <> 0 Then
			condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(Me.TextBox3.Text, "'", "''") & "' AND E.NUMEMPLEADO <= '" & Replace(Me.TextBox4.Text, "'", "''") & "' "
		End If
		If Me.TextBox3.Text.Length <> 0 And Me.TextBox4.Text.Length = 0 Then
			condicion = condicion & "AND E.NUMEMPLEADO >= '" & Replace(Me.TextBox3.Text, "'", "''") & "'"
		End If
		If Me.TextBox3.Text.Length = 0 And Me.TextBox4.Text.Length <> 0 Then
			condicion = condicion & "AND E.NUMEMPLEADO <= '" & Replace(Me.TextBox4.Text, "'", "''") & "' "
		End If
	End Sub


	''' <summary>
	''' Decimal places passed to the report; DecimalMoneda sets it just before each run.
	''' </summary>
	Dim canDecimales As Integer
	Private Sub DecimalMoneda()
		' When the DECIMALES value of the MONEDA1 currency row is 0, amounts get no decimals. Any
		' other value selects CANDECIMALESIMPORTE, so here the column acts as an on/off flag
		' rather than a count.
		If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
			canDecimales = 0
		Else
			canDecimales = CANDECIMALESIMPORTE
		End If
	End Sub

    Private Sub infLiquidacionAnticipo()
        ' A new viewer and a new report object are created on every run, so each Generar opens a
        ' separate window.
        Ver = New VerInformes
        reporte = New Reportes.InfImpresionComision
		' DecimalMoneda has to run before the data call, because canDecimales is read among its
		' arguments.
		Call DecimalMoneda()
		' InfReciboComision receives the ANTICIPOCOMISIONISTA constant, both dates as text, the
		' other named constants, the user code, tipo as a Byte, the decimals and condicion, and is
		' handed MDI.ProgressBar1. tipo is only ever 0 or 1 in this form, well within Byte range.
		reporte.SetDataSource(informe.InfReciboComision(ANTICIPOCOMISIONISTA, "", Fecha1.FechaCadena, Fecha2.FechaCadena, DIASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, AGUINALDO, MENSUAL, DESTAJO, JORNAL, IPS, CTACTE, SUELDO, UsuCodigo, CByte(tipo), canDecimales, condicion, MDI.ProgressBar1))
		Ver.MyCrystalReportViewer1.DisplayGroupTree = False
		Ver.MyCrystalReportViewer1.ReportSource = reporte
		Ver.WindowState = FormWindowState.Maximized
		Ver.Show()
	End Sub

	Dim porcentaje As Decimal
	Dim importe As Decimal
	''' <summary>
	''' Report variant passed to InfReciboComision. It starts at 0 and changes only through the
	''' right-click prompt on Generar.
	''' </summary>
	Dim tipo As Integer
End Class
