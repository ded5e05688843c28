' Lets a user correct the imported hour movements of one employee within a single calendar month.
' Picking an employee with the search key loads that employee's movements for the date range into
' an in-memory table shown in a grid. Clicking a grid row copies it back into the edit fields. The
' Modificar button first checks that the start date is not inside a closed liquidation for the
' employee's branch, then validates the dates and sends the edited movement to
' ModificarImportacionReiwinDiario. Window state and the two gradient colours are read from
' ElriVo.xml beside the executable on load and written back on close.
Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient

Imports System.Reflection
Imports BD

Partial Public Class CorreccionRewinDetalle
    Private sentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' Reads and updates the Reiwin movements: CargarDetalle loads an employee's lines through it
    ''' and cmdGenerar_Click sends the correction through it.
    ''' </summary>
    Private sentCorreccionReiwin As New SentCorreccionReiwin.TraerReiwin
    Private condicion As String
    Private Color1 As String
    Private Color2 As String
    Private canDecimales As Integer
    ''' <summary>
    ''' Built once by MakeTable in the constructor and never recreated; Limpiar and CargarDetalle
    ''' only clear its rows, so its TableName stays "dtDetalle", matching the grid style's
    ''' MappingName.
    ''' </summary>
    Private dtDetalle As DataTable
    Private codmoneda As Long
    Private cotizacion1 As String
    Private cotizacion2 As String
    Private cotizacion3 As String
    Private Porcentaje As Decimal
    Private horas As String
    ''' <summary>
    ''' Index into dtDetalle.Rows of the grid row last clicked; CargarLine reads it, and
    ''' dgDetalle_MouseUp restores the previous value if loading the clicked row fails.
    ''' </summary>
    Private Linea As Integer
    Private horasResumen As Decimal
    Dim cmd As SqlCommand
    Dim cmd1 As SqlCommand
    Dim sqlc As New SqlConnection
    Dim sqlc1 As New SqlConnection
    Dim ser As BD.ABD
    ''' <summary>
    ''' Set by TextBox3_Validated from the employee's CODSUCURSAL and used only in the
    ''' closed-liquidation check; it stays 0 until the employee field has been validated once.
    ''' </summary>
    Private sucursal As Integer
    Public Sub New()
        MyBase.New()
        ' dtDetalle has to exist before _Load calls Limpiar, which clears its rows.
        MakeTable()
        InitializeComponent()
        ser = New BD.ABD
        cmd = New SqlCommand
        sqlc = New SqlConnection
        sqlc1 = New SqlConnection
    End Sub

    ''' <summary>
    ''' The refresh repaints the form so OnPaintBackground draws the gradient with the colour just
    ''' picked.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        ' Names are kept. _Closing writes the names of the colours shown, and Configuraciones
        ' rebuilds them with ColorDesdeNombre.
        Me.Color1 = TopLeftColor.Color.Name.ToString
        Me.Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor over the client area. _Resize and ColorChanged call Refresh so it is
    ''' redrawn at the new size or colours. Any exception while building or filling is swallowed,
    ''' leaving that pass unpainted. The brush may still be Nothing if its constructor threw, hence
    ''' the check before Dispose.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Drawing.Brush
        Try
            brush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                TopLeftColor.Color, BottomRightColor.Color, _
                Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' For a form named F, the add nodes under configuration/Usuario with key F, FColor1 and
    ''' FColor2 are applied: value "1" for key F maximises the window and any other value restores
    ''' it, and the colour values go through ColorDesdeNombre. Only keys already in the file are
    ''' read, and nothing is added. There is no handler here, so the file and its
    ''' configuration/Usuario element must exist or the exception leaves _Load.
    ''' </summary>
    Private Sub Configuraciones()
        Dim XmlFile As FileInfo
        Dim xmlNode As XmlNode
        Dim DirApp As String
        Dim a As [Assembly] = [Assembly].GetExecutingAssembly()
        DirApp = System.IO.Path.GetDirectoryName(a.Location)
        XmlFile = New FileInfo(DirApp + "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(XmlFile.FullName)
        For Each xmlNode In doc("configuration")("Usuario")
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If xmlNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes back the same three keys that Configuraciones reads and then saves the file. A
    ''' maximised window stores "1" and every other state, minimised included, stores "0". Keys
    ''' absent from the file are not created, so a form without entries keeps no settings. For a
    ''' colour that is not a known named colour, Color.Name gives its hexadecimal ARGB text rather
    ''' than a name.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim XmlFile As FileInfo
        Dim xmlNode As XmlNode
        Dim DirApp As String
        Dim a As [Assembly] = [Assembly].GetExecutingAssembly()
        DirApp = System.IO.Path.GetDirectoryName(a.Location)
        XmlFile = New FileInfo(DirApp + "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(XmlFile.FullName)
        For Each xmlNode In doc("configuration")("Usuario")
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        xmlNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xmlNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    xmlNode.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    xmlNode.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        doc.Save(XmlFile.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; Esc (27) closes the form, which raises _Closing
    ''' and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Resets everything, including the employee, and sets the range to the whole current month.
    ''' Example: in April of year Y the strings are "01/4/Y" and "30/4/Y", DaysInMonth giving 30.
    ''' They are built day first, so CDate reads them as intended under a day/month/year culture.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha1.Text = CDate("01/" + Now.Month.ToString + "/" + Now.Year.ToString).ToShortDateString
        Fecha2.Text = CDate((CStr(DateTime.DaysInMonth(Now.Year, Now.Month))) & "/" + (Now.Month.ToString) & "/" & Now.Year.ToString).ToShortDateString
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox1.Text = ""
        TextBox4.Tag = 0
        TextBox3.Tag = 0
        Label6.Text = ""
        Label8.Text = ""
        Fecha3.ResetText()
        ' Called directly to show Fecha2's message and to reload the default currency for the new
        ' dates, as if the field had just been left.
        Fecha2_Validated(Nothing, Nothing)
        Fecha1.Focus()
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        ' Mono's grid fails when the focus leaves it unbound: no focus while it has no lines.
        dgDetalle.Enabled = False
        dgDetalle.TableStyles.Clear()
    End Sub
    ''' <summary>
    ''' Clears only the movement, the hours and condicion, keeping the employee and the dates; after
    ''' a successful change cmdGenerar_Click follows it with the full Limpiar.
    ''' </summary>
    Private Sub Limpiar2()
        condicion = ""
        TextBox4.Text = ""
        TextBox1.Text = ""
        Label8.Text = ""
        Fecha2_Validated(Nothing, Nothing)
        Fecha1.Focus()
    End Sub
    ''' <summary>
    ''' Called once from _Load, so Salir is attached to KeyPress only once.
    ''' </summary>
    Private Sub Texto()
        Me.Label9.Text = "Desde Fecha"
        Me.Label20.Text = "Hasta Fecha"
        Me.Label5.Text = "Empleado*"
        Me.Label7.Text = "Movimiento*"
        Me.Label11.Text = "Horas"
        Me.Label4.Text = "Fecha Mov."
        Me.Label2.Text = "Correccion de Horas Reiwin - Detalle"
        Me.Label2.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold)
        Me.Label2.ForeColor = Color.Black
        Me.cmdGenerar.Text = "Modificar"
        Me.cmdLimpiar.Text = "&Limpiar"
        Me.Tool1.SetToolTip(Me.cmdGenerar, "Inicia la Generación del Movimiento")
        Me.Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Limpiar runs before Configuraciones and MonedaPredeterminada; it already reloads the
    ''' currency through Fecha2_Validated, so MonedaPredeterminada runs twice on load.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        Configuraciones()
        MonedaPredeterminada()
    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        Dim IdEmpleado As String = ""

        Dim TextHoras As String = ""
        TextHoras = Me.TextBox1.Text
        ' A decimal comma is turned into a point before sending, e.g. "7,5" becomes "7.5".
        TextHoras = TextHoras.Replace(",", ".")

        ' The condition puts Fecha1's date between FECHADESDE and FECHAHASTA of PROCESOCIERRE for
        ' the company and the stored branch. A result above zero is treated as a closed
        ' liquidation, which blocks the change and clears the whole form.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA  AND CODEMPRESA", EmpCodigo, EmpCodigo & " And CODSUCURSAL = " & sucursal) > 0 Then
            MsgBox("Este movimiento es parte de una Liquidación que ya fue cerrada." & vbCrLf & " NO es posible Modificar..", MsgBoxStyle.Information)
            Limpiar()
        Else
            If validaciones() Then
                ' Sends both period dates, the employee and movement codes held in the Tags, the
                ' hours text, user, company and Fecha3's text. On failure the fields are kept, so
                ' the user can correct them and retry.
                If sentCorreccionReiwin.ModificarImportacionReiwinDiario(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox3.Tag, TextBox4.Tag, TextHoras, UsuCodigo, EmpCodigo, Fecha3.Text) Then
                    Principal.mensaje("Registro Modificado")
                    Limpiar2()
                    Limpiar()
                Else
                    Principal.mensaje("No se pudo realizar la modificacion")
                End If

            End If
        End If

    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter (13) moves to Fecha2; the asterisk (42) shows the field's own message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = 13 Then Fecha2.Focus()
        If keyAscii = 42 Then Principal.mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = 13 Then TextBox3.Focus()
        If keyAscii = 42 Then Principal.mensaje(Fecha2.Mensaje)
    End Sub
    Private Sub Flatcombobox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Short = Asc(e.KeyChar)

        If keyAscii = 13 Then
            TextBox3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Any character not in Principal.StringCadena is discarded by setting keyAscii to 0, which
    ''' marks the event handled. Since that check comes first, Enter and the asterisk only act if
    ''' StringCadena contains them. The asterisk opens the employee search; a non-zero key goes into
    ''' Tag, the employee number into Text and the full name into Label6, and CargarDetalle then
    ''' loads that employee's lines. Typing a number by hand does not load the lines.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        ElseIf keyAscii = 13 Then
            TextBox4.Focus()
        ElseIf keyAscii = 42 Then
            MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If MdBuscador.Campo_clave_tablas <> 0 Then
                TextBox3.Tag = MdBuscador.Campo_clave_tablas
                TextBox3.Text = MdBuscador.Campo_numero_tablas
                Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
                CargarDetalle()
            End If
            keyAscii = 0
        End If
        If keyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Same filter as TextBox3; the asterisk searches TIPOMOVIMIENTOSUELDO and fills the movement
    ''' code, number and description, and Enter moves on to Fecha3.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        ElseIf keyAscii = 13 Then
            Fecha3.Focus()
        ElseIf keyAscii = 42 Then
            MdBuscador.Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")
            If MdBuscador.Campo_clave_tablas <> 0 Then
                TextBox4.Tag = MdBuscador.Campo_clave_tablas
                TextBox4.Text = MdBuscador.Campo_numero_tablas
                Label8.Text = MdBuscador.Campo_descripcion_tablas
            End If
            keyAscii = 0
        End If
        If keyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub Txtmoneda5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        ElseIf keyAscii = 13 Then
            cmdGenerar.Focus()
        End If
        If keyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The arrow keys walk the chain Fecha1, Fecha2, TextBox3, TextBox4, Fecha3, TextBox1; Down
    ''' from TextBox1 wraps back to Fecha1, and Up on Fecha1 stays put.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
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
                Me.TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub FlatCombobox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Txtmoneda5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Principal.mensaje(Fecha1.Mensaje)
    End Sub

    ''' <summary>
    ''' MonedaCotizacion looks up the quote by Fecha1's date, so the default currency is reloaded
    ''' only once Fecha2 holds a date.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Principal.mensaje(Fecha2.Mensaje)
        If Not Fecha2.FechaCadena = "" Then
            MonedaPredeterminada()
        End If
    End Sub
    ''' <summary>
    ''' Turns the typed employee number into CODEMPLEADO in Tag and into the branch stored in
    ''' sucursal, both read from EMPLEADO for the current company.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Principal.mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox3.Tag = funcion.Descripcion_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox3.Text, EmpCodigo)
        sucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "NUMEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub
    ''' <summary>
    ''' Turns the typed movement number into CODTIPOMOV in Tag, which is the code cmdGenerar_Click
    ''' sends.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Principal.mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV +' '+ DESTIPOMOV", EmpCodigo))
        TextBox4.Tag = funcion.Descripcion_Tabla("CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV", TextBox4.Text, EmpCodigo)

    End Sub

    ''' <summary>
    ''' After the currency code is set, DecimalMoneda and MonedaCotizacion run in that order; when
    ''' no row comes back, only the message is shown and the earlier values remain.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim fResul As New DataTable
            ' The first row is taken as the default currency. An exception is shown, which
            ' leaves codmoneda and the quotes as they were.
            fResul = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If fResul.Rows.Count <> 0 Then
                codmoneda = fResul.Rows(0)("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Principal.mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Principal.mensaje(ex.Message)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Takes the first row's sale quotes 1 and 2; the String fields keep them as decimal text.
    ''' Without a row only a message is shown, and any exception is shown rather than raised, with
    ''' the table disposed either way.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim fResul As New DataTable
        Try
            fResul = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Me.Fecha1.FechaCadena).Tables("Table")
            If fResul.Rows.Count <> 0 Then
                cotizacion1 = CDec(fResul.Rows(0)("COTIZACION1VENTA"))
                cotizacion2 = CDec(fResul.Rows(0)("COTIZACION2VENTA"))
            Else
                Principal.mensaje("No existe una cotización cargada para la fecha " & Me.Fecha2.Text & "")
            End If
        Catch oExc As Exception
            Principal.mensaje(oExc.Message)
        Finally
            fResul.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' canDecimales becomes 0 when MONEDA1 has zero DECIMALES, and CANDECIMALESIMPORTE otherwise.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub


    ''' <summary>
    ''' Accepts a range only if both dates are set, Fecha2 is not before Fecha1, both share year and
    ''' month, and Fecha2 is the month's last day. Fecha1 need not be the first. Example: 01/02/2023
    ''' to 28/02/2023 passes, but 01/02/2024 to 28/02/2024 fails because 2024 is a leap year and 29
    ''' is required. Each failure shows a message, focuses a date and returns False.
    ''' </summary>
    Function validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Principal.mensaje("Debe Ingresar la Fecha de Inicio del periodo")
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Principal.mensaje("Debe Ingresar la Fecha Fin del periodo")
            Fecha2.Focus()
            Return False
        End If
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Principal.mensaje("La fecha desde debe ser Menor")
                Fecha2.Focus()
                Return False
            End If
            If Fecha2.FechaDate.Year <> Fecha1.FechaDate.Year Then
                Principal.mensaje("Las fechas deber ser del mismo Año...")
                Fecha1.Focus()
                Return False
            End If
            If Fecha2.FechaDate.Month <> Fecha1.FechaDate.Month Then
                Principal.mensaje("Las fechas deben ser del mismo Mes... ")
                Fecha1.Focus()
                Return False
            End If
        Else
            Principal.mensaje("Ingrese las Fechas...")
            Fecha1.Focus()
            Return False

        End If

        Select Case Fecha2.FechaDate.Month
            Case 1, 3, 5, 7, 8, 10, 12
                If Fecha2.FechaDate.Day <> 31 Then
                    Principal.mensaje("La fecha Hasta debe terminar el 31 del Mes ingresado")
                    Fecha2.Focus()
                    Return False
                End If
            Case 4, 6, 9, 11
                If Fecha2.FechaDate.Day <> 30 Then
                    Principal.mensaje("La fecha Hasta debe terminar el 30 del Mes ingresado")
                    Fecha2.Focus()
                    Return False
                End If
            Case 2
                If DateTime.IsLeapYear(Fecha2.FechaDate.Year) Then
                    If Fecha2.FechaDate.Day <> 29 Then
                        Principal.mensaje("La fecha Hasta debe terminar el 29 del Mes ingresado")
                        Fecha2.Focus()
                        Return False
                    End If
                Else
                    If Fecha2.FechaDate.Day <> 28 Then
                        Principal.mensaje("La fecha Hasta debe terminar el 28 del Mes ingresado")
                        Fecha2.Focus()
                        Return False
                    End If
                End If
        End Select
        Return True
    End Function


    ''' <summary>
    ''' Closes the arrow-key chain: Up goes back to Fecha3 and Down wraps to Fecha1.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Same character filter on the hours; Enter moves to the Modificar button.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        ElseIf keyAscii = 13 Then
            cmdGenerar.Focus()
        End If
        If keyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        ElseIf keyAscii = 13 Then
        End If
        If keyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox2_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Short = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        ElseIf keyAscii = 13 Then
            TextBox1.Focus()
        End If
        If keyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' The edit fields act as a staging area: each fetched row is copied into them, MakeDataSet
    ''' appends them to dtDetalle, and limpiarDetalle clears them again. The query uses the employee
    ''' number text and the date texts, not the Tags. TextBox4.Tag is not cleared, so after the loop
    ''' it holds the last row's CODTIPOMOV. If a value fails to convert, the loop stops, but the
    ''' Finally still binds the rows added so far.
    ''' </summary>
    Public Sub CargarDetalle()
        Dim dtDetallado As DataTable
        dtDetallado = sentCorreccionReiwin.TraerMovimientosEmpeladoReiwinDetallado(TextBox3.Text, Fecha1.Text, Fecha2.Text)
        dtDetalle.Rows.Clear()
        limpiarDetalle()
        Try
            For i As Integer = 0 To dtDetallado.Rows.Count - 1
                TextBox4.Tag = dtDetallado.Rows(i)("CODTIPOMOV")
                TextBox4.Text = dtDetallado.Rows(i)("NUMTIPOMOV")
                Label8.Text = dtDetallado.Rows(i)("DESTIPOMOV")
                TextBox1.Text = dtDetallado.Rows(i)("CANTIDADMINUTOS")
                Fecha3.Text = dtDetallado.Rows(i)("FECHA")
                MakeDataSet()
                limpiarDetalle()
            Next
        Finally
            MakeDataStyle()
            dgDetalle.DataSource = dtDetalle
            ' With rows, the current cell moves to the last line; with none, the grid is unbound
            ' and its style removed.
            If dtDetallado.Rows.Count <> 0 Then
                Dim Fila As Integer
                Fila = dtDetallado.Rows.Count - 1
                Dim uiCell As DataGridCell = New DataGridCell(Fila, 0)
                'Direccionar el control hasta la ultima fila del DataGrid
                dgDetalle.CurrentCell = uiCell
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
            ' Mono's grid fails when the focus leaves it unbound: no focus while it has no lines.
            dgDetalle.Enabled = dgDetalle.DataSource IsNot Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Copies row Linea back into the edit fields for correcting. A Linea outside the rows, such as
    ''' -1 from a click below the last line, throws here and is handled in dgDetalle_MouseUp.
    ''' </summary>
    Private Sub CargarLine()

        TextBox4.Tag = dtDetalle.Rows(Linea)("CODTIPOMOV")
        TextBox4.Text = dtDetalle.Rows(Linea)("NUMTIPOMOV")
        Label8.Text = dtDetalle.Rows(Linea)("DESTIPOMOV")
        TextBox1.Text = dtDetalle.Rows(Linea)("CANTIDADMINUTOS")
        Fecha3.Text = dtDetalle.Rows(Linea)("FECHA")
    End Sub
    ''' <summary>
    ''' The hours text is parsed and reformatted to two decimals with the current culture's
    ''' separator, e.g. 7.5 becomes 7.50. Lin is the count plus one, so the first line is 1 and the
    ''' new row sits at index Lin - 1, because rows are added at the end. Text values are converted
    ''' to the Decimal and DateTime column types when assigned, and a value that won't convert
    ''' throws.
    ''' </summary>
    Private Sub MakeDataSet()

        Dim HorasFracc As Decimal = CDec(TextBox1.Text)

        TextBox1.Text = Format(Convert.ToDouble(HorasFracc), "0.00")

        Dim Lin As Integer
        Lin = dtDetalle.Rows.Count + 1
        Dim drNew As DataRow
        drNew = dtDetalle.NewRow
        drNew("Lin") = Lin
        dtDetalle.Rows.Add(drNew)
        dtDetalle.Rows(Lin - 1)("CODTIPOMOV") = TextBox4.Tag
        dtDetalle.Rows(Lin - 1)("NUMTIPOMOV") = TextBox4.Text
        dtDetalle.Rows(Lin - 1)("DESTIPOMOV") = Label8.Text
        dtDetalle.Rows(Lin - 1)("CANTIDADMINUTOS") = TextBox1.Text
        dtDetalle.Rows(Lin - 1)("FECHA") = Fecha3.Text

    End Sub

    ''' <summary>
    ''' The MappingName must equal dtDetalle's TableName or the grid ignores the style. Sorting is
    ''' off, so grid row i stays dtDetalle.Rows(i), which CargarLine relies on through Linea.
    ''' </summary>
    Private Sub MakeDataStyle()

        Dim ColStyleLin As DataGridTextBoxColumn
        Dim ColStyleNumTipoMov As DataGridTextBoxColumn
        Dim ColStyleDesTipoMov As DataGridTextBoxColumn
        Dim ColStyleCantidadMinutos As DataGridTextBoxColumn
        Dim ColStyleFechaMov As DataGridTextBoxColumn

        Dim tsDetalle As New DataGridTableStyle
        tsDetalle.MappingName = "dtDetalle"
        tsDetalle.AlternatingBackColor = Color.LightBlue
        tsDetalle.AllowSorting = False

        ColStyleLin = New DataGridTextBoxColumn
        ColStyleLin.MappingName = "LIN"
        ColStyleLin.HeaderText = "Nº"
        ColStyleLin.Width = 40
        tsDetalle.GridColumnStyles.Add(ColStyleLin)

        ColStyleNumTipoMov = New DataGridTextBoxColumn
        ColStyleNumTipoMov.MappingName = "NUMTIPOMOV"
        ColStyleNumTipoMov.HeaderText = "CODIGO"
        ColStyleNumTipoMov.Alignment = HorizontalAlignment.Center
        ColStyleNumTipoMov.Width = 80
        tsDetalle.GridColumnStyles.Add(ColStyleNumTipoMov)

        ColStyleDesTipoMov = New DataGridTextBoxColumn
        ColStyleDesTipoMov.MappingName = "DESTIPOMOV"
        ColStyleDesTipoMov.HeaderText = "MOVIMIENTOS"
        ColStyleDesTipoMov.Width = 360
        tsDetalle.GridColumnStyles.Add(ColStyleDesTipoMov)

        ColStyleCantidadMinutos = New DataGridTextBoxColumn
        ColStyleCantidadMinutos.MappingName = "CANTIDADMINUTOS"
        ColStyleCantidadMinutos.HeaderText = "HORAS"
        ColStyleCantidadMinutos.Width = 50
        tsDetalle.GridColumnStyles.Add(ColStyleCantidadMinutos)

        ColStyleFechaMov = New DataGridTextBoxColumn
        ColStyleFechaMov.MappingName = "FECHA"
        ColStyleFechaMov.HeaderText = "FECHAMOVIMIENTO"
        ColStyleFechaMov.Width = 70
        tsDetalle.GridColumnStyles.Add(ColStyleFechaMov)


        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(tsDetalle)
    End Sub

    ''' <summary>
    ''' Clears the visible fields only; TextBox4.Tag keeps its code.
    ''' </summary>
    Private Sub limpiarDetalle()
        TextBox4.Text = ""
        Label8.Text = ""
        TextBox1.Text = ""
        Fecha3.Text = ""
    End Sub

    ''' <summary>
    ''' Codes are Int64, hours Decimal and the movement date DateTime, so MakeDataSet's text values
    ''' are converted on assignment.
    ''' </summary>
    Private Sub MakeTable()
        Dim NewColumn As DataColumn

        dtDetalle = New DataTable("dtDetalle")


        NewColumn = New DataColumn("Lin", GetType(System.Int64))
        dtDetalle.Columns.Add(NewColumn)

        NewColumn = New DataColumn("CODTIPOMOV", GetType(System.Int64))
        dtDetalle.Columns.Add(NewColumn)

        NewColumn = New DataColumn("NUMTIPOMOV", GetType(System.String))
        dtDetalle.Columns.Add(NewColumn)

        NewColumn = New DataColumn("DESTIPOMOV", GetType(System.String))
        dtDetalle.Columns.Add(NewColumn)

        NewColumn = New DataColumn("CANTIDADMINUTOS", GetType(System.Decimal))
        dtDetalle.Columns.Add(NewColumn)

        NewColumn = New DataColumn("FECHA", GetType(System.DateTime))
        dtDetalle.Columns.Add(NewColumn)

    End Sub
    Private Sub dgDetalle_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgDetalle.KeyPress

    End Sub
    ''' <summary>
    ''' The hit test gives the clicked row; the old Linea is kept so an error can restore it before
    ''' showing the exception. Focus always returns to Fecha1.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Dim Grilla As DataGrid
        Dim hti As DataGrid.HitTestInfo
        Dim iLn As Integer
        Try
            Grilla = CType(sender, DataGrid)
            hti = Grilla.HitTest(e.X, e.Y)
            iLn = Linea
            Linea = hti.Row
            dgDetalle.Select(hti.Row)

            CargarLine()
        Catch ex As Exception
            Linea = iLn
            MsgBox(ex.ToString())
        Finally
            Fecha1.Focus()
        End Try
    End Sub
    Private Sub LimpiarDatabinds()
        TextBox1.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Label8.DataBindings.Clear()
        Fecha3.DataBindings.Clear()
    End Sub


    Private Sub dgDetalle_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgDetalle.Navigate

    End Sub



    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
End Class
