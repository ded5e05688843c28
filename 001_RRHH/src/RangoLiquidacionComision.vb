' Collects a date range inside one month, plus optional from/to ranges of branch, department,
' division and employee, and opens the commission settlement report for them. The Mostrar button
' runs Validaciones, then ArmarCondicion, which turns the filled ranges into SQL fragments in
' condicion, then infLiquidacion. infLiquidacion loads the default currency and its quotes into
' fields and hands everything to InfLiquidacionComision as the report's data source. Each range
' box accepts only characters found in StringCadena, moves on with Enter, calls Buscar_Tabla on
' '*', and shares an Up/Down focus ring with the two date fields. On load the form sets defaults
' and restores its window state and colours from ElriVo.xml; on closing it writes them back.
Imports Reportes

''' <summary>
''' Criteria form for the commission settlement report. The window state and the two gradient
''' colours persist in ElriVo.xml beside the executing assembly, as "add" entries under
''' configuration/Usuario keyed by the form name, name &amp; "Color1" and name &amp; "Color2".
''' </summary>
Public Class RangoLiquidacionComision
    Inherits System.Windows.Forms.Form
#Region " Código generado por el Diseñador de Windows Forms "
    ''' <summary>
    ''' SQL fragment that ArmarCondicion rebuilds on each Mostrar click and infLiquidacion passes
    ''' on. Limpiar empties it.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Name of the top-left gradient colour, refreshed by ColorChanged.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal places passed to the report, set by DecimalMoneda to 0 or CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    ''' <summary>
    ''' Passed to InfLiquidacionComision along with tipo; the shown code never assigns either one.
    ''' </summary>
    Dim importe As Decimal
    Dim tipo As Integer
    ''' <summary>
    ''' 1 when FlatCheckBox1 is checked at report time, else 0.
    ''' </summary>
    Dim titulo As Integer
    ''' <summary>
    ''' Currency key of the first row from Predeterminado. MonedaCotizacion reads it, so
    ''' MonedaPredeterminada must set it first.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' 1 when FlatCheckBox2 is checked at report time, else 0.
    ''' </summary>
    Dim Incluir As Integer
    ''' <summary>
    ''' Selling quotes held as text and filled by MonedaCotizacion from COTIZACION1VENTA and
    ''' COTIZACION2VENTA.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String

#End Region
#Region " Seccion de Codigo "
    ''' <summary>
    ''' Color1 and Color2 are set only here, when a picker raises ColorChanged.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints first, so OnPaintBackground picks up the new picker colours straight away.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of a plain fill. A zero-size client area, as when the form is minimised, makes the
    ''' brush constructor throw. The empty Catch then leaves the background unpainted, and Finally
    ''' still disposes any brush that was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim direccion As System.Drawing.Brush = Nothing
        Try
            direccion = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(direccion, Me.ClientRectangle)
        Catch
        Finally
            If Not direccion Is Nothing Then
                direccion.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so a resize needs a full repaint or the old bands
    ''' would stay stretched over the new area.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Restores the saved state. Each "add" child of configuration/Usuario is tested against three
    ''' keys: the form name, name &amp; "Color1" and name &amp; "Color2". A value of "1" for the
    ''' form name maximises the form, and any other value sets Normal. A key that is absent leaves
    ''' that setting as it was.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim ruta2 As String = ensamblado.Location

        Dim directorio2 As String = System.IO.Path.GetDirectoryName(ruta2)
        '''direccion del archivo xml me.name indica el nombre del formulario
        Dim archivo2 As New System.IO.FileInfo(directorio2 & "\ElriVo.xml")
        ' Load throws if ElriVo.xml is missing or malformed, and nothing here catches it, so the
        ' exception leaves _Load.
        Dim documento2 As New System.Xml.XmlDocument()
        'carga del decumnto
        documento2.Load(archivo2.FullName)
        '''un solo recorrido de nodos por ser windows form
        Dim miNodo2 As Xml.XmlNode
        ' Needs both the configuration and Usuario elements. Every "add" node must carry key and
        ' value attributes, because GetNamedItem returns Nothing for a missing attribute and
        ' .Value would then throw.
        For Each miNodo2 In documento2("configuration")("Usuario")
            If miNodo2.Name = "add" Then
                If miNodo2.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If miNodo2.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' Color names are the form Color.Name produces, a known colour name or an ARGB hex
                ' string, and the same form _Closing writes.
                If miNodo2.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(miNodo2.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If miNodo2.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(miNodo2.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones. It overwrites the values of entries that already exist and then
    ''' saves the whole document. It creates no entry, so a key absent from the file is never
    ''' stored. It runs on every close attempt, before the close is final.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim ruta2 As String = ensamblado.Location

        Dim directorio2 As String = System.IO.Path.GetDirectoryName(ruta2)
        '''direccion del archivo xml me.name indica el nombre del formulario
        Dim archivo2 As New System.IO.FileInfo(directorio2 & "\ElriVo.xml")
        Dim documento2 As New System.Xml.XmlDocument()
        'carga del decumnto
        documento2.Load(archivo2.FullName)
        '''un solo recorrido de nodos por ser windows form
        Dim miNodo2 As Xml.XmlNode
        For Each miNodo2 In documento2("configuration")("Usuario")
            If miNodo2.Name = "add" Then
                If miNodo2.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Minimised counts as not maximised, so it is stored as "0" and restored as
                    ' Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        miNodo2.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        miNodo2.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If miNodo2.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    miNodo2.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If miNodo2.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    miNodo2.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Rewrites the file next to the executing assembly, so the process needs write access to
        ' that folder or the close raises an exception.
        documento2.Save(archivo2.FullName)
    End Sub

    ''' <summary>
    ''' Attached by Texto through AddHandler to the form's KeyPress. Escape (27) closes the form,
    ''' and every other key is ignored.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        Select Case keyascii
            Case 27
                Call Me.Close()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Restores the blank criteria. Both default checkboxes and RadioButton1 are set here, so
    ''' infLiquidacion sees titulo 1, Incluir 0 and visualizar 0 until the user changes them.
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
        TextBox9.Text = ""
        TextBox10.Text = ""
        ' The description labels are cleared together with their boxes, so a stale name never
        ' stays beside an empty number.
        Me.Label2.Text = ""
        Me.Label4.Text = ""
        Me.Label6.Text = ""
        Me.Label8.Text = ""
        Me.Label11.Text = ""
        Me.Label13.Text = ""
        Me.Label21.Text = ""
        Me.Label22.Text = ""
        FlatCheckBox1.Checked = True
        FlatCheckBox2.Checked = False
        RadioButton1.Checked = True
        ' The dates are built from their parts, so any culture gives the same days. In February
        ' 2024 they are 01/02/2024 and 29/02/2024, because DaysInMonth returns 29.
        Fecha1.FechaDate = New Date(Now.Year, Now.Month, 1)
        Fecha2.FechaDate = New Date(Now.Year, Now.Month, DateTime.DaysInMonth(Now.Year, Now.Month))
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips in code. Range pairs run branch (TextBox10 from, TextBox9 to),
    ''' department (1, 2), division (5, 6) and employee (3, 4).
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label20.Text = "Desde Sucursal"
        Label19.Text = "Hasta Sucursal"

        FlatCheckBox1.Text = "Visualizar Parámetros de Selección"
        cmdGenerar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' Texto runs once per Load, so Salir is attached once.
        AddHandler Me.KeyPress, AddressOf Salir

    End Sub

    ''' <summary>
    ''' Configuraciones runs last, so the stored window state and colours override anything set
    ''' before it.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Limpiar()
        Call Texto()
        Configuraciones()
    End Sub


    ''' <summary>
    ''' The order matters: condicion is rebuilt only after validation passes, and infLiquidacion
    ''' reads it right away.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() = True Then
            ArmarCondicion()
            infLiquidacion()
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter (13) moves on to Fecha2. '*' (42) shows the control's Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If keyascii = 13 Then
            Fecha2.Focus()
        End If

        If keyascii = 42 Then
            Call Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enter moves on to the branch 'from' box, TextBox10.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If keyascii = 13 Then
            TextBox10.Focus()
        End If

        If keyascii = 42 Then
            Call Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Sets keyascii to 0 for any character missing from StringCadena, and a 0 ends with e.Handled,
    ''' so the character never reaches the box. Enter and '*' are tested only in the Else branch, so
    ''' they act only if StringCadena contains them.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(keyascii))) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                Me.TextBox9.Focus()
            End If

            If keyascii = 42 Then
                ' The pick is read back from Campo_clave_tablas, Campo_numero_tablas and
                ' Campo_descripcion_tablas, and a zero key counts as no pick. The key goes to Tag,
                ' the visible number to Text and the name to the label.
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                ' Swallows the '*' itself, so it is not typed into the box after the lookup.
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as TextBox10 for the branch 'to' box. Enter goes on to the department 'from'
    ''' box.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(keyascii))) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                Me.TextBox1.Focus()
            End If

            If keyascii = 42 Then
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox9.Tag = Campo_clave_tablas
                    TextBox9.Text = Campo_numero_tablas
                    Label21.Text = Campo_descripcion_tablas
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Department 'from' box. Enter goes to TextBox2, and '*' looks up DEPARTAMENTOEMPRESA.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(keyascii))) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                Me.TextBox2.Focus()
            End If

            If keyascii = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Department 'to' box. Enter jumps to the division 'from' box, TextBox5.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(keyascii))) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                Me.TextBox5.Focus()
            End If

            If keyascii = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Division 'from' box. Enter goes to TextBox6, and '*' looks up DIVISIONEMPRESA.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(keyascii))) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                Me.TextBox6.Focus()
            End If

            If keyascii = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Division 'to' box. Enter jumps to the employee 'from' box, TextBox3.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(keyascii))) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                Me.TextBox3.Focus()
            End If

            If keyascii = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Employee 'from' box. The lookup adds the name, identity document and IPS columns to the
    ''' search list.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(keyascii))) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                Me.TextBox4.Focus()
            End If
            If keyascii = 42 Then
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' The label text comes from a second query that trims and joins APELLIDO and
                    ' NOMBRE by key, not from Campo_descripcion_tablas.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                keyascii = 0
            End If
        End If

        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Employee 'to' box. It ends the Enter chain by focusing cmdGenerar.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, CStr(Chr(keyascii))) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                cmdGenerar.Focus()
            End If
            If keyascii = 42 Then
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                keyascii = 0
            End If
        End If

        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Up/Down move through the same order as Enter, and the ends wrap: Up from Fecha1 goes to
    ''' TextBox4 and Down from TextBox4 returns to Fecha1. e.Handled keeps the control from also
    ''' acting on the arrow itself.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' After each validation of a date box, the control's Mensaje text is passed to Mensaje.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Call Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Call Mensaje(Fecha2.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' Each range box sends the box, its label, number column, table, description column and
    ''' EmpCodigo to descripcion_rango. Mensaje receives the result.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox9, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Returns True only when both dates are present, fall in the same month and year, and run
    ''' forward. Each range pair with both ends filled must also be in order. A check that fails
    ''' shows a message, moves focus to the offending field and stops there.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha", Nothing)
            Fecha1.Focus()
            Return False
        ElseIf Fecha2.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha", Nothing)
            Fecha2.Focus()
            Return False
        Else
            If Fecha1.FechaCadena <> "" Then
                ' Example: 15/01/2024 to 03/02/2024 fails because the months differ, and only
                ' Fecha2 is cleared for re-entry.
                If Not (Fecha1.FechaDate.Month = Fecha2.FechaDate.Month) Or Not (Fecha1.FechaDate.Year = Fecha2.FechaDate.Year) Then
                    Call Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta", Nothing)
                    Fecha2.ResetText()
                    Fecha2.Focus()
                    Return False
                End If
            End If
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Call Mensaje("La fecha debe ser mayor", Nothing)
                Fecha2.Focus()
                Return False
            Else
                ' A range with one end empty is accepted as an open bound. The comparison is VB's
                ' string comparison of the raw text, not a numeric one.
                If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
                    If TextBox9.Text < TextBox10.Text Then
                        Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                        TextBox9.Focus()
                        Return False
                    End If
                End If
                If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
                    If TextBox2.Text < TextBox1.Text Then
                        Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                        TextBox2.Focus()
                        Return False
                    End If
                End If
                If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
                    If TextBox6.Text < TextBox5.Text Then
                        Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                        TextBox6.Focus()
                        Return False
                    End If
                End If
                If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
                    If TextBox4.Text < TextBox3.Text Then
                        Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                        TextBox4.Focus()
                        Return False
                    End If
                End If
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside the quoted literal in condicion, e.g.
    ''' O'Brien becomes O''Brien.
    ''' </summary>
    Private Function SinComillas(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Every fragment starts with "AND", so condicion reads only as a continuation of another
    ''' condition. With no range filled it stays empty. The aliases SS, D, DI and E must exist in
    ''' the query that receives it. Example: TextBox10 "2" and TextBox9 "5" give "AND SS.NUMSUCURSAL
    ''' &gt;= '2' AND SS.NUMSUCURSAL &lt;= '5' ".
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            ' Values are compared as quoted text, which matches the string check in Validaciones.
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & SinComillas(TextBox10.Text) & "' AND SS.NUMSUCURSAL <= '" & SinComillas(TextBox9.Text) & "' "
        ElseIf TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & SinComillas(TextBox10.Text) & "'"
        ElseIf TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & SinComillas(TextBox9.Text) & "' "
        End If

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "
        ElseIf TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & SinComillas(TextBox1.Text) & "'"
        ElseIf TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & SinComillas(TextBox2.Text) & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "
        ElseIf TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & SinComillas(TextBox5.Text) & "'"
        ElseIf TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & SinComillas(TextBox6.Text) & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "
        ElseIf TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO >= '" & SinComillas(TextBox3.Text) & "'"
        ElseIf TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.NUMEMPLEADO <= '" & SinComillas(TextBox4.Text) & "' "
        End If
    End Sub

    ''' <summary>
    ''' Looks up DECIMALES for MONEDA1 and gives canDecimales 0 when the lookup returns 0, otherwise
    ''' CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub


    ''' <summary>
    ''' Each call creates a new viewer and a new report, so every Mostrar click opens another
    ''' maximised window.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim hasta As String = Fecha2.FechaCadena
        ' CDate parses with the current culture and throws if FechaCadena cannot be read as a
        ' date.
        Dim fechaFin As Date = CDate(hasta)

        Ver = New VerInformes
        reporte = New Reportes.InfPlanillaLiquidacionComision
        Dim iddep1 As Integer
        Dim iddep2 As Integer
        Dim idemp1 As Integer
        Dim idemp2 As Integer

        ' Sets codmoneda, canDecimales and both quotes before SetDataSource reads them. If there
        ' is no default currency or no quote, or a lookup fails, only a message is shown. The
        ' report still runs with whatever values these fields already held.
        MonedaPredeterminada()

        ' The department and employee ids are always 0 here. Ranges reach the report only through
        ' condicion.
        iddep1 = 0
        iddep2 = 0
        idemp1 = 0
        idemp2 = 0

        If FlatCheckBox1.Checked = True Then
            titulo = 1
        Else
            titulo = 0
        End If

        If FlatCheckBox2.Checked = True Then
            Incluir = 1
        Else
            Incluir = 0
        End If

        ' 0 for RadioButton1, 1 for RadioButton2, 2 for RadioButton3. If none is checked it stays
        ' 0.
        Dim visualizar As Integer = 0
        If RadioButton2.Checked Then
            visualizar = 1
        ElseIf RadioButton3.Checked Then
            visualizar = 2
        End If

        ' Each range is passed for display as number, two spaces and description, e.g. "3
        ' Ventas". An empty pair gives just "  ".
        reporte.SetDataSource(informe.InfLiquidacionComision(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox10.Text & "  " & Label22.Text, TextBox9.Text & "  " & Label21.Text, TextBox1.Text & "  " & Label2.Text, TextBox2.Text & "  " & Label4.Text, TextBox5.Text & "  " & Label11.Text, TextBox6.Text & "  " & Label13.Text, TextBox3.Text & "  " & Label6.Text, TextBox4.Text & "  " & Label8.Text, DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRAS30, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, IPS, ANTICIPO, INDEMNIZACION, PREAVISO, VACACIONESCAUSADAS, VACACIONESVENCIDAS, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, AGUINALDOPROPORCIONAL, CLIENTES, TIGO, UNIFORME, ALTERNATIVA, FACU, PRESTAMOS, MEDICO, MUTUAL, MUESTRARIO, COMISIONVENTA, COMISIONADMINISTRACION, OTROS, CONTABILIDAD, NEGRO50, NEGRO100, importe, tipo, canDecimales, condicion, EmpCodigo, iddep1, iddep2, idemp1, idemp2, titulo, Incluir, codmoneda, cotizacion1, cotizacion2, visualizar, UsuCodigo, SucCodigo, MDI.ProgressBar1))

        ' The group tree is hidden before the source is set and the viewer is shown.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub


    ''' <summary>
    ''' Takes the first row Predeterminado returns as the default currency. An exception is shown,
    ''' leaving codmoneda and the dependent fields unchanged.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        ' Only Rows(0) is used, so when several currencies come back, the order Predeterminado
        ' returns decides which one is taken.
        Dim dtMoneda As New DataTable
        Try
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")

            If dtMoneda.Rows.Count <> 0 Then
                codmoneda = dtMoneda.Rows(0).Item("CODMONEDA")
                ' DecimalMoneda and MonedaCotizacion run only after codmoneda is set, because the
                ' quote query needs it.
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Call Mensaje("No existe una moneda predeterminada", Nothing)
            End If
        Catch ex As Exception
            Call Mensaje(ex.Message, Nothing)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Reads the selling quotes for the end date, Fecha2. An error is shown and the quotes stay as
    ''' they were.
    ''' </summary>
    Private Sub MonedaCotizacion()
        ' Finally disposes whichever table was last assigned, whether the query succeeded or not.
        Dim dtcotizacion As New DataTable
        Try
            dtcotizacion = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            If dtcotizacion.Rows.Count <> 0 Then
                ' CDec throws on a null or non-numeric column. The Catch then shows the message,
                ' and a failure on the second quote leaves the first one already updated.
                cotizacion1 = CDec(dtcotizacion.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtcotizacion.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Call Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text, Nothing)
            End If
        Catch ex As Exception
            Call Mensaje(ex.Message, Nothing)
        Finally
            dtcotizacion.Dispose()
        End Try
    End Sub

#End Region
End Class
