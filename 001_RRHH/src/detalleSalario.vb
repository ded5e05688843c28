' A Windows form that collects a date range within one month, plus optional branch and employee
' number ranges, and checks them. It turns those ranges into an SQL filter and opens a Crystal
' Reports extract in a VerInformes viewer. On load it styles the controls from global font and
' colour settings, fills in default dates, and restores the window state and background gradient
' colours from ElriVo.xml beside the executable; on closing it writes those back. The Mostrar
' button runs Validaciones, ArmarCondicion and infExtracto in that order, and they share the
' filter through the condicion field. Keyboard handlers move focus with Enter and the arrow keys,
' and the asterisk opens lookup searches.
Option Strict Off
Option Explicit On
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Xml
Imports System.Reflection
Imports System.IO
Public Class detalleSalario
    ''' <summary>
    ''' SQL filter fragment built by ArmarCondicion and read by infExtracto. It is either empty or a
    ''' series of clauses that each begin with AND. Limpiar resets it.
    ''' </summary>
    Dim condicion As String
    Dim SentFormaPago As New SentLiquidacionFormaPago.LiquidacionFormaPago

    ''' <summary>
    ''' Refresh repaints the whole background so the gradient picks up the new colour at once.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        ' Color.Name gives a colour name such as "Ivory", which Configuraciones reads back with
        ' ColorDesdeNombre.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub
    Dim Color1 As String
    Dim Color2 As String

    ''' <summary>
    ''' A zero-width or zero-height client area, as when the form is minimised, makes the
    ''' LinearGradientBrush constructor throw. The empty Catch then leaves the background unpainted
    ''' instead of failing the paint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' Paint the background of the form with a diagonal 
        ' LinearGradientBrush.
        Dim brush As Brush
        Try
            brush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.BackwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            ' brush stays Nothing when the constructor threw, so it is disposed only if it was
            ' created.
            If Not (brush Is Nothing) Then
                brush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is stretched over the current ClientRectangle, so the whole form is repainted
    ''' on resize rather than only the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Restores this form's saved window state and colours from ElriVo.xml in the assembly's
    ''' folder. Every "add" child of configuration/Usuario must carry both key and value attributes,
    ''' or GetNamedItem returns Nothing and the read throws. A missing file makes Load throw.
    ''' </summary>
    Private Sub Configuraciones()
        Dim asm As [Assembly] = System.Reflection.Assembly.GetExecutingAssembly

        Dim application_path As String = asm.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(application_path)
        Dim myFile As New FileInfo(directorio & "\ElriVo.xml")
        Dim myXmlDocument As XmlDocument = New XmlDocument
        myXmlDocument.Load(myFile.FullName)
        Dim objNode As XmlNode
        ' The indexers return the first child element with each name. If configuration or Usuario
        ' is absent the result is Nothing and the loop fails.
        For Each objNode In myXmlDocument("configuration")("Usuario")
            If objNode.Name = "add" Then
                ' Keys are matched against the form's Name. For a form named detalleSalario they
                ' are "detalleSalario", "detalleSalarioColor1" and "detalleSalarioColor2". A value
                ' of "1" means maximised; any other value gives Normal.
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If objNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Colours are stored by name, known or the hexadecimal name of a custom colour,
                    ' as ColorDesdeNombre reads them.
                    TopLeftColor.Color = ColorDesdeNombre(objNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(objNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Order matters. Styling and default values come first, then captions and the Esc handler, and
    ''' the saved window state and colours are applied last, which repaints the gradient through
    ''' ColorChanged.
    ''' </summary>
    Private Sub detalleSalario_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub


    ''' <summary>
    ''' Sets font and text colour by runtime type name, and only for the direct children of
    ''' elControl. Controls inside a GroupBox or Panel are not visited. Each size is the matching
    ''' TAMANO global plus 0.25 points, so a TAMANO1 of 8 gives 8.25. The Funcion calls supply the
    ''' red, green and blue parts of each CONCOLOR value.
    ''' </summary>
    Public Sub AsignarEventos(ByVal elControl As Control)

        Dim ctrl As Control
        Dim Fun As New Funcion.Funcion
        Dim tam1, tam2, tam3, tam4 As Single
        tam1 = CDbl(TAMANO1) + 0.25
        tam2 = CDbl(TAMANO2) + 0.25
        tam3 = CDbl(TAMANO3) + 0.25
        tam4 = CDbl(TAMANO4) + 0.25
        For Each ctrl In elControl.Controls
            ' Names are compared as exact strings, so a control whose type has any other name, a
            ' subclass included, keeps its designer font. A Fecha control gets this group's
            ' styling and is also handled separately below.
            If (ctrl.GetType.Name = "TextBox") Or (ctrl.GetType.Name = "Fecha") Or (ctrl.GetType.Name = "TxtConta") Or (ctrl.GetType.Name = "TxtMoneda") Or (ctrl.GetType.Name = "ComboBox") Or (ctrl.GetType.Name = "FlatComboBox") Then
                ctrl.Font = New Font("Microsoft Sans Serif", tam1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(Fun.ColorRed(CONCOLOR1), Fun.ColorGreen(CONCOLOR1), Fun.ColorBlue(CONCOLOR1))
            End If
            If (ctrl.GetType.Name = "Label") Or (ctrl.GetType.Name = "GroupBox") Or (ctrl.GetType.Name = "RadioButton") Or (ctrl.GetType.Name = "Panel") Or (ctrl.GetType.Name = "DataGrid") Or (ctrl.GetType.Name = "FlatCheckBox") Then
                ctrl.Font = New Font("Microsoft Sans Serif", tam2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(Fun.ColorRed(CONCOLOR2), Fun.ColorGreen(CONCOLOR2), Fun.ColorBlue(CONCOLOR2))
            End If

            ' CheckBox shares the text-box font size but takes its colour from CONCOLOR4.
            If (ctrl.GetType.Name = "CheckBox") Then

                ctrl.Font = New Font("Microsoft Sans Serif", tam1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(Fun.ColorRed(CONCOLOR4), Fun.ColorGreen(CONCOLOR4), Fun.ColorBlue(CONCOLOR4))
            End If
            If (ctrl.GetType.Name = "Button") Then
                ctrl.Font = New Font("Microsoft Sans Serif", tam3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(Fun.ColorRed(CONCOLOR3), Fun.ColorGreen(CONCOLOR3), Fun.ColorBlue(CONCOLOR3))
            End If
            If ctrl.GetType.Name = "Fecha" Then
                ' The separator is the third character of FORMATOFECHA, so "dd/MM/yyyy" gives "/".
                ' A format shorter than three characters makes Substring throw.
                CType(ctrl, Fecha).Separador = FORMATOFECHA.Substring(2, 1)
                ctrl.Refresh()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Number of decimals for amounts, set by DecimalMoneda before the report is built.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' Clears every filter and label and sets the default range to the whole current month. Months
    ''' are not zero-padded: in April the fields become "01/4/" and "30/4/" followed by the year.
    ''' FlatCheckBox1 starts checked so the report shows its selection parameters.
    ''' </summary>
    Private Sub Limpiar()


        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label21.Text = ""
        Label22.Text = ""
        FlatCheckBox1.Checked = True
        FlatCheckBox2.Checked = False
        Fecha1.Text = ("01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString)
        Fecha2.Text = (CStr(System.DateTime.DaysInMonth(Now.Year, Now.Month)) & "/" & Now.Month.ToString & "/" & Now.Year.ToString)

    End Sub
    ''' <summary>
    ''' Returns False at the first failed rule, after showing a message and focusing the field
    ''' concerned. Both dates are required, must fall in the same month and year, and Fecha2 may not
    ''' be earlier than Fecha1. The branch and employee pairs are compared only when both ends are
    ''' filled in.
    ''' </summary>
    Function Validaciones() As Boolean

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

        If Fecha1.FechaCadena <> "" Then
            ' A range such as the 15th of one month to the 2nd of the next is rejected, and Fecha2
            ' is cleared so it has to be typed again.
            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If

        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        Else
            ' A pair with one end empty is accepted here; ArmarCondicion then applies only the
            ' bound that was given.
            If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
                If TextBox9.Text < TextBox10.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox9.Focus()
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
        End If
        Return True

    End Function
    ''' <summary>
    ''' Looks up DECIMALES for the currency in MONEDA1. A stored zero gives 0 decimals; any other
    ''' number gives CANDECIMALESIMPORTE. The lookup must return a numeric string, since CDbl of
    ''' anything else throws.
    ''' </summary>
    Private Sub DecimalMoneda()
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

    End Sub

    Private Sub infExtracto()
        Dim fecha As Date
        ' With Option Strict Off the date text is converted to a Date using the current culture.
        fecha = Fecha2.FechaCadena
        Ver = New VerInformes
        DecimalMoneda()

        Dim diasHabiles As String = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "')" + " AND ANUAL", fecha.Year, EmpCodigo)

        If diasHabiles = "" Or diasHabiles = "0" Then
            diasHabiles = "0"
        End If
        Dim numEmp, totEmpleado, tot, acu As Integer
        numEmp = 0
        totEmpleado = 0
        tot = 0
        acu = 0


        ' titulo is 1 when the selection parameters are to be printed and is passed to the report
        ' query as a byte.
        If FlatCheckBox1.Checked Then
            titulo = 1
        Else
            titulo = 0
        End If

        If FlatCheckBox2.Checked Then
            incluir = 1
        Else
            incluir = 0
        End If


        reporte = New Reportes.infExtracto
        ' Each range bound is passed as the number, a space and its description, so a branch "3"
        ' labelled "Central" becomes "3 Central". An unused bound becomes a single space.
        ' condicion carries the actual SQL filter.
        reporte.SetDataSource(informe.InfExtracto(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox10.Text.Trim & " " & Label22.Text.Trim, TextBox9.Text.Trim & " " & Label21.Text.Trim, TextBox3.Text.Trim & " " & Label6.Text.Trim, TextBox4.Text.Trim & " " & Label8.Text.Trim, condicion, CByte(titulo)))
        ' Each run creates a new VerInformes, so every click opens a further maximised viewer
        ' window.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub
    Dim porcentaje, importe As Decimal
    Dim tipo, titulo, incluir As Integer
    Dim importetotal As New TxtMoneda.TxtMoneda
    ''' <summary>
    ''' Sets captions and tooltips and attaches Salir to the form's KeyPress. It runs once from the
    ''' Load handler, so the handler is attached once.
    ''' </summary>
    Private Sub Texto()
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label20.Text = "Desde Sucursal"
        Label19.Text = "Hasta Sucursal"
        cmdGenerar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        FlatCheckBox1.Text = "Visualizar Parámetros de Selección"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Closing through Esc raises the Closing event, so settings are saved exactly as when the
    ''' window is closed by other means.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As KeyPressEventArgs)
        ' ESCAPE
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        If keyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes the window state and gradient colours back to ElriVo.xml. Only "add" nodes whose key
    ''' already exists are updated; missing keys are not created.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim asm As [Assembly] = System.Reflection.Assembly.GetExecutingAssembly

        Dim application_path As String = asm.Location
        Dim directorio As String = System.IO.Path.GetDirectoryName(application_path)
        Dim myFile As New FileInfo(directorio & "\ElriVo.xml")
        Dim myXmlDocument As XmlDocument = New XmlDocument
        myXmlDocument.Load(myFile.FullName)
        Dim objNode As XmlNode

        For Each objNode In myXmlDocument("configuration")("Usuario")
            If objNode.Name = "add" Then
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only Maximized is stored as "1". A minimised form is saved as "0" and
                    ' reopens in the Normal state.
                    If Me.WindowState = FormWindowState.Maximized Then
                        objNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        objNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' A custom colour's Name is its hexadecimal form, so colours picked outside
                    ' the named set still round-trip.
                    objNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If objNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    objNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If

        Next
        ' The whole document is written back in place. A read-only or missing file makes this
        ' throw while the form is closing.
        myXmlDocument.Save(myFile.FullName)

    End Sub


    ''' <summary>
    ''' Builds condicion from the branch pair (TextBox10 as the lower bound, TextBox9 as the upper)
    ''' and the employee pair (TextBox3 lower, TextBox4 upper). Each side is optional. Branch 2 to 5
    ''' plus only an upper employee of 40 yields "AND SS.NUMSUCURSAL &gt;= '2' AND SS.NUMSUCURSAL
    ''' &lt;= '5' AND E.NUMEMPLEADO &lt;= '40' ".
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            ' Values are written as quoted string literals with any single quote doubled, so
            ' O'Brien becomes 'O''Brien'.
            condicion = condicion + "AND SS.NUMSUCURSAL >= " & "'" & TextBox10.Text.Replace("'", "''") + "'" & " AND SS.NUMSUCURSAL <= " & "'" & TextBox9.Text.Replace("'", "''") + "' "
        End If

        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
            condicion = condicion + "AND SS.NUMSUCURSAL >= " & "'" & TextBox10.Text.Replace("'", "''") + "'"
        End If
        If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion + "AND SS.NUMSUCURSAL <= " & "'" & TextBox9.Text.Replace("'", "''") + "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO >= " & "'" & TextBox3.Text.Replace("'", "''") + "'" & " AND E.NUMEMPLEADO <= " & "'" & TextBox4.Text.Replace("'", "''") + "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO >= " & "'" & TextBox3.Text.Replace("'", "''") + "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO <= " & "'" & TextBox4.Text.Replace("'", "''") + "' "
        End If


    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()

    End Sub

    ''' <summary>
    ''' ArmarCondicion must run before infExtracto, which reads the condicion field it fills.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' Mandar al imprimir

        If Validaciones() Then
            ArmarCondicion()
            infExtracto()
        End If


    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

    ''' <summary>
    ''' Hands the text box and its label to funcion.descripcion_rango with the SUCURSAL columns,
    ''' then shows whatever message it returns.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))

    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))

    End Sub

    ''' <summary>
    ''' Any character not found in StringCadena is turned into 0 and swallowed. Enter (13) and the
    ''' asterisk (42) must therefore be in StringCadena for the checks below to ever see them.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' Verificar si es una letra, numeros, retroceso o una mascara
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        ' InStr is 1-based and returns 0 when the character is absent.
        If InStr(StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        End If

        ' ENTER
        If keyAscii = 13 Then
            TextBox9.Focus()
        End If
        ' The asterisk opens the branch search. The key chosen goes into Tag, the branch number
        ' into Text, and its description into the label.
        If keyAscii = 42 Then
            Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
            ' A zero key leaves the field and label as they were.
            If CDbl(MdBuscador.Campo_clave_tablas) <> 0 Then
                TextBox10.Tag = MdBuscador.Campo_clave_tablas
                TextBox10.Text = MdBuscador.Campo_numero_tablas
                Label22.Text = MdBuscador.Campo_descripcion_tablas
            End If
            ' The asterisk itself is never typed into the box.
            keyAscii = 0
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    ''' <summary>
    ''' Same filtering and search as TextBox10 for the upper branch bound; Enter moves on to the
    ''' employee range.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        ' Verificar si es una letra, numeros, retroceso o una mascara
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        End If

        ' ENTER
        If keyAscii = 13 Then
            TextBox3.Focus()
        End If
        If keyAscii = 42 Then
            Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
            If CDbl(MdBuscador.Campo_clave_tablas) <> 0 Then
                TextBox9.Tag = MdBuscador.Campo_clave_tablas
                TextBox9.Text = MdBuscador.Campo_numero_tablas
                Label21.Text = MdBuscador.Campo_descripcion_tablas
            End If
            keyAscii = 0
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' Same as the branch lookup, using the EMPLEADO table with surname and name as the
        ' description.
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    ''' <summary>
    ''' Upper employee bound. Enter goes to the Mostrar button, and the asterisk opens the employee
    ''' search with extra name, identity document and IPS number columns.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        ' Verificar si es una letra, numeros, retroceso o una mascara
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        End If

        ' ENTER
        If keyAscii = 13 Then
            cmdGenerar.Focus()
        End If
        If keyAscii = 42 Then
            Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
            If CDbl(MdBuscador.Campo_clave_tablas) <> 0 Then
                TextBox4.Tag = MdBuscador.Campo_clave_tablas
                TextBox4.Text = MdBuscador.Campo_numero_tablas
                ' The label is filled by a second lookup on the chosen key, with surname and name
                ' trimmed and joined by one space.
                Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            End If
            keyAscii = 0
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Lower employee bound; Enter moves to TextBox4.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        ' Verificar si es una letra, numeros, retroceso o una mascara
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        End If

        ' ENTER
        If keyAscii = 13 Then
            TextBox4.Focus()
        End If
        If keyAscii = 42 Then
            Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
            If CDbl(MdBuscador.Campo_clave_tablas) <> 0 Then
                TextBox3.Tag = MdBuscador.Campo_clave_tablas
                TextBox3.Text = MdBuscador.Campo_numero_tablas
                Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
            End If
            keyAscii = 0
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Shows whatever message the Fecha control holds after its own validation.
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' Date fields are not filtered through StringCadena. The asterisk only re-shows the control's
    ''' message.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        ' ENTER
        If keyAscii = 13 Then
            TextBox10.Focus()
        End If
        If keyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If

    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        ' ENTER
        If keyAscii = 13 Then
            Fecha2.Focus()
        End If
        If keyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If

    End Sub

    ''' <summary>
    ''' Up and Down move through a cycle: Fecha1, Fecha2, TextBox10, TextBox9, TextBox3, TextBox4
    ''' and then the Mostrar button. Up from Fecha1 goes to TextBox4. Setting Handled keeps the
    ''' arrow from also acting inside the control.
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
    ''' <summary>
    ''' Up returns to Fecha1; Down moves on to the lower branch bound.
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
    ''' <summary>
    ''' Up goes back to Fecha2; Down moves to the upper branch bound.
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
    ''' <summary>
    ''' Up goes back to the lower branch bound; Down moves to the lower employee bound.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Up goes back to the upper branch bound; Down moves to the upper employee bound.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down moves to the Mostrar button, which ends the arrow-key cycle.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                cmdGenerar.Focus()
                e.Handled = True
        End Select
    End Sub

End Class
