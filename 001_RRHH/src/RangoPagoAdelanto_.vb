Imports System.Reflection
Imports System.Xml
Imports System.IO

Partial Public Class RangoPagoAdelanto_

    ''' <summary>
    ''' Designer-style constructor: InitializeComponent must run before anything else so that the
    ''' controls used by _Load and the handlers exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    Private condicion As String
    ''' <summary>
    ''' Color1 and Color2 hold the names of the two gradient colours and are refreshed whenever
    ''' either colour picker changes.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Decimal places passed to the report queries; DecimalMoneda sets it to 0 or to
    ''' CANDECIMALESIMPORTE before each report.
    ''' </summary>
    Private canDecimales As Integer
    Private porcentaje As Decimal
    Private importe As Decimal
    ''' <summary>
    ''' Chooses what the control button does: 0 shows the report in the viewer, 1 exports it to
    ''' Excel. Only a right click on cmdcontrol changes it, and the choice lasts for later clicks.
    ''' </summary>
    Private tipo As Integer
    ''' <summary>
    ''' Rows returned by InfPagoAdelanto for the bank file. The last row supplies the debit line and
    ''' the other rows supply the credit lines.
    ''' </summary>
    Private dtBanco As DataTable
    ''' <summary>
    ''' An off-screen RichTextBox used as a text buffer. The bank file is built in it line by line
    ''' and then saved as plain text.
    ''' </summary>
    Private archivo As New RichTextBox
    ''' <summary>
    ''' Loop counter kept as a field because the bank export loops use For Me.i.
    ''' </summary>
    Private i As Integer
    ''' <summary>
    ''' Set by MonedaPredeterminada from the first row of the default-currency query, then used by
    ''' MonedaCotizacion and passed to the bank and control reports.
    ''' </summary>
    Private codmoneda As Long
    ''' <summary>
    ''' Both rates are filled by MonedaCotizacion from COTIZACION1VENTA and COTIZACION2VENTA. CDec
    ''' converts them and they are then stored as text. When no rate exists for the date, the
    ''' previous values stay.
    ''' </summary>
    Private cotizacion1 As String
    Private cotizacion2 As String

#Region " COLORES EN FORMULARIO "
    ''' <summary>
    ''' Refresh repaints the background so the gradient in OnPaintBackground shows the new colours;
    ''' the colour names are then kept for reference.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString()
        Color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the plain back colour. Any exception while building the brush or filling is
    ''' swallowed, so the background is simply left unpainted. The brush is disposed in Finally on
    ''' every path.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim backBrush As Brush = Nothing
        Try
            backBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(backBrush, Me.ClientRectangle)
        Catch
        Finally
            If backBrush IsNot Nothing Then
                backBrush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient depends on ClientRectangle, so the form repaints on every resize to stretch it
    ''' over the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Restores the saved window state and gradient colours from ElriVo.xml in the application
    ''' folder. It scans the add nodes under configuration/Usuario. A key equal to the form name
    ''' gives the maximized flag: "1" maximizes and any other value restores to normal. The keys
    ''' formed by the name plus Color1 or Color2 give colours through ColorDesdeNombre. Keys that
    ''' are absent leave the designer defaults in place.
    ''' </summary>
    Private Sub Configuraciones()
        Dim myAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim myFile As String = myAssembly.Location
        Dim appDir As String = Path.GetDirectoryName(myFile)
        Dim configSettings As New FileInfo(appDir & "\ElriVo.xml")
        Dim objXML As New XmlDocument
        objXML.Load(configSettings.FullName)

        ' Item throws if the file or the Usuario section is missing, and GetNamedItem fails on an
        ' add node without a key or value attribute. No exception is caught here, so any of these
        ' faults reaches _Load.
        For Each nodo As XmlNode In objXML("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones. It reloads the same file and writes back "1" or "0" for maximized,
    ''' and the current colour names. Only add nodes that already exist are updated; no node is
    ''' created, so a form with no entries saves nothing of its own. The whole document is then
    ''' saved in place.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim myAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim myFile As String = myAssembly.Location
        Dim appDir As String = Path.GetDirectoryName(myFile)
        Dim configSettings As New FileInfo(appDir & "\ElriVo.xml")
        Dim objXML As New XmlDocument
        objXML.Load(configSettings.FullName)

        For Each nodo As XmlNode In objXML("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Save rewrites the entire file, keeping the other forms' entries because they were loaded
        ' and left untouched.
        objXML.Save(configSettings.FullName)
    End Sub
#End Region


    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Escape (character code 27, the same value as
    ''' Keys.Escape) closes the form, which runs _Closing and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)
        If key = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears the criteria fields and their description labels. The Tag values holding the
    ''' looked-up bank and movement codes are not reset.
    ''' </summary>
    Private Sub Limpiar()
        Me.condicion = ""
        Me.Fecha1.ResetText()
        TextBox2.Text = ""
        Label4.Text = ""
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox10.Text = ""
        Label1.Text = ""
        Label22.Text = ""
    End Sub

    ''' <summary>
    ''' Sets the captions and tooltips at run time. It is called once from _Load, so the Escape
    ''' handler is attached only once.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label7.Text = "Nro. Movimiento"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco"
        Label3.Text = "Cuenta Bancaria"
        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        cmdbanco.Text = "&Generar Banco Txt"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir

    End Sub

    ''' <summary>
    ''' AsignarEventos runs first, then the fields are cleared and labelled. The saved layout is
    ''' applied last, so the restored window state and colours are the final ones.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' After the date and range checks, the movement number must match an advance (ANTICIPO)
    ''' movement on the Fecha1 date. A zero result means it does not, and focus goes back to the
    ''' number field. Only then is the bank request report opened.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() = True Then
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
            InfSolicitud()
        End If
    End Sub

    ''' <summary>
    ''' Same checks as cmdGenerar. The report output then depends on tipo, which is set by a right
    ''' click: 0 previews the control report and 1 exports it to Excel.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() = True Then
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
            If tipo = 0 Then
                infControlPagoSueldo()
            Else
                ExportarExcelDetalle()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter moves on to the movement number; asterisk (code 42) shows the date control's own
    ''' Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = Keys.Enter Then
            TextBox2.Focus()
        End If
        If key = 42 Then
            mensaje(Fecha1.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Characters not found in StringCadena are dropped by setting key to 0, which marks the event
    ''' handled. Enter moves to the bank field. Asterisk opens a lookup of advance movements for the
    ''' Fecha1 date and is also swallowed.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox1.Focus()
            End If
            If key = 42 Then
                '//comenzamos a buscar 
                Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV", "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV", "M.CODMOVI", "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", "Buscar Adelantos ", "M.CODTIPOMOV = " & ANTICIPO & " AND M.FECHAMOVI = '" & Fecha1.FechaCadena & "' AND M.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                ' A nonzero Campo_clave_tablas is taken as a selection. The chosen CODMOVI goes
                ' into Tag, the number shown is read back as NUMMOVI, and the description goes to
                ' Label4.
                If Not Campo_clave_tablas = 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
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
    ''' Same filtering as TextBox2. Asterisk searches BANCO; the chosen CODBANCO goes into Tag and
    ''' the bank number into the text. TextBox10's search and validation depend on that Tag.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                TextBox10.Focus()
            End If
            If key = 42 Then
                '//comenzamos a buscar 
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Asterisk searches bank accounts filtered by the bank code in TextBox1.Tag. Val turns an
    ''' empty Tag into 0. Enter moves on to the processing date.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = Keys.Enter Then
                Fecha4.Focus()
            End If
            If key = 42 Then
                '//comenzamos a buscar 
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves from the processing date to the crediting date; asterisk shows the control's
    ''' message.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = Keys.Enter Then
            Fecha3.Focus()
        End If
        If key = 42 Then
            mensaje(Fecha4.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Enter on the last field moves focus to the Generate button, ending the keyboard chain.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = Keys.Enter Then
            cmdGenerar.Focus()
        End If
        If key = 42 Then
            mensaje(Fecha3.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' The arrow keys walk the fields in a ring: Fecha1, TextBox2, TextBox1, TextBox10, Fecha4,
    ''' Fecha3 and back. Up from Fecha1 wraps to Fecha3. Setting Handled stops the control from
    ''' acting on the arrow itself.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down from the last field wraps to Fecha1, closing the ring started in Fecha1_KeyDown.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        mensaje(Me.Fecha1.Mensaje)
    End Sub

    ''' <summary>
    ''' descripcion_rango fills Label1 from the number typed and returns a message to show. Tag then
    ''' receives CODBANCO for that number, which the reports read later with CLng.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        mensaje(funcion.descripcion_rango(Me.TextBox1, Me.Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        Me.TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, EmpCodigo)
    End Sub

    ''' <summary>
    ''' The typed number is replaced by the NUMMOVI found for an advance on the Fecha1 date, or by 0
    ''' when none exists. The zero check then clears the field and keeps focus there. An empty field
    ''' skips the lookup.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If Me.TextBox2.Text <> "" Then
            Me.TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Me.Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", Me.TextBox2.Text, EmpCodigo)
            If Me.TextBox2.Text = 0 Then
                mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..")
                Me.TextBox2.Text = ""
                Me.Label4.Text = ""
                Me.TextBox2.Focus()
            Else
                ' This second lookup finds CODMOVI by NUMMOVI alone. The report calls rely on that
                ' Tag through CLng(TextBox2.Tag).
                Me.TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", Me.TextBox2.Text, EmpCodigo)
                Me.Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", ANTICIPO, EmpCodigo)
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Uses the bank code already stored in TextBox1.Tag. A zero result sends focus back to the
    ''' bank field so another bank or account can be chosen.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & Me.TextBox1.Tag & " AND NUMCUENTA", Me.TextBox10.Text, EmpCodigo) = 0 Then
            mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            Me.TextBox1.Focus()
        Else
        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        mensaje(Me.Fecha4.Mensaje)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        mensaje(Me.Fecha3.Mensaje)
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, focusing the offending field: the
    ''' start date, then the processing date (Fecha4), then the crediting date (Fecha3). Crediting
    ''' must not be earlier than processing; equal dates pass. CDate parses FechaCadena with the
    ''' current culture.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Me.Fecha1.FechaCadena = "" Then
            mensaje("Ingrese una fecha")
            Me.Fecha1.Focus()
            Return False
        End If
        If Me.Fecha4.FechaCadena = "" Then
            mensaje("Ingrese la Fecha de Proceso")
            Me.Fecha4.Focus()
            Return False
        End If
        If Me.Fecha3.FechaCadena = "" Then
            mensaje("Ingresela fecha de Acreditación")
            Me.Fecha3.Focus()
            Return False
        End If
        If CDate(Me.Fecha3.FechaCadena) < CDate(Me.Fecha4.FechaCadena) Then
            mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Me.Fecha3.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads DECIMALES for the currency MONEDA1. Zero means an integer currency, so canDecimales is
    ''' 0; any other value uses the CANDECIMALESIMPORTE setting instead of the stored count.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            Me.canDecimales = 0
        Else
            Me.canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Builds the bank transfer text file. After validation and the movement check, a date inside a
    ''' closed period (PROCESOCIERRE range) asks for confirmation, and No aborts. A folder is then
    ''' chosen, the currency data is loaded, and the rows are written into the buffer before saving.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() = True Then
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Me.Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." & vbCrLf & " Esta Seguro que desea Continuar..", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            Dim dlg As New FolderBrowserDialog
            Dim fileName As String
            Dim str1 As String = "Seleccione una carpeta para exportar el Archivo"
            dlg.Description = str1
            dlg.RootFolder = Environment.SpecialFolder.Desktop
            If dlg.ShowDialog = DialogResult.OK Then
                fileName = dlg.SelectedPath
                dlg.Dispose()
                ' Clearing the buffer keeps lines from an earlier export out of this file.
                archivo.Clear()
                ' Must run before the query because it sets codmoneda, canDecimales and both
                ' rates, which are passed to InfPagoAdelanto.
                MonedaPredeterminada()
                Me.dtBanco = informe.InfPagoAdelanto(Me.Fecha1.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, Me.TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, Me.TextBox1.Text, Me.TextBox10.Text, CLng(Me.TextBox1.Tag), CLng(Me.TextBox2.Tag), Me.canDecimales, UsuCodigo, Me.codmoneda, Me.cotizacion1, Me.cotizacion2)
                ' This loop starts at the last index, so only the last row is written, using the
                ' debit-side columns. For example, with 4 rows it writes row 3 only. With no rows,
                ' Math.Max gives 0 To -1 and nothing is written.
                For Me.i = Math.Max(Me.dtBanco.Rows.Count - 1, 0) To Me.dtBanco.Rows.Count - 1
                    Me.archivo.AppendText(Me.dtBanco.Rows(i).Item("SUCURSALDEBE") & Me.dtBanco.Rows(i).Item("MONCUENTADEBE") & Me.dtBanco.Rows(i).Item("NROCUENTADEBE") & Me.dtBanco.Rows(i).Item("SUBCUENTADEBE") & Me.dtBanco.Rows(i).Item("RUC") & Me.dtBanco.Rows(i).Item("MONTO") & Me.dtBanco.Rows(i).Item("FECHA") & Me.dtBanco.Rows(i).Item("CANTREGISTROS") & Me.dtBanco.Rows(i).Item("ESPACIO") & Me.dtBanco.Rows(i).Item("TIPOCUENTADEBE") & Me.dtBanco.Rows(i).Item("INDICADOR") & Me.dtBanco.Rows(i).Item("CONCEPTO") & Me.dtBanco.Rows(i).Item("CEROS") & vbCrLf)
                Next
                ' Writes every row except the last as a credit line, each followed by the debit
                ' account fields. With 4 rows these are rows 0 to 2. With 0 or 1 rows the range 0
                ' To -2 or 0 To -1 is empty.
                For Me.i = 0 To (Me.dtBanco.Rows.Count - 2)
                    Me.archivo.AppendText(Me.dtBanco.Rows(i).Item("SUCURSALCRED") & Me.dtBanco.Rows(i).Item("MONCUENTACRED") & Me.dtBanco.Rows(i).Item("NROCUENTACRED") & Me.dtBanco.Rows(i).Item("SUBCUENTACRED") & Me.dtBanco.Rows(i).Item("RUC") & Me.dtBanco.Rows(i).Item("DOCUMENTO") & Me.dtBanco.Rows(i).Item("MONTO") & Me.dtBanco.Rows(i).Item("NROREGISTRO") & Me.dtBanco.Rows(i).Item("TIPOCUENTACRED") & Me.dtBanco.Rows(i).Item("INDICADORCRED") & Me.dtBanco.Rows(i).Item("CONCEPTO") & Me.dtBanco.Rows(i).Item("SUCURSALDEBE") & Me.dtBanco.Rows(i).Item("MONCUENTADEBE") & Me.dtBanco.Rows(i).Item("NROCUENTADEBE") & Me.dtBanco.Rows(i).Item("SUBCUENTADEBE") & Me.dtBanco.Rows(i).Item("TIPOCUENTADEBE") & Me.dtBanco.Rows(i).Item("INDICADOR") & vbCrLf)
                Next
                ' A drive root such as C:\ already ends in a backslash while other folders do not,
                ' so the separator is added only when needed. The file is always named BANCO.txt
                ' and is overwritten.
                If fileName.EndsWith("\") Then
                    Me.archivo.SaveFile(fileName & "BANCO" & ".txt", RichTextBoxStreamType.PlainText)
                Else
                    Me.archivo.SaveFile(fileName & "\BANCO" & ".txt", RichTextBoxStreamType.PlainText)
                End If
                mensaje("Exportación finalizada")
            Else
                mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the control report in the viewer. The number of working days for Fecha1's month and
    ''' year must exist in DIASHABILESPORMES; an empty or "0" value stops with a message.
    ''' DecimalMoneda runs twice, once directly and once inside MonedaPredeterminada.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim controlHabiles As String
        Dim dia As Date = CDate(Me.Fecha1.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldo
        Me.DecimalMoneda()
        Me.MonedaPredeterminada()
        controlHabiles = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha1.FechaCadena & "') AND ANUAL", dia.Year, EmpCodigo)
        If controlHabiles = "" Or controlHabiles = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
        Else
            ' CDec(controlHabiles) is safe from the empty case because that case was rejected
            ' above. CLng on both Tags expects the validation handlers to have stored numeric
            ' codes.
            reporte.SetDataSource(informe.InfControlPagoAnticipoSueldo(Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.TextBox2.Text, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, Me.TextBox1.Text, Me.TextBox10.Text, CDec(controlHabiles), Me.canDecimales, UsuCodigo, Me.codmoneda, Me.cotizacion1, Me.cotizacion2, CLng(Me.TextBox1.Tag), CLng(Me.TextBox2.Tag)))
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        End If
    End Sub

    ''' <summary>
    ''' Request report: it sets only the decimal count and does not call MonedaPredeterminada. The
    ''' currency code and rates are therefore not used here.
    ''' </summary>
    Private Sub InfSolicitud()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        Me.DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitudAdelanto(Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, Me.TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, Me.TextBox1.Text, Me.TextBox10.Text, Me.canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Variant of the request report that also passes the movement code from TextBox2.Tag to
    ''' InfSolicitudAdelantoLiquidacion.
    ''' </summary>
    Private Sub InfSolicitudLiquidacion()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        Me.DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitudAdelantoLiquidacion(Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.Fecha4.FechaCadena, Me.TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, Me.TextBox1.Text, Me.TextBox10.Text, CLng(Me.TextBox2.Tag), Me.canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Builds the same control report as infControlPagoSueldo, with the same working-days check,
    ''' but exports it instead of showing it. The local reporte hides the outer variable, so the
    ''' viewer's report is left untouched.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim controlHabiles As String
        Dim dia As Date = CDate(Me.Fecha1.FechaCadena)
        Dim reporte As Reportes.InfControlPagoSueldo
        controlHabiles = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha1.FechaCadena & "') AND ANUAL", dia.Year, EmpCodigo)
        If controlHabiles = "" Or controlHabiles = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
        Else
            Me.MonedaPredeterminada()
            reporte = New Reportes.InfControlPagoSueldo
            reporte.SetDataSource(informe.InfControlPagoAnticipoSueldo(Me.Fecha1.FechaCadena, Me.Fecha3.FechaCadena, Me.TextBox2.Text, Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, Me.TextBox1.Text, Me.TextBox10.Text, CDec(controlHabiles), Me.canDecimales, UsuCodigo, Me.codmoneda, Me.cotizacion1, Me.cotizacion2, CLng(Me.TextBox1.Tag), CLng(Me.TextBox2.Tag)))
            Dim fbdExcell As New FolderBrowserDialog
            fbdExcell.ShowNewFolderButton = True
            fbdExcell.RootFolder = Environment.SpecialFolder.Desktop
            If fbdExcell.ShowDialog = DialogResult.OK Then
                Dim rutaExcell As String = fbdExcell.SelectedPath
                ' Adds the trailing backslash once so the file name can be appended directly.
                If Not rutaExcell.EndsWith("\") Then
                    rutaExcell = rutaExcell & "\"
                End If
                Dim NombreArchivo As String = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")
                ' A cancelled or empty input box gives a default name: today's date as ddMMyyyy,
                ' then the month number, then the date again.
                If NombreArchivo = "" Then
                    NombreArchivo = Date.Today.ToString("ddMMyyyy") & Now.Month & Date.Today.ToString("ddMMyyyy")
                End If
                ' ExportToDisk writes an Excel .xls file, overwriting any file of the same name.
                reporte.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, rutaExcell & NombreArchivo & ".xls")
                Dim objetoProceso As New Process
                ' The working directory is the drive of the chosen folder. For example, D:\Datos\
                ' splits on the colon into D and \Datos\, giving D:.
                Dim ruta() As String = rutaExcell.Split(":")
                objetoProceso.StartInfo.WorkingDirectory = ruta(0) & ":"
                objetoProceso.StartInfo.FileName = rutaExcell & NombreArchivo & ".xls"
                ' Starting the .xls file opens it in the program associated with that extension.
                ' Close only releases the Process object and leaves the opened program running.
                objetoProceso.Start()
                objetoProceso.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a right click is handled here. A "2" selects Excel export and any other answer,
    ''' including Cancel, selects preview. The value is kept in tipo for the next left click.
    ''' </summary>
    Private Sub cmdcontrol_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim controlReporte As String
            controlReporte = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Visualizar " & vbCrLf & "2 Exportar a Excell", "", "", -1, -1)
            If controlReporte = "2" Then
                Me.tipo = 1
            Else
                Me.tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the first row of the default currency from Predeterminado and stores its code. It then
    ''' refreshes the decimal count and the exchange rates, in that order, because MonedaCotizacion
    ''' needs codmoneda. Errors are shown and not rethrown, so the caller goes on with the previous
    ''' values.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New DataTable
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If Not dt.Rows.Count = 0 Then
                Me.codmoneda = CLng(dt.Rows(0).Item("CODMONEDA"))
                DecimalMoneda()
                MonedaCotizacion()
            Else
                mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            mensaje(ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the sale rates for codmoneda on the Fecha1 date. With no row, a message is shown
    ''' and the previous rates remain in use. The table is disposed in Finally whether or not the
    ''' query fails.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, Me.codmoneda, Me.Fecha1.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                Me.cotizacion1 = CDec(dt.Rows(0).Item("COTIZACION1VENTA"))
                Me.cotizacion2 = CDec(dt.Rows(0).Item("COTIZACION2VENTA"))
            Else
                mensaje("No existe una cotización cargada para la fecha " & Me.Fecha1.Text & "")
            End If
        Catch ex As Exception
            mensaje(ex.Message)
        Finally
            dt.Dispose()
        End Try
    End Sub

End Class
