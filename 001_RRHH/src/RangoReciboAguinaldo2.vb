' Collects a date range and optional department, division and employee ranges, checks them, and
' turns them into an SQL filter string. That string goes to a receipt data call together with many
' program-wide values, and the result is shown as a report in a maximized viewer window. Load runs
' Limpiar, Texto and Configuraciones in that order, so the window state and colours saved in the
' XML file override the designer defaults; closing writes them back. In every input box, Enter
' moves forward, the arrow keys move through a fixed ring, and the asterisk key opens a lookup
' that fills the box, its Tag and its label. Generation runs Validaciones, then ArmarCondicion,
' then infLiquidacion: condicion carries the filter between the last two, and tipo, set by a right
' click on the generate button, is passed into the data call.
Imports System.Xml
Imports WinPopup.WinPopup

''' <summary>
''' Screen for year-end bonus receipts. It filters by a date range plus optional department,
''' division and employee ranges, and keeps its window state and gradient colours in ElriVo.xml.
''' </summary>
Public Class RangoReciboAguinaldo2
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL text built by ArmarCondicion and read only by infLiquidacion; every clause in it begins
    ''' with AND, and it is empty when all six range boxes are empty.
    ''' </summary>
    Private condicion As String
    ''' <summary>
    ''' Colour name of the top-left picker as of the last ColorChanged; _Closing reads the pickers
    ''' themselves, not this field.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Decimal count passed to the receipt data call; DecimalMoneda sets it just before each call,
    ''' so it is either 0 or the global CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    Private porcentaje As Decimal
    Private importe As Decimal
    ''' <summary>
    ''' Report kind chosen by a right click on cmdGenerar: 1 when the answer is "2", 0 for any other
    ''' answer; it starts at 0 until a right click changes it, and it is passed as CByte(tipo).
    ''' </summary>
    Private tipo As Integer

    Public Sub New()
        ' InitializeComponent has to run before any handler here touches the pickers, date
        ' controls, boxes or labels.
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Colour names of the last change are kept.
    ''' Refresh repaints the gradient with the new colour at once.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Refresh()
        ' Color.Name is a known-colour name for named colours and an eight-digit hex ARGB text for
        ' others; this is the same form of text that _Closing saves to the XML file.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient over the whole client area, from
    ''' the top-left picker's colour to the bottom-right picker's colour; the base OnPaintBackground
    ''' is not called.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim brush As Brush = Nothing
        ' An exception while the brush is built or the fill is made (a zero-size client rectangle,
        ' as when the form is minimized, makes LinearGradientBrush throw) is caught and ignored,
        ' and Finally still disposes any brush that was created.
        Try
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            ' The brush stays Nothing when its constructor throws, so the Nothing test keeps
            ' Dispose from being called on a brush that does not exist.
            If Not brush Is Nothing Then
                brush.Dispose()
            End If
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient is stretched over ClientRectangle, so the whole form is repainted on each
        ' resize to redraw it at the new size.
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. A missing file or a missing
    ''' configuration/Usuario element throws. Entries absent from the file leave the designer
    ''' defaults in place.
    ''' </summary>
    Private Sub Configuraciones()
        Dim asm As Reflection.Assembly
        asm = Reflection.Assembly.GetExecutingAssembly()
        ' The path is built from the executing assembly's location, so the file is looked for
        ' beside the program file, whatever the current directory is.
        Dim fii As New IO.FileInfo(IO.Path.GetDirectoryName(asm.Location) + "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(fii.FullName)
        Dim nod As XmlNode
        ' Only add children are used. Keys are matched against the form's Name, so one file can
        ' hold entries for many forms: Name for the window state, Name + "Color1" and Name +
        ' "Color2" for the gradient.
        For Each nod In doc("configuration")("Usuario")
            If nod.Name = "add" Then
                ' GetNamedItem returns Nothing when an add element lacks a key attribute, and
                ' reading .Value on it then throws.
                If nod.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    ' "1" means maximized; any other value, including "0", restores the Normal
                    ' state.
                    If nod.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If nod.Attributes.GetNamedItem("key").Value = Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nod.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nod.Attributes.GetNamedItem("key").Value = Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nod.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the window state and both colours into the add entries that already exist and saves
    ''' the file; keys missing from the file are not created, so such a form's settings are not
    ''' kept.
    ''' </summary>
    Private Sub _Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim asm As Reflection.Assembly
        asm = Reflection.Assembly.GetExecutingAssembly()
        Dim fii As New IO.FileInfo(IO.Path.GetDirectoryName(asm.Location) + "\ElriVo.xml")
        Dim doc As New XmlDocument
        ' The file is loaded again here rather than reusing the document read at load, so entries
        ' that other forms changed in the meantime are preserved.
        doc.Load(fii.FullName)
        Dim nod As XmlNode
        For Each nod In doc("configuration")("Usuario")

            If nod.Name = "add" Then
                If nod.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    ' Minimized is stored as "0", the same as Normal, so the next load opens the
                    ' form in the Normal state.
                    If WindowState = FormWindowState.Maximized Then
                        nod.Attributes.GetNamedItem("value").Value = "1"

                    Else
                        nod.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nod.Attributes.GetNamedItem("key").Value = Name.ToString + "Color1" Then
                    ' The pickers' current colours are written, also when no ColorChanged fired.
                    nod.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If nod.Attributes.GetNamedItem("key").Value = Name.ToString + "Color2" Then
                    nod.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next

        ' Save rewrites the whole document to the same path it was loaded from.
        doc.Save(fii.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form when the Escape character (code 27) arrives; it is attached to the form's
    ''' KeyPress in Texto by AddHandler instead of by a Handles clause.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim a As Short
        a = Asc(e.KeyChar)
        If a = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets the range to the current month. Example: in a 30-day month numbered 4 this writes
    ''' 01/4/&lt;year&gt; and 30/4/&lt;year&gt;, with the month not zero-padded. Only CheckBox2 is
    ''' cleared; CheckBox4, CheckBox1, the Tag values other than the employee ones and tipo keep
    ''' their state.
    ''' </summary>
    Private Sub Limpiar()
        ' ArmarCondicion rebuilds condicion from scratch before every use, so clearing it here
        ' only matters before the first generation.
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        ' Only the employee Tags are cleared, because Validaciones compares those Tags, while the
        ' department and division ranges are compared by their Text.
        TextBox3.Tag = Nothing
        TextBox4.Tag = Nothing
        TextBox5.Text = ""
        TextBox6.Text = ""
        CheckBox2.Checked = False
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        ' Both dates are set as day/month/year text, overwriting the ResetText calls above, so
        ' after Limpiar the range always covers the current month.
        Fecha1.Text = "01/" & Now.Month.ToString & "/" & Now.Year.ToString
        Fecha2.Text = DateTime.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString
    End Sub
    ''' <summary>
    ''' Sets captions, button access keys and tooltips in code; AddHandler runs once per Load
    ''' because Texto is called only from _Load.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde División/Área*"
        Label3.Text = "Hasta División/Área*"
        Label5.Text = "Desde Empleado*"
        Label7.Text = "Hasta Empleado*"
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde Departamento*"
        Label12.Text = "Hasta Departamento*"
        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: Limpiar fills the month range, Texto sets captions and the Escape handler,
    ''' and Configuraciones then applies the saved window state and colours.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
        ' CheckBox1 only affects infLiquidacion when PARACALCULO is 2, so it is hidden for 1; for
        ' any other value its designer visibility stays.
        If PARACALCULO = 1 Then
            CheckBox1.Visible = False
        ElseIf PARACALCULO = 2 Then
            CheckBox1.Visible = True
        End If

        ' During Load the form is not yet visible, so Focus can fail; Select makes Fecha1 the
        ' active control, so it has focus once the form appears.
        Fecha1.Focus()
        Fecha1.Select()
    End Sub
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        ' Validaciones stops at the first failed rule, shows a message and focuses the box at
        ' fault; condicion is rebuilt and the report made only after every rule passes.
        If Validaciones() Then
            ArmarCondicion()
            infLiquidacion()
        End If
    End Sub

    ''' <summary>
    ''' A right click does not raise Click, so it only sets tipo and does not generate. InputBox
    ''' returns an empty string on Cancel, which gives tipo 0 like any answer other than "2"; -1, -1
    ''' are InputBox's default positions.
    ''' </summary>
    Private Sub cmdGenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdGenerar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String
            respuesta = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados", , , -1, -1)
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0

            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter (code 13) moves to the end date; the asterisk (code 42) shows the date control's own
    ''' Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim a As Short
        a = Asc(e.KeyChar)
        If a = 13 Then
            Fecha2.Focus()
        End If
        If a = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim a As Short
        a = Asc(e.KeyChar)
        If a = 13 Then
            TextBox1.Focus()
            TextBox1.SelectAll()
            TextBox1.Select()
        End If
        If a = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If

    End Sub
    ''' <summary>
    ''' Characters missing from StringCadena are swallowed through e.Handled. Enter moves on to
    ''' TextBox2, and * opens the DEPARTAMENTOEMPRESA lookup and is swallowed itself, so it never
    ''' appears in the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim a As Short
        a = Asc(e.KeyChar)
        ' InStr returns 0 when Chr(a) is not in StringCadena, so Enter and * only reach the checks
        ' below if StringCadena contains them.
        If InStr(StringCadena, Chr(a)) = 0 Then
            a = 0
        Else
            If a = 13 Then
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
            End If
            If a = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa")
                ' Campo_clave_tablas is the shared result of Buscar_Tabla; a value of 0 leaves the
                ' box, its Tag and Label2 as they were, and otherwise the key goes to Tag, the
                ' number to Text and the description to Label2.
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                a = 0
            End If
        End If
        If a = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim a As Short
        a = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(a)) = 0 Then
            a = 0
        Else
            ' Enter skips from TextBox2 to TextBox5, following the entry order: TextBox1 and
            ' TextBox2, then TextBox5 and TextBox6, then TextBox3 and TextBox4.
            If a = 13 Then
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
            End If
            If a = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                a = 0
            End If
        End If
        If a = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim a As Short
        a = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(a)) = 0 Then
            a = 0
        Else
            If a = 13 Then
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
            End If
            If a = 42 Then
                ' TextBox5 and TextBox6 use the DIVISIONEMPRESA lookup and fill Label11 and
                ' Label13, with the same 0 guard as the boxes above.
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa")
                If Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                a = 0
            End If
        End If
        If a = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim a As Short
        a = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(a)) = 0 Then
            a = 0
        Else
            If a = 13 Then
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
            End If
            If a = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa")
                If Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                a = 0
            End If
        End If
        If a = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim a As Short
        a = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(a)) = 0 Then
            a = 0
        Else
            If a = 13 Then
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
            End If
            If a = 42 Then
                ' The employee lookup's extra filter text limits rows to those with no
                ' FECHASALIDA; the box receives CODEMPLEADO as text, and NOMBRE and NUMEROIPS are
                ' given as extra columns.
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "CAST(CODEMPLEADO AS CHAR(10))", "Buscar Empleado", " FECHASALIDA IS NULL  AND CODEMPRESA =", , , "NOMBRE", "Nombre", , , "NUMEROIPS", "Número IPS")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' The label is filled by a second query on the chosen key: the trimmed
                    ' APELLIDO and NOMBRE joined by one space.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                a = 0
            End If

        End If
        If a = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim a As Short
        a = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(a)) = 0 Then
            a = 0
        Else
            If a = 13 Then
                ' Enter in the last box moves focus to cmdGenerar, where another Enter presses the
                ' button.
                cmdGenerar.Focus()
            End If
            If a = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "CAST(CODEMPLEADO AS CHAR(10))", "Buscar Empleado", " FECHASALIDA IS NULL  AND CODEMPRESA =", , , "NOMBRE", "Nombre", , , "NUMEROIPS", "Número IPS")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                a = 0
            End If
        End If
        If a = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down move through a ring: Fecha1, Fecha2, TextBox1, TextBox2, TextBox5, TextBox6,
    ''' TextBox3, TextBox4 and back to Fecha1; Up from Fecha1 wraps to TextBox4, and e.Handled marks
    ''' the arrow as consumed.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Dim Tecla As System.Windows.Forms.Keys
        Tecla = e.KeyCode
        Select Case Tecla
            Case System.Windows.Forms.Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Dim Tecla As System.Windows.Forms.Keys
        Tecla = e.KeyCode
        Select Case Tecla
            Case System.Windows.Forms.Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Dim Tecla As System.Windows.Forms.Keys
        Tecla = e.KeyCode
        Select Case Tecla
            Case System.Windows.Forms.Keys.Up
                Fecha2.Focus()
                e.Handled = True
                ' Select and SelectAll after Focus highlight the text already there, so typing
                ' replaces it instead of appending.
                Fecha2.Select()
                Fecha2.SelectAll()
            Case System.Windows.Forms.Keys.Down
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Dim Tecla As System.Windows.Forms.Keys
        Tecla = e.KeyCode
        Select Case Tecla
            Case System.Windows.Forms.Keys.Up
                TextBox1.Focus()
                TextBox1.Select()
                TextBox1.SelectAll()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Dim Tecla As System.Windows.Forms.Keys
        Tecla = e.KeyCode
        Select Case Tecla
            Case System.Windows.Forms.Keys.Up
                TextBox2.Focus()
                TextBox2.Select()
                TextBox2.SelectAll()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Dim Tecla As System.Windows.Forms.Keys
        Tecla = e.KeyCode
        Select Case Tecla
            Case System.Windows.Forms.Keys.Up
                TextBox5.Focus()
                TextBox5.Select()
                TextBox5.SelectAll()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Dim Tecla As System.Windows.Forms.Keys
        Tecla = e.KeyCode
        Select Case Tecla

            Case System.Windows.Forms.Keys.Up
                TextBox6.Focus()
                TextBox6.Select()
                TextBox6.SelectAll()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                TextBox4.Focus()
                TextBox4.Select()
                TextBox4.SelectAll()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Dim Tecla As System.Windows.Forms.Keys
        Tecla = e.KeyCode
        Select Case Tecla
            Case System.Windows.Forms.Keys.Up
                TextBox3.Focus()
                TextBox3.Select()
                TextBox3.SelectAll()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                ' Down from the last box wraps round to Fecha1, closing the ring.
                Fecha1.Focus()
                Fecha1.Select()
                Fecha1.SelectAll()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Leaving a date box shows whatever text the date control holds in its Mensaje property.
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' The box, its label and the table and column names go to descripcion_rango, and its
        ' return value is shown through Mensaje; the Tag of this box is not touched here.
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Dim resultado As Object
        resultado = funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        ' The Tag is recomputed from the typed text through Validar_Tabla, so a code typed by
        ' hand, not only one picked in the lookup, sets the Tag that Validaciones compares.
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim resultado As Object
        resultado = funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox4.Text, EmpCodigo)
    End Sub
    ''' <summary>
    ''' Runs its checks in a fixed order and returns False at the first failure, after showing a
    ''' message and focusing the box at fault; True only when every check passes or is skipped.
    ''' </summary>
    Public Function Validaciones() As Boolean
        ' An empty FechaCadena on either date stops generation before any comparison, so the date
        ' comparison below always has two dates to compare.
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If
        ' Equal dates pass; only an end date before the start date fails.
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If
        ' Department and division bounds are compared as text: From "9" with To "10" is rejected
        ' because "10" sorts before "9", while "09" to "10" passes. A range with only one bound
        ' skips the check.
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
        ' The employee range compares the Tags, not the Text, and the order check runs only when
        ' both Tags are greater than 0.
        If TextBox3.Tag > 0 And TextBox4.Tag > 0 Then
            If TextBox3.Tag > TextBox4.Tag Then
                Mensaje("El Hasta no puede ser menor al Desde. Favor verifique.")
                TextBox4.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Each range adds at most one group: both bounds give &gt;= and &lt;=, one bound gives only
    ''' that side, none gives nothing. Example: TextBox1 "3", TextBox2 empty, TextBox3 "7", TextBox4
    ''' "12" yields AND D.NUMDEPARTAMENTO &gt;= '3' followed by AND E.CODEMPLEADO &gt;= '7' AND
    ''' E.CODEMPLEADO &lt;= '12'.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        ' Replace doubles every single quote, so a quote typed in a box stays inside the SQL
        ' literal; all values, including employee codes, are sent as quoted text.
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + _
            "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & "'" + " AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion + "AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + _
            "AND DI.NUMDIVISION >= '" + TextBox5.Text.Replace("'", "''") + "'" + " AND DI.NUMDIVISION <= '" + TextBox6.Text.Replace("'", "''") + "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion + "AND DI.NUMDIVISION >= '" & TextBox5.Text.Replace("'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion + "AND DI.NUMDIVISION <= '" & TextBox6.Text.Replace("'", "''") & "' "
        End If
        ' The employee clause uses the Text of TextBox3 and TextBox4, while Validaciones checks
        ' their Tags; the aliases D, DI and E have to match the query that consumes condicion.
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + _
            "AND E.CODEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "'" + " AND E.CODEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion + "AND E.CODEMPLEADO >= '" + TextBox3.Text.Replace("'", "''") + "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion + "AND E.CODEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If
    End Sub
    ''' <summary>
    ''' Reads the DECIMALES column of the MONEDA row for MONEDA1; 0 gives canDecimales 0, and any
    ''' other value gives the global CANDECIMALESIMPORTE, not the value that was read.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ''' <summary>
    ''' opcion is 1 when CheckBox4 is checked, 3 when only CheckBox2 is, and 2 when neither is;
    ''' CheckBox4 wins when both are, for either PARACALCULO value.
    ''' </summary>
    Private Sub infLiquidacion()
        Dim datef As DateTime
        datef = Fecha2.FechaCadena
        ' A new VerInformes is created on each call, so every generation opens its own viewer
        ' window.
        Ver = New VerInformes
        Dim opcion As Long
        ' tipo_informe is not assigned anywhere here, so it keeps its default 0 when passed.
        Dim tipo_informe As Long
        ' Only PARACALCULO values 1 and 2 build and show a report; for any other value the viewer
        ' created above is not shown.
        If PARACALCULO = 1 Then
            If CheckBox4.Checked Then
                ' With PARACALCULO 1, CheckBox4 selects a different report class, while CheckBox2
                ' and the default share ImpresionReciboAguinaldo2 and differ only in opcion.
                reporte = New Reportes.ImpresionReciboShoppingAnticiposAguinaldo
                opcion = 1
            ElseIf CheckBox2.Checked Then
                reporte = New Reportes.ImpresionReciboAguinaldo2
                opcion = 3
            Else
                reporte = New Reportes.ImpresionReciboAguinaldo2
                opcion = 2
            End If
            ' DecimalMoneda must run before the data call, because canDecimales is one of its
            ' arguments.
            DecimalMoneda()
            ' Besides the two dates, the form supplies tipo, canDecimales, condicion, opcion and
            ' tipo_informe; the other arguments are program-wide values and literals.
            reporte.SetDataSource(informe.RECIBOAGUINALDO(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, CDec(30), CByte(tipo), CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, CStr(PREMIO), ADELANTOAGUINALDO, opcion, PARACALCULO, tipo_informe, AGUINALDOPREMIOS, AGUINALDOHORASEXTRAS, AGUINALDOCOMISIONES))
            ' The group tree is hidden and the viewer maximized before Show, so the report opens
            ' full-size without the side panel.
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        End If
        ' When PARACALCULO is 2, CheckBox1 picks the data call. Unchecked uses RECIBOAGUINALDO2
        ' with ImpresionReciboAdelantoAguinaldoSolvatec123; checked uses RECIBOAGUINALDO with
        ' ImpresionReciboAguinaldo2. The two If blocks below test opposite states of CheckBox1 and
        ' each covers every CheckBox4/CheckBox2 combination, so exactly one branch assigns
        ' reporte.
        If PARACALCULO = 2 Then
            ' DecimalMoneda runs once here for whichever of the branches below is taken.
            DecimalMoneda()
            ' Example: CheckBox4 and CheckBox2 both checked with CheckBox1 clear lands here with
            ' opcion 1 and RECIBOAGUINALDO2, and the second block below matches nothing because
            ' each of its branches needs CheckBox1 checked.
            If CheckBox4.Checked And CheckBox1.Checked = False Then
                reporte = New Reportes.ImpresionReciboAdelantoAguinaldoSolvatec123
                opcion = 1
                reporte.SetDataSource(informe.RECIBOAGUINALDO2(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, CDec(30), CByte(tipo), CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, CStr(PREMIO), ADELANTOAGUINALDO, opcion, PARACALCULO, tipo_informe, AGUINALDOPREMIOS, AGUINALDOHORASEXTRAS, AGUINALDOCOMISIONES))
            ElseIf CheckBox2.Checked And CheckBox1.Checked = False Then
                reporte = New Reportes.ImpresionReciboAdelantoAguinaldoSolvatec123
                opcion = 3
                reporte.SetDataSource(informe.RECIBOAGUINALDO2(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, CDec(30), CByte(tipo), CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, CStr(PREMIO), ADELANTOAGUINALDO, opcion, PARACALCULO, tipo_informe, AGUINALDOPREMIOS, AGUINALDOHORASEXTRAS, AGUINALDOCOMISIONES))
            ElseIf CheckBox4.Checked = False And CheckBox2.Checked = False And CheckBox1.Checked = False Then
                reporte = New Reportes.ImpresionReciboAdelantoAguinaldoSolvatec123
                opcion = 2
                reporte.SetDataSource(informe.RECIBOAGUINALDO2(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, CDec(30), CByte(tipo), CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, CStr(PREMIO), ADELANTOAGUINALDO, opcion, PARACALCULO, tipo_informe, AGUINALDOPREMIOS, AGUINALDOHORASEXTRAS, AGUINALDOCOMISIONES))
            End If
            If CheckBox4.Checked And CheckBox1.Checked Then
                reporte = New Reportes.ImpresionReciboAguinaldo2
                opcion = 1
                reporte.SetDataSource(informe.RECIBOAGUINALDO(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, CDec(30), CByte(tipo), CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, CStr(PREMIO), ADELANTOAGUINALDO, opcion, PARACALCULO, tipo_informe, AGUINALDOPREMIOS, AGUINALDOHORASEXTRAS, AGUINALDOCOMISIONES))
            ElseIf CheckBox2.Checked And CheckBox1.Checked Then
                reporte = New Reportes.ImpresionReciboAguinaldo2
                opcion = 3
                reporte.SetDataSource(informe.RECIBOAGUINALDO(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, CDec(30), CByte(tipo), CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, CStr(PREMIO), ADELANTOAGUINALDO, opcion, PARACALCULO, tipo_informe, AGUINALDOPREMIOS, AGUINALDOHORASEXTRAS, AGUINALDOCOMISIONES))
            ElseIf CheckBox4.Checked = False And CheckBox2.Checked = False And CheckBox1.Checked = True Then
                reporte = New Reportes.ImpresionReciboAguinaldo2
                opcion = 2
                reporte.SetDataSource(informe.RECIBOAGUINALDO(Fecha1.FechaCadena, Fecha2.FechaCadena, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, SEMANAL, FAENA, 0, MONEDA2, CDec(30), CByte(tipo), CStr(SALARIOPROPORCIONAL), PRESTAMOS, IPS, 1, 1, 1, 1, canDecimales, condicion, 1, 1, CStr(MUTUAL), TIGO, UNIFORME, ALTERNATIVA, PAGARE, FACU, MEDICO, UsuCodigo, SucCodigo, MDI.ProgressBar1, CStr(PREMIO), ADELANTOAGUINALDO, opcion, PARACALCULO, tipo_informe, AGUINALDOPREMIOS, AGUINALDOHORASEXTRAS, AGUINALDOCOMISIONES))
            End If
            ' Both blocks above fall through to these shared lines, so the viewer shows whichever
            ' reporte was assigned last.
            Ver.MyCrystalReportViewer1.DisplayGroupTree = False
            Ver.MyCrystalReportViewer1.ReportSource = reporte
            Ver.WindowState = FormWindowState.Maximized
            Ver.Show()
        End If
    End Sub

    ''' <summary>
    ''' Empty handlers: typing changes no Tag or label; those change only on a lookup pick and on
    ''' Validated.
    ''' </summary>
    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub
End Class
