' Collects the employee, date, branch, department and division ranges for a final-settlement
' listing, turns them into SQL filter fragments and opens the report in a new viewer window. Each
' range box keeps only characters found in StringCadena, moves on with Enter or the arrow keys and
' opens a lookup on '*'; on leaving a box, the description of its code is shown in the label
' beside it. The Show button runs Validaciones, then ArmarCondicion to rebuild the five condicion
' fields, then infLiquidacionFinalCarga, which passes those fields and the displayed ranges to
' informe.InfControlCargaLiquidacionFinal. Window state and the two gradient colours are read from
' ElriVo.xml on load and written back to it on closing.
Imports System.IO
Imports System.Xml
Imports System.ComponentModel
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel
Public Class RangoCargaSueldoFinal
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' condicion gathers every filter, on aliases E, L, S, D and DI. condicion2 to condicion4 hold
    ''' only date filters, on ls2, LF2 and CFP, and condicion5 holds only the employee filter, on
    ''' EE. ArmarCondicion rebuilds all five and infLiquidacionFinalCarga passes them to the report
    ''' query.
    ''' </summary>
    Private condicion As String
    Private condicion2 As String
    Private condicion3 As String
    Private condicion4 As String
    Private condicion5 As String
    Private orden As String
    Private tipo As Byte
    ''' <summary>
    ''' Set to 1 when CheckBox1 is checked and to 0 otherwise, just before the report is requested;
    ''' it is the query's last argument.
    ''' </summary>
    Private versinpago As Integer
    'CODIGO PARA PINTAR EL FONDO DEL FORMULARIO'
    Dim Color1 As String
    Dim Color2 As String

    Public Sub New()
        InitializeComponent()
        Fecha1.Focus()
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor,
    ''' so the picture depends on the current size and colours and has to be repainted when either
    ''' changes.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As System.Drawing.Brush
        ' A zero-size client area, as when the form is minimized, makes the LinearGradientBrush
        ' constructor throw; the empty Catch then skips painting for that pass.
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, ClientRectangle)
        Catch
        Finally
            ' b stays Nothing when the constructor throws, so it is disposed only if it was
            ' created.
            If Not (b Is Nothing) Then
                b.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Colours are kept by name. Refresh
    ''' repaints the gradient with the new corner.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    'FIN DEL CODIGO PARA EL FONDO DEL FORMULARIO'
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'CODIGO PARA PINTAR EL FONDO DEL FORMULARIO'
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' ElriVo.xml must sit beside the assembly and contain configuration/Usuario, since
    ''' XmlDocument.Load throws if the file is missing. Only "add" elements are read. The entry
    ''' whose key equals the form name holds the window state: "1" means maximized and anything else
    ''' normal. The keys with the suffixes Color1 and Color2 hold colour names for the two gradient
    ''' corners.
    ''' </summary>
    Private Sub Configuraciones()
        Dim _ensamblado As [Assembly] = [Assembly].GetExecutingAssembly() 'Obtenemos el ensamblado de esta clase
        Dim _ubicacionEnsamblado As String = _ensamblado.Location 'la ubicación del achivo que contiene el ensamblado
        Dim _ubicacionAplicacion As String
        _ubicacionAplicacion = Path.GetDirectoryName(_ubicacionEnsamblado)
        Dim _archivoConfig As FileInfo = New FileInfo(_ubicacionAplicacion & "\ElriVo.xml")
        Dim _Configuracion As XmlDocument = New XmlDocument() 'El documento que utilizaremos para leer el archivo de configuracion
        _Configuracion.Load(_archivoConfig.FullName)
        Dim n As Xml.XmlNode
        ' The XmlDocument indexer returns the first child element with that name, or Nothing if
        ' there is none, so both configuration and Usuario must exist before the loop can start.
        For Each n In _Configuracion("configuration")("Usuario")
            If n.Name = "add" Then
                ' Each add element needs both key and value attributes: GetNamedItem returns
                ' Nothing for a missing one, and reading Value then throws. When several entries
                ' share a key, the last one read wins.
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If n.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' The three key tests are independent and matched exactly; for a form named F, the
                ' colour keys are FColor1 and FColor2.
                If (n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1") Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If (n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2") Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works on the same file and section as Configuraciones, but in reverse. Only add entries
    ''' already in the file are updated, and none are added, so a key missing from the file is never
    ''' stored. Maximized is written as "1"; normal or minimized is written as "0".
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Obtenemos el ensamblado de esta clase
        Dim _ensamblado As [Assembly] = [Assembly].GetExecutingAssembly()
        'el directorio en el que se encuentra almacenado el ensamblado. 
        'Nos proporciona un URI en el que está almacenado, 
        'con esta información obtenemos el directorio de éste 
        Dim _ubicacionEnsamblado As String = _ensamblado.Location
        '_ubicacionEnsamblado sería: C:\...\prueba_Configuracion.exe
        'el directorio en el que se encuentra almacenado el ensamblado.
        Dim _ubicacionAplicacion As String 'En nuestro caso C:\...\Prueba_Configuracion
        _ubicacionAplicacion = Path.GetDirectoryName(_ubicacionEnsamblado)
        Dim _archivoConfig As FileInfo = New FileInfo(_ubicacionAplicacion & "\ElriVo.xml")
        Dim _Configuracion As XmlDocument = New XmlDocument() 'El documento que utilizaremos para leer el archivo de configuracion
        _Configuracion.Load(_archivoConfig.FullName) 'Indicamos el archivo de configuración que deseamos leer
        Dim n As Xml.XmlNode
        For Each n In _Configuracion("configuration")("Usuario")
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        n.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        n.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                'CODIGO PARA PINTAR EL FONDO DEL FORMULARIO'
                If (n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1") Then
                    ' The colours that the pickers show when the form closes are written.
                    n.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If (n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2") Then
                    n.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
                'FIN DEL CODIGO PARA EL FONDO DEL FORMULARIO'
            End If
        Next
        ' The whole document is written back over ElriVo.xml. As on load, a missing file or
        ' missing section throws here.
        _Configuracion.[Save](_archivoConfig.FullName)
    End Sub

    ''' <summary>
    ''' Closes the form on Escape (27). Texto attaches it to the form's KeyPress, which sees keys
    ''' typed in child controls only when the form's KeyPreview is on.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns the form to its starting state. The conditions and every code box and description
    ''' label are emptied, CheckBox1 is cleared, the title-on-every-page box is checked, and the
    ''' dates are set to the current month.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        condicion2 = ""
        condicion3 = ""
        condicion4 = ""
        condicion5 = ""
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label17.Text = ""
        Label18.Text = ""
        CheckBox1.Checked = False
        ' ResetText runs before FechaDate is set, so the controls show the new defaults and not
        ' leftover text.
        Fecha1.ResetText()
        Fecha2.ResetText()
        FlatCheckBox1.Checked = True
        Fecha1.FechaDate = New Date(Now.Year, Now.Month, 1)
        ' The last day comes from DaysInMonth, so a 30-day month gives day 1 to day 30 and a
        ' 31-day month gives day 1 to day 31.
        Fecha2.FechaDate = New Date(Now.Year, Now.Month, DateTime.DaysInMonth(Now.Year, Now.Month))
        Fecha1.Focus()
    End Sub

    ''' <summary>
    ''' Sets the captions and tooltips of the fixed controls and hooks Escape to Salir. Each call
    ''' adds one more Salir handler, so it runs only once, from _Load.
    ''' </summary>
    Private Sub Texto()
        Label16.Text = "Desde Sucursal"
        Label15.Text = "Hasta Sucursal"
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label41.Text = "Desde Fecha"
        Label43.Text = "Hasta Fecha"
        FlatCheckBox1.Text = "Título en Todas las Páginas"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"

        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        Fecha1.Focus()
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters here. AsignarEventos runs first, Limpiar then sets the default values and
    ''' Texto the captions, and Configuraciones runs last so that the window state and colours from
    ''' ElriVo.xml take effect. If that file is missing, the exception is raised during Load, after
    ''' the defaults have been set.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        Fecha1.Focus()
    End Sub
    ''' <summary>
    ''' ArmarCondicion has to run between validation and the report, because
    ''' infLiquidacionFinalCarga reads the condicion fields it rebuilds. A failed check shows a
    ''' message and opens no report.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            ArmarCondicion()
            infLiquidacionFinalCarga()
        End If
    End Sub


    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Any character not found in StringCadena is swallowed, so Enter moves focus and '*' opens the
    ''' lookup only if those characters are in StringCadena.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
            If KeyAscii = 42 Then
                ' '*' opens the employee search. The '*' itself is always swallowed, whether or
                ' not a row is picked.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                ' A pick is accepted only when Campo_Clave_Tablas has a nonzero numeric value. The
                ' key goes to Tag and the employee number to Text, and the surname and first name
                ' are fetched for the label.
                If Not Val(Campo_Clave_Tablas) = 0 Then
                    TextBox3.Tag = Campo_Clave_Tablas
                    TextBox3.Text = Campo_Numero_Tablas
                    Label6.Text = Principal.funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_Clave_Tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same behaviour as TextBox3_KeyPress for the upper employee bound: Enter goes on to Fecha1,
    ''' and a picked name goes to Label8.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha1.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Not Val(Campo_Clave_Tablas) = 0 Then
                    TextBox4.Tag = Campo_Clave_Tablas
                    TextBox4.Text = Campo_Numero_Tablas
                    Label8.Text = Principal.funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_Clave_Tablas), EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Date boxes are not filtered against StringCadena. Enter moves to Fecha2, and '*' only shows
    ''' Fecha1.Mensaje; since e.Handled is not set, the '*' still reaches the control.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox7.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' The Up/Down handlers chain the fields in the order TextBox3, TextBox4, Fecha1, Fecha2,
    ''' TextBox7, TextBox8, TextBox1, TextBox2, TextBox5, TextBox6. Setting e.Handled keeps the
    ''' control from also acting on the arrow key.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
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
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Up goes back to Fecha2, and Down is consumed without moving focus. No Handles clause
    ''' attaches this handler.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Passes the box, its label, the lookup column and table, the description expression and
    ''' EmpCodigo to descripcion_rango, then shows whatever text it returns through Mensaje.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' Builds a new viewer and a new report on each call, so every click opens its own maximized
    ''' window. The displayed ranges are passed as code, two spaces and description; for example,
    ''' code 15 with description X becomes "15  X".
    ''' </summary>
    Private Sub infLiquidacionFinalCarga()
        Dim _Todas As Byte
        If FlatCheckBox1.Checked = True Then
            _Todas = 1
        Else
            _Todas = 0
        End If

        If CheckBox1.Checked = True Then
            versinpago = 1
        Else
            versinpago = 0
        End If

        Ver = New VerInformes
        reporte = New Reportes.infListadoLiquidacionFinal_266
        ' The dates go in as the controls' Text, while the filters use FechaCadena inside
        ' condicion to condicion4. The query receives the captions and the conditions separately.
        reporte.SetDataSource(informe.InfControlCargaLiquidacionFinal(Fecha1.Text, Fecha2.Text, TextBox3.Text + "  " + Label6.Text, TextBox4.Text + "  " + Label8.Text, TextBox7.Text + "  " + Label18.Text, TextBox8.Text + "  " + Label17.Text, TextBox1.Text + "  " + Label2.Text, TextBox2.Text + "  " + Label4.Text, TextBox5.Text + "  " + Label11.Text, TextBox6.Text + "  " + Label13.Text, condicion, condicion2, condicion3, condicion4, condicion5, versinpago))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Only the employee and date ranges are checked; branch, department and division ranges are
    ''' passed on as typed. A half-empty range passes the check.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            ' The employee numbers are compared as text, as they are later in SQL. For example,
            ' from "9" to "10" is rejected, because "1" sorts before "9".
            If TextBox4.Text < TextBox3.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False
            End If
        End If
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' The dates are compared as Date values, and equal dates are accepted.
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha desde debe ser Menor")
                Fecha2.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so that the value stays inside the quoted SQL literal; for
    ''' example, A'B becomes A''B.
    ''' </summary>
    Private Function EscaparSql(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Each fragment begins with AND, so the query appends it after a WHERE clause it already has.
    ''' Every range field gives one of three shapes: both bounds, only a lower bound, or only an
    ''' upper bound. An empty field adds nothing.
    ''' </summary>
    Private Sub ArmarCondicion()
        ' The fields are cleared first so that repeated clicks do not pile up old filters.
        condicion = ""
        condicion2 = ""
        condicion3 = ""
        condicion4 = ""
        condicion5 = ""
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            ' The employee range goes into two strings: condicion on alias E and condicion5 on
            ' alias EE. For example, 5 to 8 gives "AND E.NUMEMPLEADO >= '5' AND E.NUMEMPLEADO <=
            ' '8' ".
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & EscaparSql(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & EscaparSql(TextBox4.Text) & "' "
            condicion5 = condicion5 & "AND EE.NUMEMPLEADO >= '" & EscaparSql(TextBox3.Text) & "' AND EE.NUMEMPLEADO <= '" & EscaparSql(TextBox4.Text) & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & EscaparSql(TextBox3.Text) & "'"
            condicion5 = condicion5 & "AND EE.NUMEMPLEADO >= '" & EscaparSql(TextBox3.Text) & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & EscaparSql(TextBox4.Text) & "' "
            condicion5 = condicion5 & "AND EE.NUMEMPLEADO <= '" & EscaparSql(TextBox4.Text) & "' "
        End If

        ' FechaCadena is placed inside CAST as it is, so its format must be one that the server's
        ' DATETIME conversion accepts. Times of 00:00:00 and 23:59:59 make both end days count in
        ' full.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            condicion = condicion & "AND L.FECHALIQUIDACION  >= " & "CAST('" & Fecha1.FechaCadena & " 00:00:00 '" & " AS DATETIME)" & " AND L.FECHALIQUIDACION<= " & "CAST('" & Fecha2.FechaCadena & " 23:59:59 '" & " AS DATETIME) "
            condicion2 = condicion2 & "AND ls2.FECHALIQUIDACION  >= " & "CAST('" & Fecha1.FechaCadena & " 00:00:00 '" & " AS DATETIME)" & " AND ls2.FECHALIQUIDACION<= " & "CAST('" & Fecha2.FechaCadena & " 23:59:59 '" & " AS DATETIME) "
            ' For LF2 and CFP the lower bound applies to FECHADESDE and the upper bound to
            ' FECHAHASTA, so a period matches only when it lies entirely within the chosen dates.
            condicion3 = condicion3 & "AND LF2.FECHADESDE  >= " & "CAST('" & Fecha1.FechaCadena & " 00:00:00 '" & " AS DATETIME)" & " AND LF2.FECHAHASTA<= " & "CAST('" & Fecha2.FechaCadena & " 23:59:59 '" & " AS DATETIME) "
            condicion4 = condicion4 & "AND CFP.FECHADESDE  >= " & "CAST('" & Fecha1.FechaCadena & " 00:00:00 '" & " AS DATETIME)" & " AND CFP.FECHAHASTA<= " & "CAST('" & Fecha2.FechaCadena & " 23:59:59 '" & " AS DATETIME) "
        End If

        ' With only a start date, each table gets just the lower bound: the settlement date for L
        ' and ls2, and FECHADESDE for LF2 and CFP.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena = "" Then
            condicion = condicion & "AND L.FECHALIQUIDACION >= " & "CAST('" & Fecha1.FechaCadena & " 00:00:00 '" & " AS DATETIME) "
            condicion2 = condicion2 & "AND ls2.FECHALIQUIDACION >= " & "CAST('" & Fecha1.FechaCadena & " 00:00:00 '" & " AS DATETIME) "
            condicion3 = condicion3 & "AND LF2.FECHADESDE >= " & "CAST('" & Fecha1.FechaCadena & " 00:00:00 '" & " AS DATETIME) "
            condicion4 = condicion4 & "AND CFP.FECHADESDE >= " & "CAST('" & Fecha1.FechaCadena & " 00:00:00 '" & " AS DATETIME) "
        End If
        ' With only an end date, L and ls2 are limited on the settlement date and LF2 and CFP on
        ' FECHAHASTA.
        If Fecha1.FechaCadena = "" And Fecha2.FechaCadena <> "" Then
            condicion = condicion & "AND L.FECHALIQUIDACION <= " & "CAST('" & Fecha2.FechaCadena & " 23:59:59 '" & " AS DATETIME) "
            condicion2 = condicion2 & "AND ls2.FECHALIQUIDACION <= " & "CAST('" & Fecha2.FechaCadena & " 23:59:59 '" & " AS DATETIME) "
            condicion3 = condicion3 & "AND LF2.FECHAHASTA <= " & "CAST('" & Fecha2.FechaCadena & " 23:59:59 '" & " AS DATETIME) "
            condicion4 = condicion4 & "AND CFP.FECHAHASTA <= " & "CAST('" & Fecha2.FechaCadena & " 23:59:59 '" & " AS DATETIME) "
        End If

        ' The branch, department and division ranges go only into condicion, on aliases S, D and
        ' DI; the other four strings get no such filter.
        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length <> 0 Then
            condicion = condicion & "AND S.NUMSUCURSAL >= '" & EscaparSql(TextBox7.Text) & "' AND S.NUMSUCURSAL <= '" & EscaparSql(TextBox8.Text) & "' "
        End If

        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length = 0 Then
            condicion = condicion & "AND S.NUMSUCURSAL >= '" & EscaparSql(TextBox7.Text) & "'"
        End If
        If TextBox7.Text.Length = 0 And TextBox8.Text.Length <> 0 Then
            condicion = condicion & "AND S.NUMSUCURSAL <= '" & EscaparSql(TextBox8.Text) & "' "
        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & EscaparSql(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & EscaparSql(TextBox2.Text) & "' "
        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & EscaparSql(TextBox1.Text) & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & EscaparSql(TextBox2.Text) & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & EscaparSql(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & EscaparSql(TextBox6.Text) & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & EscaparSql(TextBox5.Text) & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & EscaparSql(TextBox6.Text) & "' "
        End If
    End Sub

    ''' <summary>
    ''' Looks up the branch description for the typed number in SUCURSAL and shows the returned
    ''' message.
    ''' </summary>
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.descripcion_rango(TextBox7, Label18, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        Mensaje(funcion.descripcion_rango(TextBox8, Label17, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

    End Sub

    ''' <summary>
    ''' Same pattern as the employee boxes, but for branches. Enter goes to TextBox8, and a pick
    ''' takes its label text from Campo_Descripcion_Tablas, with no second query.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox8.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Val(Campo_Clave_Tablas) = 0 Then
                    TextBox7.Tag = Campo_Clave_Tablas
                    TextBox7.Text = Campo_Numero_Tablas
                    Label18.Text = Campo_Descripcion_Tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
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
    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged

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
    ''' <summary>
    ''' Upper branch bound: Enter goes on to TextBox1, the first department box.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Val(Campo_Clave_Tablas) = 0 Then
                    TextBox8.Tag = Campo_Clave_Tablas
                    TextBox8.Text = Campo_Numero_Tablas
                    Label17.Text = Campo_Descripcion_Tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' The department boxes are described from DEPARTAMENTOEMPRESA, matched on NUMDEPARTAMENTO.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Lower department bound, filled by the department search; Enter goes to TextBox2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Val(Campo_Clave_Tablas) = 0 Then
                    TextBox1.Tag = Campo_Clave_Tablas
                    TextBox1.Text = Campo_Numero_Tablas
                    Label2.Text = Campo_Descripcion_Tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper department bound: Enter goes on to TextBox5, the first division box.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Val(Campo_Clave_Tablas) = 0 Then
                    TextBox2.Tag = Campo_Clave_Tablas
                    TextBox2.Text = Campo_Numero_Tablas
                    Label4.Text = Campo_Descripcion_Tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The division boxes are described from DIVISIONEMPRESA, matched on NUMDIVISION.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Lower division bound, filled by the division search; Enter goes to TextBox6.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Val(Campo_Clave_Tablas) = 0 Then
                    TextBox5.Tag = Campo_Clave_Tablas
                    TextBox5.Text = Campo_Numero_Tablas
                    Label11.Text = Campo_Descripcion_Tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' This is the last field in the Enter chain, so Enter moves focus to the Show button.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdMostrar.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Val(Campo_Clave_Tablas) = 0 Then
                    TextBox6.Tag = Campo_Clave_Tablas
                    TextBox6.Text = Campo_Numero_Tablas
                    Label13.Text = Campo_Descripcion_Tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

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
    ''' <summary>
    ''' Down keeps focus on TextBox6, so the arrow chain ends here.
    ''' </summary>
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up from the first employee box wraps around to TextBox6, the last division box.
    ''' </summary>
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

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub
End Class
