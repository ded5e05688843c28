' Collects a one-month pay period, an optional range of settlement types, an ITAU bank and
' account, credit and process dates and a payment concept, and turns them into bank payment
' output. The possible outputs are a request report, a control report or Excel export, a
' fixed-field TRANSFER.txt, or a quoted comma-separated Webpago.txt. Every action button first
' runs Validaciones and then ArmarCondicion, which leaves the shared condicion filter that each
' query receives. The two text exports also call MonedaPredeterminada first, because codmoneda and
' the exchange rates it sets are query parameters. Window state and gradient colours are read from
' ElriVo.xml on load and written back on close, and Enter, the arrow keys and '*' drive field
' navigation and lookups.
Imports WinPopup.WinPopup
Imports System.Data.SqlClient
Imports System.IO
Imports System
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml

Public Class RangoPagoComplementoItau

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SQL fragment from ArmarCondicion that begins with "AND", so callees can append it to a WHERE
    ''' clause. It is empty when neither settlement-type bound is filled.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String

    ''' <summary>
    ''' Decimal places for amounts: 0 or CANDECIMALESIMPORTE, as chosen by DecimalMoneda. It is
    ''' passed to the request report, the Excel detail and the web export.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    Dim tipo As Integer

    ''' <summary>
    ''' Rows returned by the last bank export query. Each row's columns are concatenated into one
    ''' output line.
    ''' </summary>
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Off-screen text buffer for the two text exports. It is cleared before each export and saved
    ''' as plain text, and ExportarExcelDetalle declares a local string with the same name that
    ''' hides it there.
    ''' </summary>
    Dim archivo As New RichTextBox
    Dim i As Integer
    ''' <summary>
    ''' Default currency code set by MonedaPredeterminada. MonedaCotizacion reads it to fetch rates,
    ''' and both bank exports pass it on.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Sale exchange rates for codmoneda at Fecha2, converted from Decimal to String when
    ''' MonedaCotizacion assigns them. They keep earlier values when no rate row is found.
    ''' </summary>
    Dim cotizacion1, cotizacion2 As String

#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

#End Region
    ''' <summary>
    ''' The colour names of the last change are kept.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Repaints first, so the gradient in OnPaintBackground reflects the new colour at once.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' The empty Catch swallows drawing failures, such as the brush constructor rejecting a
    ''' zero-size rectangle while the window is minimised. Finally still disposes any brush that was
    ''' created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim b As System.Drawing.Brush = Nothing

        Try

            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)

        Catch
        Finally
            If b IsNot Nothing Then
                b.Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' A full refresh is needed because the gradient is stretched over the entire client rectangle.
    ''' Repainting only the newly exposed strip would leave mismatched bands.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads the saved window state and gradient colours from ElriVo.xml beside the executable.
    ''' The file and its configuration/Usuario element must both exist, or this throws.
    ''' </summary>
    Private Sub Configuraciones()

        ' The path comes from the executing assembly's folder, so the current working directory
        ' does not matter.
        Dim assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim filename As String = assem.Location
        Dim path As String = System.IO.Path.GetDirectoryName(filename)
        Dim archivo As New System.IO.FileInfo(path & "\ElriVo.xml")

        Dim doc As New XmlDocument
        doc.Load(archivo.FullName)
        Dim c As XmlNode

        ' Each "add" child of Usuario is matched on its key: the form's Name sets the window state
        ' ("1" means maximised), Name & "Color1" sets the top-left colour and Name & "Color2" the
        ' bottom-right. For example, a form named RangoPagoComplementoItau reads the key
        ' "RangoPagoComplementoItauColor1". An add element without a key or value attribute makes
        ' GetNamedItem return Nothing and throws.
        For Each c In doc("configuration")("Usuario")

            If c.Name = "add" Then
                If c.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If c.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                End If
                If c.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The stored value is whatever _Closing wrote from Color.Name, so names
                    ' round-trip through ColorDesdeNombre.
                    TopLeftColor.Color = ColorDesdeNombre(c.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If c.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(c.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the window state and colours back to ElriVo.xml. Only keys already in the file are
    ''' updated, and none are added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim filename As String = assem.Location
        Dim path As String = System.IO.Path.GetDirectoryName(filename)
        Dim archivo As New System.IO.FileInfo(path & "\ElriVo.xml")

        Dim doc As New XmlDocument
        doc.Load(archivo.FullName)
        Dim c As XmlNode

        ' Same key scheme as Configuraciones. Values are overwritten in place, so a form whose
        ' keys are absent saves nothing.
        For Each c In doc("configuration")("Usuario")
            If c.Name = "add" Then
                If c.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                        c.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        c.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If c.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name gives a known colour's name, or the ARGB value in hex for a
                    ' custom colour such as "ff336699".
                    c.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If c.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    c.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Overwrites the settings file. A load or save failure here escapes from the Closing
        ' handler.
        doc.Save(archivo.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress by Texto. Character 27, Escape, closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim c As Short = Asc(e.KeyChar)

        If c = 27 Then
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Resets every criterion and lookup label. It then proposes the current month as the period,
    ''' which also satisfies Validaciones' same-month rule.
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

        ' The date is built as day/month/year text and converted with CType, which parses using
        ' the current culture.
        Fecha1.Text = CType("01/" & Now.Month.ToString & "/" & Now.Year.ToString, Date).ToShortDateString
        ' DaysInMonth supplies the last day. For example, a 30-day month gives
        ' "30/<month>/<year>", the month's final date.
        Fecha2.Text = CType(CType(System.DateTime.DaysInMonth(Now.Year, Now.Month), String) & "/" & Now.Month.ToString & "/" & Now.Year.ToString, Date).ToShortDateString

        ' The time picker is parked at 1900-01-01 midnight and unchecked. Fuente then strikes its
        ' font through to show that no time is set.
        DateTimePicker1.Tag = 0
        DateTimePicker1.Value = "01/01/1900 00:00:00"
        DateTimePicker1.Checked = False
        Fuente()


    End Sub

    ''' <summary>
    ''' Shows DateTimePicker1 struck through while unchecked and in regular style while checked, at
    ''' TAMANO1 + 0.25 points.
    ''' </summary>
    Private Sub Fuente()
        If DateTimePicker1.Checked = False Then
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), FontStyle.Strikeout)
        Else
            DateTimePicker1.Font = New Font("Microsoft Sans Serif", CSng(TAMANO1 + 0.25), FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips and attaches the Escape handler. It is run once from _Load, and
    ''' calling it again would attach Salir a second time.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"

        Label10.Text = "Desde Tipo Liquidación"
        Label12.Text = "Hasta Tipo Liquidación"
        Label5.Text = "Fecha de Acreditación"
        Label6.Text = "Fecha de Proceso"
        Label2.Text = "Banco"
        Label3.Text = "Cuenta Bancaria"
        Label4.Text = "Concepto de Pago"


        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Planilla"
        cmdbanco.Text = "&Generar Banco Txt"

        Label18.Text = "Hora"

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")

        AddHandler KeyPress, AddressOf Salir

    End Sub

    ''' <summary>
    ''' Defaults from Limpiar and captions come first. Configuraciones runs last, so the saved
    ''' window state and colours override the designer values.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Call Limpiar()
        Texto()

        Configuraciones()

    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click

        ' Nothing is generated unless every check passes. condicion is rebuilt just before the
        ' report so it matches the current range fields.
        If Validaciones() Then
            ArmarCondicion()
            InfSolicitud()
        End If

    End Sub

    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then
            ArmarCondicion()
            ' tipo equal to 0 opens the Crystal control report. Any other value exports the detail
            ' to Excel instead.
            If tipo = 0 Then
                infControlPagoSueldo()
            Else
                'llamamos a la funcion
                ExportarExcelDetalle()
            End If
        End If
    End Sub

#Region "teclas de funcion fechas"

    ''' <summary>
    ''' In the key handlers, Enter (13) moves along the chain Fecha1, Fecha2, TextBox2, TextBox5,
    ''' TextBox1, TextBox10, Fecha4, Fecha3, TextBox4, TextBox9, TextBox3, cmdcontrol. On a date
    ''' field, '*' (42) shows that control's Mensaje.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            Fecha2.Focus()
        End If

        If c = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If

    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            TextBox2.Focus()
        End If

        If c = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If

    End Sub

    ''' <summary>
    ''' Characters absent from StringCadena become 0 and are swallowed through e.Handled. Enter and
    ''' '*' act only when StringCadena contains them, since both branches sit in the Else.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        'VALIDO QUE EN ESTE CAMPO SOLO SE INGRESE Valores numericos

        Dim c As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(c)) = 0 Then
            c = 0
        Else
            If c = 13 Then
                TextBox5.Focus()
            End If

            If c = 42 Then
                ' The lookup stores the internal key in Tag, the visible number in Text and the
                ' description in Label7. A returned key of 0 leaves the field untouched, and c is
                ' zeroed so the '*' itself is never typed.
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
                If Not Campo_clave_tablas = 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If
                c = 0
            End If
        End If

        If c = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same filtering and lookup as the lower bound. The result goes to the upper settlement-type
    ''' bound and Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress

        'VALIDO QUE EN ESTE CAMPO SOLO SE INGRESE Valores numericos

        Dim c As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(c)) = 0 Then
            c = 0
        Else
            If c = 13 Then
                TextBox1.Focus()
            End If

            If c = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")
                If Not Campo_clave_tablas = 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                c = 0
            End If
        End If

        If c = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same filtering as the settlement fields. Here '*' looks up the bank, and its key lands in
    ''' TextBox1.Tag, which the account lookup and the exports read.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        'VALIDO QUE EN ESTE CAMPO SOLO SE INGRESE Valores numericos

        Dim c As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(c)) = 0 Then
            c = 0
        Else
            If c = 13 Then
                TextBox10.Focus()
            End If

            If c = 42 Then
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
                If Not Campo_clave_tablas = 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                c = 0
            End If
        End If

        If c = 0 Then
            e.Handled = True
        End If

    End Sub
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress

        'VALIDO QUE EN ESTE CAMPO SOLO SE INGRESE Valores numericos

        Dim c As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(c)) = 0 Then
            c = 0
        Else
            If c = 13 Then
                Fecha4.Focus()
            End If

            If c = 42 Then
                ' The account lookup is limited to the bank currently in TextBox1.Tag. Val turns
                ' an empty Tag into 0.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")
                If Not Campo_clave_tablas = 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                c = 0
            End If
        End If

        If c = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            Fecha3.Focus()
        End If

        If c = 42 Then
            Mensaje(Fecha4.Mensaje)
        End If

    End Sub
    ''' <summary>
    ''' Besides moving on, Enter refreshes DateTimePicker1's font, since that picker is skipped in
    ''' the Enter chain.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            TextBox4.Focus()
            Fuente()
        End If

        If c = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If

    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            cmdcontrol.Focus()
        End If

    End Sub

    ''' <summary>
    ''' TextBox4, TextBox9 and TextBox3 continue the chain toward cmdcontrol.
    ''' </summary>
    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress


        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            TextBox9.Focus()
        End If

    End Sub

    Private Sub Textbox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            TextBox3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' TextBox6, TextBox7 and TextBox8 form a separate Enter chain that ends on cmdGenerar.
    ''' </summary>
    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            TextBox7.Focus()
        End If

    End Sub
    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            TextBox8.Focus()
        End If
    End Sub
    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            cmdGenerar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The arrow handlers mirror the Enter chain: Up goes back and Down goes forward, with Fecha1's
    ''' Up wrapping to TextBox3 and TextBox8's Down wrapping to Fecha1. Setting Handled keeps the
    ''' control from also acting on the key.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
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
                ' Like Enter on Fecha3, Down refreshes DateTimePicker1's font before moving on.
                Fuente()
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                cmdcontrol.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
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
                TextBox3.Focus()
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
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Leaving a date field displays that control's Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' Shows the message returned by descripcion_rango for the settlement number typed by hand, so
    ''' typed and looked-up values are both checked.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label7, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Three steps run in order: describe the bank, reload its key into Tag from the typed number,
    ''' then require its description to be "ITAU". On a mismatch, focus returns to the bank field.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))

        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)

        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo) <> "ITAU" Then
            Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, ITAU")
            TextBox1.Focus()
        End If


    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' The WHERE fragment combines the bank key from TextBox1.Tag with the typed account
        ' number. A result of 0 means that bank has no such account, and focus goes back to the
        ' bank field rather than the account.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        End If

    End Sub


    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje)
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub
#End Region

#Region "Validaciones y limpiar"

    ''' <summary>
    ''' Checks run in a fixed order, and the first failure shows a message, focuses the offending
    ''' field and returns False. Its callers then skip ArmarCondicion and all output.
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
            ' A month or year mismatch clears the end date and moves focus back.
            If Fecha1.FechaDate.Month <> (Fecha2.FechaDate.Month) Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If

        ' With month and year already equal, this compares the days. For example, a start of the
        ' 15th and an end of the 10th is rejected.
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If

        If Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Acreditación")
            Fecha4.Focus()
            Return False
        End If

        ' Fecha4 must be present and may not fall before the period start Fecha1. Fecha3 is not
        ' checked here.
        If CType(Fecha4.FechaCadena, Date) < CType(Fecha1.FechaCadena, Date) Then
            Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación")
            Fecha4.Focus()
            Return False
        End If

        ' VB's And evaluates both sides. The bounds are compared as text, character by character,
        ' so "05" to "12" passes.
        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length <> 0 Then
            If TextBox5.Text < TextBox2.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox5.Focus()
                Return False
            End If
        End If

        ' Among the text fields, only the payment concept is mandatory.
        If TextBox4.Text = "" Then
            Mensaje("Por favor ingrese el Concepto de Pago")
            TextBox4.Focus()
            Return False
        End If

        Return True
    End Function

#End Region

    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click


        ' Validar_Tabla looks for a type-1 closing in PROCESOCIERRE whose date range contains
        ' Fecha2. A positive result means the period is closed, and no file is produced.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & Chr(13) & Chr(10) & " NO es posible Generar el archivo..", vbInformation)
            Exit Sub
        Else
            Dim carpeta As String
            Dim dialogtrans As FolderBrowserDialog

            If Validaciones() Then
                ArmarCondicion()

                Dim afecha_proceso As Date = Fecha2.FechaCadena
                Dim iddiagnostico As Integer = 3

                dialogtrans = New FolderBrowserDialog
                dialogtrans.Description = "Seleccione una carpeta para exportar el Archivo"
                dialogtrans.RootFolder = Environment.SpecialFolder.Desktop

                ' Cancelling the folder dialog only shows a message. The buffer is left untouched
                ' and no query runs.
                If dialogtrans.ShowDialog = DialogResult.OK Then
                    carpeta = dialogtrans.SelectedPath
                    dialogtrans.Dispose()

                    ' Clearing first keeps lines from an earlier export out of this file.
                    archivo.Clear()

                    ' Must run before the query, since codmoneda and both rates are passed to it.
                    ' A missing default currency or rate only shows a message, and the query still
                    ' runs with the previous values.
                    MonedaPredeterminada()

                    dtBanco = informe.InfPagoSalarioComplementoITAU(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox10.Text, CODEMPRESABANCO, CODCONTRATOEMPRESA, condicion, TextBox1.Text, TextBox1.Tag, TextBox4.Text, TextBox9.Text, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, TextBox5.Text, Label7.Text, Label11.Text, CType(SERVICIOSPERSONALES, String), UsuDescripcion, codmoneda, cotizacion1, cotizacion2, UsuCodigo, iddiagnostico)
                    If dtBanco.Rows.Count > 0 Then

                        For i = 0 To dtBanco.Rows.Count - 1

                            ' Only rows whose TIPO is "1" become lines. The columns are joined
                            ' with no separator, so any fixed width or padding has to be present
                            ' in the returned values.
                            If dtBanco.Rows(i).Item("TIPO") = "1" Then
                                archivo.AppendText(dtBanco.Rows(i).Item("TIPOREGISTRO") & dtBanco.Rows(i).Item("TIPOTRANSFERENCIA") & dtBanco.Rows(i).Item("CODIGOEMPRESA") & dtBanco.Rows(i).Item("NROCUENTAEMPRESA") & dtBanco.Rows(i).Item("NROBANCO") & dtBanco.Rows(i).Item("NROCUENTAEMPL") & dtBanco.Rows(i).Item("TIPODC") & dtBanco.Rows(i).Item("NOMBREEMPLEADO") & dtBanco.Rows(i).Item("MONEDA") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("MONTO2") & dtBanco.Rows(i).Item("NRODOCUMENTO") & dtBanco.Rows(i).Item("TIPOFACTURA") & dtBanco.Rows(i).Item("NROFACTURA") & dtBanco.Rows(i).Item("NROCUOTA") & dtBanco.Rows(i).Item("FECHAPROCESO") & dtBanco.Rows(i).Item("FECHAPROCESO2") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("REFERENCIA") & dtBanco.Rows(i).Item("FECHATRANSACCION") & dtBanco.Rows(i).Item("HORATRANSACCION") & dtBanco.Rows(i).Item("USUARIO") & dtBanco.Rows(i).Item("ESPACIO") & vbNewLine)
                            End If
                        Next

                        ' Always writes TRANSFER.txt in the chosen folder as plain text, replacing
                        ' any existing file of that name.
                        archivo.SaveFile(carpeta & "\TRANSFER.txt", RichTextBoxStreamType.PlainText)
                        Mensaje("Exportación finalizada")
                    Else
                        MsgBox("No existen datos para generar el archivo", vbOKOnly)
                    End If

                Else
                    Mensaje("Seleccione una carpeta para exportar el Archivo")
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the control report non-modally and maximised. The query takes the same criteria as the
    ''' transfer export except the currency and rates.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Ver = New VerInformes
        reporte = New Reportes.infPlanillaBancoItauComplemento
        DecimalMoneda()
        reporte.SetDataSource(informe.InfControlPagoComplementoITAU(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox10.Text, CODEMPRESABANCO, CODCONTRATOEMPRESA, condicion, TextBox1.Text, TextBox1.Tag, TextBox4.Text, TextBox9.Text, DateTimePicker1.Value.ToLongTimeString, TextBox2.Text, TextBox5.Text, Label7.Text, Label11.Text, CType(SERVICIOSPERSONALES, String), UsuDescripcion))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Builds the bank request report from the period, the settlement constants, the bank, account,
    ''' concept and the extra text fields. It passes the fixed value 3 and shows the result in a
    ''' maximised viewer.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim horas As String
        Dim fechadate As Date = Fecha2.FechaCadena
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco
        DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitud(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CType(HORASLABORALES, String), HORASLABORALES, CType(DIASLABORALES, String), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, horas, canDecimales, condicion, 3, TextBox9.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox1.Tag))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Builds condicion from the two settlement-type bounds. Single quotes are doubled so a typed
    ''' quote stays inside the SQL literal. For example, "3" and "7" give "AND TL.NUMLIQUIDACION
    ''' &gt;= '3' AND TL.NUMLIQUIDACION &lt;= '7' ", only "3" gives just the &gt;= part, and two
    ''' empty fields leave it empty.
    ''' </summary>
    Private Sub ArmarCondicion()

        condicion = ""

        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & Replace(TextBox2.Text, "'", "''") & "' AND TL.NUMLIQUIDACION <= '" & Replace(TextBox5.Text, "'", "''") & "' "
        End If

        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length = 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & Replace(TextBox2.Text, "'", "''") & "'"
        End If

        If TextBox2.Text.Length = 0 And TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION <= '" & Replace(TextBox5.Text, "'", "''") & "' "
        End If

    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' The export needs a non-zero business-day count in DIASHABILESPORMES for Fecha2's month and
    ''' year. Without it, a message is shown and nothing is built.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim infnomina As Reportes.InfControlPagoSueldo
        Dim dlgCarpeta As FolderBrowserDialog
        Dim diasHabiles As String
        Dim fechadate As Date = Fecha2.FechaCadena
        diasHabiles = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CType(fechadate.Year, String), EmpCodigo)

        If diasHabiles = "" Or diasHabiles = "0" Then
            Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
        Else


            infnomina = New Reportes.InfControlPagoSueldo
            ' The report is filled before the folder is chosen, so cancelling the dialog discards
            ' the work without writing anything.
            infnomina.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CType(HORASLABORALES, String), HORASLABORALES, CType(DIASLABORALES, String), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, diasHabiles, canDecimales, condicion, 3, TextBox1.Tag))


            dlgCarpeta = New FolderBrowserDialog
            dlgCarpeta.ShowNewFolderButton = True
            dlgCarpeta.RootFolder = System.Environment.SpecialFolder.Desktop

            If dlgCarpeta.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim ruta As String
                Dim archivo As String

                ruta = dlgCarpeta.SelectedPath()
                ' Ensures the folder ends in a separator before the file name is appended.
                If Not ruta.EndsWith("\") Then
                    ruta = ruta & "\"
                End If

                archivo = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")

                If archivo = "" Then
                    ' A blank name becomes today's short date, then the month number, then the
                    ' date again, with every "/" removed.
                    archivo = Replace(Date.Today & Now.Month & Date.Today, "/", "")
                End If

                ' Exports as an .xls workbook, replacing any file with the same path.
                infnomina.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta & archivo & ".xls")

                Dim exec As New System.Diagnostics.Process
                Dim pathVector() As String

                ' Splitting on ':' keeps the drive letter. For example, "C:\Datos\" gives "C" and
                ' a working directory of "C:".
                pathVector = ruta.Split(":"c)

                exec.StartInfo.WorkingDirectory = pathVector(0) & ":"
                exec.StartInfo.FileName = ruta & archivo & ".xls"
                ' Starting the .xls path opens it with the program associated with that extension.
                ' Close then releases the Process object without ending that program.
                exec.Start()
                exec.Close()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads the default currency and then its decimals and exchange rates. Any exception is
    ''' passed on to the caller, so the export does not go on with codmoneda and the rates as they were.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New Data.DataTable
            ' Only the first returned row's CODMONEDA is used. DecimalMoneda and MonedaCotizacion
            ' run afterwards, and the latter depends on the new codmoneda.
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                codmoneda = dt.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The decimal count is looked up for MONEDA1, not for codmoneda. A DECIMALES of 0 gives whole
    ''' amounts, and anything else uses CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()

        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

    End Sub

    ''' <summary>
    ''' Reads the first row's sale rates for codmoneda on Fecha2. When no row exists, a message is
    ''' shown and both rates keep their earlier values. Failures are rethrown, and the table is
    ''' disposed in either case.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable

        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then

                cotizacion1 = CType(dt.Rows(0).Item("COTIZACION1VENTA"), Decimal)
                cotizacion2 = CType(dt.Rows(0).Item("COTIZACION2VENTA"), Decimal)

            Else
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text)
            End If

        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
        End Try

    End Sub

    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click

        ' Same closed-period guard and the same validate, condition, folder and currency sequence
        ' as the transfer export.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & Chr(13) & Chr(10) & " NO es posible Generar el archivo..", vbInformation)
            Exit Sub
        Else
            Dim carpeta As String
            Dim dialogtrans As FolderBrowserDialog
            Dim horas As String

            If Validaciones() Then
                ArmarCondicion()

                Dim afecha_proceso As Date = Fecha2.FechaCadena

                dialogtrans = New FolderBrowserDialog
                dialogtrans.Description = "Seleccione una carpeta para exportar el Archivo"
                dialogtrans.RootFolder = Environment.SpecialFolder.Desktop

                If dialogtrans.ShowDialog = DialogResult.OK Then
                    carpeta = dialogtrans.SelectedPath
                    dialogtrans.Dispose()

                    archivo.Clear()

                    MonedaPredeterminada()

                    dtBanco = informe.InfPagoSalarioWeb(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, CType(HORASLABORALES, String), HORASLABORALES, CType(DIASLABORALES, String), INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, horas, canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 3)

                    ' Every returned row is written with no TIPO filter. For example, CI 1234567,
                    ' branch 01, account 456, sub-account 0, concept SUELDO and amount 1500000
                    ' yield "1234567","01234560","SUELDO","1500000.00","NO". Zero rows still
                    ' produce an empty file and the completion message.
                    For i = 0 To dtBanco.Rows.Count - 1

                        archivo.AppendText(""""c & dtBanco.Rows(i).Item("CI") & """"c & "," & """"c & dtBanco.Rows(i).Item("SUCURSALDEBE") & "23" & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & """"c & "," & """"c & dtBanco.Rows(i).Item("CONCEPTO") & """"c & "," & """"c & dtBanco.Rows(i).Item("MONTO") & ".00" & """"c & "," & """"c & "NO" & """"c & vbCrLf)
                    Next
                    ' The dialog can return a path that already ends in a separator, such as a
                    ' drive root like "C:\". Checking for it avoids writing a doubled backslash.
                    If carpeta.EndsWith("\") Then
                        archivo.SaveFile(carpeta & "Webpago.txt", RichTextBoxStreamType.PlainText)
                    Else
                        archivo.SaveFile(carpeta & "\Webpago.txt", RichTextBoxStreamType.PlainText)

                    End If


                    Mensaje("Exportación finalizada")

                Else
                    Mensaje("Seleccione una carpeta para exportar el Archivo")
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the strike-through style in step whenever the picker's value changes.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        Fuente()
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    Private Sub DateTimePicker1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Validated

    End Sub

    ''' <summary>
    ''' Enter on the time picker jumps to TextBox3. Up and Down in the next handler link it to
    ''' Fecha3 and TextBox4.
    ''' </summary>
    Private Sub DateTimePicker1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles DateTimePicker1.KeyPress

        Dim c As Short = Asc(e.KeyChar)

        If c = 13 Then
            TextBox3.Focus()
        End If

    End Sub

    Private Sub DateTimePicker1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DateTimePicker1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub cmdGenerar_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cmdGenerar.KeyDown

    End Sub

    Private Sub Fecha2_TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.TabStopChanged

    End Sub
End Class
