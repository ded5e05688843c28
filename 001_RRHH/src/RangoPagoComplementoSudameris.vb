' Collects a pay period, a range of liquidation types, process and crediting dates, a bank and
' account, a time and several text fields, then turns them into bank payment output: two reports,
' an Excel export, and two plain-text files for the bank. Every output action runs Validaciones
' first and then ArmarCondicion, which leaves a filter in the condicion field that the informe
' calls receive. The file exports also call MonedaPredeterminada, which fills codmoneda,
' canDecimales and the two rate strings before the data is fetched. Window state and the two
' gradient colors are read from ElriVo.xml when the form loads and written back to it when it
' closes. Enter and the arrow keys move focus along a fixed chain of fields, and '*' opens a
' lookup or shows a date message.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Xml
Imports System.IO

Public Class RangoPagoComplementoSudameris
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the names of the last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints at once so OnPaintBackground draws the gradient with the new color.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient that runs from TopLeftColor in the
    ''' top-left corner to BottomRightColor in the bottom-right corner.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush

        Try

            ' The brush is sized to the current ClientRectangle, so it has to be rebuilt on every
            ' paint; a brush kept from an earlier size would leave the gradient stretched wrong
            ' after a resize.
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)

        Catch
        Finally
            ' Frees the GDI brush on every path. b stays Nothing if the constructor threw, and
            ' this check skips Dispose in that case.
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' A resize changes ClientRectangle, so the gradient has to be redrawn over the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Holds a SQL fragment that starts with "AND" and is built by ArmarCondicion. It is passed to
    ''' every informe call. Limpiar empties it.
    ''' </summary>
    Private condicion As String 'Almacena el Filtro
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Number of decimals for amounts, set by DecimalMoneda. It is either 0 or CANDECIMALESIMPORTE.
    ''' </summary>
    Private canDecimales As Integer
    Private porcentaje As Decimal
    Private importe As Decimal
    ''' <summary>
    ''' Picks the output of cmdcontrol_Click. A value of 0 gives the bank sheet report, and any
    ''' other value gives the Excel export.
    ''' </summary>
    Private tipo As Integer
    ''' <summary>
    ''' Rows returned for a bank file export. In the file written by cmdbanco_Click, the last row is
    ''' the header record.
    ''' </summary>
    Private dtBanco As DataTable
    ''' <summary>
    ''' Used only as an off-screen text buffer. Lines are appended to it, and then SaveFile writes
    ''' them out as plain text.
    ''' </summary>
    Private archivo As New System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' A form-level loop counter shared by the two export routines.
    ''' </summary>
    Private i As Integer
    ''' <summary>
    ''' Reads ElriVo.xml from the executable's folder. The file must exist and contain
    ''' configuration/Usuario, or Load or the For Each throws during form load. Keys are the form
    ''' name (value "1" maximizes) and the form name plus "Color1" or "Color2", read with
    ''' ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()

        Dim ensamblado As System.Reflection.Assembly
        Dim ruta As String
        Dim pathEjecutable As String

        ' The path comes from the executing assembly, not from the working directory, so the
        ' settings file is found next to the executable wherever the program was started from.
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        ruta = ensamblado.Location  'Obtengo la ruta completa
        pathEjecutable = System.IO.Path.GetDirectoryName(ruta)

        '-----PAso los datos del archivo al sistema
        Dim di As New IO.FileInfo(pathEjecutable & "\ElriVo.xml")
        Dim strArchivo As String
        strArchivo = di.FullName
        Dim docu As New XmlDocument
        docu.Load(strArchivo)
        Dim nodo As XmlNode

        '-Paso los datos del archivo al sistema
        For Each nodo In docu("configuration")("Usuario")
            If nodo.Name = "add" Then
                ' A single add node can match only one of the three keys, because each key is
                ' compared against a different string.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes the window state and colors back to ElriVo.xml. Only add entries already present are
    ''' updated; none are created, so a key missing from the file is never saved.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Finds ElriVo.xml the same way Configuraciones does, so both read and write the same
        ' file.
        Dim ensamblado As System.Reflection.Assembly
        Dim ruta As String
        Dim pathEjecutable As String

        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        ruta = ensamblado.Location  'Obtengo la ruta completa
        pathEjecutable = System.IO.Path.GetDirectoryName(ruta)

        Dim di As New IO.FileInfo(pathEjecutable & "\ElriVo.xml")
        Dim strArchivo As String
        strArchivo = di.FullName
        Dim docu As New XmlDocument
        docu.Load(strArchivo)
        Dim nodo As XmlNode

        For Each nodo In docu("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If WindowState = FormWindowState.Maximized Then

                        ' Stores "1" for maximized and "0" for any other state. Configuraciones
                        ' maximizes only on "1", so a minimized window is restored as Normal.
                        nodo.Attributes.GetNamedItem("value").Value = "1"

                    Else

                        nodo.Attributes.GetNamedItem("value").Value = "0"

                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' Color.Name gives the known color name for named colors. For other colors it
                    ' gives the ARGB value as hex, for example "ff102030" for ARGB 255,16,32,48.
                    ' That text is what ColorDesdeNombre must read back.
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If
        Next
        ' The whole document is saved again, so any other entries in the file are kept unchanged.
        docu.Save(di.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Code 27 is Escape, and it closes the form, which
    ''' also runs _Closing and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 27 Then Me.Close()

    End Sub

    ''' <summary>
    ''' Returns every field to its starting state: the pay period becomes the current month, the
    ''' time picker is cleared, and the filter is emptied.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox10.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox2.Text = ""
        TextBox5.Text = ""
        Label7.Text = ""
        Label11.Text = ""
        Label1.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        Label22.Text = ""
        ' Builds the first day of the current month as day/month/year text. CDate reads it with
        ' the current culture, so the day is taken first only under a day-first date order.
        Fecha1.Text = CDate("01/" + Now.Month.ToString + "/" + Now.Year.ToString).ToShortDateString
        ' DaysInMonth gives the last day, for example 29 for February in a leap year or 30 for
        ' April. This gives Fecha2 the month end that Validaciones requires.
        Fecha2.Text = CDate(CStr(System.DateTime.DaysInMonth(Now.Year, Now.Month)) + "/" + Now.Month.ToString + "/" + Now.Year.ToString).ToShortDateString
        DateTimePicker1.Tag = 0
        ' Puts the picker back on a fixed midnight value and unchecks it. An unchecked picker
        ' means no time has been entered yet, and DateTimePicker1_Validated rejects it.
        DateTimePicker1.Value = CDate("01/01/1900 00:00:00")
        DateTimePicker1.Checked = False
        ' Runs after Checked is cleared so the strikeout style shows straight away.
        Fuente()
    End Sub
    ''' <summary>
    ''' Shows an unchecked time picker in strikeout and a checked one in regular style, at TAMANO1
    ''' plus 0.25 points. It is called again before each time the picker gets focus, and whenever
    ''' its value changes.
    ''' </summary>
    Private Sub Fuente()
        If DateTimePicker1.Checked = False Then
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), FontStyle.Strikeout)
        Else
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), FontStyle.Regular)
        End If

    End Sub
    Private Sub Texto()


        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde Tipo Liquidación"
        Label12.Text = "Hasta Tipo Liquidación"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco"
        Label3.Text = "Cuenta Bancaria"
        Label8.Text = "Atención de "
        Label4.Text = "Concepto de Pago"
        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Planilla"
        cmdbanco.Text = "&Generar Banco Txt"
        Label18.Text = "Hora"

        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")
        ' Adds Salir by code rather than with Handles. Each call to Texto adds one more handler,
        ' and _Load is the only caller shown.
        AddHandler MyBase.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters here. Limpiar sets the default dates, and then Configuraciones runs last so
    ''' the saved window state and colors override what the designer set.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        Configuraciones()

    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' Builds the request report only when every check passes. ArmarCondicion must run before
        ' InfSolicitud because InfSolicitud reads condicion.
        If Validaciones() = True Then

            ArmarCondicion()
            InfSolicitud()

        End If
    End Sub


    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() = True Then
            ArmarCondicion()
            ' Either way, the filter has already been rebuilt from the current range fields.
            If tipo = 0 Then
                infControlPagoSueldo()
            Else
                ExportarExcelDetalle()
            End If

        End If
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        ' Enter (13) moves focus to the next field in the chain. The full order is Fecha1, Fecha2,
        ' TextBox2, TextBox5, TextBox1, TextBox10, Fecha4, Fecha3, the time picker, TextBox3,
        ' TextBox4, TextBox9, TextBox6, TextBox7, TextBox8, and finally cmdGenerar.
        If Keyascii = 13 Then
            Fecha2.Focus()
        End If

        ' '*' (42) shows the date control's own message text.
        If Keyascii = 42 Then
            Mensaje(Fecha1.Mensaje)

        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            Me.TextBox2.Focus()
        End If

        If Keyascii = 42 Then
            Mensaje(Fecha2.Mensaje)


        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        ' Any character not in StringCadena is rejected. Enter and '*' reach the branches below
        ' only if StringCadena contains them.
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else

            If Keyascii = 13 Then
                Me.TextBox5.Focus()
            End If


            If Keyascii = 42 Then
                ' Opens the liquidation-type lookup. A nonzero Campo_clave_tablas means a row was
                ' picked, and then its key, number and description fill the Tag, the box and
                ' Label7.
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")

                If Not Campo_clave_tablas = 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If

                ' Setting Keyascii to 0 marks the '*' as handled below, so it never shows up in
                ' the box.
                Keyascii = 0
            End If
        End If
        ' e.Handled = True stops the control from receiving the character. This covers both
        ' rejected characters and the lookup key.
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else


            If Keyascii = 13 Then
                Me.TextBox1.Focus()
            End If


            If Keyascii = 42 Then


                ' Same lookup as TextBox2, but it fills the upper end of the liquidation range and
                ' its label, Label11.
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")


                If Not Campo_clave_tablas = 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If

                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else


            If Keyascii = 13 Then
                Me.TextBox10.Focus()
            End If


            If Keyascii = 42 Then


                ' Opens the bank lookup. The key goes into TextBox1.Tag, and the account lookup
                ' and the exports later use it as the bank code.
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")


                If Not Campo_clave_tablas = 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If

                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else


            If Keyascii = 13 Then
                Me.Fecha4.Focus()
            End If

            If Keyascii = 42 Then

                ' Limits the account lookup to accounts of the bank chosen in TextBox1. Val
                ' returns 0 for an empty or non-numeric Tag.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")

                If Not Campo_clave_tablas = 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If

                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            Me.Fecha3.Focus()
        End If

        If Keyascii = 42 Then
            Mensaje(Fecha4.Mensaje)


        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            ' Fuente runs before focus moves so the picker's strikeout or regular style matches
            ' its Checked state.
            Fuente()
            DateTimePicker1.Focus()
        End If

        If Keyascii = 42 Then
            Mensaje(Fecha3.Mensaje)


        End If
    End Sub
    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            TextBox4.Focus()
        End If

    End Sub
    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            TextBox9.Focus()
        End If

    End Sub
    Private Sub Textbox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            TextBox6.Focus()
        End If

    End Sub
    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            TextBox7.Focus()
        End If

    End Sub
    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            TextBox8.Focus()
        End If

    End Sub
    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            cmdGenerar.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The Up and Down arrows follow the same chain as Enter. Down on TextBox8 wraps to Fecha1, but
    ''' Up on Fecha1 goes to Fecha3, not TextBox8.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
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
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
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


                ' Refreshes the picker's font before it takes focus, the same as the Enter path
                ' from Fecha3.
                Fuente()
                DateTimePicker1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                Fuente()
                DateTimePicker1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                ' This wraps the Down arrow back to the top of the form.
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated

        Mensaje(Fecha1.Mensaje)


    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated


        Mensaje(Fecha2.Mensaje)

    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' descripcion_rango checks the typed liquidation number against TIPOLIQUIDACION and fills
        ' Label7. Whatever text it returns is passed to Mensaje.
        Mensaje(funcion.descripcion_rango(TextBox2, Label7, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))

    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))

        ' The Tag is replaced with the bank code found for the typed number. TextBox10's lookup
        ' and validation, and the report calls, read it from here.
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)

        ' Only banks whose value from this lookup equals the literal are accepted here. Any other
        ' bank gets the message, and focus goes back to TextBox1.
        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo) <> "SUDA" Then
            Dim MensajeProceso As String
            MensajeProceso = "El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Sudameris"
            Mensaje(MensajeProceso)
            TextBox1.Focus()
        End If

    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' The account must exist for the bank code held in TextBox1.Tag. A result of 0 means no
        ' match, and focus goes back to the bank field so the bank can be changed.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Dim MensajeProceso As String
            MensajeProceso = "Este Banco no tiene una cuenta Asignada. Verifique....."
            Mensaje(MensajeProceso)
            TextBox1.Focus()
        Else

        End If
    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated


        Mensaje(Fecha4.Mensaje)

    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated


        Mensaje(Fecha3.Mensaje)

    End Sub


    ''' <summary>
    ''' Runs the checks in screen order and stops at the first one that fails. A failure shows a
    ''' message, puts focus on the field at fault, and returns False. All output buttons rely on it
    ''' before they read the date fields with CDate.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim MensajeProceso As String
        Dim Dia As String


        If Fecha1.FechaCadena = "" Then
            MensajeProceso = "Ingrese una fecha"
            Mensaje(MensajeProceso)
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            MensajeProceso = "Ingrese una fecha"
            Mensaje(MensajeProceso)
            Fecha2.Focus()
            Return False
        End If


        Dia = CDate(CStr(System.DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month)) + "/" + CDate(Fecha2.FechaCadena).Month.ToString + "/" + CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString
        ' Fecha2 must be the last day of its own month. For example, 15/3 is compared with 31/3
        ' and rejected, while 31/3 passes.
        If CDate(Fecha2.Text) <> CDate(CStr(System.DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month)) + "/" + CDate(Fecha2.FechaCadena).Month.ToString + "/" + CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString Then
            MensajeProceso = "La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación"
            Mensaje(MensajeProceso)
            Fecha2.Focus()
            Return False
        End If
        If Not Fecha1.FechaCadena = "" Then
            ' Both dates must be in the same month and year. Fecha1 1/3 with Fecha2 30/4 fails on
            ' the month, and Fecha2 is cleared.
            If Not Fecha1.FechaDate.Month = Fecha2.FechaDate.Month Or Not Fecha1.FechaDate.Year = Fecha2.FechaDate.Year Then
                MensajeProceso = "La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta"
                Mensaje(MensajeProceso)
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            MensajeProceso = "La fecha debe ser mayor"
            Mensaje(MensajeProceso)
            Fecha2.Focus()
            Return False
        End If

        If Fecha4.FechaCadena = "" Then
            MensajeProceso = "Ingrese la Fecha de Proceso"
            Mensaje(MensajeProceso)
            Fecha4.Focus()
            Return False
        End If
        ' Each step is checked against the one before it: the process date must not be before the
        ' period start, and the crediting date must not be before the process date.
        If CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
            MensajeProceso = "La fecha de Proceso debe ser mayor o igual a fecha de Liquidación"
            Mensaje(MensajeProceso)
            Fecha4.Focus()
            Return False
        End If
        If Fecha3.FechaCadena = "" Then
            MensajeProceso = "Ingresela fecha de Acreditación"
            Mensaje(MensajeProceso)
            Fecha3.Focus()
            Return False
        End If
        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            MensajeProceso = "La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso"
            Mensaje(MensajeProceso)
            Fecha3.Focus()
            Return False
        End If
        ' The range is checked only when both ends are filled. With one end empty, ArmarCondicion
        ' builds an open-ended filter instead.
        If TextBox2.Text.Length = 0 Or TextBox5.Text.Length = 0 Then

        Else
            ' This compares the two values as text, the same way ArmarCondicion quotes them in the
            ' filter.
            If TextBox5.Text < TextBox2.Text Then
                MensajeProceso = "El Hasta no puede ser menor al desde. Favor Verifique...."
                Mensaje(MensajeProceso)
                Me.TextBox5.Focus()
                Return False
            End If
        End If
        If TextBox4.Text = "" Then
            MensajeProceso = "Por favor ingrese el Concepto de Pago"
            Mensaje(MensajeProceso)
            TextBox4.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes the bank's semicolon-separated payment file. The first line is a header taken from
    ''' the last data row, and one detail line follows for each other row. The file is named after
    ''' the header's reference.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        ' Refuses to build a file when Fecha2 falls inside a closed period of type 1 for the
        ' company. The result is a count, so any value above 0 blocks the export. The date text
        ' has its quotes doubled before it goes into the filter.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena.Replace("'", "''") & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbNewLine & " NO es posible Generar el archivo..", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim mes As Date
        Dim rutita As String
        Dim Examinar As FolderBrowserDialog
        Dim monto As String

        If Validaciones() = True Then

            ArmarCondicion()

            mes = CDate(Fecha2.FechaCadena)

            Examinar = New FolderBrowserDialog

            Examinar.Description = "Seleccione una carpeta para exportar el Archivo"
            Examinar.RootFolder = Environment.SpecialFolder.Desktop

            Dim MensajeProceso As String


            If Examinar.ShowDialog = Windows.Forms.DialogResult.OK Then
                rutita = Examinar.SelectedPath
                Examinar.Dispose()

                ' Clears text left in the buffer from an earlier export so it does not reach the
                ' new file.
                archivo.Clear()

                ' Sets codmoneda, canDecimales and the two rates passed below. When no default
                ' currency or rate is found, only a message is shown and those fields keep their
                ' earlier values; when the lookup fails, no file is written.
                Try
                    MonedaPredeterminada()
                Catch ex As Exception
                    Mensaje(ex.Message)
                    Exit Sub
                End Try

                ' Among the arguments are the bank and account texts, the bank code in
                ' TextBox1.Tag, the currency values set just above, the filter, the picker's time
                ' as text, and both ends of the range with their keys.
                dtBanco = informe.InfPagoSalarioComplementoSudameris(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, monto, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 3, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, TextBox5.Text, TextBox2.Tag, TextBox5.Tag, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS)
                Dim Contador As String = ""
                ' With no rows, nothing is written. With one row, the file holds only the header
                ' line.
                If dtBanco.Rows.Count > 0 Then
                    ' The loop runs exactly once, on the last row. For 4 rows, row 3 is written
                    ' first as the header, and rows 0 to 2 follow as details.
                    For i = dtBanco.Rows.Count - 1 To dtBanco.Rows.Count - 1
                        ' The ".00" is added as literal text after the amount, so IMPORTE must
                        ' already be a whole number in text form.
                        archivo.AppendText((dtBanco.Rows(i).Item("MARCARH")) & ";" & (dtBanco.Rows(i).Item("CODIGOCONTRATO") & ";" & (dtBanco.Rows(i).Item("EMAIL")) & ";" & (dtBanco.Rows(i).Item("MONEDA")) & ";" & (dtBanco.Rows(i).Item("IMPORTE")) & ".00" & ";" & (dtBanco.Rows(i).Item("CANTIDADDOC")) & ";" & ((dtBanco.Rows(i).Item("FECHAPAGO"))) & ";" & ((dtBanco.Rows(i).Item("REFERENCIA"))) & ";" & (dtBanco.Rows(i).Item("TIPOCOBRO")) & ";" & (dtBanco.Rows(i).Item("DEBITOCREDITO")) & ";" & (dtBanco.Rows(i).Item("CUENTADEBITO")) & ";" & (dtBanco.Rows(i).Item("SUCURSALDEBITO")) & ";" & (dtBanco.Rows(i).Item("MODULODEBITO")) & ";" & (dtBanco.Rows(i).Item("MONEDADEBITO")) & ";" & (dtBanco.Rows(i).Item("OPERACIONDEBITO")) & ";" & (dtBanco.Rows(i).Item("SUBOPERACIONDEBITO")) & ";" & (dtBanco.Rows(i).Item("TIPOOPERACIONDEBITO")) & vbNewLine))
                        ' The header's REFERENCIA becomes part of the file name. For example,
                        ' reference 15 gives COMPLEMENTO15.txt.
                        Contador = (dtBanco.Rows(i).Item("REFERENCIA"))
                    Next
                    ' Goes up to Count-2 so the header row is not written again as a detail line.
                    For i = 0 To dtBanco.Rows.Count - 2
                        archivo.AppendText((dtBanco.Rows(i).Item("MARCAD")) & ";" & (dtBanco.Rows(i).Item("CONCEPTO")) & ";" & (dtBanco.Rows(i).Item("PRIMERAPELLIDO")) & ";" & (dtBanco.Rows(i).Item("SEGUNDOAPELLIDO")) & ";" & (dtBanco.Rows(i).Item("PRIMERNOMBRE")) & ";" & (dtBanco.Rows(i).Item("SEGUNDONOMBRE")) & ";" & (dtBanco.Rows(i).Item("PAIS")) & ";" & (dtBanco.Rows(i).Item("TIPODEDOCUMENTO")) & ";" & (dtBanco.Rows(i).Item("NUMERODOCUMENTO")) & ";" & (dtBanco.Rows(i).Item("MONEDAEMPRESA")) & ";" & (dtBanco.Rows(i).Item("IMPORTEEMPLEADO")) & ".00" & ";" & (dtBanco.Rows(i).Item("FECHAPAGOEM")) & ";" & (dtBanco.Rows(i).Item("MODALIDADPAGO")) & ";" & (dtBanco.Rows(i).Item("NUMERODECUENTA")) & ";" & (dtBanco.Rows(i).Item("SUCURSALEMPLEADO")) & ";" & (dtBanco.Rows(i).Item("MONEDAEMPLEADO")) & ";" & (dtBanco.Rows(i).Item("OPERACIONEMPLEADO")) & ";" & (dtBanco.Rows(i).Item("TIPOOPERACIONEMPLEADO")) & ";" & (dtBanco.Rows(i).Item("SUBOPERACIONEMPLEADO")) & ";" & (dtBanco.Rows(i).Item("REFERENCIAEMPRESA")) & ";" & (dtBanco.Rows(i).Item("TIPODECONTRATO")) & ";" & (dtBanco.Rows(i).Item("SUELDOBRUTO")) & ".00;//" & ";" & (dtBanco.Rows(i).Item("FECHAFINCONTRATO")) & vbNewLine)

                    Next

                    ' SelectedPath already ends in a backslash for a drive root such as C:\, so a
                    ' second backslash is added only when it is missing.
                    If rutita.EndsWith("\") Then
                        archivo.SaveFile(rutita & "COMPLEMENTO" & Contador & ".txt", RichTextBoxStreamType.PlainText)
                    Else
                        archivo.SaveFile(rutita & "\COMPLEMENTO" & Contador & ".txt", RichTextBoxStreamType.PlainText)
                    End If


                    MensajeProceso = "Exportación finalizada"
                    Mensaje(MensajeProceso)
                Else
                    MsgBox("No existen datos para generar el archivo")
                End If
            Else
                MensajeProceso = "Seleccione una carpeta para exportar el Archivo"
                Mensaje(MensajeProceso)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills the bank sheet report and shows it in a new maximized viewer. The viewer is not modal,
    ''' so the form stays usable.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim mes As Date
        Dim monto As String

        mes = CDate(Fecha2.FechaCadena)

        Ver = New VerInformes

        reporte = New Reportes.infPlanillaBancoSudameris

        ' Sets canDecimales before the call below, which receives it as an argument.
        DecimalMoneda()
        reporte.SetDataSource(informe.InfControlPagoSueldoSUDAMERIS(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, monto, canDecimales, condicion, 3, TextBox1.Tag, TextBox4.Text, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, TextBox5.Text, Label7.Text, Label11.Text, CODEMPRESABANCO, CODCONTRATOEMPRESA, CODEMPRESABANCOOTROS))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized

        Ver.Show()
    End Sub
    ''' <summary>
    ''' Builds the payment request report from the same period, bank and range values, plus the
    ''' free-text fields TextBox3, TextBox4, TextBox9, TextBox6, TextBox7 and TextBox8.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim mes As Date
        Dim monto As String
        mes = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes

        reporte = New Reportes.InfSolicitudBanco

        DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitud(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, monto, canDecimales, condicion, 3, TextBox9.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox1.Tag))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized

        Ver.Show()
    End Sub
    ''' <summary>
    ''' Produces an "AND ..." clause on TL.NUMLIQUIDACION that is meant to follow an existing WHERE
    ''' clause. Examples: desde 3 and hasta 7 give "&gt;= '3' AND ... &lt;= '7'"; desde 3 alone
    ''' gives only "&gt;= '3'"; both empty give an empty string.
    ''' </summary>
    Private Sub ArmarCondicion()
        ' Each single quote in the typed value is doubled, so the value stays a single SQL string
        ' literal.
        Dim desde As String = TextBox2.Text.Replace("'", "''")
        Dim hasta As String = TextBox5.Text.Replace("'", "''")
        condicion = ""
        ' The three tests cover different cases (both filled, only desde, only hasta), so at most
        ' one clause is added.
        If TextBox2.Text.Length = 0 Or TextBox5.Text.Length = 0 Then
        Else
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & desde & "' AND TL.NUMLIQUIDACION <= '" & hasta & "' "
        End If

        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length = 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & desde & "'"
        End If
        If TextBox2.Text.Length = 0 And TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION <= '" & hasta & "' "
        End If
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    Private Sub ExportarExcelDetalle()
        Dim mes As Date
        Dim dia As String

        mes = CDate(Fecha2.FechaCadena)

        ' Reads the working-day count stored for the month and year of Fecha2. The month
        ' expression and the year are passed into the filter.
        dia = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena.Replace("'", "''") & "') AND ANUAL", mes.Year, EmpCodigo)

        ' The export needs a nonzero working-day count, which is passed to the report call below.
        ' Without one, nothing is exported.
        If dia = "" Or dia = "0" Then
            Dim MensajeProceso As String
            MensajeProceso = "Debe ingresar la cantidad de días habiles para este periodo de fecha"
            Mensaje(MensajeProceso)
            Exit Sub
        End If


        Dim InfLegajo As Reportes.InfControlPagoSueldo

        InfLegajo = New Reportes.InfControlPagoSueldo
        ' The report is filled before the folder is chosen. If the dialog is cancelled, the filled
        ' report is simply discarded.
        InfLegajo.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, dia, canDecimales, condicion, 3, TextBox1.Tag))

        Dim FichS As New Windows.Forms.FolderBrowserDialog
        Dim Nombre As String
        Dim ruta As String

        FichS.ShowNewFolderButton = True
        FichS.RootFolder = Environment.SpecialFolder.Desktop

        If Not FichS.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ruta = FichS.SelectedPath
        ' Adds a trailing backslash so the path and the file name can be joined directly.
        If Not ruta.EndsWith("\") Then ruta = ruta & "\"

        Nombre = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")

        If Nombre = "" Then

            ' A blank name is replaced with today's date text, the month number, and the date text
            ' again. Slashes and colons become hyphens so the name is valid as a file name.
            Nombre = Date.Today & Now.Month & Date.Today
            Nombre = Nombre.Replace("/", "-").Replace(":", "-")
        End If
        InfLegajo.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, ruta & Nombre & ".xls")

        Dim proceso As New Process()
        Dim r() As String = ruta.Split(CChar(":"))
        ' The working directory is set to the drive root by taking the text before the first
        ' colon. For example, "D:\Reportes\" gives "D:".
        proceso.StartInfo.WorkingDirectory = r(0) & ":"
        proceso.StartInfo.FileName = ruta & Nombre & ".xls"
        ' Opens the .xls with its associated program.
        proceso.Start()
        ' Close releases the Process object only. The program opened for the spreadsheet keeps
        ' running.
        proceso.Close()
    End Sub
    ''' <summary>
    ''' Currency code set by MonedaPredeterminada. MonedaCotizacion and both file exports read it.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Takes the first row returned as the default currency, then runs DecimalMoneda and
    ''' MonedaCotizacion, which reads codmoneda. Any exception is passed on to the caller.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim Tabla As DataTable
        Tabla = New DataTable
        Try
            Dim salarios As DataSet
            ' Looks up the company's currency, ordered by the PRIORIDAD column.
            salarios = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD")
            Tabla = salarios.Tables("Table")
            If Not Tabla.Rows.Count = 0 Then
                codmoneda = Tabla.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Dim MensajeProceso As String
                MensajeProceso = "No existe una moneda predeterminada"
                Mensaje(MensajeProceso)
            End If
        Catch
            Throw
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' The decimal count is decided by MONEDA1, not by codmoneda. A stored value of 0 gives 0
    ''' decimals, and any other value gives CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' The two sell rates, kept as text and passed on as-is to the file export queries.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String

    ''' <summary>
    ''' Looks up the sell rates for the date in Fecha2. Both rates are stored as strings, so the
    ''' decimal separator follows the current culture: 7250.5 becomes "7250,5" under a comma-decimal
    ''' culture. Conversion errors are passed on to the caller.
    ''' </summary>
    Private Sub MonedaCotizacion()

        Dim Tabla As DataTable
        Tabla = New DataTable

        Try
            Dim salarios As DataSet
            salarios = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena)
            Tabla = salarios.Tables("Table")
            If Not Tabla.Rows.Count = 0 Then
                ' CDec turns the database value into a Decimal, which is then converted back to
                ' text to store in the String field.
                cotizacion1 = CDec(Tabla.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(Tabla.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Dim MensajeProceso As String
                MensajeProceso = "No existe una cotización cargada para la fecha " & Fecha1.Text
                Mensaje(MensajeProceso)
            End If
        Catch ex As Exception
            Throw
        Finally
            ' The table is disposed whether or not the lookup succeeded.
            Tabla.Dispose()
        End Try

    End Sub



    ''' <summary>
    ''' Writes a comma-separated file where every field is in double quotes, one line for each
    ''' returned row and with no header. It uses the same closed-period guard and checks as
    ''' cmdbanco_Click.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdWeb.Click
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena.Replace("'", "''") & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbNewLine & " NO es posible Generar el archivo..", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim mes As Date
        Dim rutita As String
        Dim Examinar As FolderBrowserDialog
        Dim monto As String

        If Validaciones() = True Then

            ArmarCondicion()

            mes = CDate(Fecha2.FechaCadena)

            Examinar = New FolderBrowserDialog

            Examinar.Description = "Seleccione una carpeta para exportar el Archivo"
            Examinar.RootFolder = Environment.SpecialFolder.Desktop

            Dim MensajeProceso As String


            If Examinar.ShowDialog = Windows.Forms.DialogResult.OK Then
                rutita = Examinar.SelectedPath
                Examinar.Dispose()

                archivo.Clear()

                Try
                    MonedaPredeterminada()
                Catch ex As Exception
                    Mensaje(ex.Message)
                    Exit Sub
                End Try

                ' This call takes a shorter argument list than the complement export. It has no
                ' time, range texts or company bank codes, but it still gets condicion, so the
                ' liquidation range filter still applies.
                dtBanco = informe.InfPagoSalarioWeb(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, monto, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 3)
                For i = 0 To dtBanco.Rows.Count - 1
                    ' The second field joins the branch, the literal "23", the account number and
                    ' the sub-account with nothing between them. For example, branch 01, account
                    ' 12345 and sub-account 6 give "0123123456". The amount gets a literal ".00",
                    ' and the last field is always "NO".
                    archivo.AppendText((""""c & dtBanco.Rows(i).Item("CI") & """"c & "," & """"c & dtBanco.Rows(i).Item("SUCURSALDEBE") & "23" & (dtBanco.Rows(i).Item("NROCUENTADEBE")) & (dtBanco.Rows(i).Item("SUBCUENTADEBE")) & """"c & "," & """"c & dtBanco.Rows(i).Item("CONCEPTO") & """"c & "," & """"c & dtBanco.Rows(i).Item("MONTO") & ".00" & """"c & "," & """"c & "NO" & """"c & vbNewLine))

                Next

                ' Every export uses the fixed name Webpago.txt in the chosen folder.
                If rutita.EndsWith("\") Then
                    archivo.SaveFile(rutita & "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(rutita & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If


                MensajeProceso = "Exportación finalizada"
                Mensaje(MensajeProceso)
            Else
                MensajeProceso = "Seleccione una carpeta para exportar el Archivo"
                Mensaje(MensajeProceso)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Keeps the strikeout style in step with the Checked box each time the value changes.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        Fuente()
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    ''' <summary>
    ''' A time must be entered: an unchecked picker is rejected and focus goes back to it.
    ''' </summary>
    Private Sub DateTimePicker1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Validated
        If DateTimePicker1.Checked = False Then
            MsgBox("Debe ingresar la hora. Por favor")
            Fuente()
            DateTimePicker1.Focus()
        ElseIf DateTimePicker1.Checked = True Then

            ' Also rejects an hour of zero, found by the displayed text starting with "00". For
            ' example, "00:15:00" is rejected and "08:15:00" passes.
            If DateTimePicker1.Text.Substring(0, 2) = "00" Then

                MsgBox("Debe ingresar la hora. Por favor")
                Fuente()
                DateTimePicker1.Focus()
            End If
        End If
    End Sub

    Private Sub DateTimePicker1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        If Keyascii = 13 Then
            ' Enter from the time picker carries on the focus chain at TextBox3.
            TextBox3.Focus()
        End If
    End Sub

    Private Sub DateTimePicker1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DateTimePicker1.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                ' Up goes back to the crediting date, and Down goes on to TextBox3, matching the
                ' Enter order.
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True


        End Select
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub
End Class
