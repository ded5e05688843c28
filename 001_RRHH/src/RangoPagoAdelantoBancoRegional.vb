''' <summary>
''' Generates the outputs for one salary-advance movement, chosen by date and movement number, paid
''' through a bank and one of its accounts. It can show a bank request report, show a control
''' report, export that control report to Excel, or build an Excel sheet of account, amount and type
''' rows. Each button runs Validaciones and then checks again that the movement exists, because the
''' date or number may have changed since the boxes were validated. Window state and the two
''' gradient colours are read from ElriVo.xml on Load and written back on Closing. Enter moves focus
''' forward, the arrow keys cycle through the fields, '*' opens lookups or date messages, and Escape
''' closes the form.
''' </summary>
Public Class RangoPagoAdelantoBancoRegional
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim tipo As Integer
    Dim dtBanco As System.Data.DataTable
    Dim archivo As New RichTextBox()
    ''' <summary>
    ''' Decides which path cmdcontrol takes: 0 shows the control report in the viewer and 1 exports
    ''' it to Excel. Only a right-click on cmdcontrol changes it, and the value stays until the next
    ''' right-click.
    ''' </summary>
    Dim i As Integer

    ''' <summary>
    ''' Default currency code, filled only by MonedaPredeterminada, which only InformeExcel calls.
    ''' The control reports pass whatever values the last Excel export left here, or the defaults if
    ''' no export has run.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Sell-rate quotes for the default currency on Fecha1's date. MonedaCotizacion converts them
    ''' from Decimal and stores them as text, so they are formatted by the current culture.
    ''' </summary>
    Dim cotizacion1, cotizacion2 As String

    ''' <summary>
    ''' Refresh repaints through OnPaintBackground with the new colours. Color.Name gives a known
    ''' colour's name, or the hex ARGB value for a custom colour.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints a diagonal gradient from TopLeftColor to BottomRightColor over the whole client area,
    ''' instead of the default solid background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim br As Brush
        ' The empty Catch swallows failures such as a gradient brush built on a zero-size
        ' rectangle, which happens when the form is minimized. The form then simply stays
        ' unpainted.
        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
            TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' br stays Nothing if the brush constructor threw, so the check avoids disposing a
            ' missing brush.
            If Not br Is Nothing Then br.Dispose()
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient is stretched over the client rectangle, so any size change has to repaint
        ' everything.
        Me.Refresh()
    End Sub
    Private Sub Configuraciones()
        'variables del color
        ' tomar el color de las configuraciones
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        ' The settings file must sit in the same folder as the running assembly. Load raises an
        ' exception if the file is missing.
        Dim fi As New System.IO.FileInfo(System.IO.Path.GetDirectoryName(asm.Location) & "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        ' Without a resolver, the document loads without fetching any external DTD or entity.
        doc.XmlResolver = Nothing
        doc.Load(fi.FullName)
        ' Only "add" entries under configuration/Usuario are read. The key equal to the form name
        ' holds the window state ("1" means maximized and any other value means normal). The keys
        ' with the suffixes Color1 and Color2 hold the gradient colours.
        For Each xNodo As System.Xml.XmlNode In doc("configuration")("Usuario")
            If xNodo.Name = "add" Then
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If xNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else : WindowState = FormWindowState.Normal
                    End If
                End If
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(xNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(xNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones. It only overwrites the values of entries that already exist, so a
    ''' form with no entries in the file saves nothing, and the file is rewritten on every close.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim fi As New System.IO.FileInfo(System.IO.Path.GetDirectoryName(asm.Location) & "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(fi.FullName)
        For Each xNodo As System.Xml.XmlNode In doc("configuration")("Usuario")
            If xNodo.Name = "add" Then
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If WindowState = FormWindowState.Maximized Then
                        xNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    xNodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If xNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    xNodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        doc.Save(fi.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' 27 is Escape. Texto attaches this handler to the form's KeyPress.
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Clears the criteria but keeps tipo and the currency fields.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        TextBox2.Text = "" : Label4.Text = ""
        Fecha3.ResetText() : Fecha4.ResetText()
        TextBox1.Text = "" : TextBox10.Text = ""
        Label1.Text = "" : Label22.Text = ""

    End Sub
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
        cmdbanco.Text = "&Generar Excel"

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")

        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' AsignarEventos runs first. Configuraciones runs last, so the saved window state and colours
    ''' override anything set before it.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()

    End Sub


    ''' <summary>
    ''' Produces the bank request report. This check only confirms that an advance movement with
    ''' this number exists on Fecha1's date.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() = True Then
            If funcion.Validar_Tabla( _
                    "ISNULL(NUMMOVI,0)", _
                    "MOVISUELDO", _
                    "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", _
                    TextBox2.Text, _
                    EmpCodigo) = False Then

                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", Nothing)
                TextBox2.Focus()
                Exit Sub
            End If
            InfSolicitud()
        End If
    End Sub


    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() = True Then
            If funcion.Validar_Tabla( _
                    "ISNULL(NUMMOVI,0)", _
                    "MOVISUELDO", _
                    "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", _
                     TextBox2.Text, _
                    EmpCodigo) = False Then

                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", Nothing)
                TextBox2.Focus()
                Exit Sub
            End If
            ' tipo comes from the right-click prompt in cmdcontrol_MouseDown.
            If tipo = 0 Then
                Call infControlPagoSueldo()
            Else
                Call ExportarExcelDetalle()
            End If
        End If
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then TextBox2.Focus()
        If tecla = 42 Then mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' Keys that are not in StringCadena are swallowed by setting tecla to 0 and then e.Handled.
    ''' Enter (13) moves focus to the bank box. '*' (42) opens a lookup of advance movements on
    ''' Fecha1's date.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then TextBox1.Focus()
            If tecla = 42 Then
                Call Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV", _
                                  "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV", "M.CODMOVI", "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", _
                                  "Buscar Adelantos ", "M.CODTIPOMOV = " & ANTICIPO & " AND M.FECHAMOVI = '" & Fecha1.FechaCadena & "' AND M.CODEMPRESA = ", _
                                  "", "", "", "", "", "", "", "", "", "", "")

                ' Buscar_Tabla returns its choice through the shared Campo_* variables. A key of 0
                ' means nothing was picked, and the box is then left untouched.
                If CDbl(Campo_clave_tablas) <> 0 Then
                    ' Tag keeps the movement's internal code and Text shows its number. The report
                    ' calls need both values.
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
                    Label4.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        ' Same filtering as TextBox2. The lookup lists banks: Tag receives the bank code and Text
        ' the bank number.
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then TextBox10.Focus()
            If tecla = 42 Then
                Call Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", _
                                  "Buscar Cuenta Bancaria", "", _
                                  "", "", "", "", "", "", "", "", "", "", "")

                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        ' The account lookup is limited to the bank in TextBox1.Tag. Val turns an empty or missing
        ' Tag into 0, so the list is then filtered on bank 0.
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then Fecha4.Focus()
            If tecla = 42 Then
                Call Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", _
                                  "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", _
                                  "", "", "", "", "", "", "", "", "", "", "")

                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then Fecha3.Focus()
        If tecla = 42 Then mensaje(Fecha4.Mensaje, Nothing)
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then cmdGenerar.Focus()
        If tecla = 42 Then mensaje(Fecha3.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' The arrow keys cycle through Fecha1, TextBox2, TextBox1, TextBox10, Fecha4 and Fecha3. Up on
    ''' Fecha1 wraps to Fecha3, and Down on Fecha3 wraps to Fecha1.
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
                TextBox10.Focus()
                e.Handled = True

            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True

        End Select

    End Sub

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

    Private Sub Fecha1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Shows the result of descripcion_rango, which receives Label1. It then replaces Tag with
        ' the bank code for the typed number, and TextBox10's lookup and validation depend on that
        ' code.
        mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo), Nothing)
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated

        ' An empty box is accepted as is. The buttons catch it later with their own existence
        ' check.
        If TextBox2.Text <> "" Then
            ' Text is replaced by the number found for an advance movement on Fecha1's date. A
            ' value of 0 means there is no match, and then both the box and its label are cleared.
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", _
                                                  "MOVISUELDO", _
                                                  "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", _
                                                   TextBox2.Text, _
                                                   EmpCodigo)
            If CDbl(TextBox2.Text) = 0 Then
                mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..", Nothing)
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
                Exit Sub

            End If
            ' Tag receives the movement's internal code, which the control report and the Excel
            ' export pass on. Label4 always shows the description of the advance movement type.
            TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", _
                                                  "MOVISUELDO", _
                                                  "NUMMOVI", _
                                                   TextBox2.Text, _
                                                   EmpCodigo)

            Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", ANTICIPO, EmpCodigo)

        Else

        End If

    End Sub

    Private Sub TextBox10_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' Checks that the typed account belongs to the bank in TextBox1.Tag. If it does not, focus
        ' goes back to the bank box so the pair can be chosen again.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = False Then
            mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....", Nothing)
            TextBox1.Focus()
            Exit Sub
        Else
        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        mensaje(Fecha4.Mensaje, Nothing)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        mensaje(Fecha3.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' Checks the three dates in order and focuses the first one that is missing or wrong. It does
    ''' not check the bank, the account or the movement; the callers check the movement separately.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        ElseIf Fecha4.FechaCadena = "" Then
            mensaje("Ingrese la Fecha de Proceso", Nothing)
            Fecha4.Focus()
            Return False
        ElseIf Fecha3.FechaCadena = "" Then
            mensaje("Ingresela fecha de Acreditación", Nothing)
            Fecha3.Focus()
            Return False
        ElseIf CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso", Nothing)
            Fecha3.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The currency comes from MONEDA1, not from codmoneda. A currency whose DECIMALES is 0 rounds
    ''' to whole units, and any other value uses the global CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdbanco.Click
        If Validaciones() = True Then
            If funcion.Validar_Tabla( _
                "ISNULL(NUMMOVI,0)", _
                "MOVISUELDO", _
                "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", _
                 TextBox2.Text, _
                EmpCodigo) = False Then

                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", Nothing)
                TextBox2.Focus()
                Exit Sub
            End If

            ' If Fecha1 falls inside a closed liquidation period, the user must confirm. Answering
            ' No aborts the export.
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", _
            EmpCodigo, _
            EmpCodigo) > 0 Then

                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." & vbCrLf & _
                          " Esta Seguro que desea Continuar..", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

            End If

            Call InformeExcel()
        Else
            ' This message is shown whenever Validaciones fails, after Validaciones has already
            ' shown its own message.
            mensaje("Seleccione una carpeta para exportar el Archivo", Nothing)
        End If
    End Sub

    Private Sub InformeExcel()
        ' This local shadows the field and is never assigned, so 0 goes to the report in that
        ' argument position.
        Dim importe As Decimal
        Dim fileName As String = ""

        ' Cancelling the save dialog leaves fileName empty, and the export then stops here.
        If dlExportar.ShowDialog = Windows.Forms.DialogResult.OK Then
            fileName = dlExportar.FileName
        Else
        End If
        If fileName = "" Then
            mensaje("No ha Seleccionado directorio para exportar", Nothing)
            Exit Sub
        Else
        End If
        Dim dsEx As New DataSet

        ''CARGO  LA MONEDA Y COTIZACION DEL DOCUMENTO
        Try
            ' MonedaPredeterminada shows its own message before it rethrows, so swallowing the
            ' exception here just ends the export quietly. If no default currency exists, no
            ' exception is raised and the export goes on with the previous currency values.
            Call MonedaPredeterminada()
        Catch
            Exit Sub
        End Try


        dsEx = informe.InfControlPagoAnticipoSueldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, importe, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, TextBox1.Tag, TextBox2.Tag)
        Call CreaObjetoExcel(dsEx, fileName)
        mensaje("Exportación finalizada", Nothing)

    End Sub

    ''' <summary>
    ''' Starts Excel through COM and writes one row per detail record into the first sheet. It then
    ''' makes Excel visible and saves the workbook to fileName.
    ''' </summary>
    Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dtexcel As New DataTable
        Dim appExc As Microsoft.Office.Interop.Excel.Application = CreateObject("Excel.Application")
        Dim libroExcel As Microsoft.Office.Interop.Excel.Workbook
        Dim hojaExcel As Microsoft.Office.Interop.Excel.Worksheet
        Dim pos As Long = 0
        Dim posFila As Long = 1
        libroExcel = appExc.Workbooks.Add
        hojaExcel = CType(libroExcel.Worksheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet)

        ' Sorting the view by campo3 decides the row order. For example, values B, A and C are
        ' written to rows 2, 3 and 4 as A, B, C.
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"
        ' The headers are written inside the loop, so an empty Detalle table gives a sheet with no
        ' headers at all.
        For pos = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1

            posFila = posFila + 1
            hojaExcel.Cells(1, 1) = "Numero_de_cuenta"
            hojaExcel.Cells(1, 2) = "Importe_del_Movimiento"
            hojaExcel.Cells(1, 3) = "Tipo"
            ' The lower-case "detalle" still finds the "Detalle" table because DataSet table
            ' lookups ignore case when only one table matches.
            hojaExcel.Cells(posFila, 1) = dsEx.Tables("detalle").DefaultView.Item(pos).Item("Campo5")
            hojaExcel.Cells(posFila, 2) = dsEx.Tables("detalle").DefaultView.Item(pos).Item("Numero3")
            hojaExcel.Cells(posFila, 3) = dsEx.Tables("detalle").DefaultView.Item(pos).Item("Campo7")


        Next
        'muestra el libro en excel

        hojaExcel.Application.Visible = True

        hojaExcel.SaveAs(fileName)

    End Sub

    ''' <summary>
    ''' Shows the control report in the viewer, using the working-days count for Fecha1's month and
    ''' year. The report is not built if that count is missing.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim fecha As Date = Fecha1.FechaCadena
        Dim tdias As String

        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldo
        Call DecimalMoneda()
        ' The lookup filters on MES = MONTH(date) and ANUAL = year. For example, a March date
        ' looks up MES 3 for that year. The conversion of FechaCadena to Date follows the current
        ' culture.
        tdias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", fecha.Year, EmpCodigo)
        '' si no existen dias habiles para ese mes  no genera informe
        If tdias = "" Or tdias = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        Else
        End If

        reporte.SetDataSource(informe.InfControlPagoAnticipoSueldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, tdias, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, TextBox1.Tag, TextBox2.Tag))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Shows the bank request report with the number of decimals from DecimalMoneda. Unlike the
    ''' control report, it needs no working-days count or currency quote.
    ''' </summary>
    Private Sub InfSolicitud()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        Call DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitudAdelanto(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Same as InfSolicitud, but it uses the settlement data source and also passes TextBox2.Tag,
    ''' the movement's internal code.
    ''' </summary>
    Private Sub InfSolicitudLiquidacion()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        Call DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitudAdelantoLiquidacion(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox2.Tag, canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Call Limpiar()
    End Sub


    ''' <summary>
    ''' Builds the same control report as infControlPagoSueldo with the same working-days check. It
    ''' then writes the report as an .xls file into a folder the user picks and opens that file.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim fecha As Date = Fecha1.FechaCadena
        Dim tdias As String
        tdias = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", fecha.Year, EmpCodigo)
        '' si no existen dias habiles para ese mes  no genera informe
        If tdias = "" Or tdias = "0" Then
            mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        Else
        End If
        'FIN DE VALIDACION 
        Dim rep As Reportes.InfControlPagoSueldo
        Dim rutaBase As String

        rep = New Reportes.InfControlPagoSueldo
        rep.SetDataSource(informe.InfControlPagoAnticipoSueldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, tdias, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, TextBox1.Tag, TextBox2.Tag))

        ' If the folder dialog is cancelled, the report has already been built but nothing is
        ' written.
        Dim fbd As New FolderBrowserDialog
        With fbd
            .ShowNewFolderButton = True
            .RootFolder = Environment.SpecialFolder.Desktop
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                rutaBase = .SelectedPath

                '-- Pedir nombre de archivo
                Dim archivo As String = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel", "")
                ' A blank or cancelled InputBox falls back to a timestamp name in the form
                ' yyyyMMddHHmmss, so each export gets a new file.
                If archivo = "" Then
                    archivo = System.DateTime.Now.ToString("yyyyMMddHHmmss")
                End If

                '-- Exportar informe a Excel y setear nombre de archivo
                rep.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, System.IO.Path.Combine(rutaBase, archivo & ".xls"))
                Dim proceso As New System.Diagnostics.Process

                Dim tmpruta As String()
                ' Splitting on ':' keeps the drive letter. For example, a folder D:\Informes gives
                ' the working directory D:.
                tmpruta = rutaBase.Split(":")
                proceso.StartInfo.WorkingDirectory = tmpruta(0) & ":"
                ' Starting the .xls path opens it with the program registered for that file type.
                proceso.StartInfo.FileName = System.IO.Path.Combine(rutaBase, archivo & ".xls")

                '-- Abrir archivo
                proceso.Start()
                ' Close only releases this Process object. The opened program keeps running.
                proceso.Close()
            End If
        End With
    End Sub

    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Anything other than "2", including Cancel, selects the on-screen report.
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Visualizar " & vbCrLf & "2 Exportar a Excell")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If

        End If
    End Sub

    ''' <summary>
    ''' Loads the first row returned by Predeterminado as the default currency and then refreshes
    ''' the decimals and quotes. Any failure is reported to the user and rethrown so InformeExcel
    ''' can stop.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New DataTable
            dt = funcion.Predeterminado("CODMONEDA", _
                                         "NUMMONEDA", "DESMONEDA", _
                                         "MONEDA", _
                                         EmpCodigo, _
                                         "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                codmoneda = dt.Rows(0)("CODMONEDA")
                Call DecimalMoneda()
                Call MonedaCotizacion()
            Else
                mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch ex As Exception
            mensaje("No se pudo obtener la moneda o la cotización para la fecha " & Fecha1.Text & ": " & ex.Message, Nothing)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Reads the sell quotes for codmoneda on Fecha1's date. When no rows are returned, it shows a
    ''' message and keeps the previous quotes without raising an exception.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try

            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dt.Rows(0)("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0)("COTIZACION2VENTA"))
            Else
                mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "", Nothing)
            End If
        Catch ex As Exception
            Throw
        Finally
            ' Runs whether or not the lookup threw, so the table is disposed before the exception
            ' travels up.
            dt.Dispose()
        End Try
    End Sub
End Class
