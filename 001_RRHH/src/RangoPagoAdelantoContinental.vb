#Region "Imports"
Imports System.IO
Imports System.Xml
#End Region
''' <summary>
''' Windows form that filters salary advance movements by date range, movement number range and bank
''' account, then either shows a control report or writes bank payment text files. The background is
''' a diagonal gradient between two colour pickers, and the window state and both colours are saved
''' per form in an XML settings file. Lookups, validation, query building and currency setup all go
''' through shared helpers such as funcion, informe and Buscar_Tabla.
''' </summary>
Public Class RangoPagoAdelantoContinental

    ' ===========================================================================================
    ' === COLORES DEL FORMULARIO
    ' ===========================================================================================
#Region "Colores"
    ' Refresca el formulario cuando cambia un color
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh forces OnPaintBackground to run again, so the new gradient shows at once.
        Refresh()
        ' Color.Name gives a named colour such as "Red" or a hex ARGB string for unnamed colours;
        ' the saved text is later turned back into a colour by ColorDesdeNombre.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ' Sobrecarga el metodo de repintado del formulario
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' The brush is declared outside the Try so the Finally block can dispose it even when the
        ' constructor or the fill throws.
        Dim pincel As Brush = Nothing
        Try
            ' ForwardDiagonal runs the blend from TopLeftColor in the upper-left corner to
            ' BottomRightColor in the lower-right, so the gradient depends on the current client
            ' size.
            pincel = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(pincel, ClientRectangle)
        Catch
            ' No hacer nada si ocurre una excepcion al rellenar el rectangulo
        Finally
            ' If the constructor threw, pincel is still Nothing, and this check stops Dispose from
            ' being called on a null reference.
            If Not pincel Is Nothing Then
                pincel.Dispose()
            End If
        End Try
    End Sub

    'Repinta el formulario sobrecargando el evento Resize del formulario
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The gradient is stretched over the whole client area, so after a resize the entire form
        ' must be repainted, not just the newly exposed strip.
        Refresh()
    End Sub

    ' Configuraciones
    Private Sub Configuraciones()
        ' Reads this form's saved window state and colours from ElriVo.xml in the folder of the
        ' running assembly. Only the "add" children of configuration/Usuario are read, and each is
        ' matched on its key attribute.
        Dim oDoc As XmlDocument
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim archconfig As FileInfo
        ' The path is built from the assembly location, not the working directory, so the file is
        ' found however the program is launched; Load throws if it is missing.
        archconfig = New FileInfo(System.IO.Path.GetDirectoryName(ensamblado.Location) + "\ElriVo.xml")
        oDoc = New XmlDocument()
        oDoc.Load(archconfig.FullName)
        ' Indexing configuration and then Usuario returns Nothing if either element is absent, so
        ' the file must contain both.
        For Each NodeLevel2 As XmlNode In oDoc("configuration")("Usuario")
            If NodeLevel2.Name = "add" Then
                ' A key equal to the form Name holds the window state: "1" maximizes, and any
                ' other value gives a normal window.
                If NodeLevel2.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If NodeLevel2.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                ' Keys ending in Color1 and Color2 hold the two gradient colours; assigning them
                ' raises ColorChanged, which repaints and updates the Color1 and Color2 fields.
                If NodeLevel2.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(NodeLevel2.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If NodeLevel2.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(NodeLevel2.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the current window state and colours back into the same XML entries that
    ''' Configuraciones reads. Only entries that already exist are updated; no new "add" node is
    ''' created for a form or colour key that is missing.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim oDoc As XmlDocument
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim archconfig As FileInfo
        archconfig = New FileInfo(System.IO.Path.GetDirectoryName(ensamblado.Location) + "\ElriVo.xml")
        oDoc = New XmlDocument()
        oDoc.Load(archconfig.FullName)

        For Each NodeLevel2 As XmlNode In oDoc("configuration")("Usuario")
            If NodeLevel2.Name = "add" Then
                If NodeLevel2.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Mirrors the reading rule in Configuraciones: maximized is stored as "1", and
                    ' minimized or normal is stored as "0".
                    If WindowState = FormWindowState.Maximized Then
                        NodeLevel2.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        NodeLevel2.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If NodeLevel2.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    NodeLevel2.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If NodeLevel2.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    NodeLevel2.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is written back, so entries for other forms in the same file are kept
        ' unchanged.
        oDoc.Save(archconfig.FullName)
    End Sub

#End Region

#Region "Declaraciones"
    ''' <summary>
    ''' SQL fragment built by ArmarCondicion from the movement number range and passed to both the
    ''' report query and the bank export query.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Colour names kept up to date by ColorChanged.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Number of decimals passed to the bank export query, set by DecimalMoneda.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim tipo As Integer
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Hidden RichTextBox used as a text buffer: export lines are appended to it and then saved as
    ''' plain text. It is cleared before each export.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Shared loop index used by both export routines.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Currency key of the default currency, filled by MonedaPredeterminada and used for the
    ''' exchange rate lookup and the export query.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Sale exchange rates filled by MonedaCotizacion. They are stored as strings after a Decimal
    ''' conversion, so their text depends on the current culture.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    Dim row As DataRow
    Dim ds As DataSet
    Private Direccion As String
    Dim sentSistema As New Funcion.Sistema
    Dim sentFuncion As New Funcion.Funcion


#End Region

#Region "Control de Informe"
    ''' <summary>
    ''' Wired to the form's KeyPress in Texto. Escape has key code 27, which equals the character
    ''' code of the Escape key, so comparing Asc with Keys.Escape detects it.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Select Case Asc(e.KeyChar)
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Returns every criterion to empty. Because condicion is cleared too, a later report has no
    ''' movement number filter until ArmarCondicion runs again.
    ''' </summary>
    Private Sub Limpiar()

        condicion = ""
        Fecha1.ResetText()
        TextBox2.Text = ""
        TextBox3.Text = ""
        Label4.Text = ""
        Label8.Text = ""
        Fecha2.ResetText()
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox10.Text = ""
        Label1.Text = ""
        Label22.Text = ""
        ' Undoes the read-only state that CheckBox1_CheckedChanged puts on the "from" movement
        ' box.
        TextBox2.ReadOnly = False

    End Sub
    ''' <summary>
    ''' Sets captions and tooltips in code and hooks the Escape handler. Because it runs from Load,
    ''' the handler is added once per form instance.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Desde Fecha Proceso"
        Label7.Text = "Proceso.Desde*"
        Label10.Text = "Hasta Fecha Proceso"
        Label9.Text = "Proceso.Hasta*"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco*"
        Label3.Text = "Cuenta Bancaria*"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")

        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters here: Limpiar and Texto prepare the controls first, and Configuraciones runs
    ''' last so the saved window state and colours are applied on top of them.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' ArmarCondicion must run before infControlPagoSueldo, because the report query reads the
    ''' condicion field that it builds.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click

        If Validaciones() Then
            ArmarCondicion()
            infControlPagoSueldo()
        End If

    End Sub
#End Region

#Region "KeyPress"
    ''' <summary>
    ''' Enter (13) moves to the date-to field, and '*' (42) shows the date control's own Mensaje
    ''' text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            Fecha2.Focus()
        ElseIf KeyAscii = 42 Then
            mensaje(Fecha1.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Keys not in StringCadena are swallowed. Enter moves on to the "to" movement box, and '*'
    ''' opens the advance movement search, but only once Fecha1 holds a date.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim sql As String
        Dim Buscan As String
        Dim Retorna As String
        Dim Titulos As String
        Dim MensajeBusqueda As String
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
            If Fecha1.FechaCadena <> "" Then
                If KeyAscii = 42 Then

                    sql = "MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV INNER JOIN SUCURSAL S ON M.CODSUCURSAL=S.CODSUCURSAL "
                    Retorna = "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV + '- Sucural:'+ DESSUCURSAL "
                    Buscan = "M.CODMOVI"
                    Titulos = "CONVERT(VARCHAR(10),M.FECHAMOVI,103)"
                    MensajeBusqueda = "Buscar Adelantos "
                    ' The search filter restricts results to movements of type ANTICIPO dated
                    ' between Fecha1 and Fecha2, joined with their type and branch for the
                    ' displayed description.
                    Buscar_Tabla(sql, Retorna, Buscan, Titulos, MensajeBusqueda, "M.CODTIPOMOV = " & ANTICIPO & " AND M.FECHAMOVI >= '" & Fecha1.FechaCadena & "'AND M.FECHAMOVI <= '" & Fecha2.FechaCadena & "' AND M.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")

                    ' Buscar_Tabla leaves the chosen key in Campo_clave_tablas; a value of 0 means
                    ' nothing was picked, and the box is then left as it was.
                    If Campo_clave_tablas <> 0 Then
                        ' The Tag holds the internal movement key (CODMOVI), while the Text shows
                        ' the user-facing movement number (NUMMOVI) looked up from that key.
                        TextBox2.Tag = Campo_clave_tablas
                        TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
                        Label4.Text = Campo_descripcion_tablas
                    End If
                    ' Setting KeyAscii to 0 marks the '*' as consumed, so it never appears in the
                    ' box.
                    KeyAscii = 0
                End If
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to the account box, and '*' opens the bank search. The Tag gets the bank key and
    ''' the Text gets the bank number, which TextBox10 later uses to filter its search and
    ''' validation.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox10.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' The account search is limited to the bank whose key is in TextBox1.Tag, so a bank must be
    ''' chosen first. Val turns an empty Tag into 0.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha4.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Enter moves to Fecha3, and '*' shows the control's Mensaje.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            Fecha3.Focus()
        ElseIf KeyAscii = 42 Then
            mensaje(Fecha4.Mensaje)
        End If
    End Sub
#End Region

#Region "KeyDown"
    ''' <summary>
    ''' Up and Down arrows walk the same ring of fields as Enter: Fecha1, Fecha2, TextBox2,
    ''' TextBox3, TextBox1, TextBox10, Fecha4, Fecha3 and the control button. Up from Fecha1 wraps
    ''' to Fecha3.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                ' Marking the key handled stops the date control from also treating the arrow as a
                ' change to its value.
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Texbox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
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
    ''' <summary>
    ''' Arrow movement around the processing date, between the account box and Fecha3.
    ''' </summary>
    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select

    End Sub
    ''' <summary>
    ''' Down from Fecha3 goes to the control button, the same as Enter in Fecha3_KeyPress.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                cmdcontrol.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
#End Region

#Region "Validated"
    ''' <summary>
    ''' Shows any message from the date control, and if the date is still empty, asks for it and
    ''' puts focus back on the field.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Dim msg As String
        msg = Fecha1.Mensaje
        mensaje(msg)
        If Fecha1.FechaCadena = "" Then
            msg = "Por favor ingrese la Fecha del Movimento para continuar"
            mensaje(msg)
            Fecha1.Focus()
        End If

    End Sub
    ''' <summary>
    ''' descripcion_rango fills Label1 with the bank description and returns the message to show.
    ''' The Tag is then set to the bank key for the typed number, which TextBox10 depends on.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Dim msg As String
        msg = funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo)
        mensaje(msg)
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)

    End Sub
    ''' <summary>
    ''' Replaces the typed movement number with the result of the lookup, which is 0 when there is
    ''' no ANTICIPO movement with that number in the Fecha1 to Fecha2 range.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text <> "" Then
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI >= ' " & Fecha1.FechaCadena & "' AND FECHAMOVI <= ' " & Fecha2.FechaCadena & "'AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo)
            If TextBox2.Text = 0 Then
                mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..")
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
            Else
                ' Once the number is confirmed, the Tag is set to its CODMOVI key, and Label4
                ' shows the description of the ANTICIPO movement type instead of one tied to this
                ' movement.
                TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox2.Text, EmpCodigo)
                Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", ANTICIPO, EmpCodigo)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Checks that the typed account number belongs to the bank in TextBox1.Tag. A result of 0
    ''' sends focus back to the bank so both can be chosen again.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Dim msg As String
        msg = funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo)
        If msg = 0 Then
            mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        End If
    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Dim msg As String
        msg = Fecha4.Mensaje
        mensaje(msg)

    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Dim msg As String
        msg = Fecha3.Mensaje
        mensaje(msg)
    End Sub
#End Region

#Region "Funciones"
    ''' <summary>
    ''' Checks that the dates are present and ordered so that Fecha1 &lt;= Fecha4 &lt;= Fecha3. For
    ''' example, with Fecha1 01/03, Fecha4 05/03 and Fecha3 04/03, the Fecha3 check fails and focus
    ''' moves to Fecha3. Fecha2 is not checked here.
    ''' </summary>
    Function Validaciones() As Boolean

        If Fecha1.FechaCadena = "" Then
            mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If
        If Fecha4.FechaCadena = "" Then
            mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        End If
        ' CDate parses FechaCadena with the current culture, so the text must be a date that
        ' culture can read.
        If CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
            mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación")
            Fecha4.Focus()
            Return False
        End If
        If Fecha3.FechaCadena = "" Then
            mensaje("Ingrese la fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If
        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If
        ' Val turns empty text into 0. So with "15" in TextBox2 and an empty TextBox3, 15 > 0 and
        ' the check fails, while an empty TextBox2 always passes.
        If Val(TextBox2.Text) > Val(TextBox3.Text) Then
            mensaje("La fecha desde no puedo ser mayor al hasta")
            TextBox2.Focus()
            Return False
        End If
        Return True


    End Function
    ''' <summary>
    ''' Chooses the decimals for amounts from the currency MONEDA1: a currency stored with 0
    ''' decimals gets 0, and any other gets CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
#End Region

#Region "Metodos"
    ''' <summary>
    ''' Builds Aplipago.txt from the bank query. It first checks for a closed liquidation period,
    ''' lets the user decide whether to continue, and then asks for a target folder.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Validaciones() = True Then
            ' A closure record whose FECHADESDE to FECHAHASTA range covers Fecha1 makes the lookup
            ' return a key above 0. The user can still choose to continue.
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." & vbNewLine & " Esta Seguro que desea Continuar..", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = vbNo Then
                    Exit Sub
                End If
            End If
            Dim BuscaDir As New FolderBrowserDialog
            Dim ruta As String
            BuscaDir.Description = "Seleccione una carpeta para exportar el Archivo"
            BuscaDir.RootFolder = System.Environment.SpecialFolder.Desktop
            If BuscaDir.ShowDialog = DialogResult.OK Then
                ruta = BuscaDir.SelectedPath
                BuscaDir.Dispose()
                archivo.Clear()

                ' MonedaPredeterminada must run before the query, because it sets codmoneda,
                ' canDecimales and both exchange rates that are passed in.
                MonedaPredeterminada()
                dtBanco = informe.InfPagoAdelantoContinental(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, condicion)
                ' The loop runs only for the last row, which is written first as the debit line
                ' built from the DEBE columns and totals such as CANTREGISTROS. With 5 rows, row 4
                ' is written here and rows 0 to 3 in the next loop.
                For i = dtBanco.Rows.Count - 1 To dtBanco.Rows.Count - 1
                    ' Fields are joined with no separator, so each column value must already carry
                    ' the width and padding the file layout needs.
                    archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("FECHA") & dtBanco.Rows(i).Item("CANTREGISTROS") & dtBanco.Rows(i).Item("ESPACIO") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & dtBanco.Rows(i).Item("INDICADOR") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("CEROS") & vbNewLine)
                Next
                ' Every row except the last becomes a credit line, joining that employee's CRED
                ' account fields with the debit account and the amount.
                For i = 0 To dtBanco.Rows.Count - 2
                    archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALCRED") & dtBanco.Rows(i).Item("MONCUENTACRED") & dtBanco.Rows(i).Item("NROCUENTACRED") & dtBanco.Rows(i).Item("SUBCUENTACRED") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("DOCUMENTO") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("NROREGISTRO") & dtBanco.Rows(i).Item("TIPOCUENTACRED") & dtBanco.Rows(i).Item("INDICADORCRED") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & dtBanco.Rows(i).Item("INDICADOR") & vbNewLine)
                Next
                ' SelectedPath can end with a backslash, for example at a drive root, so the
                ' separator is added only when it is missing.
                If ruta.EndsWith("\") Then
                    archivo.SaveFile(ruta & "Aplipago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(ruta & "\Aplipago.txt", RichTextBoxStreamType.PlainText)
                End If
                mensaje("Exportación finalizada")
            Else
                mensaje("Seleccione una carpeta para exportar el Archivo")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds the optional movement number filter. Doubling single quotes keeps the typed text
    ''' inside the quoted SQL literal. For example, "10" and "20" give "AND M.nummovi&gt;= '10' AND
    ''' M.nummovi &lt;= '20' ".
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        Dim desde As String = Replace(TextBox2.Text, "'", "''")
        Dim hasta As String = Replace(TextBox3.Text, "'", "''")
        If TextBox2.Text.Length <> 0 And TextBox3.Text.Length <> 0 Then
            condicion = condicion & "AND M.nummovi>= '" & desde & "' AND M.nummovi <= '" & hasta & "' "
        End If
        ' With only "from" filled, the range is open above; with only "to" filled, it is open
        ' below; with both empty, condicion stays empty and no number filter applies.
        If TextBox2.Text.Length <> 0 And TextBox3.Text.Length = 0 Then
            condicion = condicion & "AND M.nummovi >= '" & desde & "'"
        End If
        If TextBox2.Text.Length = 0 And TextBox3.Text.Length <> 0 Then
            condicion = condicion & "AND M.nummovi <= '" & hasta & "' "
        End If

    End Sub
    ''' <summary>
    ''' Opens the control listing in a report viewer window. The data comes from InfListadoAdelanto
    ''' for the Fecha1 to Fecha2 range, filtered by ANTICIPO and condicion.
    ''' </summary>
    Private Sub infControlPagoSueldo()

        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoAnticipoContinental
        ' This call passes the displayed Text of the date controls, not FechaCadena as the other
        ' queries do.
        reporte.SetDataSource(informe.InfListadoAdelanto(Fecha1.Text, Fecha2.Text, EmpCodigo, ANTICIPO, condicion))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        ' Show is not modal, so the form stays usable while the report is open.
        Ver.Show()

    End Sub
    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub
#End Region

#Region "Moneda"
    ''' <summary>
    ''' Loads the default currency and then, in order, its decimals and exchange rates.
    ''' MonedaCotizacion needs codmoneda to be set first.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim moneda As New DataTable

        Try


            ' The currency table is searched with PRIORIDAD passed as the ordering column; the
            ' first row returned is taken as the default.
            moneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If moneda.Rows.Count <> 0 Then

                codmoneda = moneda.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                ' When no default exists, codmoneda, canDecimales and the rates keep whatever
                ' values they had before, and the export still goes ahead with them.
                mensaje("No existe una moneda predeterminada")
            End If

        Catch
            ' Errors are rethrown to the click handler, unlike in MonedaCotizacion, which only
            ' shows them.
            Throw
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Reads the sale exchange rates of codmoneda for the Fecha1 date. Errors are shown as messages
    ''' and not thrown, so the export goes on with the earlier rate values.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtcotizacion As New DataTable
        Try
            dtcotizacion = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
            If dtcotizacion.Rows.Count <> 0 Then
                ' CDec fails on a null column, and that error lands in the Catch below as a
                ' message.
                cotizacion1 = CDec(dtcotizacion.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtcotizacion.Rows(0).Item("COTIZACION2VENTA"))

            Else
                mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "")
            End If

        Catch ex As Exception
            mensaje(ex.Message)
        Finally
            ' The table is disposed on every path, including the error and no-rate paths.
            dtcotizacion.Dispose()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Turns the "from" movement box read-only and clears it, its key and its label; Limpiar turns
    ''' read-only off again.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TextBox2.ReadOnly = True
        TextBox2.Text = ""
        TextBox2.Tag = 0
        Label4.Text = ""
    End Sub

    ''' <summary>
    ''' Builds Webpago.txt with one comma-separated line per row of the bank query. The TextBox2
    ''' movement number must first be confirmed as an ANTICIPO movement in the Fecha1 to Fecha2
    ''' range.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click
        If Validaciones() = True Then
            Dim j As Integer = 0
            ' The same lookup as TextBox2_Validated; a result of 0 stops the export and sends
            ' focus back to the movement number.
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI >= ' " & Fecha1.FechaCadena & "' AND FECHAMOVI <= ' " & Fecha2.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub


            End If
            Dim BuscaDir As New FolderBrowserDialog
            Dim ruta As String
            BuscaDir.Description = "Seleccione una carpeta para exportar el Archivo"
            BuscaDir.RootFolder = System.Environment.SpecialFolder.Desktop
            If BuscaDir.ShowDialog = DialogResult.OK Then
                ruta = BuscaDir.SelectedPath
                BuscaDir.Dispose()
                archivo.Clear()
                ' The filter is rebuilt here so the export uses the current "from" and "to"
                ' numbers, even if the control report was never run.
                ArmarCondicion()
                MonedaPredeterminada()
                dtBanco = informe.InfPagoAdelantoContinental(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, _
                                                             Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, _
                                                             HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                                                             VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                                             HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, _
                                                             PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, _
                                                             ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, _
                                                             canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, _
                                                             Me.condicion)
                ' Unlike Aplipago.txt, every row is written, with no separate debit line.
                For i = 0 To dtBanco.Rows.Count - 1
                    ' Each value is wrapped in double quotes. The account field joins
                    ' SUBCUENTADEBE, SUCURSALDEBE, NROCUENTADEBE and SUBCUENTADEBE2, and ".00" is
                    ' added to MONTO as text. For example, a MONTO of 500000 is written as
                    ' "500000.00", and the line ends with "NO".
                    archivo.AppendText("""" & dtBanco.Rows(i).Item("CI") & """" & "," & """" & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE2") & """" & "," & """" & dtBanco.Rows(i).Item("CONCEPTO") & """" & "," & """" & dtBanco.Rows(i).Item("MONTO") & ".00" & """" & "," & """" & "NO" & """" & vbNewLine)
                Next
                ' The separator is added only when the chosen path does not already end in a
                ' backslash.
                If ruta.EndsWith("\") Then
                    archivo.SaveFile(ruta & "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(ruta & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If
                mensaje("Exportación finalizada")
            Else
                mensaje("Seleccione una carpeta para exportar el Archivo")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Arrow movement for the "to" movement box: Up goes to the "from" box and Down goes to the
    ''' bank.
    ''' </summary>
    Private Sub TextBox3_KeyDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Same search as TextBox2_KeyPress, limited to ANTICIPO movements between Fecha1 and Fecha2,
    ''' but the result fills the "to" number, TextBox3.Tag and Label8.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim sql As String
        Dim Buscan As String
        Dim Retorna As String
        Dim Titulos As String
        Dim MensajeBusqueda As String
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
            If Fecha1.FechaCadena <> "" Then
                If KeyAscii = 42 Then
                    sql = "MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV INNER JOIN SUCURSAL S ON M.CODSUCURSAL=S.CODSUCURSAL "
                    Retorna = "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV + '- Sucural:'+ DESSUCURSAL "
                    Buscan = "M.CODMOVI"
                    Titulos = "CONVERT(VARCHAR(10),M.FECHAMOVI,103)"
                    MensajeBusqueda = "Buscar Adelantos "
                    Buscar_Tabla(sql, Retorna, Buscan, Titulos, MensajeBusqueda, "M.CODTIPOMOV = " & ANTICIPO & " AND M.FECHAMOVI >= '" & Fecha1.FechaCadena & "'AND M.FECHAMOVI <= '" & Fecha2.FechaCadena & "' AND M.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")

                    If Campo_clave_tablas <> 0 Then
                        TextBox3.Tag = Campo_clave_tablas
                        TextBox3.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
                        Label8.Text = Campo_descripcion_tablas
                    End If
                    KeyAscii = 0
                End If
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If TextBox3.Text <> "" Then
            ' Replaces the typed "to" number with the looked-up NUMMOVI, or 0 when no ANTICIPO
            ' movement with that number exists in the date range.
            TextBox3.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI>= ' " & Fecha1.FechaCadena & "' AND FECHAMOVI<= ' " & Fecha2.FechaCadena & "'AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox3.Text, EmpCodigo)
            If TextBox3.Text = 0 Then
                mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..")
                TextBox3.Text = ""
                Label8.Text = ""
                TextBox3.Focus()
            Else
                ' The Tag gets the CODMOVI key of the confirmed number, and Label8 gets the
                ' ANTICIPO type description.
                TextBox3.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox3.Text, EmpCodigo)
                Label8.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", ANTICIPO, EmpCodigo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Down from Fecha2 jumps to the account box, whereas Enter in Fecha2_KeyPress moves to
    ''' TextBox2.
    ''' </summary>
    Private Sub Fecha2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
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
    ''' Enter moves to the "from" movement box, and '*' shows the control's Mensaje.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox2.Focus()
        ElseIf KeyAscii = 42 Then
            mensaje(Fecha2.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Enter moves straight to the control button, which ends the Enter chain of the form.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            cmdcontrol.Focus()
        ElseIf KeyAscii = 42 Then
            mensaje(Fecha3.Mensaje)
        End If
    End Sub

    Private Sub Fecha4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.TextChanged

    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub
End Class
