' A Windows form that collects a date range and optional from/to bounds for branch, department,
' division and employee, then produces a Crystal Reports document shown maximized in a separate
' viewer. _Load runs AsignarEventos, Limpiar, Texto and Configuraciones in that order. Keyboard
' handlers move focus through the fields, and '*' opens a lookup that fills a field and its
' description label. Generar runs Validaciones, ArmarCondicion and InfPlanillaCuotaSocial in that
' order, passing the fields condicion, canDecimales and tipo to the report builder. ElriVo.xml is
' read on load and rewritten on close to keep the window state and the gradient colours.
Option Strict Off
Option Explicit On
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Drawing2D
Public Class RangoPlanillaCuotaSocial
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SQL filter fragment built by ArmarCondicion from the four range pairs. It is empty when no
    ''' bound is filled, and Limpiar resets it.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Names of the two gradient colours, refreshed on every change of either picker.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Decimal places passed to the report. DecimalMoneda sets it from the currency's DECIMALES
    ''' column just before each report is built.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Report variant passed to the report builder. A right-click on the Generar button sets it to
    ''' 1 when the answer is "2" and to 0 otherwise. It keeps its value across reports, and Limpiar
    ''' does not reset it.
    ''' </summary>
    Dim tipo As Integer

    ''' <summary>
    ''' Keeps the colour names in Color1 and Color2. _Closing writes the pickers' colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh repaints the whole form, so OnPaintBackground redraws the gradient with the new
        ' picker colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the background as a diagonal gradient from TopLeftColor at the top-left corner to
    ''' BottomRightColor at the bottom-right corner.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim myBrush As Brush
        ' A zero-sized client area, as when the form is minimized, makes the LinearGradientBrush
        ' constructor throw. The empty Catch then skips painting, and the Finally block disposes
        ' the brush only if it was created.
        Try
            myBrush = New LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(myBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not myBrush Is Nothing Then
                myBrush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The gradient depends on ClientRectangle, so a resize forces a full repaint. Without it, only
    ''' the newly exposed areas would be redrawn with a stretched gradient.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly. Under configuration/Usuario, an
    ''' add entry keyed by the form Name with value "1" maximizes the window. Entries keyed
    ''' Name+"Color1" and Name+"Color2" give colour names for ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()
        Dim myXmlDocument As XmlDocument
        Dim myXmlNode As XmlNode
        Dim myAssembly As System.Reflection.Assembly
        Dim fi As FileInfo
        Dim ruta As String
        myAssembly = Assembly.GetExecutingAssembly
        ruta = myAssembly.Location
        Dim carpeta = Path.GetDirectoryName(ruta)
        ' The file is looked up next to the running assembly, not in the working directory, so it
        ' must be deployed beside the executable.
        fi = New FileInfo(carpeta + "\ElriVo.xml")
        myXmlDocument = New XmlDocument
        myXmlDocument.Load(fi.FullName)
        ' Only the child nodes of configuration/Usuario are scanned, and any node not named "add"
        ' is skipped. One entry can match at most one of the three keys, because each key has a
        ' different suffix.
        For Each myXmlNode In myXmlDocument("configuration")("Usuario")
            If myXmlNode.Name = "add" Then
                If myXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than exactly "1", including "0" or an empty string, leaves
                    ' the window in the Normal state.
                    If myXmlNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' Colour entries are applied to the pickers, and each change raises ColorChanged,
                ' which also refreshes Color1 and Color2.
                If myXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(myXmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If myXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(myXmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rewrites the same entries of ElriVo.xml on every close. Only keys that already exist are
    ''' updated; no new entries are added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim myXmlDocument As XmlDocument
        Dim myXmlNode As XmlNode
        Dim fi As FileInfo
        Dim myAssembly As System.Reflection.Assembly
        Dim ruta As String
        myAssembly = Assembly.GetExecutingAssembly
        ruta = myAssembly.Location
        Dim carpeta = Path.GetDirectoryName(ruta)
        fi = New FileInfo(carpeta + "\ElriVo.xml")
        myXmlDocument = New XmlDocument
        myXmlDocument.Load(fi.FullName)
        ' The same scan as in Configuraciones, so the keys written here match the ones read at the
        ' next load.
        For Each myXmlNode In myXmlDocument("configuration")("Usuario")
            If myXmlNode.Name = "add" Then
                If myXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Both Minimized and Normal are saved as "0", so a form closed while minimized
                    ' reopens in the Normal state.
                    If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                        myXmlNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        myXmlNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If myXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' Color.Name is written back, and ColorDesdeNombre reads that same text at the
                    ' next load.
                    myXmlNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If myXmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    myXmlNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is saved in place, so other entries in the file are kept unchanged.
        myXmlDocument.Save(fi.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress by Texto rather than by a Handles clause. Escape closes the
    ''' form, which raises _Closing and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then 'Si presiono Escape
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Clears every range field and description label and resets the dates to the whole current
    ''' month.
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
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label17.Text = ""
        Label18.Text = ""
        ' Builds the first day of the month as text with an unpadded month number. For example,
        ' the third month gives "01/3/" followed by the year.
        Fecha1.Text = "01/" + Now.Month.ToString + "/" + Now.Year.ToString
        ' DaysInMonth supplies the last day. For example, a 30-day month gives "30/" followed by
        ' the month and year, so the default range covers the full current month.
        Fecha2.Text = CStr(System.DateTime.DaysInMonth(Now.Year, Now.Month)) + "/" + Now.Month.ToString + "/" + Now.Year.ToString
    End Sub
    ''' <summary>
    ''' Sets the captions, button texts and tooltips, and attaches Salir for Escape. Labels 16/15,
    ''' 1/3, 5/7 and 10/12 caption the branch, department, employee and division pairs.
    ''' </summary>
    Private Sub Texto()
        Label16.Text = "Desde Sucursal"
        Label15.Text = "Hasta Sucursal"
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"

        cmdMostrar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Tool.SetToolTip(cmdMostrar, "Muestra el Informe")
        Tool.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Configuraciones runs last, so colours and the window state from ElriVo.xml override the
    ''' designer values and the defaults set by Limpiar.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' The order matters. Validaciones rejects bad ranges first, then ArmarCondicion rebuilds
    ''' condicion from the current fields, so the report never uses a filter left over from an
    ''' earlier run.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMostrar.Click
        If Not Validaciones() Then Exit Sub
        Call ArmarCondicion()
        Call InfPlanillaCuotaSocial()
    End Sub
    Private Sub cmdLimpiar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Enter (code 13) moves to the next field, and '*' (code 42) shows the message the date
    ''' control exposes through its Mensaje property.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' SelectAll after the focus move makes the next keystroke replace the existing branch
        ' number instead of adding to it.
        If KeyAscii = 13 Then
            TextBox8.Focus()
            TextBox8.Select()
            TextBox8.SelectAll()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Shared pattern for the eight range boxes: any character not found in StringCadena is
    ''' swallowed. Enter and '*' take effect only when StringCadena contains them, because they are
    ''' tested only in the Else branch.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox7.Focus()
                TextBox7.Select()
                TextBox7.SelectAll()
            End If
            If KeyAscii = 42 Then
                ' Runs the branch lookup, then reads its result from Campo_clave_tablas,
                ' Campo_numero_tablas and Campo_descripcion_tablas.
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A non-zero key stores the key in Tag, the number in Text and the description in
                ' the label. A zero key leaves the field and label as they were.
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox8.Tag = Campo_clave_tablas
                    TextBox8.Text = Campo_numero_tablas
                    Label18.Text = Campo_descripcion_tablas
                End If
                ' Clearing KeyAscii marks the '*' as handled, so it is never typed into the box.
                ' Enter keeps code 13, so it still reaches the control after the focus move.
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TextBox7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter moves from the branch upper bound to the department lower bound, following the
            ' order branch, department, division, employee.
            If KeyAscii = 13 Then
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label17.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TextBox1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TextBox2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter from the department upper bound goes to TextBox5, the division lower bound,
            ' not to the next textbox by number.
            If KeyAscii = 13 Then
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' TextBox5 and TextBox6 form the division pair, with descriptions in Label11 and
            ' Label13.
            If KeyAscii = 13 Then
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TextBox6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter from the division upper bound moves to TextBox3, the employee lower bound.
            If KeyAscii = 13 Then
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TextBox3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
            End If
            If KeyAscii = 42 Then
                ' The employee lookup passes extra column and caption pairs for name, identity
                ' document and IPS number, which the plain table lookups leave empty.
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' The label is refilled with trimmed surname and first name joined by one
                    ' space. The key is converted with Val and then CStr, so a key of "15" is
                    ' passed as "15" and non-numeric text becomes "0".
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(MdBuscador.Campo_clave_tablas)), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter on the last range field moves focus to the Generar button instead of another
            ' input.
            If KeyAscii = 13 Then
                cmdMostrar.Focus()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(MdBuscador.Campo_clave_tablas)), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The Up and Down arrows walk the same order as Enter and wrap around: Up on Fecha1 goes to
    ''' TextBox4, and Down on TextBox4 goes back to Fecha1.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox4.Focus()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha2.Focus()
                eventArgs.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha1.Focus()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                ' Arrow moves into a date control only call Focus, while moves into a textbox also
                ' select its text.
                TextBox8.Focus()
                eventArgs.Handled = True
        End Select
    End Sub
    Private Sub TextBox8_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                Fecha2.Focus()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox7.Focus()
                TextBox7.Select()
                TextBox7.SelectAll()
                eventArgs.Handled = True
        End Select
    End Sub
    Private Sub TextBox7_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox8.Focus()
                TextBox8.Select()
                TextBox8.SelectAll()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
                eventArgs.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox7.Focus()
                TextBox7.Select()
                TextBox7.SelectAll()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
                eventArgs.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
                eventArgs.Handled = True
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
                eventArgs.Handled = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
                eventArgs.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
                eventArgs.Handled = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
                eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha1.Focus()
                eventArgs.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' When focus leaves a date control, whatever text its Mensaje property holds is passed to
    ''' Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' On leaving a range box, descripcion_rango receives the box, its description label, the
    ''' number column, the table, the description expression and EmpCodigo. Its result is passed to
    ''' Mensaje.
    ''' </summary>
    Private Sub TextBox8_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox8.Validated
        Mensaje(funcion.descripcion_rango(TextBox8, Label18, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox7_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.descripcion_rango(TextBox7, Label17, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox1_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox2_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox3.Validated
        ' The description expression here joins APELLIDO and NOMBRE without RTRIM, unlike the '*'
        ' lookup, so trailing padding can differ between the two paths.
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Returns True only when both dates are present, the end date is not before the start date,
    ''' and no filled pair has its upper bound below its lower bound. On the first failure it shows
    ''' a message, focuses the offending control and stops.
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
        ' Equal dates pass, so a one-day range is allowed.
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If
        ' A pair is checked only when both ends are filled. A lone bound passes, and
        ' ArmarCondicion turns it into a one-sided filter.
        If TextBox8.Text.Length <> 0 And TextBox7.Text.Length <> 0 Then
            ' The bounds are compared as strings, character by character, which is the same kind
            ' of ordering as the quoted comparisons ArmarCondicion writes into the SQL.
            If TextBox7.Text < TextBox8.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox7.Focus()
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
    ''' Each fragment starts with "AND ", and condicion stays empty when no bound is filled. The
    ''' result is handed to the report builder, to follow its own conditions.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        ' Exactly one of the three branches per pair can match. For example, TextBox8 = "2" with
        ' TextBox7 empty adds "AND SS.NUMSUCURSAL >= '2'" and nothing more for branches.
        If TextBox8.Text.Length <> 0 And TextBox7.Text.Length <> 0 Then
            condicion = condicion + "AND SS.NUMSUCURSAL >= '" + SinComillas(TextBox8.Text) + "' AND SS.NUMSUCURSAL <= '" + SinComillas(TextBox7.Text) + "' "
        End If
        If TextBox8.Text.Length <> 0 And TextBox7.Text.Length = 0 Then
            condicion = condicion + "AND SS.NUMSUCURSAL >= '" + SinComillas(TextBox8.Text) + "'"
        End If
        If TextBox8.Text.Length = 0 And TextBox7.Text.Length <> 0 Then
            condicion = condicion + "AND SS.NUMSUCURSAL <= '" + SinComillas(TextBox7.Text) + "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + SinComillas(TextBox1.Text) + "' AND D.NUMDEPARTAMENTO <= '" + SinComillas(TextBox2.Text) + "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + SinComillas(TextBox1.Text) + "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO <= '" + SinComillas(TextBox2.Text) + "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" + SinComillas(TextBox5.Text) + "' AND DI.NUMDIVISION <= '" + SinComillas(TextBox6.Text) + "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" + SinComillas(TextBox5.Text) + "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION <= '" + SinComillas(TextBox6.Text) + "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO >= '" + SinComillas(TextBox3.Text) + "' AND E.NUMEMPLEADO <= '" + SinComillas(TextBox4.Text) + "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO >= '" + SinComillas(TextBox3.Text) + "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO <= '" + SinComillas(TextBox4.Text) + "' "
        End If
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal. For example,
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SinComillas(ByVal valor As String) As String
        Return valor.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Looks up DECIMALES for the currency MONEDA1 within EmpCodigo. A result of 0 sets
    ''' canDecimales to 0, and any other value uses CANDECIMALESIMPORTE instead of the looked-up
    ''' number.
    ''' </summary>
    Private Sub DecimalMoneda()
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' DecimalMoneda must run before SetDataSource, because canDecimales is read in the argument
    ''' list.
    ''' </summary>
    Private Sub InfPlanillaCuotaSocial()
        Ver = New VerInformes
        reporte = New Reportes.InfPlanillaCuotaSocial
        DecimalMoneda()
        ' Each bound is sent as its number, two spaces and its description, for example "3  "
        ' followed by the label text. An empty box still sends the two spaces. condicion and tipo
        ' come from ArmarCondicion and the right-click choice.
        reporte.SetDataSource(informe.InfPlanillaCuotaSocial(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox8.Text + "  " + Label18.Text, TextBox7.Text + "  " + Label17.Text, TextBox1.Text + "  " + Label2.Text, TextBox2.Text + "  " + Label4.Text, TextBox5.Text + "  " + Label11.Text, TextBox6.Text + "  " + Label13.Text, TextBox3.Text + "  " + Label6.Text, TextBox4.Text + "  " + Label8.Text, DIASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, CUOTA, AGUINALDO, IPS, ANTICIPO, INDEMNIZACION, PREAVISO, VACACIONESCAUSADAS, VACACIONESVENCIDAS, canDecimales, tipo, condicion))

        ' A new viewer is created for every report, so several reports can stay open at once.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Only the right button opens the choice. A left click reaches cmdGenerar_Click through Click
    ''' and uses the current tipo.
    ''' </summary>
    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        Dim opcion As String
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            'Aquí codificamos lo que queremos que haga con el clic derecho del ratón

            opcion = InputBox("Ingrese el tipo de reporte" + vbNewLine + "1 De todos los Empleados con IPS" + vbNewLine + "2 De todos los Empleados")

            ' Only the answer "2" sets tipo to 1. "1", any other text, or a cancelled InputBox,
            ' which returns an empty string, gives 0.
            If opcion = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    Private Sub TextBox8_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox8.TextChanged

    End Sub
End Class
