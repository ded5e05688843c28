Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
''' <summary>
''' Windows Forms screen that takes an aguinaldo payroll movement (date plus movement number), a
''' bank, a bank account and process and crediting dates, and from them shows a bank-request report,
''' shows or exports a payment-control report, or writes a per-account payment sheet to Excel. Each
''' button handler runs Validaciones, confirms through funcion.Validar_Tabla that the movement
''' exists for that date, then calls the report builder; the right mouse button on the control
''' button sets the field tipo, which picks display or export. The Validated handlers fill Tag
''' fields with codes that later feed the report calls. Window state and gradient colours are read
''' from ElriVo.xml on load and written back on close.
''' </summary>
Public Class RangoPagoAguinaldoRegional
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Number of decimals for report amounts, set only by DecimalMoneda; builders that do not call
    ''' it reuse the last value.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Output mode for the control button: 0 shows the Crystal report, 1 exports it to Excel; set
    ''' by a right click on cmdcontrol and kept until the next one.
    ''' </summary>
    Dim tipo As Integer
    Dim dtBanco As DataTable
    Dim archivo As New System.Windows.Forms.RichTextBox
    Dim i As Integer

    Public Sub New()
        MyBase.New()

        'Llamada requerida por el Diseñador de Windows Forms.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The Refresh repaints the diagonal gradient with the new colours; the colour names kept in
    ''' Color1 and Color2 are the same form of name that _Closing saves.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' Any exception from building the brush or filling is swallowed so painting never fails, and
    ''' the brush is disposed in Finally whether or not drawing succeeded.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As Brush = Nothing
        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            If Not br Is Nothing Then
                br.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Repaints on every resize because the gradient is computed from the current ClientRectangle,
    ''' so it would be left stretched or partial without it.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Loads ElriVo.xml from the folder of the running assembly and scans the add nodes under
    ''' configuration/Usuario. A key equal to the form name sets the window state ("1" maximised,
    ''' any other value normal); keys form name + "Color1" and + "Color2" set the gradient colours
    ''' through ColorDesdeNombre. Keys not in the file are simply not applied, and the file must
    ''' exist or Load throws.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim archivoconfig As New IO.FileInfo(IO.Path.GetDirectoryName(ensamblado.Location) & "\ElriVo.xml")
        Dim _xml As New Xml.XmlDocument
        _xml.Load(archivoconfig.FullName)

        For Each nodo As Xml.XmlNode In _xml.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString())
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirror of Configuraciones: the same three keys are rewritten with the current window state
    ''' ("1" if maximised, else "0") and the colour names, then the file is saved. Only nodes
    ''' already present are updated; no new add nodes are created, so a form missing from the file
    ''' never gets its settings stored.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim archivoconfig As New IO.FileInfo(IO.Path.GetDirectoryName(ensamblado.Location) & "\ElriVo.xml")
        Dim _xml As New Xml.XmlDocument
        _xml.Load(archivoconfig.FullName)

        For Each nodo As Xml.XmlNode In _xml.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() & "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString() & "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        _xml.Save(archivoconfig.FullName)

    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character 27 (Escape) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Key As Short = Asc(e.KeyChar)

        If Key = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Clears the date pickers, movement, bank and account boxes and their description labels; the
    ''' Tag codes on the text boxes are not touched here.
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
    ''' Sets captions and tooltips at run time and hooks Escape-to-close; runs once from _Load.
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
        cmdbanco.Text = "&Generar Excel"
        Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(Me.cmdlimpiar, "Limpia los criterios del informe")

        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters: Configuraciones runs last so the window state and colours from the XML file
    ''' override the designer defaults set before it.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub
    ''' <summary>
    ''' Builds the bank request report. After Validaciones, the movement number is checked again
    ''' against MOVISUELDO for the Fecha1 date and the aguinaldo movement type, because the box may
    ''' have been edited after its Validated event; a result of 0 means no such movement and stops
    ''' with focus back on the number.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        Dim re As WinPopup.WinPopup
        If Validaciones() Then
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", re)
                TextBox2.Focus()
                Exit Sub
            End If

            InfSolicitud()

        End If
    End Sub
    ''' <summary>
    ''' Same existence check as cmdGenerar, then the field tipo picks between showing the control
    ''' report (0) and exporting it to Excel (1).
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        Dim re As WinPopup.WinPopup
        If Validaciones() Then
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", re)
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
    ''' Enter (13) moves to the movement number; '*' (42) shows the picker's own message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Tecla As Short = Asc(e.KeyChar)
        Dim popup As WinPopup.WinPopup
        If Tecla = 13 Then TextBox2.Focus()
        If Tecla = 42 Then mensaje(Fecha1.Mensaje, popup)
    End Sub
    ''' <summary>
    ''' Only characters found in StringCadena are let through; others are zeroed and swallowed by
    ''' e.Handled. '*' opens a search of aguinaldo movements on the Fecha1 date, whose filter ends
    ''' in an open comparison on M.CODEMPRESA. A non-zero Campo_clave_tablas means a row was picked:
    ''' Tag gets the CODMOVI key, the text gets its NUMMOVI, and the '*' itself is swallowed.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Tecla As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(Tecla)) = 0 Then
            Tecla = 0
        Else
            If Tecla = 13 Then TextBox1.Focus()
            If Tecla = 42 Then
                MdBuscador.Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV", "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV", "M.CODMOVI", "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", "Buscar Aguinaldo ", "M.CODTIPOMOV = " & AGUINALDO & " AND M.FECHAMOVI = '" & Fecha1.FechaCadena & "' AND M.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
                    Label4.Text = Campo_descripcion_tablas
                End If
                Tecla = 0
            End If
        End If
        If Tecla = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Same filtering as the movement box. '*' searches BANCO; on a pick the Tag keeps CODBANCO and
    ''' the box shows the bank number, and that Tag then limits the account search and check in
    ''' TextBox10.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Tecla As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(Tecla)) = 0 Then
            Tecla = 0
        Else
            If Tecla = 13 Then TextBox10.Focus()
            If Tecla = 42 Then
                MdBuscador.Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                Tecla = 0
            End If
        End If
        If Tecla = 0 Then e.Handled = True

    End Sub
    ''' <summary>
    ''' '*' searches CUENTABANCARIA limited to the bank code in TextBox1.Tag (Val gives 0 if no bank
    ''' is set); on a pick the box shows NUMCUENTA and Label22 the description.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim Tecla As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(Tecla)) = 0 Then
            Tecla = 0
        Else
            If Tecla = 13 Then
                Fecha4.Focus()
            End If
            If Tecla = 42 Then
                MdBuscador.Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                Tecla = 0
            End If
        End If
        If Tecla = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Enter goes on to the crediting date, '*' shows the picker's message.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim Tecla As Short = Asc(e.KeyChar)
        Dim popup As WinPopup.WinPopup
        If Tecla = 13 Then Fecha3.Focus()
        If Tecla = 42 Then mensaje(Fecha4.Mensaje, popup)
    End Sub
    ''' <summary>
    ''' Enter ends the Enter chain on the Generate button: Fecha1, TextBox2, TextBox1, TextBox10,
    ''' Fecha4, Fecha3, cmdGenerar.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim Tecla As Short = Asc(e.KeyChar)
        Dim popup As WinPopup.WinPopup
        If Tecla = 13 Then cmdGenerar.Focus()
        If Tecla = 42 Then mensaje(Fecha3.Mensaje, popup)
    End Sub
    ''' <summary>
    ''' The Up/Down handlers form one ring in the same order as the Enter chain; Up from Fecha1
    ''' wraps to Fecha3 and Down from Fecha3 wraps back to Fecha1. Handled stops the control from
    ''' also acting on the arrow.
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
    ''' <summary>
    ''' Shows whatever message the date picker holds after validation.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Dim popup As WinPopup.WinPopup
        mensaje(Fecha1.Mensaje, popup)
    End Sub
    ''' <summary>
    ''' Shows the text returned by funcion.descripcion_rango for the bank number, then stores the
    ''' matching CODBANCO in the Tag; that Tag is used in the account filters and passed to
    ''' InfControlPagoAguinaldoRegional.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Dim popup As WinPopup.WinPopup
        Call mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo), popup)
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub
    ''' <summary>
    ''' Replaces the typed number with the NUMMOVI found for the Fecha1 date and the aguinaldo type;
    ''' a result of 0 means no match. For example, typing 7 when no aguinaldo movement 7 exists on
    ''' that date yields 0, so the box and label are cleared and focus returns. An empty box is left
    ''' alone.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Dim popup As WinPopup.WinPopup
        If TextBox2.Text <> "" Then
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo)
            If TextBox2.Text = 0 Then
                mensaje("Verifique no exite ningun movimiento de Aguinaldo. En la Fecha Ingresada..", popup)
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
                Exit Sub
            End If
            ' The CODMOVI key is looked up by number alone; the label shows the aguinaldo movement
            ' type description, not a per-movement one.
            TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox2.Text, EmpCodigo)
            Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", AGUINALDO, EmpCodigo)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Looks for the typed account under the bank code in TextBox1.Tag; 0 means no match, and focus
    ''' is sent back to the bank box so both can be corrected.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Dim popup As WinPopup.WinPopup
        Dim valor As Long
        valor = funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo)
        If valor = 0 Then
            mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....", popup)
            TextBox1.Focus()
        Else

        End If

    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Dim popup As WinPopup.WinPopup
        mensaje(Fecha4.Mensaje, popup)
    End Sub
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Dim popup As WinPopup.WinPopup
        mensaje(Fecha3.Mensaje, popup)
    End Sub
    ''' <summary>
    ''' Checks run in order and stop at the first failure, which focuses the offending field:
    ''' Fecha1, process date, crediting date, then crediting not before process. CDate parses the
    ''' strings with the current culture; a crediting date one day before the process date returns
    ''' False, an equal date passes. Bank and account are not checked here.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim popup As WinPopup.WinPopup
        If Fecha1.FechaCadena = "" Then
            mensaje("Ingrese una fecha", popup)
            Fecha1.Focus()
            Return False
        ElseIf Fecha4.FechaCadena = "" Then
            mensaje("Ingrese la Fecha de Proceso", popup)
            Fecha4.Focus()
            Return False
        ElseIf Fecha3.FechaCadena = "" Then
            mensaje("Ingresela fecha de Acreditación", popup)
            Fecha3.Focus()
            Return False
        ElseIf CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso", popup)
            Fecha3.Focus()
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' A DECIMALES value of 0 for currency MONEDA1 gives whole-number amounts; any other value uses
    ''' CANDECIMALESIMPORTE, so the stored count itself is not used. The string is compared
    ''' numerically with 0.
    ''' </summary>
    Private Sub DecimalMoneda()
        Dim cadena As String

        cadena = funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)
        If cadena = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
#Region "Informe Banco"
    ''' <summary>
    ''' Bank Excel export. Besides the movement check, a PROCESOCIERRE row whose
    ''' FECHADESDE–FECHAHASTA range covers Fecha1 means the period is closed, and the user must
    ''' confirm with Yes to go on.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        Dim popup As WinPopup.WinPopup
        If Validaciones() Then
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", popup)
                TextBox2.Focus()
                Exit Sub
            End If
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." & vbCrLf & " Esta Seguro que desea Continuar..", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.No Then Exit Sub
            End If

            InformeExcel()


        Else
            mensaje("Seleccione una carpeta para exportar el Archivo", popup)
        End If
    End Sub
    ''' <summary>
    ''' Asks for a target file, loads the default currency and its exchange rates, builds the
    ''' regional control data set and writes it to Excel. Cancelling the dialog leaves fname empty
    ''' and stops here. An exception from MonedaPredeterminada is shown and stops the export, but a
    ''' missing default currency or rate only shows a message and the export goes on with whatever
    ''' codmoneda, canDecimales and cotizacion values the fields already hold.
    ''' </summary>
    Private Sub InformeExcel()
        Dim fname As String = ""
        Dim myds As DataSet
        Dim popup As WinPopup.WinPopup
        If dlExportar.ShowDialog = Windows.Forms.DialogResult.OK Then
            fname = dlExportar.FileName
        End If

        If fname = "" Then
            mensaje("No ha Seleccionado directorio para exportar", popup)
            Exit Sub
        End If

        myds = New DataSet
        Try
            MonedaPredeterminada()
        Catch ex As Exception
            mensaje(ex.Message, popup)
            Exit Sub
        End Try
        myds = informe.InfControlPagoAguinaldoRegional(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, 0, canDecimales, TextBox2.Tag, TextBox1.Tag, UsuCodigo, codmoneda, cotizacion1, cotizacion2)
        CreaObjetoExcel(myds, fname)
        mensaje("Exportación finalizada", popup)
    End Sub
    ''' <summary>
    ''' Starts Excel by late binding through CreateObject and fills the first sheet of a new
    ''' workbook. Rows come from the "Detalle" table's DefaultView sorted by campo3; DataTable names
    ''' are looked up case-insensitively when unique, so "detalle" finds the same table. Row 1 holds
    ''' the headers and data starts at row 2 because row is incremented before each write: three
    ''' detail rows land in rows 2 to 4.
    ''' </summary>
    Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable
        Dim i As Long
        'creamos el objeto Excel 
        Dim excelappl As Microsoft.Office.Interop.Excel.Application = CreateObject("Microsoft.Office.Interop.Excel.Application")
        Dim excelbook As Microsoft.Office.Interop.Excel.Workbook
        Dim excelsheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim row As Long
        excelbook = excelappl.Workbooks.Add
        excelsheet = excelbook.Worksheets(1)

        i = 0
        row = 1
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"
        For i = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            row += 1
            excelsheet.Cells(1, 1) = "Numero_de_cuenta"
            excelsheet.Cells(1, 2) = "Importe_del_Movimiento"
            excelsheet.Cells(1, 3) = "Tipo"
            ' Columns are account number (Campo5), amount (Numero3) and type (Campo7).
            excelsheet.Cells(row, 1) = dsEx.Tables("detalle").DefaultView(i).Item("Campo5")
            excelsheet.Cells(row, 2) = dsEx.Tables("detalle").DefaultView(i).Item("Numero3")
            excelsheet.Cells(row, 3) = dsEx.Tables("detalle").DefaultView(i).Item("Campo7")

        Next
        ' Excel is shown before saving and the workbook is left open for the user, not closed by
        ' this code.
        excelsheet.Application.Visible = True
        excelsheet.SaveAs(fileName)

    End Sub
#End Region
#Region "Informes Sueldo"
    ''' <summary>
    ''' Shows the aguinaldo payment-control report. DecimalMoneda runs first so canDecimales is
    ''' current. The working-day count comes from DIASHABILESPORMES for the month and year of
    ''' Fecha1; an empty or "0" result aborts with a message, since the report builder takes that
    ''' count as an argument.
    ''' </summary>
    Private Sub infControlPagoSueldo()

        Dim DiasHabiles As String
        Dim Fec As DateTime = CDate(Fecha1.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldoAguinaldo
        DecimalMoneda()
        DiasHabiles = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", Fec.Year, EmpCodigo)

        If DiasHabiles = "" Or DiasHabiles = "0" Then
            Dim popup As WinPopup.WinPopup
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", popup)
            Exit Sub
        End If

        reporte.SetDataSource(informe.InfControlPagoAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, DiasHabiles, canDecimales))

        ' The viewer form in Ver and the report in reporte are replaced with new instances on each
        ' call, so each report opens in its own maximised window.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte

        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Bank request report for the aguinaldo movement. Its data call takes the process date before
    ''' the movement number, unlike InfControlPagoAguinaldo, which takes the number first.
    ''' </summary>
    Private Sub InfSolicitud()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBancoAguinaldo
        DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitudAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, AGUINALDO, TextBox1.Text, TextBox10.Text, canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte

        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Same flow as InfSolicitud but with the InfSolicitudBanco layout and the advance-settlement
    ''' data call, which also receives the movement key from TextBox2.Tag.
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

#End Region
    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Export path of the control button: builds the InfControlPagoSueldo report with the same data
    ''' and working-day guard as infControlPagoSueldo, without calling DecimalMoneda, so it uses the
    ''' last canDecimales. The user picks a folder rooted at the desktop and types a file name; an
    ''' empty name is replaced by one built from today's date, and ".xls" is always appended.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim DiasHabiles As String
        Dim Fec As DateTime = CDate(Fecha1.FechaCadena)
        Dim fd As FolderBrowserDialog
        DiasHabiles = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", Fec.Year, EmpCodigo)

        If DiasHabiles = "" Or DiasHabiles = "0" Then
            Dim popup As WinPopup.WinPopup
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", popup)
            Exit Sub
        End If

        Dim infAguinaldo As New Reportes.InfControlPagoSueldo
        infAguinaldo.SetDataSource(informe.InfControlPagoAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, DiasHabiles, canDecimales))

        fd = New System.Windows.Forms.FolderBrowserDialog
        fd.ShowNewFolderButton = True
        fd.RootFolder = Environment.SpecialFolder.Desktop
        Dim strPath As String
        Dim nomFile As String
        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
            strPath = fd.SelectedPath
            nomFile = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")
            If nomFile = "" Then nomFile = Date.Today.ToString("ddMMyyyy") & Now.Month & Date.Today.ToString("ddMMyyyy")
            Dim archivoXls As String = IO.Path.Combine(strPath, nomFile & ".xls")
            ' The file is written before it is opened; cancelling the folder dialog skips both
            ' steps.
            infAguinaldo.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, archivoXls)

            Dim p As New Process()
            ' The working directory is the drive root of the chosen path, e.g. "D:\Informes" gives
            ' "D:". Starting the .xls path opens it with its associated program, and Close only
            ' frees the Process object.
            p.StartInfo.WorkingDirectory = strPath.Split(":")(0) & ":"
            p.StartInfo.FileName = archivoXls
            p.Start()
            p.Close()
        End If
    End Sub
    ''' <summary>
    ''' Only the right button changes the mode: "2" selects export (tipo 1); any other answer,
    ''' including a cancelled prompt that returns "", selects display (tipo 0).
    ''' </summary>
    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim opcion As String
            opcion = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Visualizar " & vbCrLf & "2 Exportar a Excell")
            If opcion = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Default currency code and its two sale rates, filled by MonedaPredeterminada and
    ''' MonedaCotizacion and passed only to InfControlPagoAguinaldoRegional.
    ''' </summary>
    Dim codmoneda As Long
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    ''' <summary>
    ''' Takes the first row returned by funcion.Predeterminado as the default currency, then
    ''' refreshes decimals and looks up the rates for Fecha1. Any exception is rethrown for
    ''' InformeExcel to show; no rows only shows a message and leaves codmoneda, canDecimales and
    ''' the rates unchanged.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtMoneda As New DataTable
            Dim popup As WinPopup.WinPopup
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                codmoneda = dtMoneda.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                mensaje("No existe una moneda predeterminada", popup)
            End If
        Catch ex As Exception
            Throw
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Reads the rates of codmoneda for the Fecha1 date from the first row of the result; when
    ''' there are none, a message is shown and the previous rates stay. The table is disposed in
    ''' Finally on every path, and exceptions are rethrown.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtMoneda As New DataTable
        Dim popup As WinPopup.WinPopup
        Try
            dtMoneda = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                cotizacion1 = CDec(dtMoneda.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtMoneda.Rows(0).Item("COTIZACION2VENTA"))
            Else
                mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "", popup)
            End If
        Catch ex As Exception
            Throw
        Finally
            dtMoneda.Dispose()
        End Try
    End Sub

End Class
