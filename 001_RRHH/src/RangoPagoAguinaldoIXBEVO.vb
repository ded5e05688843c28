Public Class RangoPagoAguinaldoIXBEVO
    ''' <summary>
    ''' Cleared by Limpiar; TextBox2_KeyPress declares a local of the same name, so its lookup
    ''' condition never touches this field.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Color1 and Color2 hold the colour names captured in ColorChanged; _Closing reads the pickers
    ''' directly rather than these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal places passed to every report call. DecimalMoneda or infSueldosJornalesSemestrales
    ''' set it; any other path reads whatever the last of those left, or zero if neither has run.
    ''' </summary>
    Private canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' 0 sends the control button to the report viewer, 1 to the Excel export; only the right-click
    ''' on cmdcontrol changes it, and it starts at 0.
    ''' </summary>
    Dim tipo As Integer
    Dim dtBanco As DataTable
    'Creamos un rich textbox
    Dim archivo As New RichTextBox
    Dim i As Integer
    ''' <summary>
    ''' Currency code used by MonedaCotizacion; InformeExcel forces it to 1 and MonedaPredeterminada
    ''' takes it from the company's default currency.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Rates kept as text: MonedaCotizacion converts Decimal values into these String fields, and
    ''' InformeExcel overwrites cotizacion1 before passing both to the spreadsheet query.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    ''' <summary>
    ''' Refresh repaints the gradient with the new picker colours before their names are recorded.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of a flat background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Drawing.Brush = Nothing

        ' A failure while creating the brush or filling is caught and dropped, leaving the
        ' background as it was, and Finally still disposes the brush if it was created.
        Try
            brush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The gradient depends on ClientRectangle, so a resize must repaint or the old gradient would
    ''' be stretched or partly left.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Applies saved per-form settings. It reads ElriVo.xml from the folder of the running assembly
    ''' and matches entries by this form's Name.
    ''' </summary>
    Private Sub Configuraciones()
        Dim FileXML As System.IO.FileInfo
        Dim NameFile As String
        Dim NodoXML As Xml.XmlNode
        Dim ensamblado As System.Reflection.Assembly
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        NameFile = ensamblado.Location
        Dim carpeta As String
        carpeta = System.IO.Path.GetDirectoryName(NameFile.ToString)
        FileXML = New System.IO.FileInfo(carpeta & "\ElriVo.xml")

        Dim xmldoc As New Xml.XmlDocument
        xmldoc.Load(FileXML.FullName)
        ' Walks the children of configuration/Usuario; only "add" elements are read, each
        ' supplying a key and a value attribute.
        For Each NodoXML In xmldoc("configuration")("Usuario")
            If NodoXML.Name = "add" Then
                ' The key equal to the form name holds the window state: "1" maximizes, and any
                ' other value restores Normal.
                If NodoXML.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If NodoXML.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized

                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' Keys formed as form name plus "Color1" or "Color2" hold the gradient colours,
                ' which ColorDesdeNombre turns from their stored names back into colours.
                If NodoXML.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color1") Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(NodoXML.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If NodoXML.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color2") Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(NodoXML.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next


    End Sub
    ''' <summary>
    ''' Mirror of Configuraciones: it finds the same entries and writes the current window state and
    ''' colour names back before the form closes.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim FileXML As System.IO.FileInfo
        Dim NameFile As String
        Dim NodoXML As Xml.XmlNode
        Dim ensamblado As System.Reflection.Assembly
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        NameFile = ensamblado.Location
        Dim carpeta As String
        carpeta = System.IO.Path.GetDirectoryName(NameFile.ToString)
        FileXML = New System.IO.FileInfo(carpeta & "\ElriVo.xml")

        Dim xmldoc As New Xml.XmlDocument
        xmldoc.Load(FileXML.FullName)
        For Each NodoXML In xmldoc("configuration")("Usuario")
            If NodoXML.Name = "add" Then
                If NodoXML.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Stores "1" only for Maximized; a minimized form is saved as "0", like
                    ' Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        NodoXML.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        NodoXML.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If NodoXML.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color1") Then
                    NodoXML.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If NodoXML.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color2") Then
                    NodoXML.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If

        Next
        ' Only values of entries already present are changed; keys that do not exist are not
        ' added, so the form must already have its entries in the file for anything to persist.
        xmldoc.Save(FileXML.FullName)


    End Sub
    ''' <summary>
    ''' Form-wide key handler attached in Texto; character code 27 is Escape, which closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = (Microsoft.VisualBasic.Asc(e.KeyChar))

        If key = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears inputs and labels but not the Tag values of TextBox1 and TextBox2, which keep their
    ''' codes until the next lookup or validation replaces them.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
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
    ''' Sets captions and tooltips; the "&amp;" in each button caption makes the following letter
    ''' its Alt access key.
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
        cmdbanco.Text = "&Generar Banco Excel"

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")
        ' Added at runtime because Salir has no Handles clause; Texto runs once per Load, so the
        ' handler is attached once.
        AddHandler Me.KeyPress, AddressOf Salir

    End Sub
    ''' <summary>
    ''' Configuraciones runs last so the saved window state and colours are applied after the other
    ''' setup steps.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' Builds the bank request report only when the dates pass and the movement number exists for
    ''' Fecha1.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then

            ' The condition is left open at NUMMOVI with the typed number passed separately, the
            ' pattern used for each Validar_Tabla call here; a result of 0 means no aguinaldo
            ' movement with that number on Fecha1.
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " + Fecha1.FechaCadena + "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If

            InfSolicitud()
        End If
    End Sub

    ''' <summary>
    ''' Same checks as cmdGenerar, then tipo decides between the on-screen control report and the
    ''' Excel export of it.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then

            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " + Fecha1.FechaCadena + "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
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
    ''' Character code 13 is Enter and moves to the movement number; 42 is '*' and shows the date
    ''' control's message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = (Microsoft.VisualBasic.Asc(e.KeyChar))

        If key = 13 Then
            TextBox2.Focus()
        End If
        If key = 42 Then mensaje(Fecha1.Mensaje)
    End Sub
    ''' <summary>
    ''' Filters typed characters and opens the movement lookup on '*'.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim consulta As String
        Dim condicion As String
        Dim Campo As String
        Dim CampoClave As String
        Dim CampoOrden As String
        Dim key As Short = (Microsoft.VisualBasic.Asc(e.KeyChar))
        ' This local string hides the form's mensaje routine inside this handler, so a call to
        ' mensaje here would not show a message.
        Dim mensaje As String

        ' Any character absent from StringCadena is turned into key 0 and swallowed below; so '*'
        ' reaches the lookup only if StringCadena contains it.
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        ElseIf key = 13 Then
            TextBox1.Focus()

        End If
        If key = 42 Then
            consulta = "MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV"
            Campo = "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV"
            CampoClave = "M.CODMOVI"
            mensaje = "Buscar Aguinaldo "
            CampoOrden = "CONVERT(VARCHAR(10),M.FECHAMOVI,103)"
            ' Lookup is limited to aguinaldo movements on Fecha1; the condition ends at
            ' "CODEMPRESA = " for Buscar_Tabla to complete with the company.
            condicion = "M.CODTIPOMOV = " & AGUINALDO & " AND M.FECHAMOVI = '" & Fecha1.FechaCadena & "' AND M.CODEMPRESA = "

            Buscar_Tabla(consulta, Campo, CampoClave, CampoOrden, mensaje, condicion)
            ' A nonzero key means a row was picked: Tag gets its CODMOVI, the box shows the
            ' NUMMOVI read back for that code, and Label4 the chosen description.
            If Campo_clave_tablas <> 0 Then
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = (funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo))
                Label4.Text = Campo_descripcion_tablas
            End If
            key = 0
        End If

        If key = 0 Then
            e.Handled = True
        End If


    End Sub
    ''' <summary>
    ''' Bank field: same filtering as TextBox2, and '*' opens the BANCO lookup.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short = (Microsoft.VisualBasic.Asc(e.KeyChar))

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        ElseIf key = 13 Then
            TextBox10.Focus()

        End If
        If key = 42 Then
            ' After a pick, Tag holds the bank code and the box shows the bank number; TextBox10's
            ' lookup and validation read that Tag.
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
            If Campo_clave_tablas <> 0 Then
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = Campo_numero_tablas
                Label1.Text = Campo_descripcion_tablas
            End If
            key = 0
        End If

        If key = 0 Then
            e.Handled = True
        End If


    End Sub
    ''' <summary>
    ''' Account field; Enter moves on to the processing date.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short = (Microsoft.VisualBasic.Asc(e.KeyChar))

        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        ElseIf key = 13 Then
            Fecha4.Focus()


        End If
        If key = 42 Then

            ' Accounts are filtered by the bank code in TextBox1.Tag; Val turns an empty Tag into
            ' 0.
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")
            If Campo_clave_tablas <> 0 Then
                TextBox10.Tag = Campo_clave_tablas
                TextBox10.Text = Campo_numero_tablas
                Label22.Text = Campo_descripcion_tablas
            End If
            key = 0
        End If

        If key = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Processing date: Enter moves to the crediting date and '*' shows the control's message.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim key As Short = (Microsoft.VisualBasic.Asc(e.KeyChar))

        If key = 13 Then
            Fecha3.Focus()
        End If
        If key = 42 Then mensaje(Fecha4.Mensaje)
    End Sub

    ''' <summary>
    ''' Crediting date is last in the Enter chain, so Enter hands focus to the generate button.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim key As Short = (Microsoft.VisualBasic.Asc(e.KeyChar))

        If key = 13 Then
            cmdGenerar.Focus()
        End If
        If key = 42 Then mensaje(Fecha3.Mensaje)

    End Sub

    ''' <summary>
    ''' Up and Down move around a ring: Fecha1, TextBox2, TextBox1, TextBox10, Fecha4, Fecha3, then
    ''' back to Fecha1; Handled stops the keys' default action.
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
    ''' <summary>
    ''' Ring step for the movement number: Up to Fecha1, Down to the bank.
    ''' </summary>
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
    ''' <summary>
    ''' Ring step for the bank: Up to the movement, Down to the account.
    ''' </summary>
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
    ''' <summary>
    ''' Ring step for the account: Up to the bank, Down to the processing date.
    ''' </summary>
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
    ''' Ring step for the processing date: Up to the account, Down to the crediting date.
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
    ''' Ring step for the crediting date: Down wraps to Fecha1.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Shows whatever message the date control produced on leaving it.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        mensaje(Fecha1.Mensaje)
    End Sub
    ''' <summary>
    ''' descripcion_rango fills Label1 from the typed bank number and returns a message for mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated

        mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        ' Tag is refreshed from the typed number here, so typing a number by hand gives the same
        ' bank code a lookup would.
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)

    End Sub
    ''' <summary>
    ''' Typed movement numbers are checked against Fecha1 and the aguinaldo type; an empty box is
    ''' left alone.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated

        If TextBox2.Text <> "" Then
            ' The box takes Validar_Tabla's result: the found number, or 0 when nothing matches.
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " + Fecha1.FechaCadena + "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo)
            ' Example: typing 15 with no aguinaldo movement 15 on Fecha1 returns 0, so the box and
            ' Label4 are cleared and focus returns.
            If TextBox2.Text = 0 Then
                mensaje("Verifique no exite ningun movimiento de Aguinaldo. En la Fecha Ingresada..")
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
                Exit Sub
            End If
            ' Tag gets CODMOVI by number alone, without the date filter used above.
            TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox2.Text, EmpCodigo)
            ' Label4 shows the aguinaldo movement type name, not the movement's own description.
            Label4.Text = (funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", AGUINALDO, EmpCodigo))
        Else

        End If

    End Sub
    ''' <summary>
    ''' Checks that the typed account belongs to the bank in TextBox1.Tag; a 0 result sends focus
    ''' back to the bank field.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        Else

        End If
    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        mensaje(Fecha4.Mensaje)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        mensaje(Fecha3.Mensaje)
    End Sub
    ''' <summary>
    ''' Checks, in order, that Fecha1, Fecha4 and Fecha3 are filled, then that crediting is not
    ''' before processing; the first failure shows a message, focuses that field and returns False.
    ''' </summary>
    Public Function Validaciones() As Boolean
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
        If Fecha3.FechaCadena = "" Then
            mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If
        ' Equal dates pass; a crediting date one day before the processing date fails. Fecha1 is
        ' not compared with either.
        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Uses no decimals when the DECIMALES lookup for MONEDA1 gives 0; any other value gives
    ''' CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If


    End Sub


    ''' <summary>
    ''' Bank spreadsheet path: after the usual checks it looks for a closed period containing Fecha1
    ''' before building the file.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() Then

            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " + Fecha1.FechaCadena + "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub

            End If

            ' A CODCIERRE greater than 0 means Fecha1 lies between FECHADESDE and FECHAHASTA of a
            ' closing record for this company.
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then

                ' Answering No stops here; Yes goes on with the spreadsheet despite the closed
                ' period.
                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." + vbCrLf + " Esta Seguro que desea Continuar..", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then Exit Sub

            End If
            infSueldosJornalesSemestrales()
        End If

    End Sub
    ''' <summary>
    ''' Creates a new VerInformes, applies the same decimal rule as DecimalMoneda inline, then hands
    ''' over to InformeExcel.
    ''' </summary>
    Private Sub infSueldosJornalesSemestrales()

        Ver = New VerInformes
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

        InformeExcel()


    End Sub

    ''' <summary>
    ''' Gathers rates, checks working days, asks for a target file, queries the detail rows and
    ''' writes them with CreaObjetoExcel.
    ''' </summary>
    Private Sub InformeExcel()
        Dim ds As DataSet
        Dim Dir As FolderBrowserDialog

        Dim diasHabiles As String
        Dim cero As Integer

        Dim fechacarga As Date

        fechacarga = Fecha1.FechaCadena
        codmoneda = 1
        ' Runs with codmoneda 1, so cotizacion2 is set here for currency 1 on Fecha1.
        MonedaCotizacion()

        ' Working days are looked up for Fecha1's month and year; an empty or "0" result stops the
        ' export before any dialog opens.
        diasHabiles = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", fechacarga.Year, EmpCodigo)

        If diasHabiles = "" Or diasHabiles = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If

        Dim Archivo As String = ""
        ds = New DataSet
        cero = 0

        ' Replaces the cotizacion1 from MonedaCotizacion with the highest FACTORVENTA for currency
        ' 1, so only cotizacion2 keeps the date-based rate.
        cotizacion1 = funcion.Descripcion_Tabla("MAX(FACTORVENTA)", "COTIZACION", "CODMONEDA", 1, EmpCodigo)
        codmoneda = 1

        Dir = New FolderBrowserDialog()
        Dir.Description = "Seleccione una carpeta para exportar el Archivo"
        Dir.RootFolder = Environment.SpecialFolder.MyComputer

        Archivo = ""
        ' The target path comes from dlExportar; cancelling leaves Archivo empty, which stops the
        ' export below.
        If dlExportar.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Archivo = dlExportar.FileName
        End If

        If Archivo = "" Then
            mensaje("No ha Seleccionado directorio para exportar")
            Exit Sub
        End If

        ' Fecha1 is passed for both range ends, followed by the crediting and processing dates,
        ' movement number, concept codes, bank and account numbers, the bank and movement codes
        ' from the Tags, decimals, user, currency and both rates.
        ds = informe.InfPagoAguinaldoIXBEVO(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2)

        CreaObjetoExcel(ds, Archivo)

    End Sub
    ''' <summary>
    ''' Writes one sheet row per row of the "Detalle" table, starting at row 2 below a header row,
    ''' in a new visible Excel instance, then saves to fileName.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)

        Dim dt As DataTable

        Dim xlApp As New Microsoft.Office.Interop.Excel.Application
        Dim xlWorkBook As Microsoft.Office.Interop.Excel.Workbook
        Dim xlWorkSheet As Microsoft.Office.Interop.Excel.Worksheet

        Dim misValue As Object = System.Reflection.Missing.Value
        Dim cont As Long = 0

        Dim col, fil As Long
        dt = New DataTable
        xlWorkBook = xlApp.Workbooks.Add(misValue)
        xlWorkSheet = xlWorkBook.Worksheets(1)

        fil = 1
        col = 0

        ' Header labels are written before the loop so they exist even when the table has no rows;
        ' their font and alignment are applied only inside the loop.
        xlWorkSheet.Cells(1, 1) = "NRO_CTA"
        xlWorkSheet.Cells(1, 2) = "IMPORTE"
        xlWorkSheet.Cells(1, 3) = "NOMBRE"
        xlWorkSheet.Cells(1, 4) = "NRO_DOC"
        xlWorkSheet.Cells(1, 5) = "CARGO"
        ' Example: three detail rows give fil 2, 3 and 4, so data fills A2:E4. The count reads
        ' "Detalle" and the cells read "detalle"; DataSet table lookup by name ignores case when
        ' only one table matches.
        For cont = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            fil = fil + 1
            ' The header row is restyled on every pass; the result equals one pass, so the data
            ' rows are what vary.
            xlWorkSheet.Cells(1, 1) = "NRO_CTA"
            xlWorkSheet.Cells(1, 1).Font.Bold = False
            xlWorkSheet.Cells(1, 1).Font.Size = 11
            xlWorkSheet.Cells(1, 1).Font.Name = "Arial"
            xlWorkSheet.Range("A1", "A1").MergeCells = True
            xlWorkSheet.Range("A1", "A1").MergeCells = True

            xlWorkSheet.Range("A1", "A1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Range("A1", "A1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ' The later HorizontalAlignment assignment wins, so header cells end up right aligned.
            xlWorkSheet.Range("A1", "A1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

            xlWorkSheet.Cells(1, 2) = "IMPORTE"
            xlWorkSheet.Cells(1, 2).Font.Bold = False
            xlWorkSheet.Cells(1, 2).Font.Name = "Arial"
            xlWorkSheet.Cells(1, 2).Font.Size = 11
            xlWorkSheet.Range("B1", "B1").MergeCells = True
            xlWorkSheet.Range("B1", "B1").MergeCells = True

            xlWorkSheet.Range("B1", "B1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Range("B1", "B1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Range("B1", "B1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

            xlWorkSheet.Cells(1, 3) = "NOMBRE"
            xlWorkSheet.Cells(1, 3).Font.Bold = False
            xlWorkSheet.Cells(1, 3).Font.Name = "Arial"
            xlWorkSheet.Cells(1, 3).Font.Size = 11
            xlWorkSheet.Range("C1", "C1").MergeCells = True


            xlWorkSheet.Range("C1", "C1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Range("C1", "C1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Range("C1", "C1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            xlWorkSheet.Cells(1, 4) = "NRO_DOC"
            xlWorkSheet.Cells(1, 4).Font.Bold = False
            xlWorkSheet.Cells(1, 4).Font.Name = "Arial"
            xlWorkSheet.Cells(1, 4).Font.Size = 11
            xlWorkSheet.Range("D1", "D1").MergeCells = True

            xlWorkSheet.Range("D1", "D1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Range("D1", "D1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Range("D1", "D1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

            xlWorkSheet.Cells(1, 5) = "CARGO"
            xlWorkSheet.Cells(1, 5).Font.Bold = False
            xlWorkSheet.Cells(1, 5).Font.Name = "Arial"
            xlWorkSheet.Cells(1, 5).Font.Size = 11
            xlWorkSheet.Range("E1", "E1").MergeCells = True

            xlWorkSheet.Range("E1", "E1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Range("E1", "E1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Range("E1", "E1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

            ' Column mapping: Campo1 to NRO_CTA, Numero2 to IMPORTE, Campo3 to NOMBRE, Campo4 to
            ' NRO_DOC, Campo5 to CARGO.
            xlWorkSheet.Cells(fil, 1) = dsEx.Tables("detalle").DefaultView(cont)("Campo1")
            xlWorkSheet.Cells(fil, 1).Font.Name = "Arial"
            xlWorkSheet.Cells(fil, 1).Font.Size = 8
            xlWorkSheet.Cells(fil, 1).HorizontalAlignment = -4131
            xlWorkSheet.Cells(fil, 2) = dsEx.Tables("detalle").DefaultView(cont)("Numero2")
            xlWorkSheet.Cells(fil, 2).Font.Name = "Arial"
            xlWorkSheet.Cells(fil, 2).Font.Size = 8
            xlWorkSheet.Cells(fil, 2).HorizontalAlignment = -4131
            xlWorkSheet.Cells(fil, 3) = dsEx.Tables("detalle").DefaultView(cont)("Campo3")
            xlWorkSheet.Cells(fil, 3).Font.Name = "Arial"
            xlWorkSheet.Cells(fil, 3).Font.Size = 8
            xlWorkSheet.Cells(fil, 3).HorizontalAlignment = -4131
            xlWorkSheet.Cells(fil, 4) = dsEx.Tables("detalle").DefaultView(cont)("Campo4")
            xlWorkSheet.Cells(fil, 4).Font.Name = "Arial"
            xlWorkSheet.Cells(fil, 4).Font.Size = 8
            ' As in the header, the last of the three alignment settings, right alignment, is the
            ' one kept for NRO_DOC.
            xlWorkSheet.Cells(fil, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Cells(fil, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlWorkSheet.Cells(fil, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            xlWorkSheet.Cells(fil, 5) = dsEx.Tables("detalle").DefaultView(cont)("Campo5")
            xlWorkSheet.Cells(fil, 5).Font.Name = "Arial"
            xlWorkSheet.Cells(fil, 5).Font.Size = 8
            xlWorkSheet.Cells(fil, 5).HorizontalAlignment = -4131

        Next


        ' Excel is made visible before saving, and the workbook stays open for the user
        ' afterwards.
        xlApp.Visible = True

        ' SaveAs on the worksheet writes the whole workbook to the path chosen in dlExportar.
        xlWorkSheet.SaveAs(fileName)



    End Sub
    ''' <summary>
    ''' Shows the aguinaldo control report in the shared VerInformes viewer.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim diasHabiles As String

        Dim fechacarga As Date

        fechacarga = Fecha1.FechaCadena
        Ver = New VerInformes
        ' Viewer and report are created before the working-days check, so a stop there leaves them
        ' created but not shown.
        reporte = New Reportes.InfControlPagoSueldoAguinaldo

        DecimalMoneda()

        diasHabiles = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", fechacarga.Year, EmpCodigo)

        If diasHabiles = "" Or diasHabiles = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If

        ' diasHabiles is passed as the string read from DIASHABILESPORMES, together with SUELDO
        ' and the bank and account numbers.
        reporte.SetDataSource(informe.InfControlPagoAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, diasHabiles, canDecimales))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub


    ''' <summary>
    ''' Bank request report for the aguinaldo movement, shown maximized in the viewer.
    ''' </summary>
    Private Sub InfSolicitud()

        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBancoAguinaldo

        DecimalMoneda()
        ' AGUINALDO is passed twice: in the concept list and in the slot where the control report
        ' passes ANTICIPO.
        reporte.SetDataSource(informe.InfSolicitudAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, AGUINALDO, TextBox1.Text, TextBox10.Text, canDecimales))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Same viewer pattern with the general bank request report, passing the movement code from
    ''' TextBox2.Tag as well as its number.
    ''' </summary>
    Private Sub InfSolicitudLiquidacion()

        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco

        DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitudAdelantoLiquidacion(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox2.Tag, canDecimales))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Only clears the inputs; tipo, rates and Tags are untouched.
    ''' </summary>
    Private Sub cmdlimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Exports the control data to an .xls file through the report engine and opens it.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim diasHabiles As String

        Dim fechacarga As Date
        fechacarga = Fecha1.FechaCadena
        diasHabiles = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", fechacarga.Year, EmpCodigo)
        If diasHabiles = "" Or diasHabiles = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If
        Dim Dir As FolderBrowserDialog
        Dim path, archivo As String
        Dim misproceso As Process
        ' This local report is the general control layout, not the aguinaldo one used in
        ' infControlPagoSueldo, though fed the same data.
        Dim reporte As New Reportes.InfControlPagoSueldo
        ' canDecimales is not set here, so it carries whatever an earlier report on this form
        ' left, or zero if none ran.
        reporte.SetDataSource(informe.InfControlPagoAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, diasHabiles, canDecimales))
        Dim Cad() As String

        Dir = New FolderBrowserDialog()
        Dir.ShowNewFolderButton = True
        Dir.RootFolder = Environment.SpecialFolder.Desktop
        If Dir.ShowDialog = Windows.Forms.DialogResult.OK Then
            path = Dir.SelectedPath
            ' An empty name, also what InputBox returns on Cancel, is replaced by a default built
            ' from today.
            archivo = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel", "")
            If archivo = "" Then
                Dim cad1 As String
                cad1 = Date.Today.ToString("ddMMyyyy")
                ' The default is today as ddMMyyyy, then the month number without padding, then
                ' ddMMyyyy again; for a March day that is 8 digits, "3", 8 digits.
                archivo = cad1 & Now.Month & Date.Today.ToString("ddMMyyyy")
            End If
            ' ".xls" is always appended, so a typed name should not carry its own extension.
            reporte.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, System.IO.Path.Combine(path, archivo + ".xls"))
            misproceso = New Process()
            'Direccion del archivo
            Cad = path.Split(":")
            ' The working directory is the text before the first colon plus ":", so a folder under
            ' D:\ gives "D:".
            misproceso.StartInfo.WorkingDirectory = Cad(0) & ":"
            misproceso.StartInfo.FileName = System.IO.Path.Combine(path, archivo + ".xls")
            ' Starting a process on the file path opens it with the program associated with .xls;
            ' Close releases the Process object without ending that program.
            misproceso.Start()
            misproceso.Close()
        End If


    End Sub
    ''' <summary>
    ''' Right-click chooses the mode for the next cmdcontrol click: "2" selects the Excel export and
    ''' any other answer, Cancel included, selects the viewer.
    ''' </summary>
    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        Dim respuesta As String
        If e.Button = Windows.Forms.MouseButtons.Right Then

            respuesta = InputBox("Ingrese el tipo de reporte" + vbCrLf + "1 Visualizar " + vbCrLf + "2 Exportar a Excell")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks the company's default currency and then loads its decimals and rates.
    ''' </summary>
    Private Sub MonedaPredeterminada()

        Dim datosMoneda As New DataTable
        Try

            ' Predeterminado's first row is taken as the default, with PRIORIDAD passed to it as
            ' the ordering field.
            datosMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If datosMoneda.Rows.Count <> 0 Then
                codmoneda = CType(datosMoneda.Rows(0)("CODMONEDA"), Long)
                ' DecimalMoneda reads MONEDA1, not the codmoneda just chosen, whereas
                ' MonedaCotizacion does use codmoneda.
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
    ''' Loads the sale rates of codmoneda for Fecha1 into cotizacion1 and cotizacion2.
    ''' </summary>
    Private Sub MonedaCotizacion()

        Dim datosMoneda As New DataTable
        Dim ex As Exception

        Try
            datosMoneda = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")

            If datosMoneda.Rows.Count > 0 Then

                ' The values are converted to Decimal and then stored as text in the String
                ' fields, formatted with the current culture.
                cotizacion1 = CType(datosMoneda.Rows(0)("COTIZACION1VENTA"), Decimal)
                cotizacion2 = CType(datosMoneda.Rows(0)("COTIZACION2VENTA"), Decimal)

            Else

                ' With no rate row the fields keep their earlier values, and the message uses the
                ' date control's displayed text.
                mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "")

            End If


        Catch ex
            mensaje(ex.Message)
        Finally
            ' The table is disposed in Finally on success, empty result or exception alike.
            datosMoneda.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Shows the length of a string made of "AGUINALDO" followed by what Funcion.Cadenas.Replicate
    ''' returns for a space and 41.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim orden As String = "AGUINALDO" + Funcion.Cadenas.Replicate(" ", 41)
        Dim cuenta As Integer = orden.Length()
        MsgBox("La longitud es" + CStr(cuenta))
    End Sub


    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
