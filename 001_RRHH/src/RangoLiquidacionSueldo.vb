' Collects a date range and optional department, division and employee ranges, then builds either
' salary receipts or a pre-settlement report for the employee group chosen by the form's Tag. On
' load the form sets the dates to the current month and loads the default currency with its
' decimals and its rate for the end date. It also restores the window state and gradient colours
' from ElriVo.xml, and writes them back on closing. A generate click runs Validaciones, then
' ArmarCondicion to build the filter held in condicion, then a report method that refreshes
' decimals and rate and passes everything to informe before showing the result in a maximised
' viewer. Key handlers move focus between the fields, and '*' opens lookups.
Imports SentInformesSueldos
Imports SentNacionalidad
Imports MireVia
Imports Reportes
Imports System.IO
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports BD
Imports funcion
Imports System.Runtime.InteropServices
Imports System.Reflection

Public Class RangoLiquidacionSueldo
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    Private objGeneracion As New MireVia.Generacion
    ''' <summary>
    ''' Filter fragment rebuilt by ArmarCondicion before each report and passed unchanged to the
    ''' informe methods; Limpiar empties it.
    ''' </summary>
    Private condicion As String
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda to 0 or CANDECIMALESIMPORTE and passed to every report as the number of
    ''' decimals.
    ''' </summary>
    Private canDecimales As Integer
    Private porcentaje As Decimal
    Private importe As Decimal
    ''' <summary>
    ''' 0 by default. A right-click on either report button sets it to 1 when the user types "2" and
    ''' to 0 for any other answer, and the value stays for later runs.
    ''' </summary>
    Private tipo As Integer
    ''' <summary>
    ''' 1 selects daily-wage and piecework receipts and the IN filter in infLiquidacion. 2 selects
    ''' monthly receipts, the NOT IN filter and the same-month rule in Validaciones. It is set once
    ''' in _Load from Tag.
    ''' </summary>
    Dim opcion As Integer = 0
    ''' <summary>
    ''' Currency code taken from the first row of the default-currency query; it stays 0 until
    ''' MonedaPredeterminada finds one.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Hold the two sale rates as strings. The Decimal read in MonedaCotizacion is converted to
    ''' text in the current culture's format on assignment.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    ''' <summary>
    ''' 1 when CheckBox1 is checked at report time, else 0; each report method recomputes it.
    ''' </summary>
    Dim descontar As Integer = 0
    ''' <summary>
    ''' Set only when the rate query throws, and the report methods stop before building data while
    ''' it is True. A missing rate row leaves it False.
    ''' </summary>
    Dim errorCotizacion As Boolean = False
#End Region
#Region "DEGRADE"

    ''' <summary>
    ''' Color1 and Color2 hold colour names, not ARGB values. _Closing writes the pickers' colours
    ''' back by name and Configuraciones reads them with ColorDesdeNombre.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh repaints the background so the gradient shows the new colours at once.
        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
        Dim barra As New ProgressBar
    End Sub

    ''' <summary>
    ''' Replaces the default background with a diagonal gradient over the whole client area, from
    ''' TopLeftColor at the top-left to BottomRightColor at the bottom-right. A minimised window has
    ''' an empty client rectangle, so the brush constructor throws and the empty Catch leaves the
    ''' background unpainted.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim linearBrush As System.Drawing.Brush
        Try
            linearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(linearBrush, Me.ClientRectangle)
        Catch
        Finally
            ' linearBrush stays Nothing if the constructor threw, hence the check before Dispose.
            If Not linearBrush Is Nothing Then linearBrush.Dispose()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The gradient is computed from ClientRectangle, so a full refresh redraws it across the new
    ''' size rather than only in newly exposed areas.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

#Region "Configuracion"

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly. The key equal to the form name
    ''' gives the window state ("1" means maximized). The keys Name &amp; "Color1" and Name &amp;
    ''' "Color2" give the gradient colours by name. Doc.Load throws if the file is missing.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As [Assembly]
        ensamblado = [Assembly].GetExecutingAssembly
        Dim Ruta As String
        Ruta = ensamblado.Location
        Dim Ruta1 As String
        Ruta1 = Path.GetDirectoryName(Ruta)
        Dim Archivo As New System.IO.FileInfo(Ruta1 & "\" & "ElriVo.xml")
        Dim Doc As New System.Xml.XmlDocument
        Doc.Load(Archivo.FullName)
        Dim Child As XmlNode
        ' Only "add" elements under configuration/Usuario are read, and each is tested against all
        ' three keys, so entry order in the file does not matter. If the configuration or Usuario
        ' element is absent, the loop throws.
        For Each Child In Doc("configuration")("Usuario")
            If Child.Name = "add" Then
                If Child.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than "1", including "0", gives a normal window.
                    If Child.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Child.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' A custom colour comes back from its hex ARGB name.
                    Me.TopLeftColor.Color = ColorDesdeNombre(Child.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Child.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(Child.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the window state and colour names back to ElriVo.xml. Only keys already present
    ''' under configuration/Usuario are updated; no new entries are added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As [Assembly]
        ensamblado = [Assembly].GetExecutingAssembly
        Dim Ruta As String
        Ruta = ensamblado.Location
        Dim Ruta1 As String
        Ruta1 = Path.GetDirectoryName(Ruta)
        Dim Archivo As New System.IO.FileInfo(Ruta1 & "\" & "ElriVo.xml")
        Dim Doc As New System.Xml.XmlDocument
        Doc.Load(Archivo.FullName)
        Dim Child As XmlNode
        For Each Child In Doc("configuration")("Usuario")
            If Child.Name = "add" Then
                If Child.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimised window is saved as "0", so it reopens normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        Child.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Child.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                ' Writes the same name format that Configuraciones reads back, so the colour
                ' survives a round trip.
                If Child.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    Child.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If Child.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Child.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If

        Next
        ' The whole document is saved on every close, even when no value changed.
        Doc.Save(Archivo.FullName)
    End Sub

#End Region

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Esc (27) closes the form, which also runs
    ''' _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If keyascii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets every range field and description label, then sets the dates to the first and last
    ''' day of the current month. The Tag values on the text boxes are not cleared here.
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
        ' The date string is built day first, as "01/month/year", and parsed by CDate under the
        ' current culture; ToShortDateString formats it back in that culture.
        Fecha1.Text = CDate("01" + "/" + Now.Month.ToString + "/" + Now.Year.ToString).ToShortDateString
        ' DaysInMonth gives the last day, for example 28 or 29 in February and 30 in a 30-day
        ' month, so Fecha2 closes the month that Fecha1 opens.
        Fecha2.Text = CDate(DateTime.DaysInMonth(Now.Year, Now.Month).ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString).ToShortDateString
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips, loads the default currency once the dates exist, and attaches
    ''' the Esc handler.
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
        Label15.Text = "Verifique que todos los empleados tengan:." & vbCrLf _
                       & "Salario Asignado y Horario de Trabajo" & vbCrLf _
                       & "De lo contrario no se podrán generar los RECIBOS correspondientes a dichos Empleados"
        Label15.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold)
        cmdGenerar.Text = "&Generar Recibos"
        cmdcierre.Text = "&Procesar Cierre"
        cmdLimpiar.Text = "&Limpiar"
        ' _Load calls Limpiar before Texto, so both dates are filled here and MonedaPredeterminada
        ' runs for each. The rate it loads is always for Fecha2's date.
        If Fecha1.FechaCadena <> "" Then
            Me.MonedaPredeterminada()
        End If
        If Fecha2.FechaCadena <> "" Then
            Me.MonedaPredeterminada()
        End If
        Me.Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Me.Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        ' Texto is called only from _Load, so Salir is attached once per form.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters. Limpiar fills the dates that Texto needs for the currency lookup, and
    ''' Configuraciones runs last so the saved window state and colours replace the defaults.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Configuraciones()
        ' Tag is compared loosely: a Tag of 1 or "1" gives opcion 1, and anything else, including
        ' no Tag, gives opcion 2.
        If Me.Tag = 1 Then
            Me.opcion = 1
            Me.Text = "Liquidacion de Sueldos Jornales y Destajo"
        Else
            Me.opcion = 2
            Me.Text = "Liquidacion de Sueldos Mensuales"
        End If
    End Sub

    ''' <summary>
    ''' A failed validation leaves condicion from the previous run in place, but ArmarCondicion
    ''' rebuilds it before any report runs.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() = True Then
            Call ArmarCondicion()
            If Me.opcion = 1 Then
                infLiquidacionJornal()
            Else
                Me.infLiquidacionMensual()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the right button is handled, and it sets tipo without generating anything. tipo is
    ''' shared, so the choice also applies to the pre-settlement button.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Cancelling the InputBox returns an empty string, which gives tipo 0.
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados")
            If respuesta = "2" Then
                Me.tipo = 1
            Else : Me.tipo = 0
            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter moves to Fecha2; '*' (42) shows the text held in the date control's Mensaje.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If keyascii = 13 Then
            Fecha2.Focus()
        End If
        If keyascii = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If keyascii = 13 Then
            TextBox1.Focus()
        End If
        If keyascii = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Characters not in StringCadena are swallowed by setting Handled, so Enter and '*' take
    ''' effect only if StringCadena contains them. '*' opens the department lookup and is then
    ''' swallowed, so it never reaches the text.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                TextBox2.Focus()
            End If
            If keyascii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                ' Campo_clave_tablas, Campo_numero_tablas and Campo_descripcion_tablas are read
                ' straight after the lookup; a key of 0 leaves the box and label unchanged.
                If Campo_clave_tablas <> 0 Then
                    ' The key goes to Tag and the visible number to Text; Validaciones and
                    ' ArmarCondicion use only Text.
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same as TextBox1, but Enter goes to TextBox5, the first division box, so the Enter order is
    ''' departments, then divisions, then employees.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                TextBox5.Focus()
            End If
            If keyascii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Lower division bound with the division lookup; Enter goes to TextBox6.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                TextBox6.Focus()
            End If
            If keyascii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                If Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Upper division bound; Enter moves to TextBox3, the first employee box.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                TextBox3.Focus()
            End If
            If keyascii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                If Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The employee lookup lists extra columns for name, identity document and IPS number. The
    ''' label is then fetched again as the trimmed surname and name for the chosen key.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                TextBox4.Focus()
            End If
            If keyascii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Upper employee bound; Enter goes to CheckBox1, which ends the Enter chain.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                CheckBox1.Focus()
            End If
            If keyascii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down follow the same order as Enter but form a ring: Up from Fecha1 wraps to
    ''' TextBox4, and Down from TextBox4 wraps to Fecha1. Handled keeps the control from also
    ''' processing the arrow.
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

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox4.KeyDown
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
    ''' When a date loses focus, the text in its Mensaje is passed to Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' descripcion_rango receives the box, its label, and the table and columns for the typed
    ''' number; its result goes to Mensaje.
    ''' </summary>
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
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, focusing the field at fault. Both dates
    ''' are required. Each range is optional and is compared only when both ends are filled.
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
        ' A monthly settlement must stay within one calendar month; a Fecha2 outside it is
        ' cleared.
        If Me.opcion = 2 Then
            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If
        ' Equal dates pass; only a Fecha2 earlier than Fecha1 fails.
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            ' The values are compared as text, not as numbers, so Desde "9" with Hasta "10" is
            ' refused because "10" sorts before "9".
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
    ''' Doubling each single quote keeps a typed value inside its SQL quotes; for example, O'Brien
    ''' becomes O''Brien.
    ''' </summary>
    Private Function EscaparComillas(ByVal texto As String) As String
        Return Replace(texto, "'", "''")
    End Function

    ''' <summary>
    ''' Each filled end of a range adds a fragment starting with AND, using the column prefixes as
    ''' written, and empty ranges add nothing, so all empty gives "". Example: TextBox1 "2" and
    ''' TextBox2 "7" give "AND D.NUMDEPARTAMENTO &gt;= '2' AND D.NUMDEPARTAMENTO &lt;= '7' ".
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""

        ' The three tests for each range exclude one another, so each range adds at most one
        ' fragment.
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" & EscaparComillas(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & EscaparComillas(TextBox2.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" & EscaparComillas(TextBox1.Text) & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO <= '" & EscaparComillas(TextBox2.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" & EscaparComillas(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & EscaparComillas(TextBox6.Text) & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" & EscaparComillas(TextBox5.Text) & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION <= '" & EscaparComillas(TextBox6.Text) & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO >= '" & EscaparComillas(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & EscaparComillas(TextBox4.Text) & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO >= '" & EscaparComillas(TextBox3.Text) & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO <= '" & EscaparComillas(TextBox4.Text) & "' "
        End If
    End Sub

    ''' <summary>
    ''' Reads DECIMALES for MONEDA1 from MONEDA. A result of 0 gives 0 decimals, and any other value
    ''' uses the global CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

#Region "Informes Liquidacion Jornal y otros"

    ''' <summary>
    ''' Creates the viewer and report, then loads the decimals and the rate for Fecha2. On a rate
    ''' error it returns before building data, and nothing is shown.
    ''' </summary>
    Private Sub infLiquidacionJornal()
        Ver = New VerInformes
        reporte = New Reportes.infLiquidacionSueldo
        Me.DecimalMoneda()
        Me.MonedaCotizacion()
        If errorCotizacion Then Exit Sub
        descontar = 0
        If CheckBox1.Checked Then
            descontar = 1
        End If
        ' The arguments are positional: the global constants, the currency and its two rates, the
        ' discount flag, the user, tipo, decimals, condicion and MDI.ProgressBar1. Reordering them
        ' would send values to the wrong parameters.
        reporte.SetDataSource(informe.InfReciboSueldoJornal(Fecha1.FechaCadena, Fecha2.FechaCadena, DIASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, AGUINALDO, MENSUAL, DESTAJO, JORNAL, IPS, CTACTE, SUELDO, codmoneda, cotizacion1, cotizacion2, descontar, UsuCodigo, tipo, canDecimales, condicion, MDI.ProgressBar1))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Same sequence as infLiquidacionJornal; only the informe method that builds the data differs.
    ''' </summary>
    Private Sub infLiquidacionMensual()
        Ver = New VerInformes
        reporte = New Reportes.infLiquidacionSueldo
        Me.DecimalMoneda()
        Me.MonedaCotizacion()
        If errorCotizacion Then Exit Sub
        descontar = 0
        If CheckBox1.Checked Then
            descontar = 1
        End If
        reporte.SetDataSource(informe.InfReciboSueldoMensual(Fecha1.FechaCadena, Fecha2.FechaCadena, DIASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, AGUINALDO, MENSUAL, DESTAJO, JORNAL, IPS, CTACTE, SUELDO, codmoneda, cotizacion1, cotizacion2, descontar, UsuCodigo, tipo, canDecimales, condicion, MDI.ProgressBar1))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

#End Region


#Region "Manejo de Monedas"

    ''' <summary>
    ''' Takes the first row returned as the default currency, then refreshes its decimals and rate.
    ''' An error is shown and the previous values remain.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim registro As New DataTable
            registro = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If registro.Rows.Count <> 0 Then
                Me.codmoneda = CLng(registro.Rows(0).Item("CODMONEDA"))
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the rate for codmoneda on Fecha2's date and keeps the two sale rates from the first
    ''' row. registro is disposed in Finally whether or not the query succeeded.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim registro As New DataTable
        Try
            errorCotizacion = False
            registro = funcion.Moneda_Cotizacion(EmpCodigo, Me.codmoneda, Fecha2.FechaCadena).Tables("Table")
            If registro.Rows.Count <> 0 Then
                Me.cotizacion1 = CDec(registro.Rows(0).Item("COTIZACION1VENTA"))
                Me.cotizacion2 = CDec(registro.Rows(0).Item("COTIZACION2VENTA"))
            Else
                ' With no row, the message shows but errorCotizacion stays False, so reports still
                ' run with any rates from an earlier lookup.
                Mensaje("No existe una cotización cargada para la fecha " & Fecha2.Text)
            End If
        Catch ex As Exception
            errorCotizacion = True
            Mensaje("No se pudo obtener la cotización: " & ex.Message)
        Finally
            registro.Dispose()
        End Try
    End Sub

#End Region

    Private Sub cmdcierre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcierre.Click

    End Sub

    ''' <summary>
    ''' Same validation and filter steps as cmdGenerar_Click, then the pre-settlement report for
    ''' whichever group opcion selects.
    ''' </summary>
    Private Sub cmdpreliquidacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdpreliquidacion.Click
        If Validaciones() = True Then
            Call ArmarCondicion()
            infLiquidacion()
        End If
    End Sub

    ''' <summary>
    ''' Works like the receipt methods but adds ids, which splits employees by settlement type:
    ''' opcion 1 keeps only DESTAJO and JORNAL, and opcion 2 keeps everything else.
    ''' </summary>
    Private Sub infLiquidacion()
        Ver = New VerInformes
        reporte = New Reportes.InfPreliquidacionOJitos
        DecimalMoneda()
        MonedaCotizacion()
        If errorCotizacion Then Exit Sub
        descontar = 0
        If CheckBox1.Checked Then
            descontar = 1
        End If
        Dim ids As String
        If Me.opcion = 1 Then
            ' If DESTAJO and JORNAL held 3 and 4, ids would be "AND TL.CODLIQUIDACION IN (3, 4)"
            ' for opcion 1 and the NOT IN form otherwise.
            ids = "AND TL.CODLIQUIDACION IN (" & DESTAJO & ", " & JORNAL & ")"
        Else
            ids = "AND TL.CODLIQUIDACION NOT IN (" & DESTAJO & ", " & JORNAL & ")"
        End If

        ' ids goes in as a second filter next to condicion, and opcion is passed as well.
        reporte.SetDataSource(informe.InfPreliquidacionOjitos(Fecha1.FechaCadena, Fecha2.FechaCadena, DIASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, IPS, ANTICIPO, INDEMNIZACION, PREAVISO, VACACIONESCAUSADAS, VACACIONESVENCIDAS, MENSUAL, DESTAJO, JORNAL, CTACTE, LLEGADASTARDIAS, SUELDO, "", tipo, canDecimales, condicion, ids, Me.opcion, codmoneda, cotizacion1, cotizacion2, descontar, UsuCodigo, MDI.ProgressBar1))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Same prompt as cmdGenerar_MouseDown; both write the shared tipo.
    ''' </summary>
    Private Sub cmdpreliquidacion_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdpreliquidacion.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados")
            If respuesta = "2" Then
                Me.tipo = 1
            Else : Me.tipo = 0
            End If
        End If
    End Sub

End Class
