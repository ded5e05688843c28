' A Windows Forms screen that collects a date range and optional from/to bounds for branch,
' department, division and employee, then opens a Crystal Reports report of premiums and advances
' built from those values. Each bound box keeps only the characters found in StringCadena. In each
' box, Enter and the arrow keys move focus, '*' opens a table lookup, and leaving the box asks
' funcion.descripcion_rango for the matching description. Generar runs Validaciones, then
' ArmarCondicion fills the shared condicion string, then InfPlanillaAdelantoPremios hands the
' dates, the raw box texts and condicion to informe.PLANILLAPREMIOSADELANTOS and shows the result
' in a VerInformes window. The window state and the two gradient colours are read from ElriVo.xml
' on load and written back to it on close.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Public Class PlanillaPremiosAdelantos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filter fragment rebuilt by ArmarCondicion and passed unchanged to the report query; Limpiar
    ''' resets it to an empty string.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Holds the Color.Name text of TopLeftColor's colour.
    ''' </summary>
    Dim Color1 As String
    ''' <summary>
    ''' Holds the Color.Name text of BottomRightColor's colour.
    ''' </summary>
    Dim Color2 As String
    ''' <summary>
    ''' Set by DecimalMoneda to either 0 or CANDECIMALESIMPORTE, depending on the DECIMALES value
    ''' stored for the currency.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    ''' <summary>
    ''' Set by the right-click prompt on cmdMostrar: 1 when the answer is exactly "2", otherwise 0.
    ''' </summary>
    Dim tipo As Integer

    Public Sub New()
        MyBase.New()
        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Color1 and Color2 only change here. _Closing writes the pickers' current colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh repaints the background gradient with the new picker colours before their names
        ' are cached.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient that runs from TopLeftColor at the
    ''' top-left corner to BottomRightColor at the bottom-right, in place of the default flat fill.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim pincel As Brush
        ' Any exception while building the brush or filling is caught and ignored, so painting
        ' does not abort; Finally disposes the brush whenever one was created.
        Try
            pincel = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(pincel, Me.ClientRectangle)
        Catch
        Finally
            If Not pincel Is Nothing Then
                pincel.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The gradient is computed from ClientRectangle, so a size change must force a full
        ' repaint; otherwise areas drawn at the old size would keep the old stripes.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Under configuration/Usuario,
    ''' the "add" entry keyed by the form Name holds "1" for maximized; any other value means
    ''' normal. Keys Name+"Color1" and Name+"Color2" hold colour names for the gradient.
    ''' </summary>
    Private Sub Configuraciones()
        ' Builds the settings path from the folder of the running assembly's file. Nothing in this
        ' method catches errors, so a missing file or a missing configuration/Usuario element
        ' raises an exception here.
        Dim MiAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Fichero As String = MiAssembly.Location
        Dim Directorio As String = IO.Path.GetDirectoryName(Fichero)
        Dim InfoFich As New System.IO.FileInfo(Directorio & "\ElriVo.xml")
        Dim Doc As New Xml.XmlDocument

        Doc.Load(InfoFich.FullName)

        Dim Nodo As Xml.XmlNode
        ' Visits every child of Usuario and ignores nodes other than "add". The three keys
        ' compared are distinct, so one entry matches at most one of them. An "add" without a key
        ' or value attribute makes GetNamedItem return Nothing, and reading .Value then throws.
        For Each Nodo In Doc("configuration")("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = (Name.ToString + "Color1") Then
                    TopLeftColor.Color = ColorDesdeNombre((Nodo.Attributes.GetNamedItem("value").Value.ToString))
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = (Name.ToString + "Color2") Then
                    BottomRightColor.Color = ColorDesdeNombre((Nodo.Attributes.GetNamedItem("value").Value.ToString))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones. It reloads the same file, overwrites only the value attribute of
    ''' "add" entries whose key already matches, and saves. Keys missing from the file are never
    ''' created, yet the file is still saved on every close.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim MiAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Fichero As String = MiAssembly.Location
        Dim Directorio As String = IO.Path.GetDirectoryName(Fichero)
        Dim InfoFich As New System.IO.FileInfo(Directorio & "\ElriVo.xml")
        Dim Doc As New Xml.XmlDocument

        Doc.Load(InfoFich.FullName)

        Dim Nodo As Xml.XmlNode
        For Each Nodo In Doc("configuration")("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    ' Minimized is stored as "0", the same as Normal, so the next load restores a
                    ' normal window.
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If Nodo.Attributes.GetNamedItem("key").Value = (Name.ToString + "Color1") Then
                    ' Color.Name yields the known colour name, or a hex ARGB string for an unnamed
                    ' colour; this text is what Configuraciones later passes to ColorDesdeNombre.
                    Nodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = (Name.ToString + "Color2") Then
                    Nodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Saving happens even when no key matched, which rewrites the file with its previous
        ' content.
        Doc.Save(InfoFich.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Texto attaches this handler to the form's KeyPress; character code 27 is Escape, and it
        ' closes the form.
        Dim key As Short = Asc(e.KeyChar)
        If key = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Empties condicion, all eight bound boxes and their description labels, then sets the date
    ''' range to the whole current month.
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
        TextBox7.Text = ""
        TextBox8.Text = ""

        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label17.Text = ""
        Label18.Text = ""
        ' Day 01 of the current month; the month and year come from Now without zero padding, for
        ' example "01/4/" followed by the year.
        Fecha1.Text = ("01" + "/" + Now.Month.ToString + "/" + Now.Year.ToString)
        ' Last day of the month from Date.DaysInMonth: month 2 of a leap year gives "29/2/"
        ' followed by the year, and a 30-day month gives day 30.
        Fecha2.Text = ((Date.DaysInMonth(Now.Year, Now.Month).ToString + "/" + Now.Month.ToString) + "/" + Now.Year.ToString)
    End Sub

    Private Sub Texto()
        ' Captions are set in code, so designer text for these labels is overwritten on load.
        Label16.Text = "Desde Sucursal*"
        Label15.Text = "Hasta Sucursal*"
        Label1.Text = "Desde Departamento*"
        Label3.Text = "Hasta Departamento*"
        Label5.Text = "Desde Empleado*"
        Label7.Text = "Hasta Empleado*"

        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde División*"
        Label12.Text = "Hasta División*"

        cmdMostrar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"

        'Tool
        Tool.SetToolTip(cmdMostrar, "Muestra el Informe")
        ' Each tooltip is attached to one specific button.
        Tool.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        ' Only _Load calls Texto; a second call would attach Salir again, and Escape would then
        ' run it twice.
        AddHandler KeyPress, AddressOf Salir
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Configuraciones runs last, so the saved window state and colours take precedence over
        ' designer defaults and over anything set earlier in this sequence.
        Call AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        ' ArmarCondicion must come before InfPlanillaAdelantoPremios because the report reads
        ' condicion. When Validaciones returns False, both are skipped and condicion keeps its
        ' previous value.
        If Validaciones() = True Then
            Call ArmarCondicion()
            Call InfPlanillaAdelantoPremios()
        End If
    End Sub


    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Call Limpiar()

    End Sub

    ''' <summary>
    ''' Enter (13) moves to Fecha2, and '*' (42) shows Fecha1's Mensaje text instead of opening a
    ''' lookup. The key is not marked handled, so the character still reaches the date control.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = 13 Then
            Fecha2.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = 13 Then
            ' Enter on the second date continues into the branch boxes, starting with TextBox8.
            TextBox8.Focus()
        End If
        If key = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' All eight bound boxes follow this pattern. A character absent from StringCadena has key set
    ''' to 0 and is swallowed. Enter and '*' are tested only in the Else branch, so they work only
    ''' if StringCadena contains them. Enter moves to the next box and selects its text. '*' opens
    ''' Buscar_Tabla and is always swallowed.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox7.Focus()
                TextBox7.Select()
                TextBox7.SelectAll()
            End If
            If key = 42 Then
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
                ' The pick is read from Campo_clave_tablas after the lookup. A key that converts
                ' to 0 leaves the box, its Tag and Label18 unchanged.
                If CDbl(Campo_clave_tablas) <> 0 Then
                    ' Tag keeps the internal key while Text shows the visible number;
                    ' ArmarCondicion and the report read only Text.
                    TextBox8.Tag = Campo_clave_tablas
                    TextBox8.Text = Campo_numero_tablas
                    Label18.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Branch Hasta box. Enter moves on to TextBox1, and a lookup pick fills Label17.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
            End If
            If key = 42 Then
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label17.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Department Desde box. A pick from DEPARTAMENTOEMPRESA fills Label2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
            End If
            If key = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Department Hasta box. Enter jumps to TextBox5, the division Desde box, not to TextBox3.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
            End If
            If key = 42 Then
                Call Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Division Desde box. Lookups use DIVISIONEMPRESA, and a pick fills Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
            End If
            If key = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Division Hasta box. Enter continues to TextBox3, the employee Desde box.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
            End If
            If key = 42 Then
                Call Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Employee Desde box. The lookup also shows the NOMBRE, DOCUMENTOIDENTIDAD and NUMEROIPS
    ''' columns with their captions.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
            End If
            If key = 42 Then
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", _
                                  "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' Label6 comes from a second query that trims and joins APELLIDO and NOMBRE
                    ' for the chosen key, not from Campo_descripcion_tablas; Val turns a
                    ' non-numeric key into 0.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)

                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Employee Hasta box, the last bound box. Enter moves focus to the Generar button.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                cmdMostrar.Focus()
            End If
            If key = 42 Then
                Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", , , , "NOMBRE", "Nombre", _
                                  "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' The Up and Down arrows walk a closed ring: Fecha1, Fecha2, TextBox8, TextBox7, TextBox1,
    ''' TextBox2, TextBox5, TextBox6, TextBox3, TextBox4, then back to Fecha1. Each handler sets
    ''' Handled so the control does not also act on the arrow.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        If e.KeyCode = Keys.Up Then
            ' Up from the first field wraps around to the last employee box.
            TextBox4.Focus()
            TextBox4.Select()
            TextBox4.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            Fecha2.Focus()
            Fecha2.Select()
            Fecha2.SelectAll()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Fecha2 sits between Fecha1 and TextBox8 in the arrow ring.
    ''' </summary>
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        If e.KeyCode = Keys.Up Then
            Fecha1.Focus()
            Fecha1.Select()
            Fecha1.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox8.Focus()
            TextBox8.Select()
            TextBox8.SelectAll()
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        If e.KeyCode = Keys.Up Then
            Fecha2.Focus()
            Fecha2.Select()
            Fecha2.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox7.Focus()
            TextBox7.Select()
            TextBox7.SelectAll()
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox8.Focus()
            TextBox8.Select()
            TextBox8.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox1.Focus()
            TextBox1.Select()
            TextBox1.SelectAll()
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The department Desde box sits between the branch Hasta box and the department Hasta box.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox7.Focus()
            TextBox7.Select()
            TextBox7.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox2.Focus()
            TextBox2.Select()
            TextBox2.SelectAll()
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox1.Focus()
            TextBox1.Select()
            TextBox1.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox5.Focus()
            TextBox5.Select()
            TextBox5.SelectAll()
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox2.Focus()
            TextBox2.Select()
            TextBox2.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox6.Focus()
            TextBox6.Select()
            TextBox6.SelectAll()
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox5.Focus()
            TextBox5.Select()
            TextBox5.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox3.Focus()
            TextBox3.Select()
            TextBox3.SelectAll()
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox6.Focus()
            TextBox6.Select()
            TextBox6.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            TextBox4.Focus()
            TextBox4.Select()
            TextBox4.SelectAll()
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox3.Focus()
            TextBox3.Select()
            TextBox3.SelectAll()
            e.Handled = True
        End If
        If e.KeyCode = Keys.Down Then
            ' Down from the last box wraps around to Fecha1, closing the ring.
            Fecha1.Focus()
            Fecha1.Select()
            Fecha1.SelectAll()
            e.Handled = True
        End If
    End Sub

    '-----VALIDATED
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Leaving a date field passes its Mensaje text to Mensaje, the same text that '*' shows.
        Call Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Call Mensaje(Fecha2.Mensaje)
    End Sub

    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        ' On leaving a box, descripcion_rango receives the box, its label, the number column, the
        ' table, the description column and EmpCodigo; its returned text goes to Mensaje.
        Call Mensaje(funcion.descripcion_rango(TextBox8, Label18, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox7, Label17, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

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
        ' For employees the description expression is APELLIDO +' '+ NOMBRE without RTRIM, unlike
        ' the expression used after a '*' lookup.
        Call Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Call Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which focuses the failing field
    ''' and returns False. Both dates are required. Equal dates pass; only a Fecha2 earlier than
    ''' Fecha1 fails. Each from/to pair is compared only when both boxes are filled, so a one-sided
    ''' bound or an empty pair always passes.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Call Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If

        'rango de fechas

        If Fecha2.FechaDate < Fecha1.FechaDate Then
            ' Reached only when Fecha2 is strictly earlier; the same day in both fields is
            ' accepted.
            Call Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If

        'VALIDACION DE LIMITES DE CODIGOS DE SUCURSAL
        If TextBox8.Text.Length <> 0 And TextBox7.Text.Length <> 0 Then
            'validar que el numero hasta no sea menor que el numero desde

            If TextBox7.Text < TextBox8.Text Then
                ' The two box texts are compared with the string less-than operator; equal codes
                ' pass.
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox7.Focus()
                Return False
            End If

        End If
        'VALIDACION DE LIMITES DE CODIGOS DE DEPARTAMENTO
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            'validar que el numero hasta no sea menor que el numero desde

            If TextBox2.Text < TextBox1.Text Then
                ' Department pair: focus returns to the Hasta box, TextBox2.
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If

        End If
        'VALIDACION DE LIMITES DE CODIGOS DE DIVISION
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            'validar que el numero hasta no sea menor que el numero desde

            If TextBox6.Text < TextBox5.Text Then
                ' Division pair: focus returns to TextBox6.
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If

        End If
        'VALIDACION DE LIMITES DE CODIGOS DE EMPLEADO
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            'validar que el numero hasta no sea menor que el numero desde

            If TextBox4.Text < TextBox3.Text Then
                ' Employee pair: focus returns to TextBox4.
                Call Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False
            End If

        End If
        ' Reached only when every date and pair check has passed.
        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value fits inside a '...' SQL literal; "a'b" becomes
    ''' "a''b".
    ''' </summary>
    Private Function Comillas(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    Private Sub ArmarCondicion()
        ' Rebuilt from scratch on each call. For each of the four pairs at most one branch fires:
        ' both filled adds a >= and <= range, only Desde adds >=, only Hasta adds <=, and neither
        ' adds nothing. Every fragment starts with AND and uses the aliases SS, D, DI or E.
        ' Example: TextBox8 = "2" with TextBox7 empty gives AND SS.NUMSUCURSAL >= '2'.
        condicion = ""
        'VALIDACION DE LIMITES DE CODIGOS DE SUCURSAL
        If TextBox8.Text.Length <> 0 And TextBox7.Text.Length <> 0 Then
            'rango de sucursales
            condicion = condicion + "AND SS.NUMSUCURSAL >= '" + Comillas(TextBox8.Text) + "' AND SS.NUMSUCURSAL <= '" + Comillas(TextBox7.Text) + "' "
        End If
        'rango de sucursales
        If TextBox8.Text.Length <> 0 And TextBox7.Text.Length = 0 Then
            'sucursales desde un limite
            condicion = condicion + "AND SS.NUMSUCURSAL >= '" + Comillas(TextBox8.Text) + "'"
        End If
        'rango de sucursales
        If TextBox8.Text.Length = 0 And TextBox7.Text.Length <> 0 Then
            'sucursales hasta un limite
            condicion = condicion + "AND SS.NUMSUCURSAL <= '" + Comillas(TextBox7.Text) + "' "
        End If


        'VALIDACION DE LIMITES DE CODIGOS DE DEPARTAMENTOS
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            'rango de departamentos
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + Comillas(TextBox1.Text) + "' AND D.NUMDEPARTAMENTO <= '" + Comillas(TextBox2.Text) + "' "
        End If
        'rango de departamentos
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            'departamentos desde un limite
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" + Comillas(TextBox1.Text) + "'"
        End If
        'rango de departamentos
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            'departamentos hasta un limite
            condicion = condicion + "AND D.NUMDEPARTAMENTO <= '" + Comillas(TextBox2.Text) + "' "
        End If

        'VALIDACION DE LIMITES DE CODIGOS DE DIVISIONES
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            'rango de divisiones
            condicion = condicion + "AND DI.NUMDIVISION >= '" + Comillas(TextBox5.Text) + "' AND DI.NUMDIVISION <= '" + Comillas(TextBox6.Text) + "' "
        End If
        'rango de divisiones
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            'divisiones desde un limite
            condicion = condicion + "AND DI.NUMDIVISION >= '" + Comillas(TextBox5.Text) + "'"
        End If
        'rango de divisiones
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            'divisiones hasta un limite
            condicion = condicion + "AND DI.NUMDIVISION <= '" + Comillas(TextBox6.Text) + "' "
        End If

        'VALIDACION DE LIMITES DE CODIGOS DE EMPLEADOS
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            'rango de empleados
            condicion = condicion + "AND E.NUMEMPLEADO >= '" + Comillas(TextBox3.Text) + "' AND E.NUMEMPLEADO <= '" + Comillas(TextBox4.Text) + "' "
        End If
        'rango de empleados
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            'empleados desde un limite
            condicion = condicion + "AND E.NUMEMPLEADO >= '" + Comillas(TextBox3.Text) + "'"
        End If
        'rango de empleados
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            'empleados hasta un limite
            condicion = condicion + "AND E.NUMEMPLEADO <= '" + Comillas(TextBox4.Text) + "' "
        End If
    End Sub
    ''' <summary>
    ''' Reads the DECIMALES value of the MONEDA row whose NUMMONEDA equals MONEDA1, converted with
    ''' CDbl.
    ''' </summary>
    Private Sub DecimalMoneda()

        If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then

            ' A currency stored with zero decimals gives 0 here.
            canDecimales = 0

        Else

            ' Any nonzero DECIMALES uses CANDECIMALESIMPORTE rather than the looked-up count.
            canDecimales = CANDECIMALESIMPORTE


        End If

    End Sub

    ''' <summary>
    ''' Creates a new viewer and report on every call, so each Generar opens a separate window.
    ''' Branch bounds reach the data only through condicion, while the department, division and
    ''' employee texts are passed both raw and inside condicion.
    ''' </summary>
    Private Sub InfPlanillaAdelantoPremios()
        Ver = New VerInformes
        reporte = New Reportes.PlanillaAdelantosPremios
        ' Runs on each generation, refreshing canDecimales from MONEDA1 before the data is
        ' fetched.
        Call DecimalMoneda()
        ' The date strings are passed as FechaCadena text, the same values Validaciones checked
        ' for emptiness.
        reporte.SetDataSource(informe.PLANILLAPREMIOSADELANTOS(Fecha1.FechaCadena, Fecha2.FechaCadena, _
                                                               TextBox1.Text, TextBox2.Text, _
                                                               TextBox5.Text, TextBox6.Text, _
                                                               TextBox3.Text, TextBox4.Text, condicion, EmpCodigo))

        ' Hides the group tree and maximizes the viewer; Show is modeless, so this form stays
        ' usable while the report is open.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdMostrar_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown

        ' A right click asks for a report type. Only the exact answer "2" sets tipo to 1; "1", any
        ' other text, or a cancelled prompt (which returns an empty string) sets 0. Left clicks
        ' skip this block.
        If e.Button = Windows.Forms.MouseButtons.Right Then

            Dim result As String
            result = InputBox("Ingrese el tipo de reporte" + Chr(13) + Chr(10) + "1 De todos los Empleados con IPS" + Chr(13) + Chr(10) + "2 De todos los Empleados")

            If result = "2" Then

                Me.tipo = 1
            Else

                Me.tipo = 0
            End If

        End If


    End Sub

    ''' <summary>
    ''' Empty handler; typing in the bound boxes triggers nothing here, and descriptions refresh on
    ''' Validated instead.
    ''' </summary>
    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged

    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    ''' <summary>
    ''' Empty, like the other TextChanged handlers; the employee Hasta description is set on
    ''' Validated or after a '*' lookup.
    ''' </summary>
    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

End Class
