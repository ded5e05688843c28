''' <summary>
''' Collects a date range, an employee-number range, a bank, a bank account, and process and credit
''' dates, then either opens a vacation-payment control report or exports bank payment files. Every
''' action first passes Validaciones. ArmarCondicion turns the employee range into the SQL fragment
''' in condicion, and MonedaPredeterminada fills codmoneda, canDecimales and the two cotizaciones
''' before an export query runs. Exports build their text in the archivo RichTextBox and save it as
''' plain text in a folder the user picks. Lookup boxes keep the record number in Text and the key
''' code in Tag, which validation and the exports read back, while window state and gradient colors
''' are loaded from ElriVo.xml on load and written back on closing.
''' </summary>
Public Class RangoPagoVacacionesContinental
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SQL fragment rebuilt by ArmarCondicion and handed to the informe queries; empty means no
    ''' employee filter.
    ''' </summary>
    Dim condicion As String
    Dim condicion2 As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal places for amounts, set by DecimalMoneda during MonedaPredeterminada and passed to
    ''' the export queries.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim tipo As Integer
    ''' <summary>
    ''' Result of the last export query; each row becomes one line of the exported file.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Never shown on screen: it serves as a text buffer that each export clears, fills line by
    ''' line and saves with SaveFile as plain text.
    ''' </summary>
    Dim archivo As New RichTextBox
    ''' <summary>
    ''' Form-level counter shared by the export loops.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Code of the default currency, taken from the first row that MonedaPredeterminada reads.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Set True only when MonedaPredeterminada catches an exception; both export handlers stop when
    ''' it is set.
    ''' </summary>
    Dim monedaError As Boolean
    ''' <summary>
    ''' Sell rates for codmoneda on Fecha1, stored as text because the export queries take them as
    ''' strings.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    Dim row As DataRow
    Dim ds As DataSet
    Dim Direccion As String
    Dim sentSistema As New Funcion.Sistema
    Dim sentFuncion As New Funcion.Funcion

    ''' <summary>
    ''' Refresh repaints the gradient with the new colors. _Closing writes the pickers' current
    ''' color names back to ElriVo.xml.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Me.Color1 = Me.TopLeftColor.Color.Name.ToString
        Me.Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' Any exception while drawing is swallowed, and the Finally disposes the brush only if it was
    ''' created. This covers an empty client rectangle, such as a minimized form, for which the
    ''' LinearGradientBrush constructor throws.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim degradado As System.Drawing.Brush
        Try
            degradado = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                  TopLeftColor.Color, BottomRightColor.Color, _
                  System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(degradado, Me.ClientRectangle)
        Catch
        Finally

            If degradado IsNot Nothing Then
                degradado.Dispose()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Without the forced Refresh, only newly exposed areas would repaint after a resize, and the
    ''' gradient would show seams.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    Private Sub Configuraciones()
        ' Reads ElriVo.xml beside the executable. Under configuration/Usuario, "add" entries
        ' keyed by the form name give the window state ("1" means maximized), and keys with the
        ' suffix Color1 or Color2 give color names. Example: RangoPagoVacacionesContinentalColor1.
        Dim fic As New System.IO.FileInfo(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ElriVo.xml")
        Dim xml As New System.Xml.XmlDocument
        ' With no resolver, external DTDs or entities referenced by the file are not fetched.
        xml.XmlResolver = Nothing
        xml.Load(fic.FullName)
        Dim elemento As System.Xml.XmlNode
        For Each elemento In xml("configuration")("Usuario")
            If elemento.Name = "add" Then
                ' The window-state entry is keyed by the bare form name. If no entry matches, the
                ' designer's WindowState stays in effect.
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If elemento.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(elemento.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(elemento.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones. It only rewrites entries that already exist under Usuario and never
    ''' adds missing keys, so a form without entries in ElriVo.xml keeps nothing between sessions.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim fic As New System.IO.FileInfo(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ElriVo.xml")
        Dim xml As New System.Xml.XmlDocument
        xml.XmlResolver = Nothing
        xml.Load(fic.FullName)
        Dim elemento As System.Xml.XmlNode
        For Each elemento In xml("configuration")("Usuario")
            If elemento.Name = "add" Then
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any state other than Maximized, minimized included, is stored as "0".
                    If Me.WindowState = FormWindowState.Maximized Then
                        elemento.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        elemento.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    elemento.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If elemento.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    elemento.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Writes the whole document back over the same file beside the executable.
        xml.Save(fic.FullName)

    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto rather than by a Handles clause. Character 27 is
    ''' Escape.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim ES As Short = Asc(e.KeyChar)
        If ES = 27 Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Resets all range, bank and date fields and their description labels. ReadOnly is switched
    ''' back off to undo CheckBox1_CheckedChanged.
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
        TextBox2.ReadOnly = False
    End Sub

    ''' <summary>
    ''' Because the Escape handler is added with AddHandler, each call to Texto attaches it again,
    ''' and _Load is the only caller.
    ''' </summary>
    Private Sub Texto()

        Me.Label14.Text = "Desde Fecha Movimiento"
        Me.Label10.Text = "Hasta Fecha Movimiento"
        Me.Label7.Text = "Desde.Empleado*"
        Me.Label9.Text = "Hasta.Empleado*"
        Me.Label5.Text = "Fecha de Proceso"
        Me.Label6.Text = "Fecha de Acreditación"
        Me.Label2.Text = "Banco*"
        Me.Label3.Text = "Cuenta Bancaria*"

        Me.cmdlimpiar.Text = "&Limpiar"
        Me.cmdcontrol.Text = "&Generar Listado Control"
        Me.Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Me.Salir

    End Sub

    ''' <summary>
    ''' Configuraciones runs last so the saved window state and colors override the designer
    ''' defaults after fields are cleared and captioned.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        Call Configuraciones()
    End Sub

    ''' <summary>
    ''' ArmarCondicion must run before the report because infControlPagoSueldo reads condicion.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() = True Then
            ArmarCondicion()
            infControlPagoSueldo()
        End If
    End Sub

    ''' <summary>
    ''' Enter (13) moves to Fecha2, and '*' (42) shows the control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim ES As Short = Asc(e.KeyChar)
        If ES = 13 Then
            Fecha2.Focus()
        End If
        If ES = 42 Then
            Call mensaje(Fecha1.Mensaje, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Characters not found in StringCadena are dropped by setting ES to 0, which ends in
    ''' e.Handled. So Enter and '*' only act if StringCadena contains them.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim ES As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(ES)) = 0 Then
            ES = 0
        Else
            If ES = 13 Then
                Me.TextBox3.Focus()
            End If

            ' The employee lookup opens only once Fecha1 holds a date.
            If Fecha1.FechaCadena <> "" Then
                If ES = 42 Then
                    Buscar_Tabla("EMPLEADO", " RTRIM(APELLIDO)+ + RTRIM(NOMBRE)", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "", "", "", "", "", "", "", "", "")
                    ' A zero key means the lookup returned nothing. The box then keeps its
                    ' previous number, Tag and label.
                    If Campo_clave_tablas <> 0 Then
                        TextBox2.Tag = Campo_clave_tablas
                        TextBox2.Text = Campo_numero_tablas
                        Label4.Text = Campo_descripcion_tablas
                    End If
                    ' Clearing ES swallows the '*' so it is not typed into the box.
                    ES = 0
                End If
            End If
        End If

        If ES = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filtering as TextBox2, but the bank lookup does not depend on any date being entered.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim ES As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(ES)) = 0 Then
            ES = 0
        Else
            If ES = 13 Then
                Me.TextBox10.Focus()
            End If
            If ES = 42 Then
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                ES = 0
            End If
        End If

        If ES = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filtering as the other lookup boxes. Enter moves on to Fecha4.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim ES As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(ES)) = 0 Then
            ES = 0
        Else
            If ES = 13 Then
                Me.Fecha4.Focus()
            End If
            If ES = 42 Then
                ' The account search is narrowed to the bank in TextBox1.Tag. Val turns an empty
                ' or missing Tag into 0.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                ES = 0
            End If
        End If

        If ES = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to Fecha3, which completes the Enter order Fecha1, Fecha2, TextBox2, TextBox3,
    ''' TextBox1, TextBox10, Fecha4, Fecha3 and then cmdcontrol.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim ES As Short = Asc(e.KeyChar)
        If ES = 13 Then
            Fecha3.Focus()
        End If
        If ES = 42 Then
            Call mensaje(Fecha4.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown

        Select Case e.KeyCode
            ' Each KeyDown handler moves focus to the next or previous field.
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
            ' Up from the first field wraps to Fecha3, the last date field.
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub Texbox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown

        Select Case e.KeyCode
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        Select Case e.KeyCode
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown

        Select Case e.KeyCode
            Case Keys.Down
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown

        Select Case e.KeyCode
            Case Keys.Down
                cmdcontrol.Focus()
                e.Handled = True
            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Down
                e.Handled = True
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub Textbox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Down
                e.Handled = True
            Case Keys.Up
                e.Handled = True
        End Select

    End Sub

    Private Sub Textbox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Down
                e.Handled = True
            Case Keys.Up
                e.Handled = True
        End Select

    End Sub

    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Down
                e.Handled = True
            Case Keys.Up
                e.Handled = True
        End Select

    End Sub

    Private Sub Textbox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Down
                e.Handled = True
            Case Keys.Up
                e.Handled = True
        End Select

    End Sub

    Private Sub Textbox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Up
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Runs when focus leaves Fecha1. An empty date gets a prompt, and focus is pulled back to
    ''' Fecha1.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Call mensaje(Fecha1.Mensaje, Nothing)
        If Fecha1.FechaCadena = "" Then
            Call mensaje("Por favor ingrese la Fecha del Movimento para continuar", Nothing)
            Fecha1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Tag receives the bank code for the typed number. TextBox10's lookup and validation and the
    ''' Aplipago export all read it.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Call mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub

    ''' <summary>
    ''' An empty box is accepted and leaves Tag unchanged. A number with no matching employee yields
    ''' Tag 0, so the text and label are cleared and focus returns to the box.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text <> "" Then
            TextBox2.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox2.Text, EmpCodigo)
            If TextBox2.Tag = 0 Then
                Call mensaje("Verifique no exite empleado..", Nothing)
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
            Else
                TextBox2.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox2.Text, EmpCodigo)
                Label4.Text = funcion.Descripcion_Tabla("APELLIDO +' '+ NOMBRE", "EMPLEADO", "CODEMPLEADO", TextBox2.Tag, EmpCodigo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The bank code from TextBox1.Tag is spliced into the field argument, so the account number is
    ''' checked only within that bank. A zero result sends focus back to the bank box.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Dim codigo As Long
        codigo = funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo)
        ' The Long result converts to Boolean, so any nonzero code counts as found and falls
        ' through silently.
        If codigo Then
        Else
            Call mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....", Nothing)
            TextBox1.Focus()
        End If

    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Call mensaje(Fecha4.Mensaje, Nothing)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Call mensaje(Fecha3.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, focusing the failing field. Fecha1 and
    ''' Fecha4 are required with Fecha4 &gt;= Fecha1, then Fecha3 is required with Fecha3 &gt;=
    ''' Fecha4. Example: Fecha1 01/03, Fecha4 05/03 and Fecha3 04/03 fail on the last date rule.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Call mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        ElseIf Fecha4.FechaCadena = "" Then
            Call mensaje("Ingrese la Fecha de Proceso", Nothing)
            Fecha4.Focus()
            Return False
        ElseIf CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
            Call mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación", Nothing)
            Fecha4.Focus()
            Return False
        ElseIf Fecha3.FechaCadena = "" Then
            Call mensaje("Ingrese la fecha de Acreditación", Nothing)
            Fecha3.Focus()
            Return False
        ElseIf CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            Call mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso", Nothing)
            Fecha3.Focus()
            Return False
        ElseIf TextBox2.Text <> "" AndAlso TextBox3.Text <> "" AndAlso TextBox2.Text > TextBox3.Text Then
            Call mensaje("El empleado desde no puede ser mayor al hasta", Nothing)
            TextBox2.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Looks up DECIMALES for MONEDA1, not for codmoneda. Zero gives whole amounts, and any other
    ''' value uses CANDECIMALESIMPORTE rather than the looked-up count.
    ''' </summary>
    Private Sub DecimalMoneda()
        Dim can As Double = funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)
        If can = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Builds a fragment that starts with AND, for appending to a query that already has a WHERE
    ''' clause and an employee alias E. Example: From 100 To 200 gives "AND E.NUMEMPLEADO&gt;= '100'
    ''' AND E.NUMEMPLEADO &lt;= '200' ". Only one of the three branches can match, and two empty
    ''' boxes leave condicion empty.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox2.Text.Length <> 0 And TextBox3.Text.Length <> 0 Then
            ' Doubling apostrophes keeps a quote typed in a box from ending the SQL string
            ' literal.
            condicion = condicion + "AND E.NUMEMPLEADO>= '" & Replace(TextBox2.Text, "'", "''") & "' AND E.NUMEMPLEADO <= '" & Replace(TextBox3.Text, "'", "''") & "' "
        End If

        If TextBox2.Text.Length <> 0 And TextBox3.Text.Length = 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO >= '" & Replace(TextBox2.Text, "'", "''") & "'"
        End If

        If TextBox2.Text.Length = 0 And TextBox3.Text.Length <> 0 Then
            condicion = condicion + "AND E.NUMEMPLEADO <= '" & Replace(TextBox3.Text, "'", "''") & "' "
        End If

    End Sub

    ''' <summary>
    ''' Exports Aplipago.txt: validate, confirm if Fecha1 falls in a closed period, pick a folder,
    ''' load the currency, query, then write one debit line and one credit line per employee.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Validaciones() = True Then

            ' A nonzero CODCIERRE means a PROCESOCIERRE row's FECHADESDE–FECHAHASTA span contains
            ' Fecha1. The user must then confirm before going on.
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." & vbNewLine & " Esta Seguro que desea Continuar..", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            Dim fbdRuta As New FolderBrowserDialog
            Dim ruta As String

            fbdRuta.Description = "Seleccione una carpeta para exportar el Archivo"
            fbdRuta.RootFolder = Environment.SpecialFolder.Desktop

            If fbdRuta.ShowDialog = DialogResult.OK Then

                ruta = fbdRuta.SelectedPath
                fbdRuta.Dispose()

                ' The buffer is cleared only after a folder is chosen, so a cancelled dialog
                ' leaves the previous content untouched.
                archivo.Clear()

                Call MonedaPredeterminada()
                If monedaError Then Exit Sub

                dtBanco = informe.InfPagoAdelantoContinental(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, CLng(TextBox1.Tag), CLng(TextBox2.Tag), canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, condicion)

                ' The last row of the result is written first, as the debit line carrying the
                ' count and total, and the loop runs once with i at that index when there are rows,
                ' and not at all when there are none. The file's layout depends on this: one debit
                ' line on top, then one credit line per remaining row.
                For i = Math.Max(dtBanco.Rows.Count - 1, 0) To dtBanco.Rows.Count - 1
                    ' Fields are joined with no separators, so each column's width and padding
                    ' must already come formatted from the query.
                    archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("FECHA") & dtBanco.Rows(i).Item("CANTREGISTROS") & dtBanco.Rows(i).Item("ESPACIO") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & dtBanco.Rows(i).Item("INDICADOR") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("CEROS") & vbNewLine)
                Next

                ' Credit lines cover every row but the last one, which was used for the debit
                ' line. Example: 4 rows give rows 0 to 2 as credits. With 1 or 0 rows this loop
                ' runs no times.
                For i = 0 To dtBanco.Rows.Count - 2
                    archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALCRED") & dtBanco.Rows(i).Item("MONCUENTACRED") & dtBanco.Rows(i).Item("NROCUENTACRED") & dtBanco.Rows(i).Item("SUBCUENTACRED") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("DOCUMENTO") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("NROREGISTRO") & dtBanco.Rows(i).Item("TIPOCUENTACRED") & dtBanco.Rows(i).Item("INDICADORCRED") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & dtBanco.Rows(i).Item("INDICADOR") & vbNewLine)
                Next


                ' A root folder such as C:\ already ends in a backslash, so only other paths get
                ' one added.
                If ruta.EndsWith("\") Then
                    archivo.SaveFile(ruta & "Aplipago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(ruta & "\Aplipago.txt", RichTextBoxStreamType.PlainText)
                End If

                Call mensaje("Exportación finalizada", Nothing)
            Else
                Call mensaje("Seleccione una carpeta para exportar el Archivo", Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes Fecha1.Text and Fecha2.Text, the displayed text, where the exports use FechaCadena.
    ''' The viewer opens maximized and non-modal, so the form stays usable.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoVacacioesContinental
        reporte.SetDataSource(informe.InfListadoVacacionesContinental(Fecha1.Text, Fecha2.Text, EmpCodigo, PAGOVACACIONES, condicion))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Takes the first row ordered by PRIORIDAD as the default currency. Any exception is
    ''' reported and sets monedaError, so the export does not go on.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        monedaError = False
        Try
            Dim dt As New DataTable
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            ' With no rows only a message is shown, and monedaError stays False. Callers then
            ' continue with whatever codmoneda, canDecimales and cotizaciones already hold.
            If dt.Rows.Count <> 0 Then
                codmoneda = CLng(dt.Rows(0).Item("CODMONEDA"))
                Call DecimalMoneda()
                Call MonedaCotizacion()
            Else
                Call mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch ex As Exception
            monedaError = True
            Call mensaje("No se pudo obtener la moneda predeterminada o su cotización: " & ex.Message, Nothing)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Reads the sell rates for codmoneda on Fecha1. No row leaves both cotizaciones unchanged
    ''' after a message.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                ' CDec then CStr formats the rate with the current culture's decimal separator.
                cotizacion1 = CStr(CDec(dt.Rows(0).Item("COTIZACION1VENTA")))
                cotizacion2 = CStr(CDec(dt.Rows(0).Item("COTIZACION2VENTA")))
            Else
                Call mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "", Nothing)
            End If
        Catch ex As Exception
            ' Rethrown to MonedaPredeterminada, whose Catch sets monedaError. The Finally still
            ' disposes dt first.
            Throw
        Finally
            dt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same on check and uncheck: it locks and clears the from-employee box and sets Tag
    ''' to 0. Only Limpiar unlocks it.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TextBox2.ReadOnly = True
        TextBox2.Text = ""
        TextBox2.Tag = 0
        Label4.Text = ""
    End Sub

    ''' <summary>
    ''' Exports Webpago.txt. Unlike cmdbanco_Click, it rebuilds condicion itself and writes one
    ''' quoted line per row with no separate debit line.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click
        If Validaciones() = True Then

            Dim fila As Integer = 0

            Dim fbdRuta As New FolderBrowserDialog
            Dim ruta As String

            fbdRuta.Description = "Seleccione una carpeta para exportar el Archivo"
            fbdRuta.RootFolder = Environment.SpecialFolder.Desktop

            If fbdRuta.ShowDialog = DialogResult.OK Then

                ruta = fbdRuta.SelectedPath
                fbdRuta.Dispose()

                archivo.Clear()
                ArmarCondicion()
                Call MonedaPredeterminada()
                If monedaError Then Exit Sub

                dtBanco = informe.InfPagoVacacionesContinental(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CStr(HORASLABORALES), HORASLABORALES, CStr(DIASLABORALES), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, CStr(TextBox1.Tag), CLng(TextBox2.Tag), canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, PAGOVACACIONES, condicion)

                For i = 0 To dtBanco.Rows.Count - 1
                    ' Each line reads "CI","account","CONCEPTO","amount.00","NO". The account
                    ' field joins SUBCUENTADEBE, SUCURSALDEBE, NROCUENTADEBE and SUBCUENTADEBE2
                    ' with no separators. Example: MONTO 500000 is written as "500000.00", because
                    ' ".00" is appended as literal text.
                    archivo.AppendText(""""c & dtBanco.Rows(i).Item("CI") & """"c & ","c & """"c & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE2") & """"c & ","c & """"c & dtBanco.Rows(i).Item("CONCEPTO") & """"c & ","c & """"c & dtBanco.Rows(i).Item("MONTO") & ".00" & """"c & ","c & """"c & "NO" & """"c & vbNewLine)
                Next

                If ruta.EndsWith("\") Then
                    archivo.SaveFile(ruta & "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(ruta & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If

                Call mensaje("Exportación finalizada", Nothing)
            Else
                Call mensaje("Seleccione una carpeta para exportar el Archivo", Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys step between TextBox2 above and TextBox1 below.
    ''' </summary>
    Private Sub TextBox3_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Same filtering and '*' lookup as TextBox2, but for the upper bound. The result fills
    ''' TextBox3 and Label8, and Enter goes to TextBox1.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim ES As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(ES)) = 0 Then
            ES = 0
        Else
            If ES = 13 Then
                Me.TextBox1.Focus()
            End If

            If Fecha1.FechaCadena <> "" Then
                If ES = 42 Then
                    Buscar_Tabla("EMPLEADO", " RTRIM(APELLIDO)+ + RTRIM(NOMBRE)", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "", "", "", "", "", "", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        TextBox3.Tag = Campo_clave_tablas
                        TextBox3.Text = Campo_numero_tablas
                        Label8.Text = Campo_descripcion_tablas
                    End If
                    ES = 0
                End If
            End If
        End If

        If ES = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same check as TextBox2_Validated, applied to the upper-bound employee and Label8.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If TextBox3.Text <> "" Then
            TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox3.Text, EmpCodigo)
            If TextBox3.Tag = 0 Then
                Call mensaje("Verifique no exite empleado..", Nothing)
                TextBox3.Text = ""
                Label8.Text = ""
                TextBox3.Focus()
            Else
                TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox3.Text, EmpCodigo)
                Label8.Text = funcion.Descripcion_Tabla("APELLIDO +' '+ NOMBRE", "EMPLEADO", "CODEMPLEADO", TextBox3.Tag, EmpCodigo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Down jumps to TextBox10 and skips the employee and bank boxes that Enter would visit next.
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
    ''' Enter continues to TextBox2, the first employee bound.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim ES As Short = Asc(e.KeyChar)
        If ES = 13 Then
            TextBox2.Focus()
        End If
        If ES = 42 Then
            Call mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enter on the last date moves to the control-report button, so a further Enter can trigger
    ''' it.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim ES As Short = Asc(e.KeyChar)
        If ES = 13 Then
            Me.cmdcontrol.Focus()
        End If
        If ES = 42 Then
            Call mensaje(Fecha3.Mensaje, Nothing)
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
