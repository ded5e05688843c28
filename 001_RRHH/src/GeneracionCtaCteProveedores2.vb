' Lets the user pick a period, a movement date, a currency and optional from/to ranges of branch,
' department, division and supplier, then either generates supplier movements (purchase invoices
' or retentions) through a Generacion object or opens one of two control reports. Load resets the
' criteria to the current month, sets captions and applies the window state and gradient colors
' read from an XML file, which closing writes back. Each criterion box filters keystrokes, opens a
' lookup on the asterisk and moves focus on Enter or the arrow keys. Generation and both reports
' follow one sequence: Validaciones, then ArmarCondicion to rebuild the condicion text, then the
' call that consumes it. The default currency, its decimals and its exchange rates are reloaded
' whenever the movement date is validated.
#Region "Option"
Option Explicit On

#End Region

#Region "Imports"
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Funcion
Imports BD
Imports MireVia
Imports VelneLin
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO
Imports Reportes
#End Region

Public Class GeneracionCtaCteProveedores2

#Region "Declaraciones"
    ''' <summary>
    ''' Object that performs the generation; Texto copies the SUELDO value into it at load, before
    ''' any generation call can run.
    ''' </summary>
    Dim sentGenerar As New Generacion
    ''' <summary>
    ''' SQL filter fragment shared by generation and the reports; ArmarCondicion rebuilds it before
    ''' each use and Limpiar empties it.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal places of the default currency, set by DecimalMoneda. It stays 0 until a default
    ''' currency is found, and it is passed to both generation calls and to the unpaid-invoice
    ''' report.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal

#End Region

#Region "Fondo"
    ''' <summary>
    ''' The color names are kept through Color.Name.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush = Nothing
        Try
            ' An empty client area, as when the form is minimized, makes the LinearGradientBrush
            ' constructor throw; the empty Catch then leaves the background unpainted instead of
            ' raising an error.
            b = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            If Not b Is Nothing Then b.Dispose()
        End Try
    End Sub
#End Region

#Region "No Redimensiona"
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Repaints the whole form so the diagonal gradient is redrawn to span the new client size.
        Me.Refresh()
    End Sub
#End Region

#Region "Configuraciones"
    ''' <summary>
    ''' Reads ElriVo.xml from the executable's folder. Under configuration/Usuario, the entry keyed
    ''' by the form name holds "1" for maximized and anything else for normal. The entries keyed by
    ''' name plus "Color1" and "Color2" hold the color names. If the element is missing the loop
    ''' throws.
    ''' </summary>
    Private Sub Configuraciones()
        Dim strPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim myFile As New System.IO.FileInfo(System.IO.Path.GetDirectoryName(strPath) & "\" & "ElriVo.xml")
        Dim xdom As XmlDocument = New XmlDocument
        xdom.Load(myFile.FullName)
        ' The three key checks run independently on every node, so the order of the entries does
        ' not matter, and if a key appears twice the later entry wins.
        For Each Reg As XmlNode In xdom("configuration")("Usuario")
            If Reg.Name = "add" AndAlso Reg.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                If Reg.Attributes.GetNamedItem("value").Value = "1" Then
                    Me.WindowState = FormWindowState.Maximized
                Else
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
            If Reg.Name = "add" AndAlso Reg.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                TopLeftColor.Color = ColorDesdeNombre(Reg.Attributes.GetNamedItem("value").Value.ToString)
            End If
            If Reg.Name = "add" AndAlso Reg.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                BottomRightColor.Color = ColorDesdeNombre(Reg.Attributes.GetNamedItem("value").Value.ToString)
            End If
        Next
    End Sub
#End Region

#Region "No Cierra"
    ''' <summary>
    ''' Writes the current window state and gradient colors into the same add entries that
    ''' Configuraciones reads, then saves the file. Only existing entries are updated; a missing key
    ''' is not created, and a missing configuration or Usuario element makes the loop throw.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim strPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim myFile As New System.IO.FileInfo(System.IO.Path.GetDirectoryName(strPath) & "\" & "ElriVo.xml")
        Dim xdom As XmlDocument = New XmlDocument
        xdom.Load(myFile.FullName)
        For Each Reg As XmlNode In xdom("configuration")("Usuario")
            If Reg.Name = "add" AndAlso Reg.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                If Me.WindowState = FormWindowState.Maximized Then
                    ' Only Maximized is stored as 1; a minimized form is stored as 0 like a normal
                    ' one, so it opens normal next time.
                    Reg.Attributes.GetNamedItem("value").Value = "1"
                Else
                    Reg.Attributes.GetNamedItem("value").Value = "0"
                End If
            End If
            If Reg.Name = "add" AndAlso Reg.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                Reg.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
            End If
            If Reg.Name = "add" AndAlso Reg.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                Reg.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
            End If
        Next
        xdom.Save(myFile.FullName)
    End Sub
#End Region

#Region "Salir"
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. Character code 27 is Escape, which closes the form
    ''' and therefore runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii1 As Short = CShort(Asc(e.KeyChar))
        If KeyAscii1 = 27 Then Me.Close()
    End Sub
#End Region

#Region "Limpiar"
    ''' <summary>
    ''' Resets every criterion to its starting state; called from load and from the clear button.
    ''' Fecha3, the movement date, is not reset here, so the rate lookup that follows uses whatever
    ''' Fecha3 already holds.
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
        TextBox9.Text = ""
        TextBox10.Text = ""

        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label19.Text = ""
        Label22.Text = ""
        Label23.Text = ""

        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""

        ' The amount boxes show decimals only when the company-level setting is on. This is
        ' separate from canDecimales, which depends on the chosen currency.
        If funcion.DecimalPrincipal(EmpCodigo) = True Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        End If

        ' Desde becomes day 1 of the current month and Hasta its last day as given by DaysInMonth,
        ' for example day 30 in a 30-day month and day 28 or 29 in February. Both strings are
        ' built in day/month/year order and parsed by CDate under the current culture.
        Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString()
        Fecha2.Text = CDate(DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString()

        ' With both type boxes checked and the invoice option selected, a default generation runs
        ' both type passes.
        CheckBox1.Checked = True
        CheckBox2.Checked = True
        RadioButton1.Checked = True
        RadioButton2.Checked = False

        ' The default currency loads only once the period end parses; MonedaPredeterminada then
        ' looks up the rate for Fecha3, not for Fecha2.
        If Fecha2.FechaCadena <> "" Then

            MonedaPredeterminada()

        End If

    End Sub
#End Region

#Region "Texto"
    ''' <summary>
    ''' Runs once, from load. The Salir handler is attached here, so calling Texto a second time
    ''' would attach it twice and Escape would fire it twice.
    ''' </summary>
    Private Sub Texto()
        sentGenerar.SUELDO = SUELDO

        Label21.Text = "Desde Sucursal"
        Label20.Text = "Hasta Sucursal"
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label9.Text = "Desde Fecha"
        Label24.Text = "Hasta Fecha"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label16.Text = "Moneda"
        Label17.Text = "Cotización 1"
        Label18.Text = "Cotización 2"
        Label14.Text = "Fecha Movimiento"

        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        AddHandler Me.KeyPress, AddressOf Salir

    End Sub
#End Region

#Region "Load"
    ''' <summary>
    ''' Order matters: Limpiar fills the default criteria and currency, Texto sets captions and the
    ''' Escape handler, and Configuraciones then applies the saved window state and colors on top of
    ''' them.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
#End Region

#Region "Generar"
    ''' <summary>
    ''' Generates for the movement date in Fecha3, filtering by the Fecha1 to Fecha2 period and the
    ''' ranges in condicion; the value returned by each generation call is shown through Mensaje.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGenerar.Click

        ' Any positive result means a closing record of type 1 for this company whose FECHADESDE
        ' to FECHAHASTA range contains the movement date, and generation is refused.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Me.Fecha3.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbNewLine & " NO es posible Generar..", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' ArmarCondicion has to run after Validaciones succeeds and before any call below, because
        ' every one of those calls reads condicion.
        If Validaciones() = True Then
            Call ArmarCondicion()

            ' RadioButton1 selects purchase invoice generation; any other choice generates
            ' retentions.
            If RadioButton1.Checked = True Then

                If MsgBox("Esta seguro que va desea generar las Facturas Compras? " & vbNewLine & "Recuerde solo se van a generar las que tengan Forma de Pago.", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Movimiento RRHH") = MsgBoxResult.No Then
                    Exit Sub
                End If

                If CheckBox1.Checked = True And CheckBox2.Checked = True Then

                    ' CLng(Val(...)) turns the currency code kept in TextBox8.Tag by
                    ' MonedaPredeterminada into a Long; the MDI parent's progress bar is handed to
                    ' the run.
                    Mensaje(sentGenerar.MovimientoProveedor2(Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion & " /*AND SS.TIPO = 0 */", Me.canDecimales, 0, MDI.ProgressBar1))
                    Mensaje(sentGenerar.MovimientoProveedor2(Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion & " /*AND SS.TIPO = 1 */", Me.canDecimales, 1, MDI.ProgressBar1))

                ElseIf CheckBox1.Checked = True Then

                    Mensaje(sentGenerar.MovimientoProveedor2(Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion & " /*AND SS.TIPO = 0*/ ", Me.canDecimales, 0, MDI.ProgressBar1))

                ElseIf CheckBox2.Checked = True Then

                    Mensaje(sentGenerar.MovimientoProveedor2(Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion & " /*AND SS.TIPO = 1*/ ", Me.canDecimales, 1, MDI.ProgressBar1))
                Else

                    Mensaje(sentGenerar.MovimientoProveedor2(Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion, Me.canDecimales, 2, MDI.ProgressBar1))
                End If
            Else

                ' Looks up, for this company, the movement type whose NUMTIPOMOV is RETEN; it
                ' becomes the first argument of every retention call below.
                Dim codTipoMov As Long = funcion.Validar_Tabla("CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "NUMTIPOMOV", "RETEN", EmpCodigo)

                If CheckBox1.Checked = True And CheckBox2.Checked = True Then

                    Mensaje(sentGenerar.MovimientoProveedorRetenciones(CLng(Val(codTipoMov)), Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 0 ", Me.canDecimales, 2, MDI.ProgressBar1))
                    Mensaje(sentGenerar.MovimientoProveedorRetenciones(CLng(Val(codTipoMov)), Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion & " AND SS.TIPO = 1 ", Me.canDecimales, 2, MDI.ProgressBar1))

                ElseIf CheckBox1.Checked = True Then

                    Mensaje(sentGenerar.MovimientoProveedorRetenciones(CLng(Val(codTipoMov)), Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion & " /*AND SS.TIPO = 0 */", Me.canDecimales, 2, MDI.ProgressBar1))

                ElseIf CheckBox2.Checked = True Then

                    Mensaje(sentGenerar.MovimientoProveedorRetenciones(CLng(Val(codTipoMov)), Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion & " /*AND SS.TIPO = 1*/ ", Me.canDecimales, 2, MDI.ProgressBar1))
                Else

                    Mensaje(sentGenerar.MovimientoProveedorRetenciones(CLng(Val(codTipoMov)), Me.Fecha3.FechaCadena, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, UsuCodigo, EmpCodigo, CLng(Val(TextBox8.Tag)), Me.TxtMoneda1.TxtMonedaBase, Me.TxtMoneda2.TxtMonedaBase, condicion, Me.canDecimales, 2, MDI.ProgressBar1))

                End If
            End If
        End If

    End Sub
#End Region

#Region "Limpiar Criterios"
    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
#End Region

#Region "KeyPress"

#Region "Fecha1"

    ''' <summary>
    ''' Enter (13) moves to Fecha2; the asterisk (42) shows the date control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii2 As Short = CShort(Asc(e.KeyChar))
        If KeyAscii2 = 13 Then Fecha2.Focus()
        If KeyAscii2 = 42 Then Mensaje(Fecha1.Mensaje)
    End Sub
#End Region

#Region "Fecha2"

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii2 As Short = CShort(Asc(e.KeyChar))
        ' Enter continues to Fecha3, the movement date.
        If KeyAscii2 = 13 Then Fecha3.Focus()
        If KeyAscii2 = 42 Then Mensaje(Fecha2.Mensaje)
    End Sub
#End Region

#Region "Fecha3"

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii2 As Short = CShort(Asc(e.KeyChar))
        ' Enter continues to the Desde branch box.
        If KeyAscii2 = 13 Then TextBox10.Focus()
        If KeyAscii2 = 42 Then Mensaje(Fecha3.Mensaje)
    End Sub
#End Region

#Region "Sucursal"

    ''' <summary>
    ''' Every range box follows this pattern. Keystrokes missing from StringCadena are swallowed,
    ''' Enter moves down the focus chain, and the asterisk opens a lookup on the table. A non-zero
    ''' key from the lookup puts the internal code in Tag, the visible number in Text and the
    ''' description in the paired label.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        ' The filter runs first, so Enter and the asterisk reach the checks below only if
        ' StringCadena contains them.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        If KeyAscii = 13 Then TextBox9.Focus()
        If KeyAscii = 42 Then

            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

            If Not Campo_clave_tablas = 0 Then
                TextBox10.Tag = Campo_clave_tablas
                TextBox10.Text = Campo_numero_tablas
                Label23.Text = Campo_descripcion_tablas

            End If

            ' Cancelling the key keeps the asterisk itself out of the box.
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Hasta branch box; Enter continues to the Desde department box.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        If KeyAscii = 13 Then TextBox1.Focus()
        If KeyAscii = 42 Then

            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

            If Not Campo_clave_tablas = 0 Then
                TextBox9.Tag = Campo_clave_tablas
                TextBox9.Text = Campo_numero_tablas
                Label22.Text = Campo_descripcion_tablas

            End If

            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region

#Region "Departamento"

    ''' <summary>
    ''' Desde department box; Enter goes to TextBox2, the Hasta department.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        If KeyAscii = 13 Then TextBox2.Focus()
        If KeyAscii = 42 Then

            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

            If Not Campo_clave_tablas = 0 Then
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = Campo_numero_tablas
                Label2.Text = Campo_descripcion_tablas

            End If

            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        If KeyAscii = 13 Then TextBox5.Focus()
        If KeyAscii = 42 Then

            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

            If Not Campo_clave_tablas = 0 Then
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = Campo_numero_tablas
                Label4.Text = Campo_descripcion_tablas

            End If

            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region

#Region "Divisin"

    ''' <summary>
    ''' Desde division box; Enter goes to TextBox6, the Hasta division.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        If KeyAscii = 13 Then TextBox6.Focus()
        If KeyAscii = 42 Then

            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

            If Not Campo_clave_tablas = 0 Then
                TextBox5.Tag = Campo_clave_tablas
                TextBox5.Text = Campo_numero_tablas
                Label11.Text = Campo_descripcion_tablas

            End If

            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        If KeyAscii = 13 Then TextBox3.Focus()
        If KeyAscii = 42 Then

            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")

            If Not Campo_clave_tablas = 0 Then
                TextBox6.Tag = Campo_clave_tablas
                TextBox6.Text = Campo_numero_tablas
                Label13.Text = Campo_descripcion_tablas

            End If

            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region

#Region "Proveedor"

    ''' <summary>
    ''' Desde supplier box. The supplier lookup displays the trimmed surname and name joined by a
    ''' space.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        If KeyAscii = 13 Then TextBox4.Focus()
        If KeyAscii = 42 Then

            Buscar_Tabla("PROVEEDOR", "RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "CODPROVEEDOR", "NUMPROVEEDOR", "Buscar Proveedor", "", "", "", "", "", "", "", "", "", "", "", "")

            If Not Campo_clave_tablas = 0 Then
                TextBox3.Tag = Campo_clave_tablas
                TextBox3.Text = Campo_numero_tablas
                ' The label is filled by a separate description query on the chosen CODPROVEEDOR,
                ' not from the lookup's description value.
                Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "PROVEEDOR", "CODPROVEEDOR", CStr(Val(Campo_clave_tablas)), EmpCodigo)

            End If

            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub


    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        End If

        ' Enter in the last range box puts focus on the generate button.
        If KeyAscii = 13 Then cmdGenerar.Focus()
        If KeyAscii = 42 Then

            Buscar_Tabla("PROVEEDOR", "RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "CODPROVEEDOR", "NUMPROVEEDOR", "Buscar Proveedor", "", "", "", "", "", "", "", "", "", "", "", "")

            If Not Campo_clave_tablas = 0 Then
                TextBox4.Tag = Campo_clave_tablas
                TextBox4.Text = Campo_numero_tablas
                Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "PROVEEDOR", "CODPROVEEDOR", CStr(Val(Campo_clave_tablas)), EmpCodigo)

            End If

            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
#End Region

#End Region

#Region "KeyDown"

#Region "Fecha1"

    ''' <summary>
    ''' The arrow keys walk the same chain as Enter in both directions. Up on Fecha1 keeps focus
    ''' where it is, and Handled stops the control's own arrow handling.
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
#End Region

#Region "Fecha2"

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown

        Select Case e.KeyCode

            Case Keys.Up

                Fecha1.Focus()
                e.Handled = True

            Case Keys.Down

                Fecha3.Focus()
                e.Handled = True

        End Select
    End Sub
#End Region

#Region "Fecha3"

    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown

        Select Case e.KeyCode

            Case Keys.Up

                Fecha2.Focus()
                e.Handled = True

            Case Keys.Down

                TextBox10.Focus()
                e.Handled = True

        End Select
    End Sub
#End Region

#Region "Sucursal"

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown

        Select Case e.KeyCode

            Case Keys.Up

                Fecha3.Focus()
                e.Handled = True

            Case Keys.Down

                TextBox9.Focus()
                e.Handled = True

        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown

        Select Case e.KeyCode

            Case Keys.Up

                TextBox10.Focus()
                e.Handled = True

            Case Keys.Down

                TextBox1.Focus()
                e.Handled = True

        End Select
    End Sub
#End Region

#Region "Departamento"

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        Select Case e.KeyCode

            Case Keys.Up

                TextBox9.Focus()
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

                TextBox5.Focus()
                e.Handled = True

        End Select
    End Sub
#End Region

#Region "Divisin"

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown

        Select Case e.KeyCode

            Case Keys.Up

                TextBox2.Focus()
                e.Handled = True

            Case Keys.Down

                TextBox6.Focus()
                e.Handled = True

        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown

        Select Case e.KeyCode

            Case Keys.Up

                TextBox5.Focus()
                e.Handled = True

            Case Keys.Down

                TextBox3.Focus()
                e.Handled = True

        End Select
    End Sub
#End Region

#Region "Proveedor"
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown

        Select Case e.KeyCode

            Case Keys.Up

                TextBox6.Focus()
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

                ' Down from the last box wraps around to the first date.
                Fecha1.Focus()
                e.Handled = True

        End Select
    End Sub
#End Region

#End Region

#Region "Validated"

#Region "Fecha1"
    ''' <summary>
    ''' Shows whatever message the date control produced while validating.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
#End Region

#Region "Fecha2"
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
#End Region

#Region "Fecha3"
    ''' <summary>
    ''' The exchange rate depends on the movement date, so a validated Fecha3 reloads the default
    ''' currency, its decimals and both rates.
    ''' </summary>
    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
        If Fecha3.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If
    End Sub
#End Region

#Region "Departamento"

    ''' <summary>
    ''' Passes the box, its label and the number column, table and description column to
    ''' descripcion_rango; the text it returns goes to Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(EmpCodigo)))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", CStr(EmpCodigo)))
    End Sub

#End Region

#Region "Divisin"

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(EmpCodigo)))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", CStr(EmpCodigo)))
    End Sub

#End Region

#Region "Proveedor"

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox3.Validated
        ' The description here is APELLIDO +' '+ NOMBRE without RTRIM, unlike the expression used
        ' by the lookup in TextBox3_KeyPress.
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMPROVEEDOR", "PROVEEDOR", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo)))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMPROVEEDOR", "PROVEEDOR", "APELLIDO +' '+ NOMBRE", CStr(EmpCodigo)))
    End Sub
#End Region

#Region "Sucursal"

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", CStr(EmpCodigo)))
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Label23, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", CStr(EmpCodigo)))
    End Sub


#End Region

#End Region

#Region "Validaciones"

    ''' <summary>
    ''' Public check run before generation and before both reports. The dates are checked in order
    ''' and the first empty one gets focus; each range is then checked only when both its Desde and
    ''' Hasta are filled.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then


            Mensaje("Ingrese Desde que fecha se debe tener en cuenta para la generación")
            Fecha1.Focus()
            Return False

        ElseIf Fecha2.FechaCadena = "" Then


            Mensaje("Ingrese Hasta que fecha se debe tener en cuenta para la generación")
            Fecha2.Focus()
            Return False

        ElseIf Fecha3.FechaCadena = "" Then


            Mensaje("Indique en que Fecha se debe generar el movimiento")
            Fecha3.Focus()
            Return False

        End If

        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then

            ' The comparison is on text, not numbers: Desde 9 with Hasta 10 is rejected because
            ' "10" sorts before "9", while Desde 09 with Hasta 10 passes.
            If TextBox9.Text < TextBox10.Text Then

                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox9.Focus()
                Return False
            End If

        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then

            If TextBox2.Text < TextBox1.Text Then

                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If

        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then

            If TextBox6.Text < TextBox5.Text Then

                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If

        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then

            If TextBox4.Text < TextBox3.Text Then

                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False
            End If

        End If

        Return True

    End Function
#End Region

#Region "Arma Condición"
    ''' <summary>
    ''' Builds condicion from the four ranges, using each bound only when it is typed. Every
    ''' fragment starts with AND, so the text has to follow an existing WHERE predicate, and with no
    ''' ranges it stays empty. For example, Desde branch 3 with an empty Hasta gives AND
    ''' SS.NUMSUCURSAL &gt;= '3'. The aliases SS, D, DI and PR must match the queries that receive
    ''' the text.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""

        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            ' Single quotes are doubled so that a value containing an apostrophe stays inside one
            ' SQL literal. The values are compared as quoted strings, so the database orders them
            ' as text.
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" + TextBox10.Text.Replace("'", "''") + "' AND SS.NUMSUCURSAL <= '" + TextBox9.Text.Replace("'", "''") + "' "
        End If
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" + TextBox10.Text.Replace("'", "''") + "'"
        End If
        If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" + TextBox9.Text.Replace("'", "''") + "' "
        End If
        'DEPARTAMENTO.
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" + TextBox1.Text.Replace("'", "''") + "' AND D.NUMDEPARTAMENTO <= '" + TextBox2.Text.Replace("'", "''") + "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" + TextBox1.Text.Replace("'", "''") + "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" + TextBox2.Text.Replace("'", "''") + "' "
        End If
        'DIVISIÓN.
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" + TextBox5.Text.Replace("'", "''") + "' AND DI.NUMDIVISION <= '" + TextBox6.Text.Replace("'", "''") + "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" + TextBox5.Text.Replace("'", "''") + "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" + TextBox6.Text.Replace("'", "''") + "' "
        End If
        'PROVEEDOR.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND PR.NUMPROVEEDOR >= '" + TextBox3.Text.Replace("'", "''") + "' AND PR.NUMPROVEEDOR <= '" + TextBox4.Text.Replace("'", "''") + "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND PR.NUMPROVEEDOR >= '" + TextBox3.Text.Replace("'", "''") + "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND PR.NUMPROVEEDOR <= '" + TextBox4.Text.Replace("'", "''") + "' "
        End If
    End Sub
#End Region

#Region "Moneda"

    ''' <summary>
    ''' Uses the first row that Predeterminado returns for the MONEDA table. CODMONEDA goes into
    ''' TextBox8.Tag, which the generation, the reports, DecimalMoneda and MonedaCotizacion all
    ''' read, so the two helpers run only after Tag is set. With no row, or on an exception, a
    ''' message is shown and the previous currency stays in place.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Dim tblMoneda As New DataTable

        Try

            tblMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")

            If tblMoneda.Rows.Count <> 0 Then

                TextBox8.Tag = tblMoneda.Rows(0).Item("CODMONEDA")
                TextBox8.Text = CStr(tblMoneda.Rows(0).Item("NUMMONEDA"))
                Label19.Text = CStr(tblMoneda.Rows(0).Item("DESMONEDA"))

                'Aqui llamo al metodo de la moneda
                DecimalMoneda()
                'Si hay moneda predeterminada, liego me voy a fijar si hay cotizacion para la fecha establecida
                MonedaCotizacion()

            Else
                Mensaje("No existe una moneda predeterminada")

            End If

        Catch ex As Exception
            Mensaje(ex.Message)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Reads the selling rates for the currency in TextBox8.Tag on the movement date. When no row
    ''' comes back, both rate boxes keep their earlier values and a message names the date.
    ''' </summary>
    Private Sub MonedaCotizacion()

        Dim tblCotizacion As New DataTable
        Try

            tblCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, CLng(TextBox8.Tag), Fecha3.FechaCadena).Tables("Table")

            If tblCotizacion.Rows.Count <> 0 Then

                ' TxtMonedaBase of these boxes is what the generation receives. The reports
                ' convert TxtMoneda1.Text with CDec, so they stop with a message when no rate was
                ' loaded and the box is empty.
                TxtMoneda1.TextoSQL(CStr(CDec(tblCotizacion.Rows(0).Item("COTIZACION1VENTA"))))
                TxtMoneda2.TextoSQL(CStr(CDec(tblCotizacion.Rows(0).Item("COTIZACION2VENTA"))))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha3.Text)
            End If

        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
            tblCotizacion.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' A DECIMALES value of 0 means whole amounts. Any other value, for example 3, still yields the
    ''' program-wide CANDECIMALESIMPORTE rather than the stored count.
    ''' </summary>
    Private Sub DecimalMoneda()
        If Funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", CStr(Val(TextBox8.Tag)), EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
#End Region

#Region "Facturas Ingresas"
    ''' <summary>
    ''' Runs the same validation and condition as generation, but with no closed-period check and no
    ''' confirmation before the report opens.
    ''' </summary>
    Private Sub cmdGastos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGastos.Click
        If Validaciones() = True Then
            Call ArmarCondicion()
            InfCompras()
        End If
    End Sub
#End Region

#Region "Facturas Sin Forma de Pago"
    Private Sub cmdpago_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdpago.Click
        If Validaciones() = True Then
            Call ArmarCondicion()
            InfFormaPago()
        End If
    End Sub
#End Region

#Region "Facturas Ingresas"
    ''' <summary>
    ''' Opens the purchase VAT report for the Fecha1 to Fecha2 period in a new maximized viewer,
    ''' passing the branch descriptions from Label23 and Label22, condicion, the currency code and
    ''' the first exchange rate.
    ''' </summary>
    Private Sub InfCompras()

        If TxtMoneda1.Text = "" Then
            Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha3.Text)
            Exit Sub
        End If
        ' Ver and reporte are not declared in this class; each call replaces them with new
        ' instances.
        Ver = New VerInformes
        reporte = New Reportes.infComprasIVA

        reporte.SetDataSource(informe.InfControlFacturasProveedores(Me.Label23.Text, Me.Label22.Text, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, condicion, CLng(Val(TextBox8.Tag)), CDec(TxtMoneda1.Text)))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized

        Ver.Show()
    End Sub
#End Region

#Region "Facturas Sin Forma de Pago"
    ''' <summary>
    ''' The unpaid-invoice report takes the same period, currency and first rate plus canDecimales.
    ''' Here condicion is the last argument, while InfCompras passes it before the currency.
    ''' </summary>
    Private Sub InfFormaPago()
        If TxtMoneda1.Text = "" Then
            Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha3.Text)
            Exit Sub
        End If
        Ver = New VerInformes
        reporte = New Reportes.infControlCargaCompraSinFormaPago

        reporte.SetDataSource(informe.infControlCargaComprasSinFormaPago(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, CLng(Val(TextBox8.Tag)), CDec(TxtMoneda1.Text), Me.canDecimales, condicion))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte

        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
#End Region

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged

    End Sub
End Class
