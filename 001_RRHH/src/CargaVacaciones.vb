' Form that lets a user pick an employee, works out the employee's vacation entitlement from
' seniority and a daily average of six months of pay, splits the vacation days into one grid line
' per calendar month, and saves or deletes those lines through SentCargaVacaciones. Employees come
' from dtCodigo and are browsed through the form's BindingContext; each move rebinds the header
' fields, derives the entitlement and reloads the stored lines into dtSalarios, the table shown in
' dgCargaVacaciones. Button4 validates the start date and runs CalculosParaVacaciones, which calls
' ParaSaberAntiguerdad, CalculoLineasPormes and procesarCorteMes in turn. These use Fecha3,
' Fecha2, TextBox4, TxtMoneda1/2/4 and TextBox2 as a staging area that each append step copies
' into a new dtSalarios row. Grabar then sends dtSalarios with promedioC and tipoc, so a
' calculation must run before saving; enabling cmdGrabar only after it enforces that order.
Imports System.io
Imports System.Resources
Imports System.Reflection
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data
Imports SentCargaVacaciones.CargaVacaciones

Public Class CargaVacaciones
    ''' <summary>
    ''' Data-access object used throughout the form to list employees, read stored vacation loads,
    ''' compute the six-month pay figures, insert a calculation and delete a load.
    ''' </summary>
    Private SentCargaVacaciones As New SentCargaVacaciones.CargaVacaciones
    ''' <summary>
    ''' Makes VerificarDatos reload the employee list only when set; it is cleared after each load
    ''' and set again by FlatCheckBox2_CheckedChanged to force a refresh.
    ''' </summary>
    Private CargarDatos As Boolean = True
    ''' <summary>
    ''' Employee list the navigation buttons move through; its current row feeds the bindings made
    ''' in AsignarDataBinds.
    ''' </summary>
    Private dtCodigo As DataTable
    ''' <summary>
    ''' Grid table named "dtCargaVacaciones"; that name must match the MappingName in MakeStyleTabla
    ''' or the grid ignores the column style.
    ''' </summary>
    Private dtSalarios As DataTable
    ''' <summary>
    ''' Rows last read by CargarSalarios; EliminarSalarios checks their MARCA column to refuse
    ''' deleting a load already marked as generated.
    ''' </summary>
    Private dt As New Data.DataTable
    Public codigoCarga As Long
    Dim promediodiario As New DataTable
    ''' <summary>
    ''' Daily amount chosen by CalculosParaVacaciones, either the six-month average or the salary
    ''' floor, and multiplied by day counts in procesarCorteMes.
    ''' </summary>
    Public importepromedio As Decimal = 0
    ''' <summary>
    ''' Passed to InsertarVacaciones together with tipoc when saving; set by CalculosParaVacaciones.
    ''' </summary>
    Public promedioC As Decimal = 0
    Dim salariominimodia As Decimal = 0
    Dim promediomensualero As Decimal = 0
    Dim promediojornalero As Decimal = 0
    Dim CODIGOCARGAELIMINAR As String
    Dim codigo As String
    Dim Color1 As String
    Dim Color2 As String
    Dim fechapasar As String
    Dim estadoDetalle As Integer
    Dim linea As Integer
    Dim newRow1 As System.Data.DataRow
    Dim i As Integer
    Private antiguedad As Long
    Private diasvacaciones As Long
    Private montoMes As Decimal = 0
    Private totalvacaciones As Decimal = 0
    Private tipo As Integer
    ''' <summary>
    ''' 1 when the salary floor was used instead of the six-month average, 0 otherwise; saved with
    ''' the calculation.
    ''' </summary>
    Public tipoc As Integer = 0
    Private adicional As Integer
    Private canDecimales As Integer

    Public Sub New()
        MyBase.New()

        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Repaints so OnPaintBackground draws the new gradient, and keeps the colour names that
    ''' _Closing later writes back to the settings file.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the form with a diagonal gradient between the two picker colours instead of a flat
    ''' background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim backBrush As System.Drawing.Brush
        ' An empty client area, as when the form is minimised, makes the brush constructor throw;
        ' the empty Catch skips painting then, and Finally disposes the brush only when one was
        ' made.
        Try
            backBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
             TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(backBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not (backBrush Is Nothing) Then
                backBrush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is sized to the client area, so a resize has to repaint it; the grid style is
    ''' rebuilt as well.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
        MakeStyleTabla()
    End Sub
    ''' <summary>
    ''' Loads the two gradient colours from the "Usuario" section of the settings file; keys that
    ''' are missing leave the pickers at their designer colours.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ass As [Assembly] = [Assembly].GetExecutingAssembly
        ' Colours are stored in ElriVo.xml beside the assembly, under keys made of the form name
        ' plus "Color1" or "Color2".
        Dim fi As New FileInfo(Path.GetDirectoryName(ass.Location) + "\ElriVo.xml")
        Dim objXmlDo As New Xml.XmlDocument
        objXmlDo.Load(fi.FullName)
        ' Only "add" nodes are checked; a key is matched by the form's Name plus the suffix, so
        ' forms sharing the file keep separate colours.
        For Each XN As Xml.XmlNode In objXmlDo.Item("configuration").Item("Usuario")
            If XN.Name = "add" Then
                If XN.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(XN.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If XN.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(XN.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Writes the current colour names back to the same file on close; only keys already present
    ''' are updated, and no new "add" node is created.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ass As [Assembly] = [Assembly].GetExecutingAssembly
        Dim fi As New FileInfo(Path.GetDirectoryName(ass.Location) + "\ElriVo.xml")

        Dim objXmlDo As New Xml.XmlDocument
        objXmlDo.Load(fi.FullName)
        For Each XN As Xml.XmlNode In objXmlDo.Item("configuration").Item("Usuario")
            If XN.Name = "add" Then
                If XN.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    XN.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If XN.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    XN.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If

        Next
        ' Saving overwrites the whole file, so any other section read from it is rewritten as
        ' loaded.
        objXmlDo.Save(fi.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form on Escape; attached to the form's KeyPress in Texto rather than through
    ''' Handles.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Loads the employees of company EmpCodigo once and binds the first record; the Rows.Clear
    ''' call requires dtCodigo to exist already, which Texto ensures.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = Me.SentCargaVacaciones.DsRecorrerCodigo(EmpCodigo)
            Me.AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Returns the entry fields to an empty state and empties the grid; it reads dtSalarios, so
    ''' MakeTableSalarios must have run first.
    ''' </summary>
    Private Sub Limpiar()
        Me.TextBox1.Tag = 0
        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""
        Me.TxtMoneda1.Text = 0
        Me.TxtMoneda2.Text = 0
        Me.TxtMoneda4.Text = 0
        Me.TextBox4.Text = ""
        Me.Label2.Text = ""
        Me.Fecha3.ResetText()
        Me.Fecha2.ResetText()
        Me.RadioButton2.Checked = True
        dtSalarios.Rows.Clear()
        dgCargaVacaciones.DataSource = Nothing
        dgCargaVacaciones.TableStyles.Clear()
        MakeStyleTabla()
        Fecha3.Focus()
    End Sub
    ''' <summary>
    ''' Creates the two tables and the grid style, sets captions and tooltips, and hooks Escape
    ''' handling; _Load calls it before Limpiar and VerificarDatos because both use the tables it
    ''' creates.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New Data.DataTable("CODIGOCARGA")
        MakeTableSalarios()
        MakeStyleTabla()
        Label1.Text = "Empleado"
        Label3.Text = "Vigencia Desde"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        Tool1.SetToolTip(Me.cmdReporte, "Haga clik derecho para seleccionar el tipo de informe")

        ' Added by hand here, so calling Texto twice would close the form twice per Escape key.
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: tables and captions first, then clearing, colours, loading and binding the
    ''' first employee; Grabar stays disabled until Button4 has produced a calculation.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Me.Texto()
        Limpiar()
        Configuraciones()
        VerificarDatos()
        MakeStyleTabla()
        RadioButton1.Checked = True
        Fecha3.Focus()
        cmdGrabar.Enabled = False

    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
    ''' <summary>
    ''' Opens the summary report for the employee code held in TextBox1.Tag; Val gives 0 when no
    ''' employee is loaded.
    ''' </summary>
    Private Sub InfResumenVacaciones()
        Ver = New VerInformes
        reporte = New Reportes.infResumenVacaciones

        reporte.SetDataSource(informe.infResumenDeVacaciones(Val(TextBox1.Tag)))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InfResumenVacaciones()
    End Sub
    ''' <summary>
    ''' Each navigation step ensures the list is loaded, moves the binding position and rebinds so
    ''' seniority and grid lines follow the new record.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()

        ' The CurrencyManager keeps Position within 0 to Count-1, so moving before the first or
        ' past the last record stays on that record.
        BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        VerificarDatos()
        BindingContext(dtCodigo).Position -= 1

        AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        VerificarDatos()
        BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        VerificarDatos()
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub
    ''' <summary>
    ''' Opens the shared search dialog over EMPLEADO; the chosen key comes back in
    ''' Campo_clave_tablas and stays 0 when the user picks nothing.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
        ' Nothing changes when the search is cancelled, so the current employee remains on screen.
        If Campo_clave_tablas <> 0 Then
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar()
            Fecha3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Removes every binding this form adds, so rebinding never adds a second binding to the same
    ''' property.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox4.DataBindings.Clear()
        Me.TextBox5.DataBindings.Clear()
        Me.Label2.DataBindings.Clear()
        Me.Fecha4.DataBindings.Clear()
        Me.Fecha5.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Binds the header to the current employee row, derives the vacation-day tier from company
    ''' entry date to today, shows the seniority text and loads the employee's stored lines.
    ''' </summary>
    Private Sub AsignarDataBinds()
        Dim totaldias As Long = 0
        Dim antiguedad As String = ""
        Dim antiguedadano As String = "0"
        LimpiarDatabinds()
        Me.TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODEMPLEADO"))
        Me.TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMEMPLEADO"))
        Me.Label2.DataBindings.Add(New Binding("Text", dtCodigo, "EMPLEADO"))
        Me.Fecha4.DataBindings.Add(New Binding("Text", dtCodigo, "INGRESOIPS"))
        Me.Fecha5.DataBindings.Add(New Binding("Text", dtCodigo, "INGRESOEMPRESA"))
        ' Fecha5 has just received INGRESOEMPRESA through its binding, so FechaCadena here is the
        ' current employee's company entry date.
        Dim f As Date = Fecha5.FechaCadena
        totaldias = DateDiff(DateInterval.Day, f, Date.Today)
        ' Tiers by days of service: under 365 gives 0 days, 365 to 1825 gives 12, 1826 to 3650
        ' gives 18, 3651 and over gives 30; for example 2000 days falls in the second range and
        ' shows 18.
        If totaldias >= 365 Then
            If totaldias >= (365) And totaldias <= 1825 Then
                antiguedadano = 12
                TextBox5.Text = antiguedadano
            End If
            If totaldias >= (1826) And totaldias <= 3650 Then
                antiguedadano = 18
                TextBox5.Text = antiguedadano
            End If
            If totaldias >= 3651 Then
                antiguedadano = 30
                TextBox5.Text = antiguedadano
            End If
        Else
            antiguedadano = 0
            TextBox5.Text = antiguedadano
        End If
        ' SQL builds "years:months:days" from days since FECHAINGRESO; for 800 days, 800/365 is
        ' 2.19 giving 2 años, 0.19*12 is 2.30 giving 2 meses, and 0.30 times 365/12 (integer
        ' division, so 30) gives 9 días.
        antiguedad = funcion.ExecuteScalar("select (CAST(floor(cast(datediff(day, FECHAINGRESO, getdate()) as float)/365) AS VARCHAR) +' años:'+ CAST(floor((cast(datediff(day, FECHAINGRESO, getdate()) as float)/365-(floor(cast(datediff(day, FECHAINGRESO, getdate()) as float)/365)))*12) AS VARCHAR) +' meses:'+ " + ControlChars.CrLf + " CAST(floor((((cast(datediff(day, FECHAINGRESO, getdate()) as float)/365-(floor(cast(datediff(day, FECHAINGRESO, getdate()) as float)/365)))*12)-floor((cast(datediff(day, FECHAINGRESO, getdate()) as float)/365-(floor(cast(datediff(day, FECHAINGRESO, getdate()) as float)/365)))*12))*(365/12)) AS VARCHAR) +' días'  " + ControlChars.CrLf + " )as ANTIGUEDAD from EMPLEADO x WHERE x.CODEMPLEADO= " & Val(TextBox1.Tag) & " ")

        TextBox3.Text = antiguedad
        MakeStyleTabla()
        CargarSalarios()
        ' Bindings are dropped once values are shown, so the fields act as plain text until the
        ' next navigation binds them again.
        LimpiarDatabinds()
        MakeStyleTabla()
    End Sub
    ''' <summary>
    ''' Fills the same header fields as AsignarDataBinds, but by looking up the searched employee
    ''' code directly, since that employee need not be the current row of dtCodigo.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        Dim totaldias As Long = 0
        Dim antiguedad As String = ""
        Dim antiguedadano As String = "0"
        Dim fechaasig As Date
        LimpiarDatabinds()

        ' The code columns are passed as SQL fragments; style 103 converts the dates to dd/mm/yyyy
        ' text.
        Me.TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Me.Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Me.Fecha4.Text = funcion.Descripcion_Tabla("convert(varchar(10),FECHAINGRESOIPS,103)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Me.Fecha5.Text = funcion.Descripcion_Tabla("convert(varchar(10),FECHAINGRESO,103)", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        Dim f As Date = Fecha5.FechaCadena
        Dim fechaactual As Date = Date.Today
        ' Relies on CStr giving the date as dd/mm/yyyy, so the first six characters are day, month
        ' and slashes; appending the current year gives this year's anniversary of the entry date.
        Dim mes As String = CStr(f).Substring(0, 6)
        fechaasig = mes & Year(Now)

        ' When this year's anniversary is still ahead, service is counted up to today; otherwise
        ' it is counted up to the anniversary itself.
        If fechaasig > fechaactual Then
            totaldias = DateDiff(DateInterval.Day, f, Date.Today)
        Else
            If totaldias <= 365 Then
                totaldias = DateDiff(DateInterval.Day, f, fechaasig)
            Else
                totaldias = DateDiff(DateInterval.Day, f, fechaasig)
                totaldias = totaldias - 1
            End If
        End If
        ' Same day ranges and tiers as in AsignarDataBinds, here applied to the count measured
        ' against the anniversary.
        If totaldias >= 365 Then
            If totaldias >= (365) And totaldias <= 1825 Then
                antiguedadano = 12
                TextBox5.Text = antiguedadano
            End If
            If totaldias >= 1826 And totaldias <= 3650 Then
                antiguedadano = 18
                TextBox5.Text = antiguedadano
            End If
            If totaldias >= (3651) Then
                antiguedadano = 30
                TextBox5.Text = 30
            End If

        Else
            antiguedadano = 0
            TextBox5.Text = antiguedadano
        End If

        ' Same seniority text as in AsignarDataBinds, always measured from FECHAINGRESO to the
        ' server's current date.
        antiguedad = funcion.ExecuteScalar("select " + ControlChars.CrLf + "(CAST(floor(cast(datediff(day, FECHAINGRESO, getdate()) as float)/365) AS VARCHAR) +' años:'+ CAST(floor((cast(datediff(day, FECHAINGRESO, getdate()) as float)/365-(floor(cast(datediff(day, FECHAINGRESO, getdate()) as float)/365)))*12) AS VARCHAR) +' meses:'+ " + ControlChars.CrLf + " CAST(floor((((cast(datediff(day, FECHAINGRESO, getdate()) as float)/365-(floor(cast(datediff(day, FECHAINGRESO, getdate()) as float)/365)))*12)-floor((cast(datediff(day, FECHAINGRESO, getdate()) as float)/365-(floor(cast(datediff(day, FECHAINGRESO, getdate()) as float)/365)))*12))*(365/12)) AS VARCHAR) +' días'  " + ControlChars.CrLf + " )as ANTIGUEDAD from EMPLEADO x WHERE x.CODEMPLEADO= " & Val(TextBox1.Tag) & " ")

        TextBox3.Text = antiguedad
        CargarSalarios()
        LimpiarDatabinds()

    End Sub

#Region " botones "

    ''' <summary>
    ''' Keeps only characters found in StringCadena; an asterisk jumps to Fecha1 and is swallowed,
    ''' and a key set to 0 is marked handled so it never reaches the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        ' InStr returns 0 when the typed character is not in the allowed set.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 42 Then
            Fecha1.Focus()
            KeyAscii = 0
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to Fecha2; an asterisk shows the control's own message text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            mensaje(Fecha1.Mensaje)
        End If

    End Sub
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 13 Then

        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub FlatCheckBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 13 Then
            AgregarSalarios()
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        ElseIf KeyAscii = 13 Then

        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Arrow keys move focus along the entry fields; Up here is swallowed because there is no
    ''' earlier field.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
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
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub
    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

#End Region

#Region " Metodos Privados "
    ''' <summary>
    ''' Shows whatever message the date control left after validating its text.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        mensaje(Fecha2.Mensaje)
    End Sub
#End Region
    ''' <summary>
    ''' Opens a report viewer on the report without setting a data source.
    ''' </summary>
    Private Sub infCargaVacaciones()
        Ver = New VerInformes
        reporte = New Reportes.infHistoricoSucursal
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    ''' <summary>
    ''' Checks the vacation start date before a calculation: it must be present, the entitlement
    ''' must not be 0, and the date must not be a Sunday or a holiday.
    ''' </summary>
    Public Function Validaciones() As Boolean
        Dim fechar As String
        Dim fechaf As String
        If Fecha3.FechaCadena = "" Then
            mensaje("Ingrese una fecha")
            Fecha3.Focus()
            Return False
        End If
        ' TextBox5 holds the tier set by the bindings; 0 means under one year of service, so no
        ' vacation can be computed.
        If TextBox5.Text = 0 Or TextBox5.Text = "" Then
            mensaje("Días de Vacaciones no puede ser 0 ... Verifique fecha Ingreso a I.P.S en el Maestro de Empleado")
            TextBox5.Focus()
            Return False
        End If
        fechar = 0
        If Fecha3.Text.Length <> 0 Then
            ' The holiday lookup returns the sentinel "01/01/1900" when the date is not in the
            ' feriados table, so any other value means a holiday.
            fechaf = funcion.ExecuteScalar("SELECT isnull ((select ISNULL(convert(varchar(10),fecha,103),'01/01/1900') from feriados where fecha='" & Replace(Fecha3.FechaCadena, "'", "''") & "'), '01/01/1900') ")
            fechar = funcion.ExecuteScalar("select (DATEPART(dw,'" & Replace(Fecha3.FechaCadena, "'", "''") & "')) ")
            ' DATEPART(dw) depends on the server's first-day setting; the code treats 7 as Sunday,
            ' as its message states.
            If fechar = "7" Then
                mensaje("La fecha Ingresada " & Fecha3.Text.Trim & " corresponde al día Domingo ")
                Fecha3.Focus()
                Return False
            End If
            If fechaf <> "01/01/1900" Then
                mensaje("La fecha Ingresada " & Fecha3.Text.Trim & " corresponde a un día Feriado ")
                Fecha3.Focus()
                Return False
            End If
        Else
            mensaje("Ingrese Fecha para la Generación de Cálculo de Vacaciones")
            Fecha3.Focus()
            Return False
        End If

        Return True

    End Function

#Region "Datos De Grilla"
    ''' <summary>
    ''' Reloads the employee's stored vacation lines into dtSalarios by copying each source row
    ''' through the entry controls and MakeDatasetSalarios, then selects the last line.
    ''' </summary>
    Private Sub CargarSalarios()
        ' Stored lines for the employee code in TextBox1.Tag; with no employee, Val gives 0.
        dt = SentCargaVacaciones.DsRecorrerCargaVacaciones(Val(TextBox1.Tag))
        AgregarNuevosSalarios()
        MakeStyleTabla()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is detached while the
        ' table is refilled (once emptied, which also drops its selection of lines that may no
        ' longer exist), and takes no focus while it has no lines.
        dgCargaVacaciones.Enabled = dt.Rows.Count <> 0
        dtSalarios.Rows.Clear()
        dgCargaVacaciones.DataSource = Nothing
        Try

            ' Each stored row is written into the entry controls first, so MakeDatasetSalarios,
            ' which reads only those controls, appends it to dtSalarios.
            For i As Integer = 0 To dt.Rows.Count - 1
                Fecha3.Tag = dt.Rows(i)("CODIGOCARGA")
                Fecha3.Text = dt.Rows(i)("FECHAVIGENCIADESDE")
                Fecha2.Text = dt.Rows(i)("FECHAVIGENCIAHASTA")
                TextBox4.Text = dt.Rows(i)("TOTALDIA")
                TxtMoneda1.Text = dt.Rows(i)("MONTOPROMEDIOSEIS")
                TxtMoneda2.Text = dt.Rows(i)("MONTOPORMES")
                TxtMoneda4.Text = dt.Rows(i)("MONTOTOTALVACACION")
                TextBox2.Text = dt.Rows(i)("MARCA")
                ' TextoSQL is passed the amount after CDec; MONTOPROMEDIOSEIS is shown under the
                ' grid column MONTOPROMEDIOULTIMO6.
                TxtMoneda1.TextoSQL(CDec(TxtMoneda1.Text))
                TxtMoneda2.TextoSQL(CDec(TxtMoneda2.Text))
                TxtMoneda4.TextoSQL(CDec(TxtMoneda4.Text))
                MakeStyleTabla()
                MakeDatasetSalarios()
                AgregarNuevosSalarios()
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dt.Dispose()
            Dim cell As DataGridCell
            Dim fila As Integer
            MakeStyleTabla()
            ' The grid is bound again only when there are lines; the current cell on the last row
            ' makes the newest load the selected one.
            If dtSalarios.Rows.Count <> 0 Then
                dgCargaVacaciones.DataSource = dtSalarios
                fila = dtSalarios.Rows.Count - 1
                cell = New DataGridCell(fila, 0)
                dgCargaVacaciones.CurrentCell = cell
            Else
                dgCargaVacaciones.TableStyles.Clear()
                dgCargaVacaciones.DataSource = Nothing
            End If
            MakeStyleTabla()
            AgregarNuevosSalarios()
        End Try

    End Sub
    ''' <summary>
    ''' Builds the grid table; columns are added in an order different from the style, but the grid
    ''' shows them in the order MakeStyleTabla lists them, matched by name.
    ''' </summary>
    Private Sub MakeTableSalarios()
        dtSalarios = New Data.DataTable("dtCargaVacaciones")
        dtSalarios.Clear()
        Dim column As New Data.DataColumn("LIN", GetType(Long))
        Dim column1 As New Data.DataColumn("CODIGOCARGA", GetType(Long))

        Dim column2 As New Data.DataColumn("FECHAVIGENCIADESDE", GetType(String))
        Dim column3 As New Data.DataColumn("FECHAVIGENCIAHASTA", GetType(String))
        Dim column4 As New Data.DataColumn("TOTALDIA", GetType(Long))
        Dim column41 As New Data.DataColumn("MONTOPROMEDIOULTIMO6", GetType(String))
        Dim column42 As New Data.DataColumn("MONTOPORMES", GetType(String))
        Dim column43 As New Data.DataColumn("MONTOTOTALVACACION", GetType(String))

        Dim column5 As New Data.DataColumn("GENERACION", GetType(String))

        ' LIN is the 1-based line number that MakeDatasetSalarios and
        ' AagregarEnGrillaMontosResultante use to find the row just added.
        dtSalarios.Columns.Add(column)
        dtSalarios.Columns.Add(column1)
        dtSalarios.Columns.Add(column2)
        dtSalarios.Columns.Add(column3)
        dtSalarios.Columns.Add(column41)
        dtSalarios.Columns.Add(column42)
        dtSalarios.Columns.Add(column43)
        dtSalarios.Columns.Add(column4)
        dtSalarios.Columns.Add(column5)

        MakeStyleTabla()
    End Sub
    ''' <summary>
    ''' Appends one grid row from the entry controls: the load code from Fecha3.Tag, both dates,
    ''' days, the three amounts and the state text.
    ''' </summary>
    Private Sub MakeDatasetSalarios()
        Linea = 0
        estadoDetalle = 0
        ' With 3 rows already present, i becomes 4; the new row is added last, so Rows(i - 1),
        ' index 3, is that same row.
        i = dtSalarios.Rows.Count + 1
        newRow1 = dtSalarios.NewRow


        newRow1("LIN") = i

        dtSalarios.Rows.Add(newRow1)

        dtSalarios.Rows(i - 1).Item("CODIGOCARGA") = Fecha3.Tag
        dtSalarios.Rows(i - 1).Item("FECHAVIGENCIADESDE") = Fecha3.FechaCadena
        dtSalarios.Rows(i - 1).Item("FECHAVIGENCIAHASTA") = Fecha2.FechaCadena
        dtSalarios.Rows(i - 1).Item("TOTALDIA") = TextBox4.Text
        dtSalarios.Rows(i - 1).Item("MONTOPROMEDIOULTIMO6") = TxtMoneda1.Text
        dtSalarios.Rows(i - 1).Item("MONTOPORMES") = TxtMoneda2.Text
        dtSalarios.Rows(i - 1).Item("GENERACION") = TextBox2.Text
        dtSalarios.Rows(i - 1).Item("MONTOTOTALVACACION") = TxtMoneda4.Text

        MakeStyleTabla()
    End Sub
    ''' <summary>
    ''' Builds a fresh read-only style each call with no sorting, one text column per grid field in
    ''' the order shown, replacing whatever style the grid had.
    ''' </summary>
    Private Sub MakeStyleTabla()
        Dim tabla As New DataGridTableStyle
        Dim col As DataGridTextBoxColumn

        ' Must equal the name given to dtSalarios in MakeTableSalarios for these columns to be
        ' applied.
        tabla.MappingName = "dtCargaVacaciones"
        tabla.AlternatingBackColor = Color.LightBlue
        tabla.AllowSorting = False
        tabla.ReadOnly = True
        col = New DataGridTextBoxColumn
        col.MappingName = "CODIGOCARGA"
        col.HeaderText = "N° de Carga"
        col.Width = 90
        tabla.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "FECHAVIGENCIADESDE"
        col.HeaderText = "Vacación Inicio"
        col.Width = 90
        tabla.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "FECHAVIGENCIAHASTA"
        col.HeaderText = "Vacación Fin"
        col.Width = 90
        tabla.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "MONTOPROMEDIOULTIMO6"
        col.HeaderText = "Monto Promedio(6 mes Anteriores)"
        col.Width = 200
        tabla.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "MONTOPORMES"
        col.HeaderText = "Monto por Mes"
        col.Width = 150
        tabla.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "MONTOTOTALVACACION"
        col.HeaderText = "Remuneración Vacaciones"
        col.Width = 150
        tabla.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "TOTALDIA"
        col.HeaderText = " Día Vacaciones"
        col.Width = 100
        tabla.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "GENERACION"
        col.HeaderText = "Estado"
        col.Width = 300
        tabla.GridColumnStyles.Add(col)

        tabla.SelectionBackColor = Color.Aquamarine

        dgCargaVacaciones.ReadOnly = True

        ' The focus leaves the grid before its style is replaced (and so before it is refilled):
        ' Mono's grid takes it when its line is set, and the edit box it then shows over that line
        ' would stay there with the old style (a click on the line then picks nothing).
        Fecha3.Focus()
        dgCargaVacaciones.TableStyles.Clear()
        dgCargaVacaciones.TableStyles.Add(tabla)


    End Sub
    ''' <summary>
    ''' Requires an employee and a start date, and refuses an end date earlier than Fecha1; it then
    ''' clears the entry dates and reloads the stored lines.
    ''' </summary>
    Private Sub AgregarSalarios()
        Dim fechaIngreso As String
        If TextBox1.Text.Trim = "" Then
            mensaje("Ingrese un Empleado")
            TextBox1.Focus()
            Exit Sub
        End If
        If Fecha3.FechaCadena = "" Then
            mensaje("Ingrese una Fecha de Vigencia")
            Fecha3.Focus()
            Exit Sub
        End If
        ' The comparison uses Fecha1 while the guard checks Fecha3 and Fecha2, so it applies
        ' whatever Fecha1 holds.
        If Fecha3.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Exit Sub
            End If
        End If

        fechaIngreso = funcion.Validar_Tabla("CODCATEGORIA", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        fechaIngreso = funcion.Descripcion_Tabla("NUMCATEGORIA", "CATEGORIA", "CODCATEGORIA", fechaIngreso, EmpCodigo)
        fechaIngreso = fechaIngreso.Substring(0, 1)


        AgregarNuevosSalarios()
        CargarSalarios()
    End Sub
    ''' <summary>
    ''' Tag 0 marks the entry fields as not holding any stored load, and the two dates are emptied
    ''' for the next entry.
    ''' </summary>
    Private Sub AgregarNuevosSalarios()
        Fecha3.Tag = 0
        Fecha3.ResetText()
        Fecha2.ResetText()
    End Sub
    ''' <summary>
    ''' Copies the load code and dates of grid row linea back into the entry fields; linea must be a
    ''' valid row index set by the mouse handler.
    ''' </summary>
    Private Sub CargarLineaSalarios()
        Fecha3.Tag = dtSalarios.Rows(linea).Item("CODIGOCARGA")
        Fecha3.Text = dtSalarios.Rows(linea).Item("FECHAVIGENCIADESDE")
        Fecha2.Text = dtSalarios.Rows(linea).Item("FECHAVIGENCIAHASTA")
    End Sub
    ''' <summary>
    ''' Finds the grid row under the mouse, selects it and loads its values into the entry fields.
    ''' </summary>
    Private Sub dgSalarios_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgCargaVacaciones.MouseUp
        Dim lineaold As Integer
        Try
            Dim myDataGrid As DataGrid = CType(sender, DataGrid)
            Dim hti As DataGrid.HitTestInfo
            hti = myDataGrid.HitTest(e.X, e.Y)

            lineaold = linea
            linea = hti.Row
            ' HitTest gives -1 for a click outside the rows, such as on a header, and then nothing
            ' is selected or loaded.
            If hti.Row <> -1 Then
                dgCargaVacaciones.Select(hti.Row)
                estadoDetalle = 2
                CargarLineaSalarios()
            End If

        Catch ex As Exception
            ' On any error the previous line index is restored so a later CargarLineaSalarios does
            ' not use a bad row.
            linea = lineaold

            MsgBox(ex.ToString)
        Finally

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Clears the form and forces VerificarDatos to reload the employee list.
    ''' </summary>
    Private Sub FlatCheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Limpiar()
        CargarDatos = True
        VerificarDatos()
    End Sub

    ''' <summary>
    ''' Entering this control runs the same add-and-reload step as pressing Enter in FlatCheckBox1.
    ''' </summary>
    Private Sub Volcar2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        AgregarSalarios()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub FlatCheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Fecha2.Focus()

    End Sub
    ''' <summary>
    ''' Running counters for CalculoLineasPormes: diasResultante counts business days of the whole
    ''' vacation, diaresultante2 those of the month line being built.
    ''' </summary>
    Dim diasResultante As Long = 0
    Dim diaresultante2 As Long = 0
    ''' <summary>
    ''' Computes the daily amount for the vacation starting at Fecha3, from six monthly amounts and
    ''' the salary in force that month, then sends it to ParaSaberAntiguerdad to build the month
    ''' lines.
    ''' </summary>
    Private Sub CalculosParaVacaciones()
        Dim uno, dos, tres, cuatro, cinco, seis, total_uno_seis As Decimal
        Dim tiposalario As String
        Dim fechaingreso As Date
        uno = 0
        dos = 0
        tres = 0
        cuatro = 0
        cinco = 0
        seis = 0
        total_uno_seis = 0
        Dim salariominimo As Decimal = 0
        Dim rb As Integer = 0
        Dim desdealta As Long = 0
        Dim ingreso As Decimal = 0
        ' RadioButton1 sets desdealta to 1 and any other choice sets it to 0; the flag is passed
        ' to CalculoPromedioVacaciones unchanged.
        If RadioButton1.Checked = True Then
            desdealta = 1
        Else
            desdealta = 0

        End If
        ' Returns the six monthly amounts UNO to SEIS with the salary type and entry date for the
        ' employee number in TextBox1.
        promediodiario = SentCargaVacaciones.CalculoPromedioVacaciones(EmpCodigo, Fecha3.FechaCadena, TextBox1.Text, VACACIONES, SUELDO, desdealta)

        ' Each row overwrites the variables, so with several rows only the last one counts; with
        ' none, the six amounts stay 0.
        For rb = 0 To promediodiario.Rows.Count - 1
            uno = promediodiario.Rows(rb)("UNO")
            dos = promediodiario.Rows(rb)("DOS")
            tres = promediodiario.Rows(rb)("TRES")
            cuatro = promediodiario.Rows(rb)("CUATRO")
            cinco = promediodiario.Rows(rb)("CINCO")
            seis = promediodiario.Rows(rb)("SEIS")
            tiposalario = promediodiario.Rows(rb)("NUMTIPOSALARIO")
            fechaingreso = promediodiario.Rows(rb)("FECHAINGRESO")

        Next

        ' For example, six months of 300000 each make 1800000.
        total_uno_seis = uno + dos + tres + cuatro + cinco + seis

        ' These two queries give the first and last day of Fecha3's month as dd/mm/yyyy; for a
        ' date in the middle of a 31-day month they are day 1 and day 31 of that month.
        Dim fechadesde As String = funcion.ExecuteScalar("select convert(varchar(10),DATEADD(MONTH, DATEDIFF(MONTH, 0,'" & Replace(Fecha3.FechaCadena, "'", "''") & "' ), 0),103)")
        Dim fechahasta As String = funcion.ExecuteScalar("SELECT CONVERT(VARCHAR(10),DATEADD(dd,-(DAY(DATEADD(mm,1,'" & Replace(Fecha3.FechaCadena, "'", "''") & "'))),DATEADD(mm,1,'" & Replace(Fecha3.FechaCadena, "'", "''") & "')),103) ")


        ' "MEN" employees are compared against a monthly salary turned into a daily one; everyone
        ' else is compared against a stored daily amount.
        If tiposalario = "MEN" And total_uno_seis > 0 Then

            ' Aqui Consulta cual es el sueldo basico
            ingreso = CType(funcion.ExecuteScalar(" SELECT ISNULL(importe,0) FROM SALARIO S WITH(NOLOCK) " & ControlChars.CrLf & _
                                                    " INNER JOIN EMPLEADO E  WITH(NOLOCK) ON S.CODEMPLEADO=E.CODEMPLEADO " & ControlChars.CrLf & _
                                                    " WHERE E.NUMEMPLEADO = '" & Replace(TextBox1.Text, "'", "''") & "'  AND (('" & fechadesde & "' BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,'" & fechahasta & "'))  " & ControlChars.CrLf & _
                                                    " OR (S.FECHAVIGENCIADESDE BETWEEN '" & fechadesde & "' AND ISNULL(S.FECHAVIGENCIAHASTA,'" & fechahasta & "')))  " & ControlChars.CrLf & _
                                                    " AND ((ISNULL(S.FECHAVIGENCIAHASTA,'" & fechadesde & "') <= '" & fechahasta & "')  " & ControlChars.CrLf & _
                                                    " OR ('" & fechahasta & "' BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,'" & fechahasta & "'))) " & ControlChars.CrLf & _
                                                    " AND ((E.FECHASALIDA >= '" & fechahasta & "') OR (E.FECHASALIDA IS NULL)  " & ControlChars.CrLf & _
                                                    " OR (MONTH(E.FECHASALIDA) = MONTH('" & fechahasta & "') AND YEAR(E.FECHASALIDA) = YEAR('" & fechahasta & "'))) "), Decimal)

            ' The salary in force during Fecha3's month, for an employee not out before that
            ' month, divided by 30 gives the daily floor; 270000 gives 9000.
            salariominimodia = CDec(ingreso / 30)
            ' Six months averaged over 180 days: 1800000 / 180 = 10000, which beats the 9000
            ' floor, so importepromedio becomes 10000 and tipoc 0.
            promediomensualero = Math.Round(total_uno_seis / 180)
            promedioC = Math.Round(total_uno_seis / 180)
            ' The higher of the average and the floor is used; tipoc records which one was chosen.
            If promediomensualero < salariominimodia Then
                importepromedio = salariominimodia
                promedioC = salariominimodia
                tipoc = 1
            Else
                importepromedio = promediomensualero
                promedioC = salariominimodia
                tipoc = 0
            End If

        Else
            ' For non-"MEN" employees the floor is the IMPORTEDIARIO of the salary row in force in
            ' the same month, with the same overlap rules as above.
            salariominimodia = CType(funcion.ExecuteScalar(" SELECT ISNULL(IMPORTEDIARIO,0) FROM SALARIO S WITH(NOLOCK) " & ControlChars.CrLf & _
                                     " INNER JOIN EMPLEADO E  WITH(NOLOCK) ON S.CODEMPLEADO=E.CODEMPLEADO " & ControlChars.CrLf & _
                                     " WHERE E.NUMEMPLEADO  = '" & Replace(TextBox1.Text, "'", "''") & "'  AND (('" & fechadesde & "' BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,'" & fechahasta & "'))  " & ControlChars.CrLf & _
                                     " OR (S.FECHAVIGENCIADESDE BETWEEN '" & fechadesde & "' AND ISNULL(S.FECHAVIGENCIAHASTA,'" & fechahasta & "')))  " & ControlChars.CrLf & _
                                     " AND ((ISNULL(S.FECHAVIGENCIAHASTA,'" & fechadesde & "') <= '" & fechahasta & "')  " & ControlChars.CrLf & _
                                     " OR ('" & fechahasta & "' BETWEEN S.FECHAVIGENCIADESDE AND ISNULL(S.FECHAVIGENCIAHASTA,'" & fechahasta & "'))) " & ControlChars.CrLf & _
                                     " AND ((E.FECHASALIDA >= '" & fechahasta & "') OR (E.FECHASALIDA IS NULL)  " & ControlChars.CrLf & _
                                     " OR (MONTH(E.FECHASALIDA) = MONTH('" & fechahasta & "') AND YEAR(E.FECHASALIDA) = YEAR('" & fechahasta & "'))) "), Decimal)

            salariominimo = salariominimodia
            ' The six months are averaged over 156 days here: 1560000 / 156 = 10000; Math.Round
            ' rounds halves to the even number.
            promediojornalero = Math.Round(total_uno_seis / 156)
            ' The floor wins only when the average is strictly below it; on a tie the average is
            ' kept and tipoc is 0.
            If promediojornalero < salariominimo Then
                importepromedio = salariominimodia
                promedioC = promediojornalero
                tipoc = 1
            Else
                importepromedio = promediojornalero
                promedioC = salariominimo
                tipoc = 0

            End If

        End If
        ' The chosen daily amount is shown in TxtMoneda1, which every generated line copies into
        ' MONTOPROMEDIOULTIMO6.
        TxtMoneda1.Text = importepromedio
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        ' The entry date comes from the last row returned by CalculoPromedioVacaciones.
        ParaSaberAntiguerdad(fechaingreso, importepromedio, Fecha3.FechaCadena)
    End Sub
    Dim mescorte As Integer
    Dim mesactual As Integer


    ''' <summary>
    ''' Walks calendar days from the vacation start, counting only business days, until the
    ''' entitlement is reached, and emits one grid line per calendar month touched plus a final
    ''' line.
    ''' </summary>
    Private Sub CalculoLineasPormes(ByVal diasparacalculo As String, ByVal fechadesde As Date, ByVal importepromedio As Decimal)
        Dim adicional As String
        Dim rb As Integer = 0
        Dim vacacioncalculo As String
        Dim suma As Long = 0
        rb = 0

        vacacioncalculo = 0
        mesactual = DateAndTime.Month(fechadesde)
        mescorte = DateAndTime.Month(fechadesde)
        diasResultante = 1
        diaresultante2 = 1
        inicioMes = fechadesde
        ' diasResultante starts at 1, so the loop ends once the count reaches the entitlement,
        ' with 12 days giving 11 more counted business days.
        While Me.diasResultante < CType(diasparacalculo, Double)
            If Me.diasResultante = 1 Then
                fechadesde = fechadesde.AddDays(1)

            End If
            mesactual = DateAndTime.Month(fechadesde)

            ' While the month is unchanged a business day adds to both counters; on the first day
            ' of a new month the line for the previous month is emitted first.
            If mesactual = mescorte Then
                If EsDiaHabil(fechadesde) Then
                    Me.diasResultante += 1
                    diaresultante2 += 1
                End If
            Else
                ' Emits the line for the month just ended and resets diaresultante2 and inicioMes
                ' for the new month.
                procesarCorteMes(adicional, fechadesde, diasparacalculo)

                If EsDiaHabil(fechadesde) Then
                    Me.diasResultante += 1

                    diaresultante2 += 1
                End If
            End If
            fechadesde = fechadesde.AddDays(1)
        End While
        ' The days left when the loop ends form the final line, so a vacation inside one month
        ' yields exactly one line.
        procesarCorteMes(adicional, fechadesde, diasparacalculo)

    End Sub

    ''' <summary>
    ''' A day is a business day when it is not in the feriados table and DATEPART(dw) is not 7; this
    ''' runs two queries for every day checked.
    ''' </summary>
    Private Function EsDiaHabil(ByVal fechadesde As Date) As Boolean
        Dim resultado As Boolean = False
        Dim fechaf As String
        Dim fechar As String

        fechaf = funcion.ExecuteScalar("SELECT isnull ((select ISNULL(convert(varchar(10),fecha,103),'01/01/1900') from feriados where fecha='" & fechadesde & "'), '01/01/1900') ")
        fechar = funcion.ExecuteScalar("select (DATEPART(dw,'" & fechadesde & "')) ")
        ' The lookup returns the sentinel date when there is no holiday, which never equals a real
        ' vacation day.
        If fechadesde <> CDate(fechaf) And fechar <> 7 Then
            resultado = True
        End If

        Return resultado ' cantidad dias habiles
    End Function

    ''' <summary>
    ''' Start date of the month line being built; procesarCorteMes writes it into Fecha3 before the
    ''' row is appended.
    ''' </summary>
    Dim inicioMes As String
    ''' <summary>
    ''' Turns the staging controls into one grid row for the month that just ended, then prepares
    ''' them for the next month.
    ''' </summary>
    Private Sub procesarCorteMes(ByVal marca As Integer, ByVal fechadesde As Date, ByVal diasparacalculo As Integer)
        Fecha2.Text = fechadesde.AddDays(-1)
        TextBox4.Text = diaresultante2
        ' Per-month amount is the daily amount times the business days in that line; with 10000 a
        ' day and 4 days it is 40000, passed through funcion.Ajuste with canDecimales.
        TxtMoneda2.Text = funcion.Ajuste((importepromedio * diaresultante2), canDecimales)
        ' Every line carries the amount for the whole entitlement, so with 12 days at 10000 each
        ' line shows 120000 as MONTOTOTALVACACION.
        TxtMoneda4.Text = funcion.Ajuste((importepromedio * diasparacalculo), canDecimales)
        marca = 0
        If marca = 0 Then
            TextBox2.Tag = 0
            TextBox2.Text = "No Generado en Carga de Movimiento"
        End If
        Fecha3.Text = inicioMes
        AagregarEnGrillaMontosResultante()
        MakeStyleTabla()

        diaresultante2 = 0
        TxtMoneda2.Text = "0"
        Fecha2.Text = ""
        TextBox4.Text = 0
        TxtMoneda2.Text = 0
        mescorte = mesactual
        ' The next month line starts at the first business day on or after the cut date.
        inicioMes = fechadesde
        While Not EsDiaHabil(inicioMes)
            inicioMes = CType(inicioMes, Date).AddDays(1)
        End While
    End Sub
    ''' <summary>
    ''' Works out days of service for the vacation date and, when it is at least 365, runs
    ''' CalculoLineasPormes with 12, 18 or 30 days starting at Fecha3.
    ''' </summary>
    Private Sub ParaSaberAntiguerdad(ByVal fechaingreso As Date, ByVal importepromedio6 As Decimal, ByVal fechageneracion As Date)
        Dim fecha As String
        Dim fechaAniversario As Date
        Dim importe As Decimal
        ' Same dd/mm/ prefix trick as in AsignarDataBindsBuscar: day and month of entry joined
        ' with the current year give this year's anniversary.
        fecha = CStr(fechaingreso).Substring(0, 6)
        fechaAniversario = CType(fecha & Year(Now), Date)

        antiguedad = 0
        ' When the anniversary falls after the vacation date, service runs to that date minus one
        ' day; otherwise it runs to the anniversary.
        If fechaAniversario > fechageneracion Then
            antiguedad = DateDiff(DateInterval.Day, fechaingreso, fechageneracion)
            antiguedad = antiguedad - 1
        Else
            If antiguedad <= 365 Then
                antiguedad = DateDiff(DateInterval.Day, fechaingreso, fechaAniversario)
            Else
                antiguedad = DateDiff(DateInterval.Day, fechaingreso, fechaAniversario)
                antiguedad = antiguedad - 1
            End If
        End If

        importe = 0
        importe = importepromedio6

        ' Under 365 days no tier matches and no line is produced, so the grid keeps only the
        ' stored lines.
        If antiguedad >= (365) Then
            If antiguedad >= (365) And antiguedad <= 1825 Then
                diasvacaciones = 12
                CalculoLineasPormes(diasvacaciones, Fecha3.Text, importe)
            End If
            If antiguedad >= (1826) And antiguedad <= 3650 Then
                diasvacaciones = 18
                CalculoLineasPormes(diasvacaciones, Fecha3.Text, importe)
            End If
            If antiguedad >= (3651) Then
                diasvacaciones = 30
                CalculoLineasPormes(diasvacaciones, Fecha3.Text, importe)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends one calculated month line from the staging controls and rebinds the grid with the
    ''' last line selected.
    ''' </summary>
    Private Sub AagregarEnGrillaMontosResultante()
        Dim codigocargave As Long
        ' The next load number is one more than the highest CODCARGA stored; it is read again for
        ' each line, so lines of one calculation share a number unless the table changes in
        ' between.
        codigocargave = funcion.ExecuteScalar("SELECT ISNULL(MAX(CODCARGA), 0) + 1 FROM CARGAVACACION")
        i = dtSalarios.Rows.Count + 1
        newRow1 = dtSalarios.NewRow
        ' As in MakeDatasetSalarios, LIN is count plus one and Rows(i - 1) is the row just
        ' appended.
        newRow1("LIN") = i

        dtSalarios.Rows.Add(newRow1)
        dtSalarios.Rows(i - 1).Item("CODIGOCARGA") = codigocargave
        dtSalarios.Rows(i - 1).Item("FECHAVIGENCIADESDE") = Fecha3.FechaCadena
        dtSalarios.Rows(i - 1).Item("FECHAVIGENCIAHASTA") = Fecha2.FechaCadena
        dtSalarios.Rows(i - 1).Item("TOTALDIA") = TextBox4.Text
        dtSalarios.Rows(i - 1).Item("MONTOPROMEDIOULTIMO6") = CDec(TxtMoneda1.Text)
        dtSalarios.Rows(i - 1).Item("MONTOPORMES") = CDec(TxtMoneda2.Text)
        dtSalarios.Rows(i - 1).Item("GENERACION") = TextBox2.Text
        dtSalarios.Rows(i - 1).Item("MONTOTOTALVACACION") = CDec(TxtMoneda4.Text)

        ' This test always sees at least the row just added, so the grid is always rebound here.
        If dtSalarios.Rows.Count <> 0 Then
            ' The calculated lines let the grid, left without focus while empty, take it again.
            dgCargaVacaciones.Enabled = True
            dgCargaVacaciones.DataSource = dtSalarios
            Dim fila As Integer = dtSalarios.Rows.Count - 1
            Dim cell As DataGridCell = New DataGridCell(fila, 0)
            dgCargaVacaciones.CurrentCell = cell
        Else
            dgCargaVacaciones.TableStyles.Clear()
            dgCargaVacaciones.DataSource = Nothing
        End If


    End Sub
    ''' <summary>
    ''' Validates the vacation date, refuses a second calculation in the same year, then calculates
    ''' and enables Grabar.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        fechapasar = ""
        fechapasar = Fecha3.Text

        Dim i As Long
        If Me.Validaciones Then
            ' Any grid line, stored or calculated, whose start year equals Fecha3's year blocks
            ' the calculation, which stops the same year from being calculated twice.
            For i = 1 To dtSalarios.Rows.Count
                If Year(dtSalarios.Rows(i - 1).Item("FechaVigenciaDesde")) = Year(Fecha3.Text) Then
                    mensaje("Ya existe calaculo de Vacación para el/la Empleado/a: " & TextBox1.Text & " " & _
                    Label2.Text & "   para el año " & CStr(Year(Fecha3.Text)) & " ")
                    Exit Sub
                End If
            Next

            ' fechapasar already holds Fecha3's text from before the calculation, since
            ' CalculoLineasPormes rewrites Fecha3.
            CalculosParaVacaciones()
            cmdGrabar.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Saves only while the button reads "Grabar"; success reloads the stored lines and disables
    ''' the button until the next calculation.
    ''' </summary>
    Private Sub Grabar()

        If cmdGrabar.Text = "Grabar" Then
            ' Sends the whole of dtSalarios, the date captured by Button4 and the promedioC and
            ' tipoc values of the last calculation.
            If SentCargaVacaciones.InsertarVacaciones(Val(TextBox1.Tag), EmpCodigo, UsuCodigo, fechapasar, dtSalarios, promedioC, tipoc) Then
                mensaje("Registro guardado correctamente")
                Me.CargarSalarios()
                cmdGrabar.Enabled = False
            Else
                mensaje("El registro no se ha guardado")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletes a stored load after confirmation, provided it exists in CARGAVACACION and has not
    ''' been marked as generated in the movement load.
    ''' </summary>
    Private Sub EliminarSalarios(ByVal CODIGOCARGA As Long)
        Dim rta As String
        If CODIGOCARGAELIMINAR <> "" Or CODIGOCARGAELIMINAR <> "0" Then

            If Val(TextBox1.Tag) = 0 Then
                Try
                    dgCargaVacaciones.UnSelect(dgCargaVacaciones.CurrentRowIndex)


                Catch ex As Exception

                Finally
                    TextBox1.Focus()
                End Try
                Exit Sub
            Else
                rta = funcion.ExecuteScalar("SELECT ISNULL((SELECT COUNT(*) FROM CARGAVACACION WHERE CODCARGA= " & CODIGOCARGA & "   ),0)")
            End If
            If rta = "0" Then
                mensaje("No existe datos para Eliminar")
            Else
                ' frmMensaje is shown modally; only a Yes answer continues to the deletion.
                Dim frmMens As New frmMensaje
                frmMens.lblMensaje.Text = "¿Está seguro de eliminar el registro?"
                frmMens.ShowDialog()
                If frmMens.DialogResult = DialogResult.Yes Then
                    Try


                        ' Checks the rows last loaded by CargarSalarios; a load whose MARCA text
                        ' says it was generated in the movement load is not deleted.
                        For i = 0 To dt.Rows.Count - 1
                            If CLng(dt.Rows(i).Item("CODIGOCARGA")) = CODIGOCARGA AndAlso dt.Rows(i).Item("MARCA") = "Generado en Carga de Movimiento" Then
                                mensaje("Registro ya fue Generado en Carga de Movimientos ")
                                frmMens.Dispose()
                                Exit Sub
                            End If
                        Next
                        ' On success the entry fields are cleared and the stored lines reloaded so
                        ' the grid no longer shows the deleted load.
                        If Me.SentCargaVacaciones.Eliminar(Val(Me.TextBox1.Tag), UsuCodigo, EmpCodigo, CODIGOCARGA, dtSalarios) Then
                            AgregarNuevosSalarios()
                            Me.CargarSalarios()
                            mensaje("Registro Eliminado")
                        Else
                            mensaje("Registro no fue Eliminado")
                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Else
                    dgCargaVacaciones.UnSelect(dgCargaVacaciones.CurrentRowIndex)
                End If
                frmMens.Dispose()
            End If

        End If
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Me.Grabar()
    End Sub
    ''' <summary>
    ''' Asks for the load number to delete; only a non-empty numeric entry goes on to
    ''' EliminarSalarios.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CODIGOCARGAELIMINAR = InputBox("Ingrese el N° de Carga de Vacaciones a Eliminar")
        ' AndAlso skips IsNumeric when nothing was typed, and the numeric text is converted to
        ' Long when passed on.
        If CODIGOCARGAELIMINAR.Length > 0 AndAlso IsNumeric(CODIGOCARGAELIMINAR) Then

            Call EliminarSalarios(CODIGOCARGAELIMINAR)
        Else

            mensaje("INGRESE UN CODIGO DE CARGA A ELIMINAR ", WinPopup1)
        End If

    End Sub

End Class
