' Lets the user pick an employee, one of that employee's loans, an installment number and a new
' due date, then rewrites the installments' due dates and sends the whole schedule to
' SentPrestamo.ActualizarVencimiento. Load builds the dtDetalle table first, because limpiar and
' every later step clear or fill it. CargarDetalle then refills dtDetalle from the loan held in
' TextBox1.Tag, and MakeDatasetDetalle changes only its VENCIMIENTO column before it is saved.
' Editing the employee clears the loan, the date and the grid, so the schedule shown always
' belongs to the employee in TextBox3. Window state and the two gradient colours are read from and
' written back to ElriVo.xml.
Option Explicit On 
Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Configuration.ConfigurationSettings
Imports System.Drawing.Drawing2D
Public Class CambioVencimientoPrestamo
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub
    
#Region "Variables"

    ''' <summary>
    ''' Data access for loans: CargarDetalle reads a loan's installments through it, and
    ''' cmdProcesar_Click saves the edited schedule through it.
    ''' </summary>
    Dim SentPrestamo As New SentPrestamoEmpleado.Prestamo
    Dim CargarDatos As Boolean = True
    Dim dtCodigo, dtDescripcion, dtDetalle, dtSolicitud As DataTable
    Dim newRow, newRow1 As DataRow
    ''' <summary>
    ''' i is the loop counter used by MakeDatasetDetalle; canDecimales holds the number of decimals
    ''' that DecimalMoneda chose for the loan's currency.
    ''' </summary>
    Dim i, canDecimales As Integer
    Dim Color1, Color2 As String
#End Region

#Region "Procedimientos"
    '****************************************************************************************
    '*************************************Procedimientos*************************************
    '****************************************************************************************
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        'Pass the Color to the Linear Gradient Brush
        Me.Refresh()
        ' Kept as names. _Closing saves the names of the colours shown, and Configuraciones restores
        ' them with ColorDesdeNombre.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints a diagonal gradient from TopLeftColor to BottomRightColor over the client area. The
    ''' brush constructor throws for a zero-size rectangle, as when the form is minimized; the empty
    ''' Catch then leaves the background unpainted, and Finally still disposes any brush that was
    ''' made.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As Brush = Nothing
        Try
            br = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            If Not br Is Nothing Then br.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Repaints the whole form so the gradient is stretched over the new client size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml next to the executing assembly. A missing file or a missing
    ''' configuration/Usuario element makes Load throw. Each add entry needs both key and value
    ''' attributes.
    ''' </summary>
    Private Sub Configuraciones()

        Dim ensamblado As System.Reflection.Assembly
        Dim rutaEnsamblado, directorio As String
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        rutaEnsamblado = ensamblado.Location
        directorio = System.IO.Path.GetDirectoryName(rutaEnsamblado)
        'cargar el archivo
        Dim fi As New System.IO.FileInfo(directorio & "\ElriVo.xml")
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.XmlResolver = Nothing

        'metodo que carga la informacion del XmlDocument
        xmlDoc.Load(fi.FullName)

        Dim Nodo As XmlNode
        Dim Child As XmlNode
        ' Only add children of configuration/Usuario are examined. The key equal to the form's
        ' Name holds the window state ("1" means maximized, anything else normal); the keys Name &
        ' "Color1" and Name & "Color2" hold the gradient colours.
        For Each Child In xmlDoc("configuration")("Usuario")
            Nodo = Child
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = Windows.Forms.FormWindowState.Normal
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Colours are stored by Color.Name, so they are read back with ColorDesdeNombre.
                    TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the current window state and colours into the same ElriVo.xml entries that
    ''' Configuraciones reads, then saves the file. Only existing add entries are changed; a key
    ''' missing from the file is not created, so that setting is not kept. A missing file or element
    ''' throws here just as it does in Configuraciones.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As System.Reflection.Assembly
        Dim rutaEnsamblado, directorio As String
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        rutaEnsamblado = ensamblado.Location
        directorio = System.IO.Path.GetDirectoryName(rutaEnsamblado)
        'cargar el archivo
        Dim fi As New System.IO.FileInfo(directorio & "\ElriVo.xml")
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.XmlResolver = Nothing

        'metodo que carga la informacion del XmlDocument
        xmlDoc.Load(fi.FullName)

        Dim Nodo As XmlNode
        Dim Child As XmlNode
        For Each Child In xmlDoc("configuration")("Usuario")
            Nodo = Child
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = Windows.Forms.FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The file is saved even when no entry matched, in which case it is rewritten unchanged.
        xmlDoc.Save(fi.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in texto; Escape closes the form, and closing runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Key As Short = Asc(e.KeyChar)
        If (Key = System.Windows.Forms.Keys.Escape) Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Order matters: MakeTableDetalle creates dtDetalle before limpiar clears its rows.
    ''' Configuraciones sets the colours last, and MakeStyleDetalle later takes the grid header
    ''' colour from BottomRightColor.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MakeTableDetalle()
        AsignarEventos(Me)
        texto()
        limpiar()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' TxtMoneda8 and TxtMoneda9 stay hidden because CargarDetalle uses them only to format amounts
    ''' before copying their Text into the grid table.
    ''' </summary>
    Private Sub texto()
        Label1.Text = "Empleado"
        Label2.Text = "Préstamo Nº"
        Label4.Text = "Nº Cuota "
        Label3.Text = "Nuevo Vencimiento"
        TxtMoneda7.Visible = False
        TxtMoneda8.Visible = False
        TxtMoneda9.Visible = False
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Empties the three inputs, the employee name and the schedule, and unticks CheckBox1. When
    ''' TextBox3.Text actually changes, TextBox3_TextChanged also runs and clears the same loan
    ''' fields again.
    ''' </summary>
    Private Sub limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""

        TextBox3.Text = "" : Label7.Text = ""
        CheckBox1.Checked = False
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        ' Mono's grid fails when the focus leaves it unbound: empty, it takes no focus.
        dgDetalle.Enabled = False
        dgDetalle.TableStyles.Clear()
        TextBox3.Focus()
    End Sub
    ''' <summary>
    ''' The loan's currency decides how many decimals the amount boxes show. The value Validar_Tabla
    ''' gives for the loan in TextBox1.Tag is passed as the CODMONEDA key to Descripcion_Tabla; a
    ''' "0" in DECIMALES gives 0 decimals, and any other answer gives CANDECIMALESIMPORTE. This must
    ''' run before CargarDetalle formats any amount.
    ''' </summary>
    Sub DecimalMoneda()
        Dim CanDecimalesMoneda As Long
        CanDecimalesMoneda = funcion.Validar_Tabla("CODMONEDA", "PRESTAMOEMPLEADO", _
        "CODPRESTAMO", CStr(Val(TextBox1.Tag)), CStr(EmpCodigo))
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", CStr(CanDecimalesMoneda), EmpCodigo) = "0" Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        TxtMoneda7.TxtMonedaDecimales = CStr(canDecimales)
        TxtMoneda8.TxtMonedaDecimales = CStr(canDecimales)
        TxtMoneda9.TxtMonedaDecimales = CStr(canDecimales)
    End Sub
#End Region

#Region "Eventos Controles"
    ''' <summary>
    ''' Enter moves focus to the loan number. An asterisk (character 42) opens the employee search,
    ''' which lists only employees whose installments, grouped by P.CODEMPLEADO, still sum to a
    ''' positive SALDOCUOTA; the asterisk itself is swallowed.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If Key = Keys.Enter Then
            TextBox1.Focus()
        End If
        If Key = 42 Then
            Buscar_Tabla("PRESTAMOEMPLEADO P INNER JOIN PRESTAMOEMPLEADODETALLE PD " & _
            "ON P.CODPRESTAMO = PD.CODPRESTAMO INNER JOIN EMPLEADO E ON P.CODEMPLEADO = E.CODEMPLEADO", _
            "LTRIM(RTRIM(MAX(E.APELLIDO)) + ' ' + RTRIM(MAX(E.NOMBRE)))", _
            "MAX(E.CODEMPLEADO)", "MAX(E.NUMEMPLEADO)", "Buscar Empleado", "P.CODEMPRESA = ", _
            "P.CODEMPLEADO", "SUM(PD.SALDOCUOTA) > 0", "", "", "", "", "", "", "", "", "")
            ' A zero in campo_clave_tablas after the search leaves the fields unchanged. Label7 is
            ' filled after TextBox3.Text because setting the text raises TextBox3_TextChanged,
            ' which clears Label7.
            If campo_clave_tablas <> 0 Then
                TextBox3.Tag = campo_clave_tablas
                TextBox3.Text = campo_numero_tablas
                Label7.Text = funcion.Descripcion_Tabla("RTRIM(RTRIM(APELLIDO)+' '+RTRIM(NOMBRE))", _
                "EMPLEADO", "CODEMPLEADO", campo_clave_tablas, EmpCodigo)
            End If
            e.Handled = True

        End If
        ' A zero key code is swallowed; the other key handlers on this form do the same.
        If Key = 0 Then e.Handled = True

    End Sub
    ''' <summary>
    ''' Enter on an empty loan number resets Tag to 0 and empties the grid; otherwise it loads the
    ''' schedule of the loan in TextBox1.Tag. The asterisk search is limited to the employee in
    ''' TextBox3.Tag and to loans whose installments still sum to a positive balance, and it shows
    ''' each loan's date as dd/mm/yyyy (style 103).
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If Key = Keys.Enter Then
            If TextBox1.Text = "" Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                dtDetalle.Rows.Clear()
                dgDetalle.DataSource = Nothing
                dgDetalle.Enabled = False
                dgDetalle.TableStyles.Clear()
                TextBox1.Focus()
            Else
                CargarDetalle()
                TextBox2.Focus()
            End If
        End If
        If Key = 42 Then
            Buscar_Tabla("PRESTAMOEMPLEADO P INNER JOIN PRESTAMOEMPLEADODETALLE PD ON P.CODPRESTAMO = PD.CODPRESTAMO " & _
                         "INNER JOIN EMPLEADO E ON P.CODEMPLEADO = E.CODEMPLEADO " & _
                         "INNER JOIN TIPOMOVIMIENTOSUELDO TM ON P.CODTIPOMOV = TM.CODTIPOMOV ", _
                         "RTRIM(MAX(TM.DESTIPOMOV)) + ' - ' + LTRIM(RTRIM(MAX(E.APELLIDO))+ ' ' + RTRIM(MAX(E.NOMBRE)))", _
                         "P.CODPRESTAMO", _
                         "CAST(MAX(P.NUMPRESTAMO) AS VARCHAR)", "Buscar Préstamo", _
                         "E.CODEMPLEADO = " & CStr(Val(TextBox3.Tag)) & " AND P.CODEMPRESA = ", "P.CODPRESTAMO ", "SUM(PD.SALDOCUOTA) > 0", "CONVERT(VARCHAR(10), MAX(P.FECHAPRESTAMO), 103)", "Fecha Préstamo", "", "", "", "", "", "", "")
            ' Tag takes the loan code (P.CODPRESTAMO) and Text the number shown. CargarDetalle,
            ' DecimalMoneda and the save read only the Tag.
            If campo_clave_tablas <> 0 Then
                TextBox1.Tag = campo_clave_tablas
                TextBox1.Text = campo_numero_tablas
            End If
            e.Handled = True
        End If
        If Key = 0 Then e.Handled = True

    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If Key = Keys.Enter Then
            Fecha3.Focus()
        End If
        If Key = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Characters not in StringCadena become 0 and are swallowed at the end. Enter with a date
    ''' moves focus to cmdProcesar first, so the reload done by Fecha3_Validated when the date box
    ''' loses focus comes before MakeDatasetDetalle recalculates the dates, not after. An asterisk
    ''' shows Fecha3.Mensaje.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim Key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Key)) = 0 Then Key = 0
        If Key = Keys.Enter Then
            cmdProcesar.Focus()
            If Fecha3.FechaCadena <> "" Then
                MakeDatasetDetalle()
                cmdProcesar.Focus()
            End If
        End If
        If Key = 42 Then
            Mensaje(Fecha3.Mensaje, Nothing)
        End If
        If Key = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Up and Down move around a ring in the order TextBox3, TextBox1, TextBox2, Fecha3 and back to
    ''' TextBox3. The three handlers below follow the same ring, and Handled stops the key's default
    ''' action.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Any change to the employee discards the loan, the name label, the date and the schedule, so
    ''' nothing from the previous employee's loan can be saved for the new one. TextBox3.Tag is not
    ''' touched here, and the Try ignores any error.
    ''' </summary>
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        Try
            TextBox1.Text = "" : TextBox1.Tag = 0
            Label7.Text = ""
            Fecha3.Clear()
            dtDetalle.Rows.Clear()
            dgDetalle.DataSource = Nothing
            dgDetalle.Enabled = False
            dgDetalle.TableStyles.Clear()
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' The result of the dependent-code check on the employee is shown with Mensaje; cmdProcesar
    ''' and Label7 are passed along to it.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdProcesar, TextBox3, Label7, "CODEMPLEADO", "EMPLEADO ", "LTRIM(RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE))", "NUMEMPLEADO", EmpCodigo, 0), Nothing)
    End Sub
    ''' <summary>
    ''' Checks the typed loan number against the loans of the employee in TextBox3.Tag. A throwaway
    ''' label receives the description, so nothing on the form shows it. A non-empty number then
    ''' loads its schedule.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Dim Label60 As New Label
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdProcesar, TextBox1, Label60, "CODPRESTAMO", "PRESTAMOEMPLEADO", "FECHAPRESTAMO", _
                                                                "CODEMPLEADO = " & CStr(Val(TextBox3.Tag)) & " AND NUMPRESTAMO", EmpCodigo, 0), Nothing)
        If TextBox1.Text <> "" Then
            CargarDetalle()
            TextBox2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' An empty installment number is not checked here; cmdProcesar_Click rejects it later. A "0"
    ''' from the query is taken to mean that no installment with this number and a positive
    ''' SALDOCUOTA exists in the loan of TextBox1.Tag for this employee and company, so the user is
    ''' told and sent back.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Dim SaldoCuotas As String
        If TextBox2.Text = "" Then Exit Sub
        SaldoCuotas = funcion.Descripcion_Tabla("'') AS NADA, ISNULL(P.CODPRESTAMO,0", "PRESTAMOEMPLEADO P INNER JOIN PRESTAMOEMPLEADODETALLE PP ON P.CODPRESTAMO = PP.CODPRESTAMO ", _
                                              " P.CODEMPLEADO = " & CStr(Val(TextBox3.Tag)) & " AND PP.SALDOCUOTA > 0 " & _
                                              "AND PP.NUMEROCUOTA = " & CStr(Val(TextBox2.Text)) & " AND P.CODPRESTAMO = " & CStr(Val(TextBox1.Tag)) & " AND P.CODEMPRESA = " & CStr(EmpCodigo) & " --------", "MARCOS", 1)
        If funcion.Descripcion_Tabla("'') AS NADA, ISNULL(P.CODPRESTAMO,0", "PRESTAMOEMPLEADO P INNER JOIN PRESTAMOEMPLEADODETALLE PP ON P.CODPRESTAMO = PP.CODPRESTAMO ", _
                                              " P.CODEMPLEADO = " & CStr(Val(TextBox3.Tag)) & " AND PP.SALDOCUOTA > 0 " & _
                                              "AND PP.NUMEROCUOTA = " & CStr(Val(TextBox2.Text)) & " AND P.CODPRESTAMO = " & CStr(Val(TextBox1.Tag)) & " AND P.CODEMPRESA = " & CStr(EmpCodigo) & " --------", "MARCOS", 1) = "0" Then
            Mensaje("Verifique... el Nro de Cuota no existe o ya ha sido Cancelada..", Nothing)
            TextBox2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The new date must be later than the due date of the installment just before the first loaded
    ''' line: if the lines start at LIN 4, it is compared with installment 3. When that query
    ''' answers "0", the loan date is used instead. A date that is not later is cleared and focus
    ''' returns to Fecha3. The schedule is reloaded first, so dtDetalle matches its source before
    ''' the check.
    ''' </summary>
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        If Fecha3.FechaCadena = "" Then Exit Sub
        CargarDetalle()
        If dtDetalle.Rows.Count = 0 Then Exit Sub
        Dim FechaBaseComparar As String
        FechaBaseComparar = funcion.Descripcion_Tabla("MAX(CONVERT(VARCHAR(10),PP.FECHAVCTO, 103))", "PRESTAMOEMPLEADODETALLE PP, PRESTAMOEMPLEADO C", "PP.CODPRESTAMO = C.CODPRESTAMO AND PP.CODPRESTAMO = " & CStr(Val(TextBox1.Tag)) & " AND PP.NUMEROCUOTA", CStr(dtDetalle.Rows(0)("LIN") - 1), EmpCodigo)
        Dim Mensaje As String = "al vcto de la cuota anterior"
        If FechaBaseComparar = "0" Then
            FechaBaseComparar = funcion.Descripcion_Tabla("CONVERT(VARCHAR(10),FECHAPRESTAMO, 103)", "PRESTAMOEMPLEADO", "CODPRESTAMO", CStr(Val(TextBox1.Tag)), EmpCodigo)
            Mensaje = "a la Fecha de Entrega"
        End If
        If Fecha3.FechaDate <= CDate(FechaBaseComparar) Then
            Principal.Mensaje("La fecha de vencimiento debe ser mayor " & Mensaje, Nothing)
            Fecha3.Clear()
            Fecha3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Checks the employee, loan, installment and date in that order, stopping at the first empty
    ''' one and putting focus there. After confirmation, the whole dtDetalle, every line with its
    ''' VENCIMIENTO text, goes to ActualizarVencimiento with the loan code from TextBox1.Tag.
    ''' Success clears the form; failure keeps the data for another try.
    ''' </summary>
    Private Sub cmdProcesar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProcesar.Click
        If TextBox3.Text = "" Then
            Mensaje("Ingrese un Empleado", Nothing)
            TextBox3.Focus()
            Exit Sub
        End If
        If TextBox1.Text = "" Then
            Mensaje("Ingrese un Nº de Préstamo", Nothing)
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox2.Text = "" Then
            Mensaje("Ingrese el  Nº de Cuota", Nothing)
            TextBox2.Focus()
            Exit Sub
        End If
        If Fecha3.FechaCadena = "" Then
            Mensaje("Ingrese una Fecha de Vencimiento", Nothing)
            Fecha3.Focus()
            Exit Sub
        End If

        If MsgBox("¿Está seguro de realizar este proceso?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Préstamos Personales") = MsgBoxResult.Ok Then
            If SentPrestamo.ActualizarVencimiento(CLng(Val(TextBox1.Tag)), dtDetalle) Then
                Mensaje("Vencimiento de Cuotas actualizadas", Nothing)
                limpiar()
            Else
                Mensaje("Las cuotas no fueron actualizadas", Nothing)
                TextBox3.Focus()
            End If
        Else
            TextBox3.Focus()
        End If
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Me.limpiar()
    End Sub
#End Region

#Region "Grilla"
    ''' <summary>
    ''' Rebuilds dtDetalle from DsConsultarDetalle for the loan in TextBox1.Tag, turning CUOTA and
    ''' SALDOCUOTA into formatted text. Any dates recalculated by MakeDatasetDetalle are replaced,
    ''' since VENCIMIENTO comes back from the source table.
    ''' </summary>
    Private Sub CargarDetalle()
        Dim dtDetalleLiq As New DataTable
        dtDetalleLiq = SentPrestamo.DsConsultarDetalle(CLng(Val(TextBox1.Tag)))
        ' Mono's grid loses its rows when its table is refilled while bound and fails when the
        ' focus leaves it unbound: it is detached while the table is refilled (once emptied, which
        ' also drops its selection of lines that may no longer exist), and takes no focus while it
        ' has no lines.
        dgDetalle.Enabled = dtDetalleLiq.Rows.Count <> 0
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        Try
            Dim x As Integer

            ' Decimals are set before any amount is formatted.
            DecimalMoneda()
            For x = 0 To dtDetalleLiq.Rows.Count - 1
                ' Each amount passes through a hidden money box with TextoSQL, and its formatted
                ' Text is copied into the row. Indexing by x is valid because the table was
                ' emptied above, so the row just added is row x.
                newRow1 = dtDetalle.NewRow
                TxtMoneda8.TextoSQL(CStr(dtDetalleLiq.Rows(x)("CUOTA")))
                TxtMoneda9.TextoSQL(CStr(dtDetalleLiq.Rows(x)("SALDOCUOTA")))
                newRow1("LIN") = dtDetalleLiq.Rows(x)("LIN")
                dtDetalle.Rows.Add(newRow1)
                dtDetalle.Rows(x)("VENCIMIENTO") = dtDetalleLiq.Rows(x)("VENCIMIENTO")
                dtDetalle.Rows(x)("CUOTA") = TxtMoneda8.Text
                dtDetalle.Rows(x)("SALDOCUOTA") = TxtMoneda9.Text
            Next
            MakeStyleDetalle()
            TextBox2.Focus()

            ' When there are lines, the grid is bound and the current cell is put on the last
            ' line; with none, the loan is reported as fully paid. Errors are shown in full in a
            ' message box, and the source table is disposed either way.
            If dtDetalle.Rows.Count <> 0 Then
                Me.dgDetalle.DataSource = Me.dtDetalle
                Dim ult As Integer = dtDetalle.Rows.Count - 1
                Dim dg As New DataGridCell(ult, 0)
                Me.dgDetalle.CurrentCell = dg
            Else
                Me.dgDetalle.TableStyles.Clear()
                Me.dgDetalle.DataSource = Nothing
                Mensaje("Préstamo cancelado en su totalidad...", Nothing)
            End If
        Catch ex As System.Exception
            MsgBox(ex.ToString())
        Finally
            dtDetalleLiq.Dispose()
        End Try
        TextBox2.Focus()
    End Sub
    '*************************************DETALLE********************************************
    Private Sub MakeTableDetalle()
        'Create a new Table
        dtDetalle = New DataTable("dtDetalle")
        ' The table name must match the MappingName "dtDetalle" used in MakeStyleDetalle, or the
        ' grid ignores the style. Only LIN is numeric; dates and amounts are kept as display text,
        ' so MakeDatasetDetalle writes text and reads it back with CDate.
        dtDetalle.Clear()
        'Create four typed columns in the DataTable.
        Dim LIN As New DataColumn("LIN", GetType(Long))
        Dim VENCIMIENTO As New DataColumn("VENCIMIENTO", GetType(String))
        Dim CUOTA As New DataColumn("CUOTA", GetType(String))
        Dim SALDOCUOTA As New DataColumn("SALDOCUOTA", GetType(String))
        'Add the Columns to the table.
        dtDetalle.Columns.Add(LIN)
        dtDetalle.Columns.Add(VENCIMIENTO)
        dtDetalle.Columns.Add(CUOTA)
        dtDetalle.Columns.Add(SALDOCUOTA)
    End Sub
    ''' <summary>
    ''' Shows the lines in the order Nº, amount, balance, due date, with the header in
    ''' BottomRightColor. Sorting is off and the whole grid is read-only, so due dates change only
    ''' through Fecha3.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim tsConceptos As New DataGridTableStyle
        tsConceptos.MappingName = "dtDetalle"
        tsConceptos.AlternatingBackColor = Color.LightGray
        tsConceptos.AllowSorting = False

        Dim TextCol As New DataGridTextBoxColumn
        TextCol.MappingName = "LIN"
        TextCol.HeaderText = "Nº"
        TextCol.Width = 30
        tsConceptos.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "CUOTA"
        TextCol.HeaderText = "Importe Cuota"
        TextCol.Width = 120
        TextCol.ReadOnly = True
        tsConceptos.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "SALDOCUOTA"
        TextCol.HeaderText = "Saldo Cuota"
        TextCol.Width = 120
        TextCol.ReadOnly = True
        tsConceptos.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "VENCIMIENTO"
        TextCol.HeaderText = "Vencimiento"
        TextCol.Width = 100
        TextCol.ReadOnly = True
        tsConceptos.GridColumnStyles.Add(TextCol)

        tsConceptos.SelectionBackColor = Color.DarkSeaGreen
        tsConceptos.HeaderBackColor = BottomRightColor.Color

        Me.dgDetalle.ReadOnly = True
        Me.dgDetalle.TableStyles.Clear()
        Me.dgDetalle.TableStyles.Add(tsConceptos)
    End Sub
    ''' <summary>
    ''' With CheckBox1 ticked, only the line whose LIN equals TextBox2 gets the new date. Otherwise
    ''' that line and every later one get monthly dates starting from Fecha3. When a short month has
    ''' cut the day, the next month goes back to Fecha3's day if that day fits.
    ''' </summary>
    Private Sub MakeDatasetDetalle()
        Dim j, k As Integer
        Dim Orden As Integer = 1
        Dim Vencimiento As Date
        Vencimiento = CDate(Fecha3.Text)
        If CheckBox1.Checked Then
            For j = 0 To dtDetalle.Rows.Count - 1
                If dtDetalle.Rows(j)("LIN") = TextBox2.Text Then
                    dtDetalle.Rows(j)("VENCIMIENTO") = Fecha3.FechaCadena
                    Exit For
                End If
            Next
        Else
            For k = 0 To dtDetalle.Rows.Count - 1

                If dtDetalle.Rows(k)("LIN") = TextBox2.Text Then
                    Orden = k
                    Exit For
                End If
            Next
            ' Example starting from 31/01/2024: the line gets 31/01. AddMonths gives 29/02; day 31
            ' does not fit February, so it stays. 29/02 plus a month is 29/03, where 31 fits and
            ' is larger, giving 31/03. Then 30/04 stays, and 30/05 becomes 31/05.
            For i = Orden To dtDetalle.Rows.Count - 1

                dtDetalle.Rows(i)("VENCIMIENTO") = Vencimiento.ToShortDateString()
                Vencimiento = dtDetalle.Rows(i)("VENCIMIENTO")
                Vencimiento = Vencimiento.AddMonths(1)
                If Fecha3.FechaDate.Day <= DateTime.DaysInMonth(Vencimiento.Year, Vencimiento.Month) And Fecha3.FechaDate.Day > Vencimiento.Day Then
                    ' The date is rebuilt as day/month/year text, so CDate reads it as intended
                    ' only under a day-first culture.
                    Vencimiento = CDate((CDate(CStr(Fecha3.FechaDate.Day) & "/" & Vencimiento.Month.ToString() & "/" & Vencimiento.Year.ToString()).ToString()))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Scrolling the grid sends focus to Fecha3.
    ''' </summary>
    Private Sub dgDetalle_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDetalle.Scroll
        Fecha3.Focus()
    End Sub
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
    End Sub
#End Region

End Class
