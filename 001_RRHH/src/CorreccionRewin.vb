' Lets the user correct the hours recorded for one employee's movement over a single month,
' working against the database through `sentCorreccionReiwin` and the shared `funcion` helpers. On
' Load the form resets its fields to the current month, reads window state and gradient colours
' from `ElriVo.xml`, and loads the default currency and its exchange rate. Pressing Enter on the
' employee number fills the `dtDetalle` grid with that employee's movements; clicking a grid row
' copies it back into the movement and hours fields. Choosing a movement type looks up its current
' hours. The Modificar button first refuses periods inside a closed payroll process, then
' validates the dates and sends the change. The text box `Tag` values carry the internal codes and
' `sucursal` carries the employee's branch between these steps.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Data
Imports System.Data.SqlClient
Imports Funcion
Imports VelneLin
Imports BD
Imports MireVia
Imports System.Math
Imports System.Runtime.InteropServices

Public Class CorreccionRewin

    ''' <summary>
    ''' `sentGenerar` is not used by any code in this class.
    ''' </summary>
    Private sentGenerar As New Generacion
    ''' <summary>
    ''' Supplies the two database operations used here: loading an employee's movements for a period
    ''' and writing the corrected hours.
    ''' </summary>
    Private sentCorreccionReiwin As New SentCorreccionReiwin.TraerReiwin
    Private da As SqlClient.SqlDataAdapter
    Private condicion As String
    ''' <summary>
    ''' `Color1` and `Color2` are only written, in `ColorChanged`. Painting and `_Closing` read the
    ''' colour pickers directly.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Set by `DecimalMoneda` to 0 or `CANDECIMALESIMPORTE`.
    ''' </summary>
    Private canDecimales As Integer
    ''' <summary>
    ''' `dtDetalle` is built once by `MakeTable` in the constructor and then reused. `Limpiar`
    ''' empties its rows but keeps its columns, and the grid binds to it by the table name
    ''' "dtDetalle".
    ''' </summary>
    Private dtDescripcion, dtDetalle As DataTable
    ''' <summary>
    ''' Code of the default currency: the `CODMONEDA` of the first row that `MonedaPredeterminada`
    ''' gets back.
    ''' </summary>
    Private codmoneda As Long
    Private cotizacion1, cotizacion2, cotizacion3 As String
    Dim Porcentaje As Decimal
    Dim horas As String
    Dim horasResumen As Decimal
    Dim sqlc As New SqlClient.SqlConnection()
    Dim sqlc1 As New SqlClient.SqlConnection()

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Dim ser As BD.ABD
    Dim cmd As SqlCommand
    Dim cmd1 As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String
    ''' <summary>
    ''' Index of the grid row last hit by a mouse click. `CargarLine` reads it, and
    ''' `dgDetalle_MouseUp` restores the old value if loading the row fails.
    ''' </summary>
    Dim Linea As Integer
    Dim seleccionDetalle As Integer
    Dim EstadoDetalle As Integer
    ''' <summary>
    ''' Branch of the selected employee, set in `TextBox3_Validated`. The closed-process check in
    ''' `cmdGenerar_Click` needs it so it only looks at that branch.
    ''' </summary>
    Dim sucursal As Integer

    Public Sub New()
        ' `MakeTable` runs before the designer code so `dtDetalle` already exists when Load calls
        ' `Limpiar`, which clears its rows.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        MakeTable()

        InitializeComponent()
        ' The data-access object and command are created here. The two connections replace the
        ' instances made by the field initializers.
        ser = New BD.ABD
        cmd = New SqlCommand
        sqlc = New SqlClient.SqlConnection()
        sqlc1 = New SqlClient.SqlConnection()

    End Sub

    ''' <summary>
    ''' The names are kept here; _Closing stores the names of the colours shown. The refresh
    ''' repaints the gradient with the new colors.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' `Refresh` forces `OnPaintBackground` to run again, and that method reads the new picker
        ' colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString()
        Color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from the top-left colour to the
    ''' bottom-right colour. The base method is not called, so the default background is never
    ''' drawn. A zero-size client area, as when the form is minimized, makes the brush constructor
    ''' throw; the empty `Catch` then skips the paint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gcolor As Brush
        Try
            gcolor = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(gcolor, Me.ClientRectangle)
        Catch
        Finally
            ' `gcolor` stays `Nothing` when the brush constructor threw, so it is only disposed if
            ' it was created.
            If Not gcolor Is Nothing Then gcolor.Dispose()
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Without a full refresh, a resize would repaint only the newly exposed strip, leaving the
        ' old gradient stretched across the rest.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads this form's saved window state and colours. Every `add` element under
    ''' `configuration/Usuario` must have both a `key` and a `value` attribute, because each check
    ''' reads them without testing for `Nothing`. A missing file or node raises an exception that is
    ''' not caught here.
    ''' </summary>
    Private Sub Configuraciones()

        Dim oAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()


        ' The settings file is ElriVo.xml, in the same folder as the executing assembly. It is
        ' read on Load and rewritten on close.
        Dim oFile As System.IO.FileInfo = New IO.FileInfo(System.IO.Path.GetDirectoryName(oAssembly.Location) + "\ElriVo.xml")



        Dim oDocument As New System.Xml.XmlDocument()
        ' With no resolver, the XML loader does not fetch external DTDs or entities named in the
        ' file.
        oDocument.XmlResolver = Nothing

        oDocument.Load(oFile.FullName)

        For Each element As System.Xml.XmlNode In oDocument("configuration")("Usuario")


            If element.Name = "add" Then


                ' The key equal to the form's `Name` holds the window state: "1" means maximized
                ' and any other value means normal.
                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then

                    If element.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized

                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If


                ' The keys `Name` + "Color1" and `Name` + "Color2" hold colour names.
                ' `ColorDesdeNombre` turns each name back into a `Color` for the gradient pickers.
                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then

                    Me.TopLeftColor.Color = ColorDesdeNombre(element.Attributes.GetNamedItem("value").Value.ToString())

                End If

                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then

                    Me.BottomRightColor.Color = ColorDesdeNombre(element.Attributes.GetNamedItem("value").Value.ToString())

                End If


            End If

        Next


    End Sub

    ''' <summary>
    ''' Writes the current window state and colour names back into the same elements that
    ''' `Configuraciones` reads, then saves the whole file. Only keys already in the file are
    ''' updated; a form with no entries gets none added, so its state is not kept.
    ''' </summary>
    Private Sub _Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing


        Dim oAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()


        Dim oFile As System.IO.FileInfo = New IO.FileInfo(System.IO.Path.GetDirectoryName(oAssembly.Location) + "\ElriVo.xml")



        Dim oDocument As New System.Xml.XmlDocument()
        oDocument.XmlResolver = Nothing

        oDocument.Load(oFile.FullName)

        For Each element As System.Xml.XmlNode In oDocument("configuration")("Usuario")


            If element.Name = "add" Then


                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString() Then

                    If Me.WindowState = FormWindowState.Maximized Then
                        element.Attributes.GetNamedItem("value").Value = "1"
                    Else

                        element.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' `Color.Name` gives the known colour name, or a hex ARGB string for a custom
                    ' colour. That is the text `ColorDesdeNombre` receives on the next Load.
                    element.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If

                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color2" Then
                    element.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString

                End If


            End If

        Next


        oDocument.Save(oFile.FullName)


    End Sub


    ''' <summary>
    ''' Hooked to the form's `KeyPress` in `Texto`. Escape (code 27) closes the form, which runs
    ''' `_Closing` and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If

    End Sub


    ''' <summary>
    ''' Resets the form to the current month with no employee, movement or detail lines. The start
    ''' is day 1 and the end is the month's last day from `DaysInMonth`; for a 30-day month the end
    ''' text is "30/&lt;month&gt;/&lt;year&gt;". Both are built in day/month/year order and parsed
    ''' by `CDate`.
    ''' </summary>
    Private Sub Limpiar()

        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha1.Text = CDate("01/" + Now.Month.ToString() + "/" + Now.Year.ToString()).ToShortDateString()
        Fecha2.Text = CDate((DateTime.DaysInMonth(Now.Year, Now.Month)).ToString() + "/" + (Now.Month).ToString() + "/" + (Now.Year).ToString()).ToShortDateString()
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox1.Text = ""


        ' A `Tag` of 0 means no employee or movement is selected. `TextBox4_KeyPress` tests for
        ' exactly this value.
        TextBox4.Tag = 0
        TextBox3.Tag = 0

        Label6.Text = ""
        Label8.Text = ""

        ' Setting the text from code does not raise `Validated`, so the handler is called directly
        ' to show the end-date message and reload the currency.
        Fecha2_Validated(Nothing, Nothing)
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        ' Mono's grid fails when the focus leaves it unbound: no focus while it has no lines.
        dgDetalle.Enabled = False
        ' The table style is removed too, and `CargarDetalle` adds a new one.
        dgDetalle.TableStyles.Clear()
        Fecha1.Focus()
    End Sub

    ''' <summary>
    ''' Partial reset after a successful change. It keeps both dates and the employee so another
    ''' movement can be entered. It leaves the grid and the `Tag` values alone.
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
    ''' Sets captions and tooltips. The `AddHandler` runs on every call, so calling `Texto` a second
    ''' time would make Escape handling run twice.
    ''' </summary>
    Private Sub Texto()


        Label9.Text = "Desde Fecha"
        Label20.Text = "Hasta Fecha"
        Label5.Text = "Empleado*"
        Label7.Text = "Movimiento*"
        Label11.Text = "Horas"
        Label2.Text = "Correccion de Horas Reiwin - Resumen"
        Label2.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold)
        Label2.ForeColor = Color.Black
        cmdGenerar.Text = "Modificar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        AddHandler Me.KeyPress, AddressOf Salir

    End Sub

    ''' <summary>
    ''' `Limpiar` relies on `dtDetalle` from the constructor. `Configuraciones` runs after it, so
    ''' the saved window state and colours are applied last. The currency load also runs inside
    ''' `Limpiar` through `Fecha2_Validated` whenever the end date is set, so it can run twice here.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        MonedaPredeterminada()

    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' This local `horas` hides the field of the same name.
        Dim estado As String = ""
        Dim horas As String = ""


        horas = TextBox1.Text
        ' A decimal comma becomes a dot before the value is passed on, so "1,5" is sent as "1.5".
        horas = horas.Replace(",", ".")


        ' Counts `PROCESOCIERRE` rows whose `FECHADESDE`..`FECHAHASTA` range contains the start
        ' date, for this company and the employee's branch. Any match means the period belongs to
        ' a closed payroll and nothing is written.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA  AND CODEMPRESA", EmpCodigo, EmpCodigo & " And CODSUCURSAL = " & sucursal & "") > 0 Then
            MsgBox("Este movimiento es parte de una Liquidación que ya fue cerrada." & vbCrLf & " NO es posible Modificar..", MsgBoxStyle.Information)
        Else
            If validaciones() Then

                ' The employee and movement type go by the internal codes held in the `Tag`
                ' values, not by the numbers typed in the boxes.
                If sentCorreccionReiwin.Modificar(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox3.Tag, TextBox4.Tag, horas, UsuCodigo, EmpCodigo) Then
                    Principal.mensaje("Registro Modificado")
                    Limpiar2()
                    ' `Limpiar2` runs first, then `Limpiar` resets everything else, including the
                    ' grid.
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
    ''' Enter (13) moves to the end date, and `*` (42) shows the date control's own message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Principal.mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox3.Focus()
        End If
        If KeyAscii = 42 Then
            Principal.mensaje(Fecha2.Mensaje)
        End If
    End Sub
    Private Sub Flatcombobox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Any character not in `Principal.StringCadena` is turned into 0 and swallowed at the end of
    ''' the handler.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If


        If KeyAscii = 13 Then
            ' The grid is only filled while it is empty. This keeps `CargarDetalle`'s row
            ' numbering and the current-cell index in step with `dtDetalle`.
            If dtDetalle.Rows.Count > 0 Then
                Principal.mensaje("El resumen de movimiento ya está carga ")
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
                ' Moving focus away from this box raises its `Validated` event, which resolves the
                ' employee code and branch. `CargarDetalle` itself looks the employee up by the
                ' typed number.
                TextBox4.Focus()

                ' Any bindings on the detail fields are removed before `CargarDetalle` writes each
                ' row into them.
                LimpiarDatabinds()
                CargarDetalle()

            End If


        End If

        ' `*` opens the employee search. A nonzero `Campo_clave_tablas` means a row was picked,
        ' and its code, number and full name are copied in. The `*` itself is then swallowed.
        If KeyAscii = 42 Then

            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado",
            "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox3.Tag = Campo_clave_tablas
                TextBox3.Text = Campo_numero_tablas
                Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)

            End If
            KeyAscii = 0
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same character filter as the employee box. Enter moves on to the hours box.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If
        If KeyAscii = 13 Then
            TextBox1.Focus()
        End If
        ' `*` opens the movement-type search. After a pick, once the dates pass `validaciones` and
        ' both codes are nonzero, the current hours for that employee, type and period are fetched
        ' into `TextBox1`.
        If KeyAscii = 42 Then
            Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento",
            "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox4.Tag = Campo_clave_tablas
                TextBox4.Text = Campo_numero_tablas
                Label8.Text = Campo_descripcion_tablas


                If validaciones() Then

                    If TextBox3.Tag = 0 Then
                        Principal.mensaje("Ingrese un Empleado")
                        TextBox3.Focus()

                    ElseIf TextBox4.Tag = 0 Then
                        Principal.mensaje("Ingrese un Tipo de Movimiento")
                        TextBox4.Focus()

                    Else
                        TextBox1.Text = funcion.TraerHorasResumen(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox3.Tag, TextBox4.Tag)

                    End If
                End If

            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub Txtmoneda5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If
        If KeyAscii = 13 Then
            cmdGenerar.Focus()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The Up and Down arrows move through the fields in a loop: start date, end date, employee,
    ''' movement, hours, and back to the start date.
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
                TextBox3.Focus()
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
                TextBox1.Focus()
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
    ''' Whenever the end date is not empty, the default currency and its rate are reloaded, because
    ''' the rate is looked up by date.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Principal.mensaje(Fecha2.Mensaje)
        If Fecha2.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If
    End Sub
    ''' <summary>
    ''' Three lookups by `NUMEMPLEADO` within the company: the name for `Label6` and the message,
    ''' the internal `CODEMPLEADO` into the `Tag`, and `CODSUCURSAL` into `sucursal`.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated

        Principal.mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo)))
        TextBox3.Tag = funcion.Descripcion_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", TextBox3.Text, EmpCodigo)
        sucursal = funcion.Descripcion_Tabla("CODSUCURSAL", "EMPLEADO", "NUMEMPLEADO", TextBox3.Text, EmpCodigo)

    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated

        Principal.mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV +' '+ DESTIPOMOV", CStr(EmpCodigo)))
        ' Resolves the typed movement number to its `CODTIPOMOV`, then fetches the current hours
        ' for the period, employee and type.
        TextBox4.Tag = funcion.Descripcion_Tabla("CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV", TextBox4.Text, EmpCodigo)

        TextBox1.Text = funcion.TraerHorasResumen(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox3.Tag, TextBox4.Tag)
        ' A result of exactly "0" is treated as "no such movement". `Limpiar2` then clears the
        ' movement, its description and the hours, so a movement with no hours cannot stay
        ' selected.
        If TextBox1.Text = "0" Then
            Limpiar2()
        End If

    End Sub
    ''' <summary>
    ''' Takes the first row returned as the default currency, then sets the decimals and the
    ''' exchange rates. Any error is shown.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtMoneda As New DataTable
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dtMoneda.Rows.Count <> 0 Then
                codmoneda = dtMoneda.Rows(0)("CODMONEDA")
                ' `DecimalMoneda` has no `Try` of its own, so its errors end up in this `Catch` as
                ' a message.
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
    ''' Loads the selling rates of `codmoneda` dated at the start date, and keeps only the first row
    ''' returned. With no rows, the earlier rates stay and a message is shown. `cotizacion3` is not
    ''' set here.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dtCotizacion As New DataTable
        Try

            dtCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")

            If dtCotizacion.Rows.Count <> 0 Then
                cotizacion1 = CDec(dtCotizacion.Rows(0)("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtCotizacion.Rows(0)("COTIZACION2VENTA"))
            Else
                Principal.mensaje("No existe una cotización cargada para la fecha " + Fecha2.Text + "")
            End If


        Catch ex As Exception
            Principal.mensaje(ex.Message)
        Finally
            dtCotizacion.Dispose()
        End Try
    End Sub

    Private Sub DecimalMoneda()

        ' The decimals are looked up by `MONEDA1`, not by `codmoneda`. A `DECIMALES` value of 0
        ' gives whole amounts; anything else gives `CANDECIMALESIMPORTE`.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

    End Sub

    ''' <summary>
    ''' Returns `True` only for a range inside one calendar month that ends on that month's last
    ''' day. Each failure shows a message and moves focus to the date to fix. The start date may
    ''' fall on any day: a start on the 10th of April with an end on the 30th passes, but an end on
    ''' the 29th fails with the "30" message.
    ''' </summary>
    Function validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Principal.mensaje("Debe Ingresar la Fecha de Inicio del periodo")
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Principal.mensaje("Debe Ingresar la Fecha Fin del periodo")
            Fecha2.Focus()
            Return False
        ElseIf (Fecha1.FechaCadena <> "") And (Fecha2.FechaCadena <> "") Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Principal.mensaje("La fecha desde debe ser Menor")
                Fecha2.Focus()
                Return False
            ElseIf Fecha2.FechaDate.Year <> Fecha1.FechaDate.Year Then
                Principal.mensaje("Las fechas deber ser del mismo Año...")
                Fecha1.Focus()
                Return False
            ElseIf Fecha2.FechaDate.Month <> Fecha1.FechaDate.Month Then
                Principal.mensaje("Las fechas deben ser del mismo Mes... ")
                Fecha1.Focus()
                Return False
            End If
        Else
            Principal.mensaje("Ingrese las Fechas...")
            Fecha1.Focus()
            Return False
        End If

        ' The months are checked by hand: 31 days for months 1, 3, 5, 7, 8, 10 and 12, 30 for 4,
        ' 6, 9 and 11, and 28 or 29 for February depending on `IsLeapYear`.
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
    ''' Down wraps from the hours box back to the start date, which closes the arrow-key loop.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select

    End Sub
    ''' <summary>
    ''' Enter sends focus to the Modificar button. Characters not in `Principal.StringCadena` are
    ''' dropped.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If
        If KeyAscii = 13 Then
            cmdGenerar.Focus()
        End If


        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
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
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If
        If KeyAscii = 13 Then

        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Loads the employee's movements for the period by employee number and date texts. Each row
    ''' passes through the movement and hours fields, because `MakeDataSet` builds the grid row from
    ''' those fields. `limpiarDetalle` clears the text fields afterwards, but `TextBox4.Tag` keeps
    ''' the last row's code. The `Finally` binds the grid even if a row fails partway.
    ''' </summary>
    Public Sub CargarDetalle()

        Dim rowDetalle As Integer
        Dim dt As DataTable

        dt = sentCorreccionReiwin.TraerMovimientosEmpeladoReiwin(TextBox3.Text, Fecha1.Text, Fecha2.Text)


        Try


            For rowDetalle = 0 To dt.Rows.Count - 1

                TextBox4.Tag = dt.Rows(rowDetalle)("CODTIPOMOV")
                TextBox4.Text = dt.Rows(rowDetalle)("NUMTIPOMOV")
                Label8.Text = dt.Rows(rowDetalle)("DESTIPOMOV")
                TextBox1.Text = dt.Rows(rowDetalle)("CANTIDADMINUTOS")

                MakeDataSet()

                limpiarDetalle()

            Next

        Finally


            MakeDataStyle()
            dgDetalle.DataSource = dtDetalle

            ' The current cell goes to the last loaded line: with 3 rows it is row 2, column 0.
            ' This matches `dtDetalle` because the table was empty before the load.
            If dt.Rows.Count <> 0 Then
                Dim rows As Integer = dt.Rows.Count - 1

                Dim myDataGridCell As DataGridCell = New DataGridCell(rows, 0)
                dgDetalle.CurrentCell = myDataGridCell
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
            ' Mono's grid fails when the focus leaves it unbound: no focus while it has no lines.
            dgDetalle.Enabled = dtDetalle.Rows.Count <> 0

        End Try

    End Sub

    ''' <summary>
    ''' Copies grid row `Linea` back into the movement fields. The hours come from the decimal
    ''' column, so they are shown as text in the current culture.
    ''' </summary>
    Private Sub CargarLine()

        TextBox4.Tag = dtDetalle.Rows(Linea)("CODTIPOMOV")
        TextBox4.Text = dtDetalle.Rows(Linea)("NUMTIPOMOV")
        Label8.Text = dtDetalle.Rows(Linea)("DESTIPOMOV")
        TextBox1.Text = dtDetalle.Rows(Linea)("CANTIDADMINUTOS")

    End Sub

    ''' <summary>
    ''' Appends one row built from the on-screen fields. The hours text is converted to `Decimal`
    ''' and shown again with two decimals, so "90" becomes "90.00". An empty or non-numeric hours
    ''' field makes the conversion throw. `Lin` is 1-based: with 2 rows present, `Lin` is 3 and the
    ''' new row's index is 2.
    ''' </summary>
    Private Sub MakeDataSet()

        Dim x As Decimal
        Dim Lin As Integer
        Dim dr As DataRow
        x = TextBox1.Text
        TextBox1.Text = Format(Convert.ToDouble(x), "0.00")
        Lin = dtDetalle.Rows.Count + 1
        dr = dtDetalle.NewRow()
        dr("Lin") = Lin
        dtDetalle.Rows.Add(dr)

        dtDetalle.Rows(Lin - 1)("CODTIPOMOV") = TextBox4.Tag
        dtDetalle.Rows(Lin - 1)("NUMTIPOMOV") = TextBox4.Text
        dtDetalle.Rows(Lin - 1)("DESTIPOMOV") = Label8.Text
        dtDetalle.Rows(Lin - 1)("CANTIDADMINUTOS") = TextBox1.Text

    End Sub

    ''' <summary>
    ''' The style's `MappingName` must equal the table name set in `MakeTable` ("dtDetalle"), or the
    ''' grid ignores the style and shows every column. `CODTIPOMOV` has no column style, so it stays
    ''' hidden.
    ''' </summary>
    Private Sub MakeDataStyle()
        Dim myDataGridTextBoxColumn As DataGridTextBoxColumn
        Dim myDataGridTableStyle As New DataGridTableStyle

        myDataGridTableStyle.MappingName = "dtDetalle"
        myDataGridTableStyle.AlternatingBackColor = Color.LightBlue
        myDataGridTableStyle.AllowSorting = False

        'item
        myDataGridTextBoxColumn = New DataGridTextBoxColumn
        myDataGridTextBoxColumn.MappingName = "LIN"
        myDataGridTextBoxColumn.HeaderText = "Nº"
        myDataGridTextBoxColumn.Width = 40
        myDataGridTableStyle.GridColumnStyles.Add(myDataGridTextBoxColumn)

        'codigo
        myDataGridTextBoxColumn = New DataGridTextBoxColumn
        myDataGridTextBoxColumn.MappingName = "NUMTIPOMOV"
        myDataGridTextBoxColumn.HeaderText = "CODIGO"
        myDataGridTextBoxColumn.Alignment = HorizontalAlignment.Center
        myDataGridTextBoxColumn.Width = 80
        myDataGridTableStyle.GridColumnStyles.Add(myDataGridTextBoxColumn)


        'movientos
        myDataGridTextBoxColumn = New DataGridTextBoxColumn
        myDataGridTextBoxColumn.MappingName = "DESTIPOMOV"
        myDataGridTextBoxColumn.HeaderText = "MOVIMIENTOS"

        myDataGridTextBoxColumn.Width = 280
        myDataGridTableStyle.GridColumnStyles.Add(myDataGridTextBoxColumn)


        'horas
        myDataGridTextBoxColumn = New DataGridTextBoxColumn
        myDataGridTextBoxColumn.MappingName = "CANTIDADMINUTOS"
        myDataGridTextBoxColumn.HeaderText = "HORAS"
        myDataGridTextBoxColumn.Width = 50
        myDataGridTableStyle.GridColumnStyles.Add(myDataGridTextBoxColumn)

        ' The collection does not accept a second style with the same `MappingName`, so any old
        ' style is cleared before adding, each time the grid is reloaded.
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(myDataGridTableStyle)

    End Sub

    Private Sub limpiarDetalle()
        TextBox4.Text = ""
        Label8.Text = ""
        TextBox1.Text = ""
    End Sub

    ''' <summary>
    ''' Builds the in-memory detail table: line number, movement code, number, description and
    ''' hours. The hours column is `Decimal`, so text written into it must convert.
    ''' </summary>
    Private Sub MakeTable()
        'Arma la tabla temporal para el primer Dataset
        Dim cod As DataColumn
        Dim codmov As DataColumn
        Dim nummov As DataColumn
        Dim dessmov As DataColumn
        Dim cantidadminutos As DataColumn


        dtDetalle = New DataTable("dtDetalle")


        cod = New DataColumn("Lin", GetType(Long))
        codmov = New DataColumn("CODTIPOMOV", GetType(Long))
        nummov = New DataColumn("NUMTIPOMOV", GetType(String))
        dessmov = New DataColumn("DESTIPOMOV", GetType(String))
        cantidadminutos = New DataColumn("CANTIDADMINUTOS", GetType(Decimal))

        dtDetalle.Columns.Add(cod)

        dtDetalle.Columns.Add(codmov)
        dtDetalle.Columns.Add(nummov)
        dtDetalle.Columns.Add(dessmov)
        dtDetalle.Columns.Add(cantidadminutos)

    End Sub

    Private Sub dgDetalle_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseClick

    End Sub

    ''' <summary>
    ''' Finds the row under the mouse and loads it into the fields. A click that hits no row gives
    ''' `Row` -1, so the row lookup fails; the `Catch` then puts the previous `Linea` back and shows
    ''' the error.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Dim L As Integer
        Dim dg As DataGrid
        Dim hti As DataGrid.HitTestInfo
        Try

            dg = CType(sender, DataGrid)
            hti = dg.HitTest(e.X, e.Y)

            L = Linea
            Linea = hti.Row
            dgDetalle.Select(hti.Row)

            CargarLine()

        Catch ex As Exception
            Linea = L
            MsgBox(ex.ToString)
        Finally

            ' Focus always leaves the grid after a click, so the grid never keeps it.
            Fecha1.Focus()

        End Try

    End Sub

    ''' <summary>
    ''' Removes bindings from the fields that `CargarDetalle` and `CargarLine` write to, so those
    ''' direct assignments are not overwritten by a binding.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        TextBox4.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        Label8.DataBindings.Clear()


    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

End Class
