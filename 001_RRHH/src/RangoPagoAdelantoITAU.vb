Imports MetroFramework
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Reflection

Public Class RangoPagoAdelantoITAU

    Private condicion As String
    Private Color1 As String
    Private Color2 As String
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim tipo As Integer
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Off-screen RichTextBox used as a text buffer for the transfer file: cmdbanco_Click clears
    ''' it, appends one line per row and saves it as plain text.
    ''' </summary>
    Dim archivo As New RichTextBox
    Dim i As Integer
    ''' <summary>
    ''' Set by MonedaPredeterminada from the first row of the default currency lookup and passed to
    ''' the bank-file query. If that lookup finds no row, the value from an earlier run stays.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Both rates are kept as strings produced by CDec(...).ToString, so their decimal separator
    ''' follows the current culture when the bank-file query receives them.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String


    ''' <summary>
    ''' Both gradient pickers share this handler. Refresh repaints the form at once so
    ''' OnPaintBackground draws the new pair of colors, and the color names are kept in Color1 and
    ''' Color2.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        Me.Refresh()

        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of a flat background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim gradientBrush As Brush

        ' Any exception while building or filling the brush is swallowed, for example one from a
        ' zero-sized client rectangle, so painting never fails. The Finally block checks for
        ' Nothing because the brush may not exist when the constructor throws.
        Try
            gradientBrush = _
               New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                                                                TopLeftColor.Color, _
                                                                BottomRightColor.Color, _
                                                                System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(gradientBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not gradientBrush Is Nothing Then gradientBrush.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' A gradient is stretched over the client rectangle, so a resize must repaint the whole form,
    ''' not only the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Restores per-form settings from ElriVo.xml beside the executing assembly. Only "add" nodes
    ''' under configuration/Usuario are read, and their keys are matched against this form's Name:
    ''' the bare name sets the window state and Name &amp; "Color1"/"Color2" set the gradient
    ''' colors.
    ''' </summary>
    Private Sub Configuraciones()

        Dim oAsm As [Assembly] = [Assembly].GetExecutingAssembly

        Dim Archivo As String = oAsm.Location
        Dim direc As String = System.IO.Path.GetDirectoryName(Archivo)

        ' The file must already exist, because Load throws on a missing file and nothing here
        ' catches it.
        Dim Fic As New FileInfo(direc & "\ElriVo.xml")

        ' Carga el documento XML
        Dim ficherodelXML As New XmlDocument()
        ficherodelXML.Load(Fic.FullName)


        For Each Nodo As XmlNode In ficherodelXML.Item("configuration").Item("Usuario")

            If Nodo.Name = "add" Then

                If Nodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString) Then
                    ' Only the exact value "1" maximizes. Any other value, including an empty one,
                    ' leaves the window Normal.
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized

                    Else
                        Me.WindowState = FormWindowState.Normal

                    End If
                End If

                If Nodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color1") Then

                    TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)

                End If

                If Nodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color2") Then

                    BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Writes the current window state and gradient colors back into ElriVo.xml under the same keys
    ''' that Configuraciones reads, then saves the file. Only nodes that already exist are updated,
    ''' so a form with no entries in the file gets none added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim oAsm As [Assembly] = [Assembly].GetExecutingAssembly

        Dim Archivo As String = oAsm.Location
        Dim direc As String = System.IO.Path.GetDirectoryName(Archivo)

        Dim Fic As New FileInfo(direc & "\ElriVo.xml")

        ' Carga el documento XML
        Dim ficherodelXML As New XmlDocument()
        ficherodelXML.Load(Fic.FullName)


        For Each Nodo As XmlNode In ficherodelXML.Item("configuration").Item("Usuario")

            If Nodo.Name = "add" Then

                If Nodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString) Then

                    ' Stored as "1" for Maximized and "0" otherwise, which is the pair
                    ' Configuraciones expects when the form is opened again.
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"


                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If Nodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color1") Then

                    Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString

                End If

                If Nodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color2") Then

                    Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString

                End If


            End If

        Next

        ficherodelXML.Save(Fic.FullName)

    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Character code 27 (Escape) closes the form, which
    ''' also runs _Closing and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 27 Then
            Close()
        End If

    End Sub

    ''' <summary>
    ''' Resets every criterion: the movement date and number, bank, account, both payment dates and
    ''' their description labels. DateTimePicker1.Tag is set back to 0.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        TextBox2.Text = ""
        Label4.Text = ""
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        'cuenta bancaria
        TextBox10.Text = ""
        Label1.Text = ""

        DateTimePicker1.Tag = 0
        Label22.Text = ""

    End Sub

    ''' <summary>
    ''' Sets the label and button captions at run time. The "&amp;" in each button caption makes the
    ''' following letter its Alt shortcut.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label7.Text = "Nro. Movimiento"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco*:"
        Label3.Text = "Cuenta Bancaria:"
        Label18.Text = "Hora:"

        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        cmdbanco.Text = "&Generar Banco Txt"


        Me.Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Me.Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")

        ' Texto is only called from _Load, so the Escape handler is attached once. A second call
        ' would attach it again.
        AddHandler KeyPress, AddressOf Me.Salir
    End Sub


    ''' <summary>
    ''' Order matters: Limpiar clears the fields and Texto sets the captions before Configuraciones
    ''' applies the saved window state and colors, so the saved values take effect last.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AsignarEventos(Me)

        Limpiar()
        Me.Texto()
        Me.Configuraciones()

    End Sub

    ''' <summary>
    ''' After the date checks, the typed movement number must exist as a movement of type ANTICIPO
    ''' on the date in Fecha1. A result of 0 from Validar_Tabla is read as "not found" and sends
    ''' focus back to TextBox2.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click

        If (Validaciones()) Then

            ' The filter text ends with the column name NUMMOVI, and TextBox2.Text is passed as
            ' the value to compare with it, so the date and the type are fixed in the filter
            ' string itself.
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " + Me.Fecha1.FechaCadena + "' AND  CODTIPOMOV = " + ANTICIPO.ToString + " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If


            InfSolicitud()

        End If

    End Sub

    ''' <summary>
    ''' Runs the same existence check as cmdGenerar_Click. The report only opens when the field tipo
    ''' is 0, and tipo is chosen by right-clicking this button (see cmdcontrol_MouseDown).
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click

        If (Validaciones()) Then

            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " + Me.Fecha1.FechaCadena + "' AND  CODTIPOMOV = " + ANTICIPO.ToString + " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
            If tipo = 0 Then
                infControlPagoSueldo()
            Else
            End If


        End If

    End Sub

    ''' <summary>
    ''' Enter (13) moves focus to the movement number, and "*" (42) shows the date control's own
    ''' message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox2.Focus()
        End If
        If tecla = 42 Then

            Mensaje(Me.Fecha1.Mensaje)

        End If
    End Sub

    ''' <summary>
    ''' Characters not found in StringCadena are swallowed by setting tecla to 0, which marks the
    ''' event Handled. Enter moves on to the bank field, and "*" opens a lookup of ANTICIPO
    ''' movements on the Fecha1 date.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox1.Focus()
            End If
            If tecla = 42 Then
                ' The search condition ends with "M.CODEMPRESA = " and no value after it. The rows
                ' are labelled "number - type" and also show the date in dd/mm/yyyy form (style
                ' 103).
                Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV", "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV", "M.CODMOVI", _
                                   "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", "Buscar Adelantos ", "M.CODTIPOMOV = " + ANTICIPO.ToString + " AND M.FECHAMOVI = '" + Me.Fecha1.FechaCadena + "' AND M.CODEMPRESA = ")
                ' Buscar_Tabla returns its choice through the shared campo_* variables, and a key
                ' of 0 means nothing was chosen. The Tag keeps the CODMOVI key, while the Text
                ' shows the NUMMOVI read back for that key.
                If Not (campo_clave_tablas = 0) Then
                    TextBox2.Tag = campo_clave_tablas
                    TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", campo_clave_tablas, EmpCodigo)

                    Label4.Text = campo_descripcion_tablas
                End If

                ' Zeroed so the "*" that opened the lookup is not typed into the box.
                tecla = 0
            End If

        End If
        If tecla = 0 Then
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Same key filtering as TextBox2. Here "*" searches BANCO. The Tag stores the CODBANCO key and
    ''' the text shows the bank number, which TextBox10's lookup and TextBox10_Validated later use
    ''' to filter accounts.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then

                TextBox10.Focus()
            End If
            If tecla = 42 Then

                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
                If Not (campo_clave_tablas = 0) Then
                    TextBox1.Tag = campo_clave_tablas
                    TextBox1.Text = campo_numero_tablas
                    Label1.Text = campo_descripcion_tablas

                End If

                tecla = 0
            End If

        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                Fecha4.Focus()
            End If
            If tecla = 42 Then
                ' Val turns the bank Tag into a number, so a non-numeric tag gives 0 in the
                ' filter, and only accounts of the chosen bank are listed.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " + CStr(Val(TextBox1.Tag)) + " AND CODEMPRESA = ")
                If Not (campo_clave_tablas = 0) Then
                    TextBox10.Tag = campo_clave_tablas
                    TextBox10.Text = campo_numero_tablas
                    Label22.Text = campo_descripcion_tablas

                End If

                tecla = 0
            End If

        End If
        If tecla = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' The Enter chain ends with Fecha4 going to Fecha3 and Fecha3 going to cmdGenerar. The full
    ''' order is Fecha1, TextBox2, TextBox1, TextBox10, Fecha4, Fecha3, Generar.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha3.Focus()
        End If
        If tecla = 42 Then

            Mensaje(Me.Fecha4.Mensaje)

        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            cmdGenerar.Focus()
        End If
        If tecla = 42 Then

            Mensaje(Me.Fecha3.Mensaje)

        End If

    End Sub

    ''' <summary>
    ''' The Up and Down arrow handlers form a closed ring over the same six fields, so Down from
    ''' Fecha3 wraps to Fecha1 and Up from Fecha1 wraps to Fecha3. Handled stops the control from
    ''' also acting on the arrow itself.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()

                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated

        Mensaje(Me.Fecha1.Mensaje)

    End Sub

    ''' <summary>
    ''' Shows the message returned by descripcion_rango, which is also given Label1, then replaces
    ''' the Tag with the CODBANCO that matches the typed bank number. This keeps a typed number and
    ''' a picked one in the same state.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Validated

        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))

        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)

    End Sub

    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated

        ' The text is replaced by the NUMMOVI found for this date and type. A result of 0 means no
        ' ANTICIPO movement exists, so the field and its label are cleared and focus returns.
        If TextBox2.Text <> "" Then
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " + Me.Fecha1.FechaCadena + "' AND  CODTIPOMOV = " + ANTICIPO.ToString + " AND NUMMOVI", TextBox2.Text, EmpCodigo)

            If TextBox2.Text = 0 Then
                Mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..")
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
            Else

                TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox2.Text, EmpCodigo)
                Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", ANTICIPO.ToString, EmpCodigo)
            End If
        Else

        End If

    End Sub

    Private Sub TextBox10_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Validated

        ' Checks that the typed account number belongs to the bank in TextBox1.Tag. On failure,
        ' focus goes back to the bank field, not the account.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        Else

        End If

    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated

        Mensaje(Me.Fecha4.Mensaje)

    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated

        Mensaje(Me.Fecha3.Mensaje)

    End Sub

    ''' <summary>
    ''' Returns False at the first failure and focuses that control. All three dates must be filled,
    ''' and the credit date (Fecha3) may not be earlier than the process date (Fecha4). For example,
    ''' a process date of the 10th and a credit date of the 9th is rejected, while the same day
    ''' passes.
    ''' </summary>
    Function Validaciones() As Boolean

        If Me.Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If

        If Me.Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        End If

        If Me.Fecha3.FechaCadena = "" Then
            Mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If

        If CDate(Me.Fecha3.FechaCadena) < CDate(Me.Fecha4.FechaCadena) Then
            Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If


        Return True

    End Function

    ''' <summary>
    ''' The lookup is keyed on MONEDA1, not on codmoneda. A DECIMALES value of 0 forces whole
    ''' amounts, and any other value uses the shared CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()

        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE

        End If

    End Sub

    ''' <summary>
    ''' Builds the bank transfer text file. It first validates the dates and the movement, then
    ''' warns when Fecha1 falls inside a closed settlement period, asks for a folder, loads the
    ''' default currency and rates, runs the bank query and writes each row to TRANSFER.txt.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        Dim carpetaSeleccionada As String

        If (Validaciones()) Then

            Dim r As DataSet = New DataSet()
            Dim fila As Integer
            fila = 0
            ' fila becomes 1 when CheckBox1 is checked and is passed as the last-but-one argument
            ' of the bank query.
            If CheckBox1.Checked Then
                fila = 1
                If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " + Me.Fecha1.FechaCadena + "' AND  CODTIPOMOV = " + ANTICIPO.ToString + " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                    Mensaje("Verifique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                    TextBox2.Focus()
                    Exit Sub
                End If
            End If
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " + Me.Fecha1.FechaCadena + "' AND  CODTIPOMOV = " + ANTICIPO.ToString + " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            Else
                ' PROCESOCIERRE is searched for a period whose FECHADESDE..FECHAHASTA range
                ' contains Fecha1 for this company. Any match needs an explicit Yes before the
                ' file is generated.
                If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" + Me.Fecha1.FechaCadena + "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                    If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." + Chr(13) + Chr(10) + " Esta Seguro que desea Continuar..", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

            End If
            Dim dialog As New FolderBrowserDialog
            dialog.Description = "Seleccione una carpeta para exportar el Archivo"
            dialog.RootFolder = Environment.SpecialFolder.Desktop
            If dialog.ShowDialog() = DialogResult.OK Then
                carpetaSeleccionada = dialog.SelectedPath
                dialog.Dispose()

                ' Cleared so that the text from an earlier export on this form is not carried into
                ' the new file.
                archivo.Clear()

                ' Must run before the query, because it fills codmoneda, canDecimales, cotizacion1
                ' and cotizacion2, which are passed as arguments. Its errors only show a message,
                ' so generation continues with whatever values those fields already hold.
                MonedaPredeterminada()

                dtBanco = informe.InfPagoAdelantoITAU(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, _
                                                      HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                                      HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, _
                                                      DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS, DateTimePicker1.Value.ToLongTimeString, fila, TIPOPAGASTO)

                ' Each line joins the 22 columns in a fixed order with no separator, so any field
                ' widths must already be in the values returned. This loop writes every row except
                ' the last one. For 5 rows it writes rows 0 to 3, and for 0 or 1 rows it does not
                ' run.
                For i = 0 To dtBanco.Rows.Count - 2

                    archivo.AppendText(dtBanco.Rows(i).Item("ITIREG") & dtBanco.Rows(i).Item("ITITRA") & dtBanco.Rows(i).Item("ICDSRV") & dtBanco.Rows(i).Item("ICTDEB") & dtBanco.Rows(i).Item("IBCOCR") & _
                                       dtBanco.Rows(i).Item("ICTCRE") & dtBanco.Rows(i).Item("ITCRDB") & dtBanco.Rows(i).Item("IORDEN") & dtBanco.Rows(i).Item("IMONED") & dtBanco.Rows(i).Item("IMTOTR") & dtBanco.Rows(i).Item("IMTOT2") & _
                                       dtBanco.Rows(i).Item("INRODO") & dtBanco.Rows(i).Item("ITIFAC") & dtBanco.Rows(i).Item("INRFAC") & dtBanco.Rows(i).Item("INRCUO") & dtBanco.Rows(i).Item("IFCHCR") & dtBanco.Rows(i).Item("IFCHC2") & _
                                       dtBanco.Rows(i).Item("ICEPTO") & dtBanco.Rows(i).Item("INRREF") & dtBanco.Rows(i).Item("IFECCA") & dtBanco.Rows(i).Item("IHORCA") & dtBanco.Rows(i).Item("IUSUCA") & vbCrLf)
                Next

                ' Writes the final row. Math.Max keeps the start at 0: with 5 rows it covers only
                ' row 4, with 1 row it covers row 0, and with 0 rows the range 0 to -1 is empty.
                For i = Math.Max(dtBanco.Rows.Count - 1, 0) To dtBanco.Rows.Count - 1

                    archivo.AppendText(dtBanco.Rows(i).Item("ITIREG") & dtBanco.Rows(i).Item("ITITRA") & dtBanco.Rows(i).Item("ICDSRV") & dtBanco.Rows(i).Item("ICTDEB") & dtBanco.Rows(i).Item("IBCOCR") & _
                                       dtBanco.Rows(i).Item("ICTCRE") & dtBanco.Rows(i).Item("ITCRDB") & dtBanco.Rows(i).Item("IORDEN") & dtBanco.Rows(i).Item("IMONED") & dtBanco.Rows(i).Item("IMTOTR") & dtBanco.Rows(i).Item("IMTOT2") & _
                                       dtBanco.Rows(i).Item("INRODO") & dtBanco.Rows(i).Item("ITIFAC") & dtBanco.Rows(i).Item("INRFAC") & dtBanco.Rows(i).Item("INRCUO") & dtBanco.Rows(i).Item("IFCHCR") & dtBanco.Rows(i).Item("IFCHC2") & _
                                       dtBanco.Rows(i).Item("ICEPTO") & dtBanco.Rows(i).Item("INRREF") & dtBanco.Rows(i).Item("IFECCA") & dtBanco.Rows(i).Item("IHORCA") & dtBanco.Rows(i).Item("IUSUCA") & vbCrLf)

                Next


                ' Adds a backslash only when the path lacks one. A drive root such as "C:\"
                ' already ends with one, and a normal folder does not.
                If carpetaSeleccionada.EndsWith("\") Then
                    archivo.SaveFile(carpetaSeleccionada + "TRANSFER.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(carpetaSeleccionada + "\TRANSFER.txt", RichTextBoxStreamType.PlainText)
                End If

                Mensaje("Exportación finalizada")

            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
                Exit Sub
            End If

        End If

    End Sub


    ''' <summary>
    ''' The local tipo hides the form's field of the same name. Here it comes from CheckBox1
    ''' (checked gives 1) and is passed to the control query, while the field only decides whether
    ''' this report runs at all.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim fechaReporte As Date
        Dim tipo As Long

        ' CDate throws when the text is not a date. Validaciones only checks that Fecha1 is not
        ' empty.
        fechaReporte = CDate(Fecha1.FechaCadena)

        tipo = 0

        If CheckBox1.Checked Then
            tipo = 1
        End If
        Ver = New VerInformes

        reporte = New Reportes.infPlanillaControlAguinalBancoItau

        DecimalMoneda()

        ' This query is given the controls' Text for the three dates, while the bank file uses
        ' FechaCadena.
        reporte.SetDataSource(informe.InfControlPagoAnticipoSueldoTorvelixItau(TextBox2.Text, Fecha1.Text, Fecha3.Text, Fecha4.Text, DIASLABORALES, HORASLABORALES, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox10.Text, canDecimales, CInt(tipo), DateTimePicker1.Value.ToLongTimeString, TIPOPAGASTO, ANTICIPOCOMISIONISTA, CODEMPRESABANCO))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False

        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    Private Sub InfSolicitud()

    End Sub

    ''' <summary>
    ''' Shows the bank request report in the shared viewer. DecimalMoneda runs first so that
    ''' canDecimales matches the currency before it is passed to the query.
    ''' </summary>
    Private Sub InfSolicitudLiquidacion()

        Ver = New VerInformes

        reporte = New Reportes.InfSolicitudBanco

        DecimalMoneda()

        reporte.SetDataSource(informe.InfSolicitudAdelantoLiquidacion(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, _
                                                                                     HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                                                                     HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, _
                                                                                     DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox2.Tag, canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False

        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    Private Sub ExportarExcelDetalle()
        'Exportar a excell
        Dim reporte As Reportes.InfControlPagoSueldo
        Dim fechaReporte As Date
        Dim cantDAs As String
        fechaReporte = CDate(Fecha1.FechaCadena)
        ' The working-day count is read for the month and year of Fecha1. An empty result or "0"
        ' stops the export before any dialog opens.
        cantDAs = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" + Fecha1.FechaCadena + "') AND ANUAL", CStr(fechaReporte.Year), EmpCodigo)

        If cantDAs = "" Or cantDAs = "0" Then
            Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If

        reporte = New Reportes.InfControlPagoSueldo

        Dim folderBrowser As New FolderBrowserDialog
        ' Show the FolderBrowserDialog.
        folderBrowser.ShowNewFolderButton = True
        folderBrowser.RootFolder = Environment.SpecialFolder.Desktop
        Dim result As DialogResult = folderBrowser.ShowDialog()

        If (result = DialogResult.OK) Then

            Dim direcc As String = folderBrowser.SelectedPath
            If Not direcc.EndsWith("\") Then direcc = direcc + "\"
            Dim ArchNombre As String = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")

            If ArchNombre = "" Then
                ' The default name joins today's ddMMyyyy text, the month number without padding,
                ' and the same ddMMyyyy text again. With day text D and month 3 the result is D &
                ' "3" & D.
                ArchNombre = Date.Today.ToString("ddMMyyyy") & Now.Month & Date.Today.ToString("ddMMyyyy")

            End If
            reporte.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, direcc + ArchNombre + ".xls")
            Dim objProcess As New System.Diagnostics.Process()
            ' The drive letter is the text before the first colon. For "C:\Reports\" this gives
            ' "C", so the working directory becomes "C:". Starting the .xls path opens it with its
            ' associated program.
            Dim c() As String = direcc.Split(":"c)
            Dim Unidad As String = c(0)
            objProcess.StartInfo.WorkingDirectory = Unidad + ":"
            objProcess.StartInfo.FileName = direcc + ArchNombre + ".xls"
            objProcess.Start()
            objProcess.Close()

        End If
    End Sub

    ''' <summary>
    ''' Only a right click changes the mode. Typing "2" selects tipo 1, and any other answer,
    ''' including Cancel (an empty string), selects 0, which lets cmdcontrol_Click show the report.
    ''' </summary>
    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            Dim result As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Visualizar " & vbCrLf & "2 Exportar a Excell")
            If result = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the first row of the default currency list, ordered through the PRIORIDAD argument,
    ''' then runs DecimalMoneda and MonedaCotizacion in that order. The rate lookup depends on
    ''' codmoneda, so it must be set first.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim dtMoneda As New DataTable

        Try
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                codmoneda = dtMoneda.Rows(0).Item("CODMONEDA")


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
    ''' Reads the selling rates of codmoneda for the Fecha1 date and uses only the first row. When
    ''' no row exists, a message is shown and cotizacion1 and cotizacion2 keep their earlier values.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtCotizacion As New DataTable

        Try
            dtCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")

            If dtCotizacion.Rows.Count >= 1 Then
                cotizacion1 = (CDec(dtCotizacion.Rows(0).Item("COTIZACION1VENTA"))).ToString
                cotizacion2 = (CDec(dtCotizacion.Rows(0).Item("COTIZACION2VENTA"))).ToString
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha1.Text)
            End If

        Catch ex As Exception
            Mensaje(ex.Message)

        Finally

            dtCotizacion.Dispose()

        End Try
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
