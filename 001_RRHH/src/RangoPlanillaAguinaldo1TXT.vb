' Collects the filters for a payroll report and shows it in a Crystal Reports viewer. The user
' enters a date range within one month and optional from/to bounds for branch, department,
' division and employee, then presses Mostrar. The click runs Validaciones, then ArmarCondicion,
' which builds the SQL fragment in condicion, then infLiquidacion, which passes that fragment,
' check-box flags and range captions to informe.InfPlanillaAguinaldoTXT and opens the result. Key
' handlers filter input, chain focus with Enter and the arrow keys, and open a lookup on *. Window
' state and the gradient colours are read from ElriVo.xml on Load and written back on Closing.
Imports WinPopup
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared
Public Class RangoPlanillaAguinaldo1TXT

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' condicion is the filter text that ArmarCondicion rebuilds on every run and infLiquidacion
    ''' then reads. Color1 and Color2 hold the pickers' Color.Name strings after each colour change.
    ''' </summary>
    Private condicion, Color1, Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda on each report run: 0 when the currency stores no decimals, otherwise
    ''' CANDECIMALESIMPORTE.
    ''' </summary>
    Private canDecimales As Integer
    Private porcentaje, importe As Decimal
    ''' <summary>
    ''' tipo is set by right-clicking Mostrar: 1 for the answer "2", otherwise 0. titulo is 1 when
    ''' FlatCheckBox1 is checked, otherwise 0, and is passed to the report query.
    ''' </summary>
    Private tipo, titulo As Integer
    Dim SentEmpleado As New SentEmpleado.Empleado
    Dim newrow1 As DataRow
    Dim SentFormaPago As New SentLiquidacionFormaPago.LiquidacionFormaPago
    Dim importetotal As New TxtMoneda.TxtMoneda
    Dim detFormaPago As DataTable
    Dim modificaPagos As Integer = 0

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

#Region "Colores"

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh repaints the gradient with the new colour. _Closing writes the pickers' current
        ' colours back to the settings file.
        Me.Refresh()  'except for the text and ellipsis, there's no autmatic refresh 
        ' Color.Name gives the known colour name, or the ARGB value as hex for colours that have
        ' no name. _Closing stores the same form of text.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Does not call MyBase.OnPaintBackground, so only the gradient fills the client area. It runs
    ''' diagonally from TopLeftColor at the top-left corner to BottomRightColor at the bottom-right.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As System.Drawing.Brush
        ' The empty Catch swallows the ArgumentException that LinearGradientBrush throws for an
        ' empty rectangle, as when the form is minimised and ClientRectangle has zero size. b is
        ' then still Nothing, which the Finally block checks.
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, ClientRectangle)
        Catch
        Finally
            If Not b Is Nothing Then b.Dispose()
        End Try
    End Sub

#End Region

#Region "Procedimientos"

    ''' <summary>
    ''' The gradient is scaled to the client size, so the whole form is repainted on each resize.
    ''' Without this, only newly exposed strips would be painted and the old gradient would show
    ''' seams.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the executable's folder. Under configuration/Usuario, "add" entries
    ''' keyed by the form name hold "1" for maximised and anything else for normal. Keys with the
    ''' suffix Color1 and Color2 hold colour names. A missing or malformed file throws out of Load,
    ''' and an "add" without a key or value attribute throws a NullReferenceException.
    ''' </summary>
    Private Sub Configuraciones()
        'Recupera las configuraciones del Formulario
        Dim currentAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        ' Uses the assembly's location, not the current directory, so ElriVo.xml is found beside
        ' the binary that contains this form whatever folder the program was started from.
        Dim appName As String = currentAssembly.Location
        Dim xmlFileInfo As New IO.FileInfo(IO.Path.GetDirectoryName(appName) + "\ElriVo.xml")
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.Load(xmlFileInfo.FullName)
        Dim xmlNode As Xml.XmlNode
        ' Only the children of configuration/Usuario are visited. If either element is absent, the
        ' indexer yields Nothing and the loop throws a NullReferenceException.
        For Each xmlNode In xmlDoc("configuration")("Usuario")
            If xmlNode.Name = "add" Then
                ' Three separate tests rather than ElseIf, so each add entry is checked against
                ' all three keys and their order in the file does not matter.
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If xmlNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes window state and colours back into ElriVo.xml. Only entries already in the file are
    ''' updated and missing keys are never added, so this form's state is stored only if the file
    ''' already lists it.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Guarda las configuraciones del Formulario
        Dim currentAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        ' Resolves the path the same way as Configuraciones, so reading and writing use the same
        ' file.
        Dim appName As String = currentAssembly.Location
        Dim xmlFileInfo As New IO.FileInfo(IO.Path.GetDirectoryName(appName) + "\ElriVo.xml")
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.Load(xmlFileInfo.FullName)
        Dim xmlNode As Xml.XmlNode
        For Each xmlNode In xmlDoc("configuration")("Usuario")
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimised form is also saved as "0", so it reopens in the normal state.
                    If Me.WindowState = FormWindowState.Maximized Then
                        xmlNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xmlNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    xmlNode.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    xmlNode.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is saved on every close, even when nothing changed. An exception from
        ' Load or Save comes out of this Closing handler.
        xmlDoc.Save(xmlFileInfo.FullName)
    End Sub
    ''' <summary>
    ''' Texto attaches this to the form's KeyPress event; KeyChar 27 is Escape.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        '27 C - corresponde al caracter ESC - Salir
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets condicion, the eight range boxes, their description labels and the check boxes, then
    ''' sets the default period to the current month.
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
        ' With CheckBox1 checked by default, infLiquidacion passes sucursal = 1. CheckBox2 and
        ' CheckBox3 are cleared, so departamento and division are passed as 0.
        CheckBox1.Checked = True
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        CheckBox4.Checked = False
        ' Checking CheckBox6 raises its CheckedChanged handler, which clears CheckBox4, 5, 7 and
        ' 8, so CheckBox6 becomes the default planilla type.
        CheckBox6.Checked = True
        CheckBox7.Checked = False
        CheckBox8.Checked = False
        FlatCheckBox1.Checked = True
        ' The month is not zero-padded, so in March the text reads 01/3/ followed by the year.
        ' Fecha2 gets the last day of the month from DaysInMonth, for example 30 in April or 29 in
        ' a leap-year February.
        Fecha1.Text = "01/" + Now.Month.ToString + "/" + Now.Year.ToString
        Fecha2.Text = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month)).ToShortDateString
    End Sub
    ''' <summary>
    ''' Sets captions and tooltips and attaches Salir with AddHandler. It is called once from _Load,
    ''' and any further call would attach Salir a second time.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde División*"
        Label3.Text = "Hasta División*"
        Label5.Text = "Desde Empleado*"
        Label7.Text = "Hasta Empleado*"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde Departamento*"
        Label12.Text = "Hasta Departamento*"
        Label20.Text = "Desde Sucursal*"
        Label19.Text = "Hasta Sucursal*"
        cmdGenerar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        FlatCheckBox1.Text = "Visualizar Parámetros de Selección"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Limpiar fills the defaults before Texto sets the captions, and Configuraciones runs last. An
    ''' unreadable ElriVo.xml therefore throws only after the filters are already set up.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Refreshes canDecimales through DecimalMoneda, turns CheckBox1–3 into 0/1 flags for branch,
    ''' department and division, and turns FlatCheckBox1 into titulo. It then calls
    ''' informe.InfPlanillaAguinaldoTXT with the two date strings, condicion, the flags, EmpCodigo,
    ''' the AGUINALDO through ADELANTOAGUINALDO values and eight captions, and binds the result to
    ''' the report.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim Fecha As Date = CDate(Fecha2.FechaCadena)
        ver = New VerInformes
        Dim incluyeEmpSalida As Long = 0
        DecimalMoneda()
        Dim sucursal As Integer = 0
        Dim departamento As Integer = 0
        Dim division As Integer = 0
        If CheckBox1.Checked = True Then sucursal = 1
        If CheckBox2.Checked = True Then departamento = 1
        If CheckBox3.Checked = True Then division = 1
        incluyeEmpSalida = 3

        titulo = If(FlatCheckBox1.Checked = True, 1, 0)

        If FlatCheckBox2.Checked = True Then
            incluyeEmpSalida = 3
        End If

        reporte = New Reportes.InfPlanillaAguinaldoFify
        ' Each caption is the typed code, a space and the description label: "4" and "Central"
        ' give "4 Central", and an empty bound gives a single space. The order is branch,
        ' department, division, employee, each as from then to.
        reporte.SetDataSource(informe.InfPlanillaAguinaldoTXT(Fecha1.FechaCadena, Fecha2.FechaCadena, _
                        condicion, titulo, EmpCodigo, incluyeEmpSalida, sucursal, _
                        departamento, division, AGUINALDO, AGUINALDOHORASEXTRAS, AGUINALDOPREMIOS, _
                        AGUINALDOCOMISIONES, ADELANTOAGUINALDO, TextBox10.Text + " " + Label22.Text, _
                        TextBox9.Text + " " + Label21.Text, TextBox1.Text + " " + Label2.Text, _
                        TextBox2.Text + " " + Label4.Text, TextBox5.Text + " " + Label11.Text.Trim, _
                        TextBox6.Text + " " + Label13.Text, TextBox3.Text + " " + Label6.Text, _
                        TextBox4.Text + " " + Label8.Text))

        ' The report source is set before Show. A new VerInformes is created on every run and
        ' shown non-modally, so several reports can be open at once and this form stays usable.
        ver.MyCrystalReportViewer1.DisplayGroupTree = False
        ver.MyCrystalReportViewer1.ReportSource = reporte
        ver.WindowState = FormWindowState.Maximized
        ver.Show()

    End Sub


#End Region

    ''' <summary>
    ''' ArmarCondicion must run before infLiquidacion, because the report reads condicion and this
    ''' rebuilds it from the current boxes on every click. Nothing runs if Validaciones returns
    ''' False.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() = True Then
            Call ArmarCondicion()
            Call infLiquidacion()
        End If
    End Sub

    ''' <summary>
    ''' A right-click asks for the report kind in an InputBox. The answer "2" sets tipo to 1; any
    ''' other answer, including the empty string returned by Cancel, sets 0.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        Dim rep As String
        If e.Button = Windows.Forms.MouseButtons.Right Then
            rep = InputBox("Ingrese el tipo de reporte" + ControlChars.CrLf + _
                                     "1 De todos los Empleados con IPS" + ControlChars.CrLf + _
                                     "2 De todos los Empleados")
            If rep = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Call Limpiar()
    End Sub

#Region "Filtro por Fecha"

    ''' <summary>
    ''' Enter moves to Fecha2, and * (42) shows the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        '13 C Tecla ENTER
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 13 Then Fecha2.Focus()
        If Keyascii = 42 Then Mensaje(Fecha1.Mensaje)
    End Sub

    ''' <summary>
    ''' Enter moves on to the branch-from box TextBox10 with its text selected, so typing replaces
    ''' it.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 13 Then
            TextBox10.Focus()
            TextBox10.Select()
            TextBox10.SelectAll()
        End If
        If Keyascii = 42 Then Mensaje(Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' Handled stops the date control from also processing the arrow key after focus has moved.
    ''' </summary>
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

#End Region

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated

    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated

    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, which shows a message, focuses the
    ''' failing box and returns False. The order is: both dates present, same month and year, Fecha2
    ''' not before Fecha1, each from/to pair in order, and one planilla type checked.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If
        If Not Fecha1.FechaCadena = "" Then
            ' Only the month and year are compared. Any two days within one calendar month pass,
            ' while day 28 of one month to day 2 of the next fails even though they are four days
            ' apart. Fecha2 is cleared when this check fails.
            If Not (Fecha1.FechaDate.Month = Fecha2.FechaDate.Month) Or _
               Not (Fecha1.FechaDate.Year = Fecha2.FechaDate.Year) Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If
        '*****************************FECHAS*************************************
        If Fecha2.FechaCadena < Fecha1.FechaCadena Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If
        '************************************************************************
        '/*****validacion para los rangos ********************************************
        If Not TextBox10.Text.Length = 0 And Not TextBox9.Text.Length = 0 Then
            If TextBox9.Text < TextBox10.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox9.Focus()
                Return False
            End If
        End If
        If Not TextBox1.Text.Length = 0 And Not TextBox2.Text.Length = 0 Then
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If
        If Not TextBox5.Text.Length = 0 And Not TextBox6.Text.Length = 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If
        ' Employee bounds are compared as numbers when both are numeric. "9" to "10" passes
        ' because 9 < 10, whereas as text "9" sorts after "10". Trim makes a box holding only
        ' spaces count as empty.
        If Not TextBox3.Text.Trim.Length = 0 And Not TextBox4.Text.Trim.Length = 0 Then
            If IsNumeric(TextBox3.Text) And IsNumeric(TextBox4.Text) Then
                If Val(TextBox3.Text) > Val(TextBox4.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox4.Focus()
                    Return False
                End If
            Else
                If TextBox3.Text > TextBox4.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox4.Focus()
                    Return False
                End If
            End If
        End If
        '/******************************************************************************
        If CheckBox8.Checked = False And CheckBox7.Checked = False And CheckBox6.Checked = False And CheckBox5.Checked = False And CheckBox4.Checked = False Then
            Mensaje("Seleccione el Tipo de Planilla a Generar....")
            Return False
        End If
        Return True
    End Function

    ' Esta funcion arma la condicion para el reporte, dependiendo de los filtros definidos por el usuario.
    Private Sub ArmarCondicion()
        ' Reset on every call so that filters from an earlier run never carry over. Each fragment
        ' starts with AND, so it can only follow other criteria. With every box empty, condicion
        ' stays empty.
        condicion = ""
        '/******LOS RANGOS **************************
        If Not TextBox10.Text.Length = 0 And Not TextBox9.Text.Length = 0 Then
            ' TextBox10 is the lower branch bound and TextBox9 the upper. Filling both adds a >=
            ' and a <= test; filling one adds only that side. For example, "3" with an empty upper
            ' bound gives AND SS.NUMSUCURSAL >= '3'.
            condicion = condicion + "AND SS.NUMSUCURSAL >= '" + TextoSql(TextBox10.Text) + "' AND SS.NUMSUCURSAL <= '" + TextoSql(TextBox9.Text) + "' "
        End If
        If Not TextBox10.Text.Length = 0 And TextBox9.Text.Length = 0 Then
            condicion = condicion + "AND SS.NUMSUCURSAL >= '" + TextoSql(TextBox10.Text) + "'"
        End If
        If TextBox10.Text.Length = 0 And Not TextBox9.Text.Length = 0 Then
            condicion = condicion + "AND SS.NUMSUCURSAL <= '" + TextoSql(TextBox9.Text) + "' "
        End If
        If Not TextBox1.Text.Length = 0 And Not TextBox2.Text.Length = 0 Then
            ' Department bounds come from TextBox1 (from) and TextBox2 (to), in the same three
            ' cases as the branch.
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + TextoSql(TextBox1.Text) + "' AND D.NUMDEPARTAMENTO <= '" + TextoSql(TextBox2.Text) + "' "
        End If
        If Not TextBox1.Text.Length = 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + TextoSql(TextBox1.Text) + "'"
        End If
        If TextBox1.Text.Length = 0 And Not TextBox2.Text.Length = 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO <= '" + TextoSql(TextBox2.Text) + "' "
        End If
        If Not TextBox6.Text.Length = 0 And Not TextBox5.Text.Length = 0 Then
            ' Division bounds come from TextBox5 (from) and TextBox6 (to).
            condicion = condicion + "AND DI.NUMDIVISION >= '" + TextoSql(TextBox5.Text) + "' AND DI.NUMDIVISION <= '" + TextoSql(TextBox6.Text) + "' "
        End If
        If Not TextBox5.Text.Length = 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" + TextoSql(TextBox5.Text) + "'"
        End If
        If TextBox5.Text.Length = 0 And Not TextBox6.Text.Length = 0 Then
            condicion = condicion + "AND DI.NUMDIVISION <= '" + TextoSql(TextBox6.Text) + "' "
        End If
        If Not TextBox3.Text.Length = 0 And Not TextBox4.Text.Length = 0 Then
            ' Employee bounds are tested against E.CODEMPLEADO, the key that the * lookup writes
            ' into TextBox3 and TextBox4.
            condicion = condicion + "AND E.CODEMPLEADO >= '" + TextoSql(TextBox3.Text) + "' AND E.CODEMPLEADO <= '" + TextoSql(TextBox4.Text) + "' "
        End If
        If Not TextBox3.Text.Length = 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion + "AND E.CODEMPLEADO >= '" + TextoSql(TextBox3.Text) + "'"
        End If
        If TextBox3.Text.Length = 0 And Not TextBox4.Text.Length = 0 Then
            condicion = condicion + "AND E.CODEMPLEADO <= '" + TextoSql(TextBox4.Text) + "' "
        End If
        '************************************************************************        
    End Sub

    ' Duplica las comillas simples de un valor que se inserta en la condicion.
    Private Function TextoSql(ByVal valor As String) As String
        ' Nothing becomes an empty string instead of failing. A value such as ab'c becomes ab''c,
        ' so the quote stays inside the quoted SQL literal.
        If valor Is Nothing Then Return ""
        Return valor.Replace("'", "''")
    End Function

    Private Sub DecimalMoneda()
        ' Reads the DECIMALES column of the MONEDA row whose NUMMONEDA is MONEDA1, for company
        ' EmpCodigo. A stored 0 means no decimals; any other value selects CANDECIMALESIMPORTE.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' When TextBox10 is left, the typed branch number is passed to descripcion_rango together with
    ''' Label22 and the SUCURSAL table and columns. Any text it returns is shown through Mensaje.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", _
        "DESSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

    ''' <summary>
    ''' All eight range boxes share this pattern. A character not found in StringCadena is
    ''' swallowed, and because that filter runs first, Enter and * act only if StringCadena contains
    ''' them. Here Enter moves to TextBox9 and * opens the branch lookup.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then
                TextBox9.Focus()
                TextBox9.Select()
                TextBox9.SelectAll()
            End If
            If Keyascii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A nonzero Campo_clave_tablas means a row was picked. Its key goes to Tag, its
                ' visible number to Text and its description to Label22. Zero leaves the box as it
                ' was.
                If Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                ' Esto hace que cuando el foco retorne de la ayuda el KeyAscii sea cero (0)
                ' dado que sino la letra * queda cargada.
                Keyascii = 0
            End If
        End If
        ' Handled is set for rejected characters and for *, so neither is typed into the box.
        If Keyascii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up goes back to Fecha2 and Down goes on to TextBox9, following the same order as Enter.
    ''' </summary>
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Same filter as TextBox10. Enter moves on to TextBox1, and * fills TextBox9 and Label21 from
    ''' the branch lookup.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
            End If
            If Keyascii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox9.Tag = Campo_clave_tablas
                    TextBox9.Text = Campo_numero_tablas
                    Label21.Text = Campo_descripcion_tablas
                End If
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Looks up the department number in DEPARTAMENTOEMPRESA and gives Label2 for its description.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Department-from box. It uses the same filter and lookup flow as the branch boxes, and Enter
    ''' moves to TextBox2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            '13 C - Tecla ENTER
            If Keyascii = 13 Then
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
            End If
            If Keyascii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Select and SelectAll mark the target's text, so the next key typed overwrites it instead of
    ''' appending.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        '38 Flecha Arriba 
        '40 Flecha Abajo 
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                TextBox9.Select()
                TextBox9.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' Department-to box; descripcion_rango receives Label4.
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Department-to box. Enter moves on to TextBox5, the first division bound.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
            End If
            If Keyascii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                ' Esto hace que cuando el foco retorne de la ayuda el KeyAscii sea cero (0)
                ' dado que sino la letra * queda cargada.
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        ' Division-from box, looked up in DIVISIONEMPRESA with Label11.
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Division-from box. * searches DIVISIONEMPRESA, and Enter moves to TextBox6.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
            End If
            If Keyascii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                ' Esto hace que cuando el foco retorne de la ayuda el KeyAscii sea cero (0)
                ' dado que sino la letra * queda cargada.
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        '38 Flecha Arriba 
        '40 Flecha Abajo 
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        ' Division-to box, looked up with Label13.
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Division-to box. Enter continues to the employee-from box TextBox3.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
            End If
            If Keyascii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                ' Esto hace que cuando el foco retorne de la ayuda el KeyAscii sea cero (0)
                ' dado que sino la letra * queda cargada.
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    ''' <summary>
    ''' Up goes back to TextBox6 and Down to TextBox4, with the target's text selected.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Employee-from box. Besides APELLIDO, the lookup offers the NOMBRE, DOCUMENTOIDENTIDAD and
    ''' NUMEROIPS columns.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
            End If
            If Keyascii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    ' Unlike the other boxes, Text receives the key rather than the visible
                    ' number, because ArmarCondicion filters on E.CODEMPLEADO. The label joins the
                    ' trimmed surname and name.
                    TextBox3.Text = Campo_clave_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                ' Esto hace que cuando el foco retorne de la ayuda el KeyAscii sea cero (0)
                ' dado que sino la letra * queda cargada.
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        ' Employee bounds are looked up by CODEMPLEADO, and the description is surname and name.
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Down from the last box wraps to Fecha1, which closes the keyboard navigation loop.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then
                ' Enter in the last range box only moves focus to Mostrar; the report runs only
                ' when that button is clicked.
                cmdGenerar.Focus()
            End If
            If Keyascii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_clave_tablas
                    ' Same lookup as TextBox3, writing the key into TextBox4 and the full name
                    ' into Label8.
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                ' Esto hace que cuando el foco retorne de la ayuda el KeyAscii sea cero (0)
                ' dado que sino la letra * queda cargada.
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' Same employee lookup as TextBox4, filling Label6.
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub


    ''' <summary>
    ''' CheckedChanged fires on checking and on unchecking. Each handler for CheckBox4–8 clears the
    ''' other four, so at most one remains checked. Clearing a box that was checked raises that
    ''' box's own handler in turn; setting an already cleared box raises nothing.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        CheckBox5.Checked = False
        CheckBox7.Checked = False
        CheckBox4.Checked = False
        CheckBox8.Checked = False
    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        CheckBox6.Checked = False
        CheckBox7.Checked = False
        CheckBox4.Checked = False
        CheckBox8.Checked = False
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        CheckBox6.Checked = False
        CheckBox5.Checked = False
        CheckBox7.Checked = False
        CheckBox8.Checked = False
    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    Private Sub CheckBox7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
        CheckBox6.Checked = False
        CheckBox5.Checked = False
        CheckBox4.Checked = False
        CheckBox8.Checked = False
    End Sub

    ''' <summary>
    ''' Last handler of the CheckBox4–8 group. Limpiar clears CheckBox8 and makes CheckBox6 the
    ''' default.
    ''' </summary>
    Private Sub CheckBox8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged
        CheckBox6.Checked = False
        CheckBox5.Checked = False
        CheckBox4.Checked = False
        CheckBox7.Checked = False
    End Sub
End Class
