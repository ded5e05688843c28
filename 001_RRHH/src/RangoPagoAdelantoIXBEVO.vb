Imports System.IO
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Reflection
Public Class RangoPagoAdelantoIXBEVO
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the extra filter on movement numbers that ArmarCondicion builds. Limpiar empties it,
    ''' and InformeExcel passes it as the last argument of the Excel export query.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Color1 and Color2 keep the names of the gradient colours each time one changes. _Closing
    ''' reads the colour controls directly rather than these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Number of decimals passed to every report query. It is 0 when the DECIMALES value of
    ''' currency MONEDA1 is 0, and CANDECIMALESIMPORTE for any other value.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Chooses what cmdcontrol produces: 0 previews the control report, 1 exports it to Excel. It
    ''' starts at 0 and only changes through a right click on cmdcontrol, and the choice stays for
    ''' later clicks.
    ''' </summary>
    Dim tipo As Integer
    Dim dtBanco As DataTable
    Dim archivo As New RichTextBox
    Dim i As Integer

    ''' <summary>
    ''' Currency code used by MonedaCotizacion. InformeExcel sets it to 1 before asking for the
    ''' quote.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' The quotes are kept as text even though MonedaCotizacion computes them with CDec. They are
    ''' handed unchanged to the report queries.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Refresh repaints the form so the gradient drawn in OnPaintBackground picks up the new corner
    ''' colour at once.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient running from TopLeftColor to
    ''' BottomRightColor instead of a flat back colour. Any drawing error is swallowed by the empty
    ''' Catch. The Finally disposes the GDI+ brush even when painting fails; the null check covers
    ''' the case where the brush constructor itself threw.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As Brush = Nothing
        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            If br IsNot Nothing Then
                br.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is computed from ClientRectangle, so every size change needs a full repaint.
    ''' Without it, only newly exposed areas would be redrawn and the bands would not line up.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Applies the per-user settings stored in ElriVo.xml beside the executable. Each add element
    ''' under configuration/Usuario is matched by its key attribute. A key equal to the form's Name
    ''' sets the window state ("1" maximises, any other value restores normal). The Name plus
    ''' "Color1" or "Color2" sets the gradient colours through ColorDesdeNombre. The file and the
    ''' Usuario element must exist, since nothing here handles their absence.
    ''' </summary>
    Private Sub Configuraciones()
        Dim appFile As IO.FileInfo = New IO.FileInfo(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ElriVo.xml")
        Dim doc As XmlDocument = New XmlDocument
        doc.Load(appFile.FullName)
        For Each Nodo As XmlNode In doc("configuration")("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the current window state and gradient colours back into ElriVo.xml, the reverse of
    ''' Configuraciones. Only add elements whose key already exists are updated, and no new entries
    ''' are created. For example, closing while maximised stores "1" under the form's Name. The
    ''' whole document is saved, so other users' entries are kept as loaded.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim appFile As IO.FileInfo = New IO.FileInfo(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ElriVo.xml")
        Dim doc As XmlDocument = New XmlDocument
        doc.Load(appFile.FullName)
        For Each Nodo As XmlNode In doc("configuration")("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name yields a known colour name or, for other colours, an ARGB hex
                    ' string. That text is what Configuraciones later passes back to
                    ' ColorDesdeNombre.
                    Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        doc.Save(appFile.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Character 27 (Escape) closes the form, which in
    ''' turn triggers _Closing and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets the report criteria to blank. Fecha2 and the Tag values of the text boxes are not
    ''' reset here, so the codes picked earlier remain in the Tags.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        TextBox2.Text = ""
        Label4.Text = ""
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox3.Text = ""
        Label9.Text = ""
        TextBox10.Text = ""
        Label1.Text = ""
        Label22.Text = ""
    End Sub

    ''' <summary>
    ''' Sets every caption and tooltip, and hooks Escape handling. It runs once from _Load; each
    ''' extra call would attach Salir again.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label8.Text = "Hasta Fecha"
        Label7.Text = "Desde Nro. Movimiento*"
        Label10.Text = "Hasta Nro. Movimiento*"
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

        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Configuraciones runs last, so the stored window state and colours override the designer
    ''' values after the captions are set.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub

    ''' <summary>
    ''' Builds the bank request for one advance movement. After Validaciones passes, the number in
    ''' TextBox2 must exist as an ANTICIPO movement dated exactly Fecha1; a result of 0 from
    ''' Validar_Tabla means no such movement. This is stricter than TextBox2_Validated, which
    ''' accepts any date from Fecha1 to Fecha2.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Call mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", Nothing)
                TextBox2.Focus()
                Exit Sub
            End If
            InfSolicitud()
        End If
    End Sub

    ''' <summary>
    ''' Runs the same checks as cmdGenerar, then uses tipo to choose between the on-screen control
    ''' report and its Excel export.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Fecha1.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Call mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha", Nothing)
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
    ''' Enter moves focus to Fecha2, and '*' (42) shows the date control's Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            Fecha2.Focus()
        End If
        If key = 42 Then
            Call mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Characters not found in StringCadena are turned into 0 and discarded. Enter moves to
    ''' TextBox3. '*' opens a lookup of ANTICIPO movements dated from Fecha1 to Fecha2, each shown
    ''' as number, type and branch.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        End If
        If key = 13 Then
            TextBox3.Focus()
        End If
        If key = 42 Then
            Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV INNER JOIN SUCURSAL S ON M.CODSUCURSAL=S.CODSUCURSAL ", "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV + '- Sucural:'+ DESSUCURSAL ", "M.CODMOVI", "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", "Buscar Adelantos ", "M.CODTIPOMOV = " & ANTICIPO & " AND M.FECHAMOVI >= '" & Fecha1.FechaCadena & "'AND M.FECHAMOVI <= '" & Fecha2.FechaCadena & "' AND M.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' A nonzero Campo_clave_tablas means a row was picked. Tag receives its CODMOVI, the
            ' text receives that movement's NUMMOVI, and Label4 receives the lookup description.
            If Campo_clave_tablas <> 0 Then
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
                Label4.Text = Campo_descripcion_tablas
            End If
            ' Setting key to 0 makes the block below mark the '*' as handled, so it is never typed
            ' into the box.
            key = 0
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filtering as TextBox2, with Enter moving to TextBox10. The '*' lookup on BANCO stores
    ''' CODBANCO in Tag, NUMBANCO in the text and the bank name in Label1.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        End If
        If key = 13 Then
            TextBox10.Focus()
        End If
        If key = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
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
    ''' Enter moves to Fecha4. The '*' lookup on CUENTABANCARIA is filtered by the bank code in
    ''' TextBox1.Tag, so a bank must be resolved first for the list to belong to it. The account
    ''' number goes to the text and its description to Label22.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        End If
        If key = 13 Then
            Fecha4.Focus()
        End If
        If key = 42 Then
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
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
    ''' Enter moves to Fecha3, and '*' shows the control's Mensaje.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            Fecha3.Focus()
        End If
        If key = 42 Then
            Call mensaje(Fecha4.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to cmdGenerar, ending the entry order Fecha1, Fecha2, TextBox2, TextBox3,
    ''' TextBox1, TextBox10, Fecha4, Fecha3.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            cmdGenerar.Focus()
        End If
        If key = 42 Then
            Call mensaje(Fecha3.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The arrow keys cycle through Fecha1, TextBox2, TextBox1, TextBox10, Fecha4 and Fecha3,
    ''' wrapping at both ends. Fecha2 and TextBox3 are left out of this cycle. Handled stops the
    ''' date control from also treating the arrow itself.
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

    ''' <summary>
    ''' Down from Fecha3 wraps back to Fecha1, closing the cycle.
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

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Call mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' Shows the message returned by descripcion_rango, which also receives Label1. It then
    ''' resolves the typed NUMBANCO to its CODBANCO in Tag; the account filter in TextBox10 and the
    ''' report queries read that Tag.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Call mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo), Nothing)
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub

    ''' <summary>
    ''' The typed number is replaced by the NUMMOVI found among ANTICIPO movements dated from Fecha1
    ''' to Fecha2. A result of 0 means none was found: the box and label are cleared and focus
    ''' returns. Leaving the box empty skips every check.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text <> "" Then
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI >= ' " & Fecha1.FechaCadena & "' AND FECHAMOVI <= ' " & Fecha2.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox2.Text, EmpCodigo)
            ' Text is compared with the number 0, so VB converts the text to a number first; the
            ' not-found result "0" matches.
            If TextBox2.Text = 0 Then
                Call mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..", Nothing)
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
                Exit Sub
            End If
            ' This second lookup filters on NUMMOVI alone, with no date or type condition, to find
            ' the CODMOVI stored in Tag.
            TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox2.Text, EmpCodigo)
            Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", ANTICIPO, EmpCodigo)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A result of 0 means the account number does not belong to the bank in TextBox1.Tag. Focus
    ''' goes back to TextBox1 so the bank can be chosen again; the account text is left as typed.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then
            Call mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....", Nothing)
            TextBox1.Focus()
        Else
        End If
    End Sub

    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Call mensaje(Fecha4.Mensaje, Nothing)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Call mensaje(Fecha3.Mensaje, Nothing)
    End Sub
    ''' <summary>
    ''' Checks the criteria in a fixed order and stops at the first failure, focusing the offending
    ''' control. All four dates are required, Fecha2 must not precede Fecha1, and Fecha3 must not
    ''' precede Fecha4. The number range is checked only when both ends are filled; for example, 15
    ''' to 12 fails, while equal numbers pass.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Call mensaje("Ingrese Fecha Desde", Nothing)
            Fecha1.Focus()
            Validaciones = False
        ElseIf Fecha2.FechaCadena = "" Then
            Call mensaje("Ingrese Fecha Hasta", Nothing)
            Fecha2.Focus()
            Validaciones = False
        ElseIf Fecha4.FechaCadena = "" Then
            Call mensaje("Ingrese la Fecha de Proceso", Nothing)
            Fecha4.Focus()
            Validaciones = False
        ElseIf Fecha3.FechaCadena = "" Then
            Call mensaje("Ingrese la fecha de Acreditación", Nothing)
            Fecha3.Focus()
            Validaciones = False
        ElseIf CDate(Fecha2.FechaCadena) < CDate(Fecha1.FechaCadena) Then
            Call mensaje("La Fecha Hasta  debe ser mayor o igual a la Fecha Desde", Nothing)
            Fecha2.Focus()
            Validaciones = False
        ElseIf CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            Call mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso", Nothing)
            Fecha3.Focus()
            Validaciones = False
        Else
            If TextBox2.Text.Length > 0 And TextBox3.Text.Length > 0 Then
                If Val(TextBox3.Text) < Val(TextBox2.Text) Then
                    Call mensaje("El Numero Hasta debe ser Mayor al Numero Desde", Nothing)
                    TextBox3.Focus()
                    Validaciones = False
                    Exit Function
                End If
            End If
            Validaciones = True
        End If
    End Function
    ''' <summary>
    ''' Only whether DECIMALES is 0 matters. For any other stored value, the global
    ''' CANDECIMALESIMPORTE is used instead of that value. The currency checked is MONEDA1, not
    ''' codmoneda.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Builds a fragment that starts with AND, so it can be appended after other SQL conditions.
    ''' With 5 and 9 it gives "AND  M.NUMMOVI &gt;= '5' AND  M.NUMMOVI &lt;= '9' ", with only 5 it
    ''' gives "AND  M.NUMMOVI &gt;= '5'", and with both empty it stays "". Val keeps only the
    ''' leading numeric part, so "12abc" becomes 12.
    ''' </summary>
    Private Sub ArmarCondicion()

        condicion = ""
        If (TextBox2.Text.Length <> 0) And (TextBox3.Text.Length <> 0) Then
            condicion = condicion & "AND  M.NUMMOVI >= '" & Val(TextBox2.Text) & "' AND  M.NUMMOVI <= '" & Val(TextBox3.Text) & "' "
        End If
        If ((TextBox2.Text.Length <> 0) And (TextBox3.Text.Length = 0)) Then
            condicion = condicion & "AND  M.NUMMOVI >= '" & Val(TextBox2.Text) & "'"
        End If
        If ((TextBox2.Text.Length = 0) And (TextBox3.Text.Length <> 0)) Then
            condicion = condicion & "AND  M.NUMMOVI <= '" & Val(TextBox3.Text) & "' "
        End If

    End Sub

    ''' <summary>
    ''' Produces the bank spreadsheet. At least one ANTICIPO movement of the company must exist from
    ''' Fecha1 to Fecha2. If Fecha1 falls inside a period listed in PROCESOCIERRE, the user is
    ''' warned and may cancel with No before the export starts.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() Then
            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI >= ' " & Fecha1.FechaCadena & "' AND FECHAMOVI <= ' " & Fecha2.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND CODEMPRESA ", EmpCodigo, EmpCodigo) = 0 Then
                Call mensaje("Verefique!!. NO existe el movimiento en este Rango de Fechas ", Nothing)
                TextBox2.Focus()
                Exit Sub
            End If
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." & vbNewLine & " Esta Seguro que desea Continuar..", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            Call infSueldosJornalesSemestrales()
        End If
    End Sub

    ''' <summary>
    ''' Sets canDecimales with the same rule as DecimalMoneda, then hands over to InformeExcel.
    ''' </summary>
    Private Sub infSueldosJornalesSemestrales()
        Ver = New VerInformes
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        Call InformeExcel()
    End Sub

    ''' <summary>
    ''' Sequence for the bank spreadsheet: build condicion, fix the currency to 1, load its quotes
    ''' for Fecha1, require working days for that month, ask for the output file, run the query and
    ''' write the sheet.
    ''' </summary>
    Private Sub InformeExcel()
        Dim d As DateTime
        Dim diaH As String
        d = CDate(Fecha1.FechaCadena)
        Call ArmarCondicion()
        codmoneda = 1
        Call MonedaCotizacion()


        ' Working days are looked up by the month and year of Fecha1; a Fecha1 in March looks for
        ' MES = 3 with ANUAL equal to that year. An empty or "0" result stops the export with a
        ' message.
        diaH = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", Year(d), EmpCodigo)
        If diaH = "" Or diaH = "0" Then
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        Else
            Dim strtrabajo As String = ""
            Dim dsTrabajo As DataSet = New DataSet
            Dim j As Integer = 0
            ' cotizacion1 is overwritten with the highest FACTORVENTA stored for currency 1.
            ' cotizacion2 keeps the value MonedaCotizacion loaded.
            cotizacion1 = funcion.Descripcion_Tabla("MAX(FACTORVENTA)", "COTIZACION", "CODMONEDA", 1, EmpCodigo)
            codmoneda = 1
            Dim fd As FolderBrowserDialog = New FolderBrowserDialog
            fd.Description = "Seleccione una carpeta para exportar el Archivo"
            fd.RootFolder = Environment.SpecialFolder.MyComputer
            Dim path As String = ""

            strtrabajo = ""
            ' The file name comes from dlExportar. Cancelling leaves path empty, which shows the
            ' message below and writes nothing.
            If dlExportar.ShowDialog() = DialogResult.OK Then
                path = dlExportar.FileName
            End If
            If path = "" Then
                Call mensaje("No ha Seleccionado directorio para exportar", Nothing)
            Else
                ' Fecha1 fills both of the first two date arguments, and Fecha2 comes near the
                ' end. TextBox1.Tag supplies the bank code and TextBox2.Tag the movement code.
                dsTrabajo = informe.InfPagoAdelantoIXBEVO(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, Fecha2.FechaCadena, condicion)
                CreaObjetoExcel(dsTrabajo, path)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts Excel through COM interop and adds a workbook. The first sheet receives headers
    ''' NRO_CTA, IMPORTE, NOMBRE, NRO_DOC and CARGO in row 1, and each row of the Detalle view goes
    ''' one row lower from row 2: i = 0 lands in row 2 and i = 2 in row 4. Columns come from Campo1,
    ''' Numero2, Campo3, Campo4 and Campo5. The headers are written inside the loop, so an empty
    ''' Detalle gives a sheet without headers.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable

        Dim f As Long

        Dim i As Long


        Dim oXL As New Microsoft.Office.Interop.Excel.Application
        Dim oBL As Microsoft.Office.Interop.Excel.Workbook
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet


        oBL = oXL.Workbooks.Add()
        oSheet = oBL.Worksheets(1)
        i = 0


        f = 1
        ' DataSet table lookup by name ignores case when no two tables differ only by case, so
        ' "Detalle" and "detalle" reach the same table.
        For i = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            f = f + 1

            oSheet.Cells(1, 1) = "NRO_CTA"
            oSheet.Cells(1, 1).Font.Bold = False
            oSheet.Cells(1, 1).Font.Size = 11
            oSheet.Cells(1, 1).Font.Name = "Arial"

            oSheet.Range("A1", "A1").MergeCells = True
            oSheet.Range("A1", "A1").MergeCells = True
            ' The later HorizontalAlignment assignment wins, so each header cell ends up left
            ' aligned.
            oSheet.Range("A1", "A1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("A1", "A1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("A1", "A1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            oSheet.Cells(1, 2) = "IMPORTE"
            oSheet.Cells(1, 2).Font.Bold = False
            oSheet.Cells(1, 2).Font.Name = "Arial"
            oSheet.Cells(1, 2).Font.Size = 11

            oSheet.Range("B1", "B1").MergeCells = True
            oSheet.Range("B1", "B1").MergeCells = True
            oSheet.Range("B1", "B1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("B1", "B1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("B1", "B1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            oSheet.Cells(1, 3) = "NOMBRE"
            oSheet.Cells(1, 3).Font.Bold = False
            oSheet.Cells(1, 3).Font.Name = "Arial"
            oSheet.Cells(1, 3).Font.Size = 11

            oSheet.Range("C1", "C1").MergeCells = True
            oSheet.Range("C1", "C1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("C1", "C1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("C1", "C1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            oSheet.Cells(1, 4) = "NRO_DOC"
            oSheet.Cells(1, 4).Font.Bold = False
            oSheet.Cells(1, 4).Font.Name = "Arial"
            oSheet.Cells(1, 4).Font.Size = 11

            oSheet.Range("D1", "D1").MergeCells = True
            oSheet.Range("D1", "D1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("D1", "D1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("D1", "D1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            oSheet.Cells(1, 5) = "CARGO"
            oSheet.Cells(1, 5).Font.Bold = False
            oSheet.Cells(1, 5).Font.Name = "Arial"
            oSheet.Cells(1, 5).Font.Size = 11

            oSheet.Range("E1", "E1").MergeCells = True
            oSheet.Range("E1", "E1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("E1", "E1").VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Range("E1", "E1").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            oSheet.Cells(f, 1) = dsEx.Tables("detalle").DefaultView(i).Item("Campo1")
            oSheet.Cells(f, 1).Font.Name = "Arial"
            oSheet.Cells(f, 1).Font.Size = 8
            oSheet.Cells(f, 1).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

            oSheet.Cells(f, 2) = dsEx.Tables("detalle").DefaultView(i).Item("Numero2")
            oSheet.Cells(f, 2).Font.Name = "Arial"
            oSheet.Cells(f, 2).Font.Size = 8
            oSheet.Cells(f, 2).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

            oSheet.Cells(f, 3) = dsEx.Tables("detalle").DefaultView(i).Item("Campo3")
            oSheet.Cells(f, 3).Font.Name = "Arial"
            oSheet.Cells(f, 3).Font.Size = 8
            oSheet.Cells(f, 3).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

            oSheet.Cells(f, 4) = dsEx.Tables("detalle").DefaultView(i).Item("Campo4")
            oSheet.Cells(f, 4).Font.Name = "Arial"
            oSheet.Cells(f, 4).Font.Size = 8
            oSheet.Cells(f, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(f, 4).VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            oSheet.Cells(f, 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft


            oSheet.Cells(f, 5) = dsEx.Tables("detalle").DefaultView(i).Item("Campo5")
            oSheet.Cells(f, 5).Font.Name = "Arial"
            oSheet.Cells(f, 5).Font.Size = 8
            oSheet.Cells(f, 5).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

        Next

        'Visualizar el libro
        oXL.Visible = True
        oXL.UserControl = True

        oSheet.SaveAs(fileName)

    End Sub

    ''' <summary>
    ''' Shows the control report in the Crystal viewer, maximised. DecimalMoneda sets the decimals,
    ''' and the working-day count for Fecha1's month is required and passed as a decimal. codmoneda
    ''' and both quotes are passed as they stand; in this form they are set only by InformeExcel,
    ''' MonedaCotizacion and MonedaPredeterminada.
    ''' </summary>
    Private Sub infControlPagoSueldo()

        Dim d As DateTime
        Dim diaH As String
        d = CDate(Fecha1.FechaCadena)
        Ver = New VerInformes
        reporte = New Reportes.InfControlPagoSueldo
        Call DecimalMoneda()
        diaH = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", Year(d), EmpCodigo)
        If diaH = "" Or diaH = "0" Then
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        Else
            reporte.SetDataSource(informe.InfControlPagoAnticipoSueldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(diaH), canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, TextBox1.Tag, TextBox2.Tag))

            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        End If
    End Sub


    ''' <summary>
    ''' Builds the bank request report from InfSolicitudAdelanto for the movement number in
    ''' TextBox2. It uses the bank and account numbers as typed and does not check working days.
    ''' </summary>
    Private Sub InfSolicitud()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco()
        Call DecimalMoneda()
        reporte.SetDataSource(informe.InfSolicitudAdelanto(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, canDecimales))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Uses the same report layout as InfSolicitud, filled by InfSolicitudAdelantoLiquidacion,
    ''' which also receives the movement code held in TextBox2.Tag.
    ''' </summary>
    Private Sub InfSolicitudLiquidacion()
        Ver = New VerInformes
        reporte = New Reportes.InfSolicitudBanco()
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
    ''' Same data as infControlPagoSueldo, but exported to an .xls file instead of shown.
    ''' DecimalMoneda is not called here, so canDecimales keeps whatever an earlier step left.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim d As DateTime
        Dim diaH As String
        d = CDate(Fecha1.FechaCadena)
        diaH = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha1.FechaCadena & "') AND ANUAL", Year(d), EmpCodigo)
        If diaH = "" Or diaH = "0" Then
            Call mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha", Nothing)
            Exit Sub
        Else
            Dim reporte As New Reportes.InfControlPagoSueldo
            reporte.SetDataSource(informe.InfControlPagoAnticipoSueldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(diaH), canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, TextBox1.Tag, TextBox2.Tag))

            Dim fd As FolderBrowserDialog = New FolderBrowserDialog
            Dim carpeta As String
            Dim directorio() As String
            Dim archivo As String
            fd.ShowNewFolderButton = True
            fd.RootFolder = Environment.SpecialFolder.Desktop
            If fd.ShowDialog = DialogResult.OK Then
                carpeta = fd.SelectedPath
                archivo = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel", "")
                If archivo = "" Then
                    ' An empty name becomes a 14-digit timestamp of year, month, day, hour, minute
                    ' and second, which keeps repeated exports from overwriting each other.
                    archivo = System.DateTime.Now.ToString("yyyyMMddHHmmss")
                End If
                reporte.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, IO.Path.Combine(carpeta, archivo & ".xls"))
                Dim pCarpeta As Process = New Process
                ' The working directory is the drive root: the text before the first colon plus
                ' ":".
                directorio = carpeta.Split(":"c)
                pCarpeta.StartInfo.WorkingDirectory = directorio(0) & ":"
                pCarpeta.StartInfo.FileName = IO.Path.Combine(carpeta, archivo & ".xls")
                ' Starting the .xls path opens it with its associated program. Close only releases
                ' this Process object and leaves that program running.
                pCarpeta.Start()
                pCarpeta.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A right click asks for the report type. "2" selects the Excel export, and any other answer,
    ''' including cancel, selects the preview.
    ''' </summary>
    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        Dim respuesta As String
        If e.Button = MouseButtons.Right Then
            respuesta = InputBox("Ingrese el tipo de reporte" & vbNewLine & "1 Visualizar " & vbNewLine & "2 Exportar a Excell", , )

            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes the first default currency, ordered by PRIORIDAD, as codmoneda, then refreshes the
    ''' decimals and the quotes for it. If no row exists, a message is shown and codmoneda is not
    ''' changed. Any error is shown as a message rather than raised.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New DataTable
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                codmoneda = dt.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Call mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch ex As Exception
            Call mensaje(ex.Message, Nothing)
        Finally

        End Try

    End Sub

#Region "Control de Precios"
    ''' <summary>
    ''' Loads the selling quotes of codmoneda for Fecha1 into cotizacion1 and cotizacion2. They are
    ''' converted with CDec and stored as text, so they follow the current culture's number format.
    ''' With no row, a message is shown and the previous values stay. Errors are reported by
    ''' message, and the table is disposed in every case.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Dim ex As Exception
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dt.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Call mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "", Nothing)
            End If
        Catch ex
            Call mensaje(ex.Message, Nothing)
        Finally
            dt.Dispose()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Mirrors TextBox2_KeyPress for the upper movement number. Enter moves to TextBox1, and a
    ''' lookup pick fills Tag, the text and Label9.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        End If
        If key = 13 Then
            TextBox1.Focus()
        End If
        If key = 42 Then
            Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV INNER JOIN SUCURSAL S ON M.CODSUCURSAL=S.CODSUCURSAL ", "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV + '- Sucural:'+ DESSUCURSAL ", "M.CODMOVI", "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", "Buscar Adelantos ", "M.CODTIPOMOV = " & ANTICIPO & " AND M.FECHAMOVI >= '" & Fecha1.FechaCadena & "'AND M.FECHAMOVI <= '" & Fecha2.FechaCadena & "' AND M.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox3.Tag = Campo_clave_tablas
                TextBox3.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", Campo_clave_tablas, EmpCodigo)
                Label9.Text = Campo_descripcion_tablas
            End If
            key = 0
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors TextBox2_Validated for the upper number, clearing TextBox3 and Label9 when no
    ''' ANTICIPO movement exists in the date range.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If TextBox3.Text <> "" Then
            TextBox3.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI >= ' " & Fecha1.FechaCadena & "' AND FECHAMOVI <= ' " & Fecha2.FechaCadena & "' AND  CODTIPOMOV = " & ANTICIPO & " AND NUMMOVI", TextBox3.Text, EmpCodigo)
            If TextBox3.Text = 0 Then
                Call mensaje("Verifique no exite ningun movimiento de Anticipo. En la Fecha Ingresada..", Nothing)
                TextBox3.Text = ""
                Label9.Text = ""
                TextBox3.Focus()
                Exit Sub
            End If
            TextBox3.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox3.Text, EmpCodigo)
            Label9.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", ANTICIPO, EmpCodigo)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to TextBox2, and '*' shows the control's Mensaje.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim key As Short
        key = Asc(e.KeyChar)
        If key = 13 Then
            TextBox2.Focus()
        End If
        If key = 42 Then
            Call mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Call mensaje(Fecha2.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
