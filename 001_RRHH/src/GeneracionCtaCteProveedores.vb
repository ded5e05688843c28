' Collects a movement date, a date range, branch, department, division and employee ranges, and a
' currency with two exchange rates, then either asks MireVia.Generacion to generate supplier
' movements (purchase invoices or retentions) or opens one of two Crystal Reports previews. On
' load, Limpiar sets default dates and calls MonedaPredeterminada, which fills TextBox8.Tag,
' canDecimales and the rate boxes that every later action reads. Generation and both reports first
' run Validaciones and then ArmarCondicion, which rebuilds the shared condicion SQL fragment
' passed on to the generator and the reports. The window state and the two gradient colours are
' read from ElriVo.xml next to the executable on load and written back on closing.
Imports MireVia.Generacion
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.Management
Imports Funcion.Funcion
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class GeneracionCtaCteProveedores
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Generator that runs the movements; its SUELDO is copied from Principal in Texto, before any
    ''' generation call can happen.
    ''' </summary>
    Private sentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' SQL filter fragment in which every clause starts with "AND" and uses the aliases SS, D, DI
    ''' and E. Limpiar empties it and ArmarCondicion rebuilds it before each generation or report,
    ''' so it never carries filters over from an earlier run.
    ''' </summary>
    Private condicion As String
    Private Color1, Color2 As String
    ''' <summary>
    ''' Either 0 or CANDECIMALESIMPORTE, as set by DecimalMoneda for the current currency; it is
    ''' passed to the generator and to the form-of-payment report.
    ''' </summary>
    Private canDecimales As Integer
    Private porcentaje As Decimal

    ''' <summary>
    ''' Refresh repaints the form, so OnPaintBackground redraws the gradient with the colour just
    ''' picked.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Color names of the last change are kept.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints a diagonal gradient from the top-left colour to the bottom-right colour over the
    ''' whole client area instead of the default background. Exceptions are swallowed, so a
    ''' zero-size client area, as when the form is minimized, leaves the background unpainted
    ''' instead of failing. The Nothing check in Finally covers the case where the brush constructor
    ''' threw before pincel was assigned.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim pincel As Brush
        Try
            pincel = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(pincel, ClientRectangle)
        Catch
        Finally
            If Not (pincel Is Nothing) Then
                pincel.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so it must be repainted whenever the form's size
    ''' changes.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder holding the running assembly and applies this form's saved
    ''' settings. Only "add" nodes under configuration/Usuario are read. For a form named X, key X
    ''' holds the window state ("1" means maximized, any other value means normal), and keys XColor1
    ''' and XColor2 hold colour names for ColorDesdeNombre. Assigning those colours raises
    ''' ColorChanged, which repaints the form.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Assembly
        Dim PathAplicacion As String
        Dim sPath As String

        'Obtiene el Directorio de la Aplicacion
        ensamblado = [Assembly].GetExecutingAssembly
        PathAplicacion = ensamblado.Location

        sPath = System.IO.Path.GetDirectoryName(PathAplicacion)

        'Obtiene la Configuracion del Formularios
        Dim file As FileInfo = New FileInfo(sPath + "\" + "ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(file.FullName)

        ' Every matching node is applied in document order, so if a key appears twice, the last
        ' one wins.
        For Each node As XmlNode In doc("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then TopLeftColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then BottomRightColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirror of Configuraciones: it loads the same file, overwrites the values of the existing X,
    ''' XColor1 and XColor2 entries with the current window state and colour names, and saves. Keys
    ''' missing from the file are not created, so settings persist only for forms that already have
    ''' entries.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As Assembly
        Dim PathAplicacion, sPath As String

        'Obtiene el Directorio de la Aplicacion
        ensamblado = [Assembly].GetExecutingAssembly
        PathAplicacion = ensamblado.Location

        sPath = System.IO.Path.GetDirectoryName(PathAplicacion)

        'Obtiene la Configuracion del Formularios
        Dim file As FileInfo = New FileInfo(sPath + "\" + "ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(file.FullName)

        For Each node As XmlNode In doc("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimized window is stored as "0", so on the next load it opens in the
                    ' normal state.
                    If Me.WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then node.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then node.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
            End If
        Next
        ' The whole document is written back, replacing the file on disk.
        doc.Save(file.FullName)
        'Fin Obtener la Configuracion del Formulario
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; Escape closes the form, and the close then runs
    ''' _Closing to save the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = CShort(Asc(e.KeyChar))
        If key = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns every criterion to its defaults: empty ranges and descriptions, the current month as
    ''' the date range, both type checkboxes ticked, and the invoice option selected. When a date
    ''' range is present, it also reloads the default currency.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = "" : TextBox10.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label19.Text = ""
        Label22.Text = "" : Label23.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""

        ' The rate boxes show CANDECIMALESIMPORTE decimals when DecimalPrincipal is true for the
        ' company, and whole numbers otherwise.
        If Principal.funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If

        ' The string is parsed with the current culture, which must read day/month/year. For
        ' example, month 4 gives "01/4/" plus the year, the first day of that month.
        Fecha1.Text = CDate("01" & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
        ' DaysInMonth returns the last day number, from 28 to 31; for a 30-day month the text
        ' becomes "30/" & month & "/" & year, the last day of the current month.
        Fecha2.Text = CDate(CStr(DateTime.DaysInMonth(Now.Year, Now.Month)) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString

        CheckBox1.Checked = True
        CheckBox2.Checked = True

        RadioButton1.Checked = True
        RadioButton2.Checked = False

        ' The check depends only on Fecha2, while MonedaCotizacion reads Fecha3, so on a fresh
        ' form the rate lookup runs with whatever Fecha3 holds at that point.
        If Not Fecha2.FechaCadena = "" Then MonedaPredeterminada()

    End Sub

    ''' <summary>
    ''' Sets the captions and tooltips and registers the Escape handler. It runs only from _Load, so
    ''' AddHandler attaches Salir once; calling it again would attach a second handler.
    ''' </summary>
    Private Sub Texto()
        sentGenerar.SUELDO = Principal.SUELDO

        Label21.Text = "Desde Sucursal" : Label20.Text = "Hasta Sucursal"
        Label1.Text = "Desde Departamento" : Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado" : Label7.Text = "Hasta Empleado"
        Label9.Text = "Desde Fecha" : Label24.Text = "Hasta Fecha"
        Label10.Text = "Desde División" : Label12.Text = "Hasta División"
        Label16.Text = "Moneda" : Label17.Text = "Cotización 1" : Label18.Text = "Cotización 2"
        Label14.Text = "Fecha Movimiento"

        Me.cmdGenerar.Text = "&Generar"
        Me.cmdLimpiar.Text = "&Limpiar"

        Me.Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Me.Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        AddHandler KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters: AsignarEventos runs first, Limpiar then sets the defaults and the currency,
    ''' Texto sets the captions and the generator's SUELDO, and Configuraciones applies the saved
    ''' window state and colours last.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub

    ''' <summary>
    ''' Generation first refuses a movement date that falls inside a closed period, then validates
    ''' the criteria and rebuilds condicion. The radio button chooses purchase invoices
    ''' (RadioButton1) or retentions. CheckBox1 and CheckBox2 add SS.TIPO = 0 and SS.TIPO = 1
    ''' filters, so ticking both makes two separate calls, one per type. Each call's result text is
    ''' shown through Principal.Mensaje.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' A count above zero means a PROCESOCIERRE row with TIPOCIERRE 1 for this company has a
        ' FECHADESDE–FECHAHASTA range that contains Fecha3.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha3.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbNewLine & _
                            " NO es posible Generar..", MsgBoxStyle.Information)
            Exit Sub
        End If

        If Validaciones() Then
            Call ArmarCondicion()
            If RadioButton1.Checked = True Then
                ' Answering No cancels before anything is generated; the prompt warns that only
                ' invoices with a form of payment are generated.
                If MsgBox("Esta seguro que va desea generar las Facturas Compras? " & vbNewLine & "Recuerde solo se van a generar las que tengan Forma de Pago.", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Movimiento RRHH") = MsgBoxResult.No Then Exit Sub
                If CheckBox1.Checked = True And CheckBox2.Checked = True Then
                    ' Arguments: the movement date Fecha3, the range Fecha1–Fecha2, user, company,
                    ' the currency code from TextBox8.Tag, both rates, the filter, decimals and a
                    ' type flag. The flag follows the TIPO filter: 0 with TIPO = 0, 1 with TIPO =
                    ' 1, and 2 when no type filter is added.
                    Principal.Mensaje(sentGenerar.MovimientoProveedor(Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 0 ", canDecimales, 0, MDI.ProgressBar1))
                    Principal.Mensaje(sentGenerar.MovimientoProveedor(Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 1 ", canDecimales, 1, MDI.ProgressBar1))
                Else
                    If CheckBox1.Checked = True Then
                        Principal.Mensaje(sentGenerar.MovimientoProveedor(Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 0 ", canDecimales, 0, MDI.ProgressBar1))
                    Else
                        If CheckBox2.Checked = True Then
                            Principal.Mensaje(sentGenerar.MovimientoProveedor(Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 1 ", canDecimales, 1, MDI.ProgressBar1))
                        Else
                            ' With neither box ticked, no TIPO clause is added and the flag is 2,
                            ' so both types go through a single call.
                            Principal.Mensaje(sentGenerar.MovimientoProveedor(Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion, canDecimales, 2, MDI.ProgressBar1))
                        End If
                    End If
                End If
            Else
                ' The movement type is looked up once with the text "RETEN" and reused by every
                ' retention call below.
                Dim numTipoMov As Long = funcion.Validar_Tabla("CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV", "RETEN", EmpCodigo)
                If CheckBox1.Checked = True And CheckBox2.Checked = True Then
                    ' Unlike the invoice branch, the type flag here is always 2; only the SS.TIPO
                    ' clause in the filter tells the two calls apart.
                    Principal.Mensaje(sentGenerar.MovimientoProveedorRetenciones(Val(numTipoMov), Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 0 ", canDecimales, 2, MDI.ProgressBar1))
                    Principal.Mensaje(sentGenerar.MovimientoProveedorRetenciones(Val(numTipoMov), Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 1 ", canDecimales, 2, MDI.ProgressBar1))
                Else
                    If CheckBox1.Checked = True Then
                        Principal.Mensaje(sentGenerar.MovimientoProveedorRetenciones(Val(numTipoMov), Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 0 ", canDecimales, 2, MDI.ProgressBar1))
                    Else
                        If CheckBox2.Checked = True Then
                            Principal.Mensaje(sentGenerar.MovimientoProveedorRetenciones(Val(numTipoMov), Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 1 ", canDecimales, 2, MDI.ProgressBar1))
                        Else
                            Principal.Mensaje(sentGenerar.MovimientoProveedorRetenciones(Val(numTipoMov), Fecha3.FechaCadena, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion, canDecimales, 2, MDI.ProgressBar1))
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Call Limpiar()
    End Sub

    ''' <summary>
    ''' Enter moves on to Fecha2; character code 42 (the asterisk) shows the date control's own
    ''' Mensaje.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))
        If key = System.Windows.Forms.Keys.Enter Then Fecha2.Focus()
        If key = 42 Then
            Principal.Mensaje(Me.Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))
        If key = System.Windows.Forms.Keys.Enter Then Fecha3.Focus()
        If key = 42 Then
            Principal.Mensaje(Me.Fecha2.Mensaje)
        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))
        If key = System.Windows.Forms.Keys.Enter Then TextBox10.Focus()
        If key = 42 Then
            Principal.Mensaje(Me.Fecha3.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Lower branch bound (ArmarCondicion uses it with &gt;=). Characters absent from
    ''' Principal.StringCadena are swallowed by setting Handled, so Enter and the asterisk work only
    ''' if that string contains them. The asterisk opens the branch lookup, and the asterisk itself
    ''' is never typed into the box.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, CStr(Chr(key))) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox9.Focus()
            If key = 42 Then
                MdBuscador.Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A chosen key of 0 means nothing was picked, so Tag, Text and the description
                ' stay as they were. Otherwise Tag gets the internal code and Text gets the
                ' visible number.
                If Not CDbl(MdBuscador.Campo_clave_tablas) = Nothing Then
                    TextBox10.Tag = MdBuscador.Campo_clave_tablas
                    TextBox10.Text = MdBuscador.Campo_numero_tablas
                    Label23.Text = MdBuscador.Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Upper branch bound; it uses the same filtering and lookup as TextBox10, and Enter goes to
    ''' TextBox1.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, CStr(Chr(key))) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox1.Focus()
            If key = 42 Then
                MdBuscador.Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not CDbl(MdBuscador.Campo_clave_tablas) = Nothing Then
                    TextBox9.Tag = MdBuscador.Campo_clave_tablas
                    TextBox9.Text = MdBuscador.Campo_numero_tablas
                    Label22.Text = MdBuscador.Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Lower department bound; the lookup fills TextBox1 and Label2, and Enter goes to TextBox2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, CStr(Chr(key))) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox2.Focus()
            If key = 42 Then
                MdBuscador.Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not CDbl(MdBuscador.Campo_clave_tablas) = Nothing Then
                    TextBox1.Tag = MdBuscador.Campo_clave_tablas
                    TextBox1.Text = MdBuscador.Campo_numero_tablas
                    Label2.Text = MdBuscador.Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Upper department bound; the lookup fills TextBox2 and Label4, and Enter goes to TextBox5.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, CStr(Chr(key))) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox5.Focus()
            If key = 42 Then
                MdBuscador.Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not CDbl(MdBuscador.Campo_clave_tablas) = Nothing Then
                    TextBox2.Tag = MdBuscador.Campo_clave_tablas
                    TextBox2.Text = MdBuscador.Campo_numero_tablas
                    Label4.Text = MdBuscador.Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Lower division bound; the lookup fills TextBox5 and Label11, and Enter goes to TextBox6.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, CStr(Chr(key))) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox6.Focus()
            If key = 42 Then
                MdBuscador.Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not CDbl(MdBuscador.Campo_clave_tablas) = Nothing Then
                    TextBox5.Tag = MdBuscador.Campo_clave_tablas
                    TextBox5.Text = MdBuscador.Campo_numero_tablas
                    Label11.Text = MdBuscador.Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Upper division bound; the lookup fills TextBox6 and Label13, and Enter goes to TextBox3.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, CStr(Chr(key))) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox3.Focus()
            If key = 42 Then
                MdBuscador.Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not CDbl(MdBuscador.Campo_clave_tablas) = Nothing Then
                    TextBox6.Tag = MdBuscador.Campo_clave_tablas
                    TextBox6.Text = MdBuscador.Campo_numero_tablas
                    Label13.Text = MdBuscador.Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Lower employee bound. The lookup also offers name, identity document and IPS number as
    ''' search columns. The label is refilled through Descripcion_Tabla as the trimmed surname and
    ''' name instead of the lookup's own description.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, CStr(Chr(key))) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then TextBox4.Focus()
            If key = 42 Then
                MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                ' The comparison with Nothing is a comparison with 0, the same test as the "Not
                ' ... = Nothing" form used in the other lookups.
                If CDbl(MdBuscador.Campo_clave_tablas) <> Nothing Then
                    TextBox3.Tag = MdBuscador.Campo_clave_tablas
                    TextBox3.Text = MdBuscador.Campo_numero_tablas
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Upper employee bound; Enter jumps to the Generate button.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short = CShort(Asc(e.KeyChar))

        If InStr(Principal.StringCadena, CStr(Chr(key))) = 0 Then
            key = 0
        Else
            If key = System.Windows.Forms.Keys.Enter Then Me.cmdGenerar.Focus()
            If key = 42 Then
                MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If CDbl(MdBuscador.Campo_clave_tablas) <> Nothing Then
                    TextBox4.Tag = MdBuscador.Campo_clave_tablas
                    TextBox4.Text = MdBuscador.Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(MdBuscador.Campo_clave_tablas), EmpCodigo)
                End If
                key = 0
            End If
        End If
        If key = 0 Then e.Handled = True

    End Sub

    ''' <summary>
    ''' The arrow keys walk a fixed cycle: Down goes Fecha1, Fecha2, Fecha3, TextBox10, TextBox9,
    ''' TextBox1, TextBox2, TextBox5, TextBox6, TextBox3, TextBox4 and back to Fecha1, and Up walks
    ''' it in reverse. Up on Fecha1 stays put.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.Fecha2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub


    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.Fecha3.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.TextBox10.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.TextBox9.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.TextBox2.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.TextBox5.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.TextBox6.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down on the last field wraps around to Fecha1.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Principal.Mensaje(Me.Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Principal.Mensaje(Me.Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' The rate depends on the movement date, so leaving Fecha3 with a date reloads the default
    ''' currency and its rates for that date.
    ''' </summary>
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Principal.Mensaje(Me.Fecha3.Mensaje)
        If Not Fecha3.FechaCadena = "" Then
            MonedaPredeterminada()
        End If

    End Sub

    ''' <summary>
    ''' Passes the typed number, its description label, and the department table and column names to
    ''' descripcion_rango, then shows the text it returns.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Principal.Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Principal.Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Principal.Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Principal.Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' For employees, the description column is the expression "APELLIDO +' '+ NOMBRE", without
        ' the RTRIM used in the lookup handlers.
        Principal.Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Principal.Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Principal.Mensaje(funcion.descripcion_rango(TextBox9, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Principal.Mensaje(funcion.descripcion_rango(TextBox10, Label23, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Returns False at the first failure, after showing a message and focusing the offending
    ''' field. All three dates are required, checked in the order Fecha1, Fecha2, Fecha3, and the
    ''' order of the two range dates is not checked. For each range pair, the check applies only
    ''' when both bounds are filled.
    ''' </summary>
    Public Function Validaciones() As Boolean


        If Fecha1.FechaCadena = "" Then Principal.Mensaje("Ingrese Desde que fecha se debe tener en cuenta para la generación") : Fecha1.Focus() : Return False

        If Fecha2.FechaCadena = "" Then Principal.Mensaje("Ingrese Hasta que fecha se debe tener en cuenta para la generación") : Fecha2.Focus() : Return False

        If Fecha3.FechaCadena = "" Then Principal.Mensaje("Indique en que Fecha se debe generar el movimiento") : Fecha3.Focus() : Return False


        ' Length <> Nothing means a non-empty box. The bounds are compared as text, not as
        ' numbers: from "9" to "10" is rejected because "10" sorts before "9".
        If TextBox10.Text.Length <> Nothing And TextBox9.Text.Length <> Nothing Then
            If TextBox9.Text < TextBox10.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox9.Focus()
                Return False
            End If
        End If

        If TextBox1.Text.Length <> Nothing And TextBox2.Text.Length <> Nothing Then
            If TextBox2.Text < TextBox1.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If

        If TextBox5.Text.Length <> Nothing And TextBox6.Text.Length <> Nothing Then
            If TextBox6.Text < TextBox5.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If


        If TextBox3.Text.Length <> Nothing And TextBox4.Text.Length <> Nothing Then
            If TextBox4.Text < TextBox3.Text Then
                Principal.Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal; for example,
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SinComillas(ByVal texto As String) As String
        Return Replace(texto, "'", "''")
    End Function

    ''' <summary>
    ''' For each range pair, both bounds produce &gt;= and &lt;=, only the lower bound produces
    ''' &gt;=, only the upper bound produces &lt;=, and none adds nothing. For example, with
    ''' departments "3" to "7" and everything else empty, condicion is "AND D.NUMDEPARTAMENTO &gt;=
    ''' '3' AND D.NUMDEPARTAMENTO &lt;= '7' ". Values are quoted, so the database compares them as
    ''' strings.
    ''' </summary>
    Private Sub ArmarCondicion()

        ' Reset first, because the clauses below only append.
        condicion = ""
        If TextBox10.Text.Length <> Nothing And TextBox9.Text.Length <> Nothing Then condicion += "AND SS.NUMSUCURSAL >= '" & SinComillas(TextBox10.Text) & "' AND SS.NUMSUCURSAL <= '" & SinComillas(TextBox9.Text) & "' "
        If TextBox10.Text.Length <> Nothing And TextBox9.Text.Length = Nothing Then condicion += "AND SS.NUMSUCURSAL >= '" & SinComillas(TextBox10.Text) & "'"
        If TextBox10.Text.Length = Nothing And TextBox9.Text.Length <> Nothing Then condicion += "AND SS.NUMSUCURSAL <= '" & SinComillas(TextBox9.Text) & "' "

        If TextBox1.Text.Length <> Nothing And TextBox2.Text.Length <> Nothing Then condicion += "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "
        If TextBox1.Text.Length <> Nothing And TextBox2.Text.Length = Nothing Then condicion += "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "'"
        If TextBox1.Text.Length = Nothing And TextBox2.Text.Length <> Nothing Then condicion += "AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "

        If TextBox5.Text.Length <> Nothing And TextBox6.Text.Length <> Nothing Then condicion += "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "
        If TextBox5.Text.Length <> Nothing And TextBox6.Text.Length = Nothing Then condicion += "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "'"
        If TextBox5.Text.Length = Nothing And TextBox6.Text.Length <> Nothing Then condicion += "AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "

        If TextBox3.Text.Length <> Nothing And TextBox4.Text.Length <> Nothing Then condicion += "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "
        If TextBox3.Text.Length <> Nothing And TextBox4.Text.Length = Nothing Then condicion += "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "'"
        If TextBox3.Text.Length = Nothing And TextBox4.Text.Length <> Nothing Then condicion += "AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "

    End Sub

    Private Sub MonedaPredeterminada()
        Dim tabla As New DataTable
        Try
            ' The first returned row is taken as the default currency. Its code must be in
            ' TextBox8.Tag before DecimalMoneda and MonedaCotizacion run, because both read it
            ' from there. Any exception here is shown through Principal.Mensaje.
            tabla = Principal.funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            ' Rows.Count <> Nothing means at least one row.
            If tabla.Rows.Count <> Nothing Then
                TextBox8.Tag = tabla.Rows(0).Item("CODMONEDA")
                TextBox8.Text = tabla.Rows(0).Item("NUMMONEDA")
                Label19.Text = tabla.Rows(0).Item("DESMONEDA")
                Me.DecimalMoneda()
                Me.MonedaCotizacion()
            Else
                Principal.Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Principal.Mensaje(ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the rates for the company, the currency code in TextBox8.Tag and the date Fecha3,
    ''' and loads the first row's two selling rates into the rate boxes. When no row is found, only
    ''' a message is shown and the boxes keep whatever they held before, which the reports later
    ''' test for emptiness.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim tablas As New DataTable
        Try
            tablas = Principal.funcion.Moneda_Cotizacion(EmpCodigo, CLng(TextBox8.Tag), Fecha3.FechaCadena).Tables("Table")
            If tablas.Rows.Count <> Nothing Then
                TxtMoneda1.TextoSQL(CDec(tablas.Rows(0).Item("COTIZACION1VENTA")))
                TxtMoneda2.TextoSQL(CDec(tablas.Rows(0).Item("COTIZACION2VENTA")))
            Else
                Principal.Mensaje("No existe una cotización cargada para la fecha " & Fecha3.Text)
            End If
        Catch ex As Exception
            Principal.Mensaje(ex.Message)
        Finally
            ' The table is disposed whether or not the lookup succeeded.
            tablas.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The currency's DECIMALES value works only as a switch: 0 gives canDecimales 0, and any other
    ''' value gives CANDECIMALESIMPORTE. For example, a stored 2 yields CANDECIMALESIMPORTE, not 2.
    ''' </summary>
    Private Sub DecimalMoneda()
        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox8.Tag), EmpCodigo)) = Nothing Then
            canDecimales = Nothing
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Uses the same validation and filter as generation but skips the closed-period check, since
    ''' it only opens a report.
    ''' </summary>
    Private Sub cmdGastos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGastos.Click
        If Validaciones() Then
            Call ArmarCondicion()
            InfCompras()
        End If
    End Sub

    ''' <summary>
    ''' Same preparation as cmdGastos, but opens the form-of-payment control report.
    ''' </summary>
    Private Sub cmdpago_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdpago.Click
        If Validaciones() Then
            Call ArmarCondicion()
            InfFormaPago()
        End If
    End Sub

    ''' <summary>
    ''' Needs a rate in TxtMoneda1, because it is converted with CDec and passed as the report's
    ''' rate. Each call creates a new viewer and a new infComprasIVA report, fills it from
    ''' InfControlFacturas with the date range, condicion and currency code, and shows it.
    ''' </summary>
    Private Sub InfCompras()
        ' Only emptiness is tested, and the box stays empty after Limpiar when MonedaCotizacion
        ' found no rate.
        If TxtMoneda1.Text = "" Then
            Principal.Mensaje("No existe una cotización cargada para la fecha " & Fecha3.Text)
            Exit Sub
        End If
        Ver = New VerInformes
        reporte = New Reportes.infComprasIVA
        ' Label23 and Label22 pass the From and To branch descriptions.
        reporte.SetDataSource(informe.InfControlFacturas(Me.Label23.Text, Me.Label22.Text, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, condicion, CLng(Val(Me.TextBox8.Tag)), CDec(Me.TxtMoneda1.Text)))
        ' The group tree is hidden and the viewer opens maximized. Show is not modal, so this form
        ' stays usable while the report is open.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Same rate requirement as InfCompras. The data comes from infControlCargaComprasSinFormaPago
    ''' with the date range, currency code, rate, canDecimales and condicion; no branch descriptions
    ''' are passed.
    ''' </summary>
    Private Sub InfFormaPago()
        If TxtMoneda1.Text = "" Then
            Principal.Mensaje("No existe una cotización cargada para la fecha " & Fecha3.Text)
            Exit Sub
        End If
        Ver = New VerInformes
        reporte = New Reportes.infControlCargaCompraSinFormaPago
        reporte.SetDataSource(informe.infControlCargaComprasSinFormaPago(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, CLng(Val(Me.TextBox8.Tag)), CDec(Me.TxtMoneda1.Text), Me.canDecimales, condicion))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

End Class
