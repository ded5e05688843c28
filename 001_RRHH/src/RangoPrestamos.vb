' Collects optional from/to ranges for a loan listing report: delivery date, movement type,
' branch, department, division and employee, plus a loan status and a title option. On load it
' clears the fields, sets captions and tooltips, then applies the window state and gradient
' colours saved in ElriVo.xml; on closing it writes them back to that file. Each code box can be
' filled by pressing '*' to open a lookup, and is checked against its table when it loses focus.
' Mostrar first runs Validaciones, then ArmarCondicion turns the filled boxes into SQL filter
' fragments in condiciones and opcion, and infMovimientos hands those with readable captions to
' the report source and opens the viewer.
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports vb = Microsoft.VisualBasic
Imports System.Xml
Imports System.Reflection
Imports System.Configuration.Assemblies
Imports System.IO

Public Class RangoPrestamos
    Inherits System.Windows.Forms.Form
    Dim i As Integer
    Dim Color1 As String
    Dim Color2 As String
    Dim condiciones As String = ""
    Dim opcion As String = ""
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Only builds the controls here; cleared values, captions and saved settings are applied later
    ''' by _Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

#End Region

#Region " Controles de Formulario "

    ''' <summary>
    ''' Refresh repaints the gradient with the new colours. Color1 and Color2 keep the names of the
    ''' last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' The painting reads TopLeftColor and BottomRightColor directly and does not use Color1 or
        ' Color2, so updating the names after Refresh does not change what is drawn.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Replaces the default background with a diagonal gradient that runs from the top-left colour
    ''' to the bottom-right colour across the client area. Any exception while drawing is swallowed,
    ''' so the form simply keeps an unpainted background for that pass.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Brush = Nothing
        Try
            ' Create the gradient brush each time, in case the size changed.
            brush = New LinearGradientBrush(Me.ClientRectangle, _
                TopLeftColor.Color, BottomRightColor.Color, _
                       LinearGradientMode.ForwardDiagonal)
            ' Fill the whole client area with the gradient brush.
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
            ' Cannot draw a gradient with a height or width of zero pixels.
            ' This occurs when the Windows 95/98 shade dropdown is selected from the
            ' control box at the top-left corner of the window.
        Finally
            ' The brush stays Nothing when the LinearGradientBrush constructor throws on a
            ' zero-sized rectangle, so it must be checked before disposing.
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so the whole form is repainted on every resize.
    ''' Without this call, the newly exposed area would be painted against a gradient of the old
    ''' size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads the settings from ElriVo.xml in the folder of the executing assembly. The file must
    ''' contain configuration/Usuario, and every "add" element there needs key and value attributes,
    ''' or this throws.
    ''' </summary>
    Private Sub Configuraciones()
        ' Acceder a la versión  del ejecutable del nodo principal
        Dim objAssemb As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim rutExe As String = objAssemb.Location
        Dim rutaApp As String = Path.GetDirectoryName(rutExe)
        Dim estadoVentana As String
        ' This is the same path that _Closing loads and saves, so the two methods read and write
        ' one shared file.
        Dim FicheroXml As New FileInfo(rutaApp + "\ElriVo.xml")

        ' Crear una nueva instancia de la clase XmlDocument
        Dim docXml As New XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities that the file might
        ' reference.
        docXml.XmlResolver = Nothing
        ' Carga el documento XML a partir del fichero
        docXml.Load(FicheroXml.FullName)

        ' Acceder al nodo Usuario
        Dim nodo As XmlNode
        ' Every "add" child is tested against all three keys: the form's Name, Name + "Color1" and
        ' Name + "Color2". Nodes that match none are ignored. If a key appears twice, the later
        ' node wins because it is applied last.
        For Each nodo In docXml.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                ' For a form whose Name is "F", the keys looked for are "F", "FColor1" and
                ' "FColor2". Renaming the form therefore orphans its saved entries.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then

                    estadoVentana = nodo.Attributes.GetNamedItem("value").Value
                    ' Only the exact text "1" maximizes the form. "0", an empty value or anything
                    ' else gives Normal.
                    If estadoVentana = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If

                ' Para Controlar los colores de la interface
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' ColorDesdeNombre takes a colour name such as "Ivory", or the hexadecimal
                    ' ARGB value that Color.Name gives for a custom colour.
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    ' Same conversion as for Color1. A value written by _Closing from Color.Name
                    ' reads back to the same colour.
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones on the same file and the same keys, but overwrites the values
    ''' instead of reading them. Only entries that already exist are updated; missing keys are never
    ''' added. The whole document is then saved back. A missing file or missing nodes raises an
    ''' exception inside the Closing handler.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Acceder a la versión  del ejecutable del nodo principal
        Dim objAssemb As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim rutExe As String = objAssemb.Location
        Dim rutaApp As String = Path.GetDirectoryName(rutExe)
        Dim FicheroXml As New FileInfo(rutaApp + "\ElriVo.xml")

        ' Crear una nueva instancia de la clase XmlDocument
        Dim docXml As New XmlDocument
        docXml.XmlResolver = Nothing
        ' Carga el documento XML a partir del fichero
        docXml.Load(FicheroXml.FullName)

        ' Acceder al nodo Usuario
        Dim nodo As XmlNode
        For Each nodo In docXml.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then

                    ' Anything other than Maximized, including Minimized, is stored as "0", so a
                    ' minimized form reopens as Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                'Para Controlar los colores de la interface
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' Color.Name gives a known colour's name or, for a custom colour, its ARGB
                    ' value in hexadecimal. This is the form ColorDesdeNombre accepts on the next
                    ' load.
                    nodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next

        ' Guarda el nuevo documento XML
        docXml.Save(FicheroXml.FullName)

    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress by Texto rather than through Handles. Character code 27 is
    ''' Escape, which closes the form and so triggers _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If keyascii = 27 Then
            Me.Close()
        End If
    End Sub

#End Region

#Region " Controles del Usuario "

    Private Sub Limpiar()
        Label2.Text = ""
        Label4.Text = ""
        Label10.Text = ""
        Label11.Text = ""

        Label12.Text = ""
        Label13.Text = ""
        Label18.Text = ""
        Label17.Text = ""
        Label14.Text = ""
        Label15.Text = ""

        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""

        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox7.Text = ""
        TextBox10.Text = ""

        Fecha1.ResetText()
        Fecha2.ResetText()

        RadioButton1.Checked = True
        Fecha1.Focus()

        FlatCheckBox1.Checked = True
    End Sub

    ''' <summary>
    ''' Sets captions, fonts and tooltips, and wires Escape to Salir. The AddHandler runs on each
    ''' call, so calling Texto a second time would attach Salir twice.
    ''' </summary>
    Private Sub Texto()
        Label1.Text = "Desde Fecha Entrega"
        Label16.Text = "Hasta Fecha Entrega"
        Label21.Text = "Desde Tipo Movimiento"
        Label22.Text = "Hasta Tipo Movimiento"
        Label20.Text = "Desde Sucursal"
        Label19.Text = "Hasta Sucursal"
        Label6.Text = "Desde Departamento"
        Label7.Text = "Hasta Departamento"
        Label3.Text = "Desde División"
        Label5.Text = "Hasta División"
        Label8.Text = "Desde Empleado"
        Label9.Text = "Hasta Empleado"

        RadioButton1.Text = "Todos"
        RadioButton2.Text = "Pendientes"
        RadioButton3.Text = "Cancelados"
        RadioButton1.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        RadioButton2.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        RadioButton3.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)

        FlatCheckBox1.Text = "Título en Todas las Páginas"

        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"

        Tool.SetToolTip(Me.cmdMostrar, "Muestra el informe")
        Tool.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        Tool.SetToolTip(Me.RadioButton1, "Muestra todos los Préstamos, Tanto Pendientes y Cancelados.")
        Tool.SetToolTip(Me.RadioButton2, "Muestra todos los Préstamos Pendientes hasta la Fecha.")
        Tool.SetToolTip(Me.RadioButton3, "Muestra todos los Préstamos Cancelados hasta la Fecha.")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' AsignarEventos runs first. Limpiar runs before Configuraciones, so the saved window state
    ''' and colours are applied last and override the designer values. An exception from
    ''' Configuraciones escapes this Load handler.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter (13) moves through a fixed chain: Fecha1, Fecha2, TextBox7, TextBox10, TextBox9,
    ''' TextBox8, TextBox3, TextBox4, TextBox1, TextBox2, TextBox5, TextBox6, cmdMostrar. '*' (42)
    ''' shows the date control's own message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as Fecha1: Enter goes on to the first movement-type box, and '*' shows this
    ''' control's message.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox7.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' '*' opens a lookup over the movement-type table. The selected row's key comes back in the
    ''' shared Campo_clave_tablas, and is then used to fetch the visible number into the box and the
    ''' description into Label14. The box therefore holds NUMTIPOMOV, not the CODTIPOMOV key.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox10.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimientos", "", "", "", "", "", "", "", "", "", "", "", "")
            ' Val of an empty or non-numeric key gives 0, which is treated as "nothing chosen".
            ' The box keeps its text and only the '*' is swallowed. A key such as "12abc" gives 12
            ' and is accepted.
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox7.Text = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            Label14.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            ' A lookup result of "0" is shown as a blank description rather than as the digit.
            If Label14.Text = "0" Then
                Label14.Text = ""
            End If
            ' Marks the '*' as handled so it is not typed into the box after the lookup fills it.
            e.Handled = True
        End If
        ' A key character with code 0 is also swallowed instead of reaching the box.
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' "Hasta" movement-type box. It uses the same lookup and rules as TextBox7 but fills Label15,
    ''' and Enter continues to the first branch box.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox9.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimientos", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox10.Text = funcion.Descripcion_Tabla("NUMTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            Label15.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            If Label15.Text = "0" Then
                Label15.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' "Desde" branch box. '*' looks up the branch table, fills the number here and the description
    ''' in Label18, and Enter moves on to TextBox8.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox8.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox9.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            Label18.Text = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            If Label18.Text = "0" Then
                Label18.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' "Hasta" branch box. It fills Label17, and Enter moves on to the first department box,
    ''' TextBox3.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox3.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox8.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            Label17.Text = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            If Label17.Text = "0" Then
                Label17.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' "Desde" division box. It uses the division table, fills Label2, and Enter moves on to
    ''' TextBox2.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox1.Text = funcion.Descripcion_Tabla("NUMDIVISION", "DIVISIONEMPRESA", "CODDIVISION", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            Label2.Text = funcion.Descripcion_Tabla("DESDIVISION", "DIVISIONEMPRESA", "CODDIVISION", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            If Label2.Text = "0" Then
                Label2.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' "Hasta" division box. It fills Label4, and Enter moves on to the first employee box,
    ''' TextBox5.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox5.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox2.Text = funcion.Descripcion_Tabla("NUMDIVISION", "DIVISIONEMPRESA", "CODDIVISION", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            Label4.Text = funcion.Descripcion_Tabla("DESDIVISION", "DIVISIONEMPRESA", "CODDIVISION", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            If Label4.Text = "0" Then
                Label4.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' "Desde" department box. It uses the department table, fills Label10, and Enter moves on to
    ''' TextBox4.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox4.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox3.Text = funcion.Descripcion_Tabla("NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "CODDEPARTAMENTO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            Label10.Text = funcion.Descripcion_Tabla("DESDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "CODDEPARTAMENTO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            If Label10.Text = "0" Then
                Label10.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' "Hasta" department box. It fills Label11, and Enter moves on to the first division box,
    ''' TextBox1.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox1.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox4.Text = funcion.Descripcion_Tabla("NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "CODDEPARTAMENTO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            Label11.Text = funcion.Descripcion_Tabla("DESDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "CODDEPARTAMENTO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            If Label11.Text = "0" Then
                Label11.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox6.Focus()
        End If
        If KeyAscii = 42 Then
            ' Employee lookup. It passes three further column and caption pairs (name, identity
            ' document and IPS number) on top of the surname column.
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox5.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            ' The description column is an SQL expression, so the label shows the trimmed surname,
            ' a space, then the trimmed name. For example, "ABC   " and "DE" give "ABC DE".
            Label12.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            If Label12.Text = "0" Then
                Label12.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            ' Last field in the Enter chain, so Enter here moves to the Mostrar button instead of
            ' another box.
            cmdMostrar.Focus()
        End If
        If KeyAscii = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox6.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            Label13.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", CStr(Val(Campo_clave_tablas)), EmpCodigo)
            If Label13.Text = "0" Then
                Label13.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down arrows walk the same chain as Enter in both directions and wrap around. Up from
    ''' Fecha1 goes to TextBox6, and Down from TextBox6 (see TextBox6_KeyDown) goes back to Fecha1.
    ''' Handled stops the control from also acting on the arrow.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Is = Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to Fecha1 and Down goes to the "desde" movement-type box, matching the Enter
    ''' order.
    ''' </summary>
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to Fecha2 and Down goes to the "hasta" movement-type box.
    ''' </summary>
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to TextBox7 and Down goes to the "desde" branch box, TextBox9.
    ''' </summary>
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to TextBox10 and Down goes to the "hasta" branch box.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to TextBox9 and Down goes to the "desde" department box, TextBox3.
    ''' </summary>
    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to TextBox4, the "hasta" department box, and Down goes to TextBox2.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to TextBox1 and Down goes to the "desde" employee box.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to the "hasta" branch box, TextBox8, and Down goes to TextBox4.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox8.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to TextBox3 and Down goes to the "desde" division box, TextBox1.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up returns to TextBox2, the "hasta" division box, and Down goes to TextBox6.
    ''' </summary>
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Is = Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down wraps to the first field, closing the arrow-key loop.
    ''' </summary>
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Is = Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' When a division box loses focus, descripcion_rango receives the box, its label, the number
    ''' column, the table and the description column. Whatever text it returns is passed to Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label10, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label11, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub

    ''' <summary>
    ''' For employees the description column is given as the expression surname plus a space plus
    ''' name.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label12, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub


    ''' <summary>
    ''' Branch and movement-type boxes use a different check that also receives cmdMostrar and the
    ''' key column (CODSUCURSAL here) as well as the number column.
    ''' </summary>
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox9, Label18, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox8, Label17, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox7, Label14, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo))
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox10, Label15, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo))
    End Sub
    ''' <summary>
    ''' On leaving a date field, the date control's own message is shown through Mensaje, the same
    ''' as pressing '*' on it.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje, Nothing)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje, Nothing)
    End Sub

    ''' <summary>
    ''' Checks each from/to pair only when both ends are filled. The order is dates, movement type,
    ''' branch, division, department, employee. The first pair where "hasta" is below "desde" shows
    ''' a message, moves focus to the "hasta" control and returns False, so later pairs are not
    ''' checked.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' Dates are compared as FechaDate values, not as their FechaCadena text.
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha desde debe ser Menor", Nothing)
                Fecha2.Focus()
                Return False
            End If
        End If

        ' Both ends numeric: compared by value, so "5" to "12" passes. If either end is not
        ' numeric, both are compared as text, where "A9" would sort after "A10".
        If TextBox7.Text.Length <> 0 And TextBox10.Text.Length <> 0 Then
            If IsNumeric(TextBox7.Text) And IsNumeric(TextBox10.Text) Then

                If Val(TextBox7.Text) > Val(TextBox10.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox10.Focus()
                    Return False
                End If
            Else
                If (TextBox7.Text > TextBox10.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox10.Focus()
                    Return False
                End If
            End If
        End If

        ' Branch pair. TextBox9 is "desde" and TextBox8 is "hasta", which is the reverse of the
        ' numbering order.
        If TextBox9.Text.Length <> 0 And TextBox8.Text.Length <> 0 Then
            If IsNumeric(TextBox9.Text) And IsNumeric(TextBox8.Text) Then

                If Val(TextBox9.Text) > Val(TextBox8.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox8.Focus()
                    Return False
                End If
            Else
                If (TextBox9.Text > TextBox8.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox8.Focus()
                    Return False
                End If
            End If
        End If


        ' Division pair: TextBox1 is "desde" and TextBox2 is "hasta".
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If IsNumeric(TextBox1.Text) And IsNumeric(TextBox2.Text) Then

                If Val(TextBox1.Text) > Val(TextBox2.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox2.Focus()
                    Return False
                End If
            Else
                If (TextBox1.Text > TextBox2.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox2.Focus()
                    Return False
                End If
            End If
        End If

        ' Department pair: TextBox3 is "desde" and TextBox4 is "hasta".
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            If IsNumeric(TextBox3.Text) And IsNumeric(TextBox4.Text) Then

                If Val(TextBox3.Text) > Val(TextBox4.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox4.Focus()
                    Return False
                End If
            Else
                If (TextBox3.Text > TextBox4.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox4.Focus()
                    Return False
                End If
            End If
        End If

        ' Employee pair. The lengths here are untrimmed, while ArmarCondicion trims, so a box
        ' holding only spaces is compared here but adds no filter there.
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If IsNumeric(TextBox5.Text) And IsNumeric(TextBox6.Text) Then

                If Val(TextBox5.Text) > Val(TextBox6.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox6.Focus()
                    Return False
                End If
            Else
                If (TextBox5.Text > TextBox6.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....", Nothing)
                    TextBox6.Focus()
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Nothing is built or shown when validation fails. The condition is rebuilt immediately before
    ''' each report so it reflects the current fields.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() = True Then
            ArmarCondicion()
            infMovimientos()
        End If

    End Sub

    ''' <summary>
    ''' Doubles each apostrophe so a typed value stays inside its SQL string literal. For example,
    ''' O'B becomes O''B.
    ''' </summary>
    Private Function SinComillas(ByVal valor As String) As String
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Rebuilds condiciones and opcion from scratch. For each pair: both ends filled gives "&gt;=
    ''' desde AND &lt;= hasta"; only "desde" gives "&gt;="; only "hasta" gives "&lt;="; neither adds
    ''' nothing. The aliases P, TM, SS, DI, D, E and PD must exist in the query that receives this
    ''' text.
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciones = ""
        opcion = ""
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' Both dates filled adds " AND P.FECHAPRESTAMO >= CAST('<desde>' AS DATETIME) AND
            ' P.FECHAPRESTAMO <= CAST('<hasta>' AS DATETIME) ". The FechaCadena text goes in as it
            ' is, with no apostrophe doubling.
            condiciones &= " AND P.FECHAPRESTAMO >= CAST('" & Fecha1.FechaCadena & "' AS DATETIME)" & " AND P.FECHAPRESTAMO <= CAST('" & Fecha2.FechaCadena & "' AS DATETIME) "
        End If
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena = "" Then
            condiciones &= " AND P.FECHAPRESTAMO >= CAST('" & Fecha1.FechaCadena & "' AS DATETIME) "
        End If
        If Fecha1.FechaCadena = "" And Fecha2.FechaCadena <> "" Then
            condiciones &= " AND P.FECHAPRESTAMO <= CAST('" & Fecha2.FechaCadena & "' AS DATETIME) "
        End If

        If Me.TextBox7.Text.Trim.Length > 0 And Me.TextBox10.Text.Trim.Length > 0 Then
            ' Trimmed codes are written as quoted literals after SinComillas. For example, "3" and
            ' "7" give " AND TM.NUMTIPOMOV >= '3' AND TM.NUMTIPOMOV <= '7'".
            condiciones &= " AND TM.NUMTIPOMOV >= '" & SinComillas(Me.TextBox7.Text.Trim) & "' AND TM.NUMTIPOMOV <= '" & SinComillas(Me.TextBox10.Text.Trim) & "'"
        End If
        If Me.TextBox7.Text.Trim.Length = 0 And Me.TextBox10.Text.Trim.Length > 0 Then
            condiciones &= " AND TM.NUMTIPOMOV" & " <='" & SinComillas(Me.TextBox10.Text.Trim) & "'"
        End If
        If Me.TextBox7.Text.Trim.Length > 0 And Me.TextBox10.Text.Trim.Length = 0 Then
            condiciones &= " AND TM.NUMTIPOMOV >='" & SinComillas(Me.TextBox7.Text.Trim) & "'"
        End If

        If Me.TextBox9.Text.Trim.Length > 0 And Me.TextBox8.Text.Trim.Length > 0 Then
            ' Branch range, with TextBox9 as the lower bound and TextBox8 as the upper, matching
            ' Validaciones.
            condiciones &= " AND SS.NUMSUCURSAL >= '" & SinComillas(Me.TextBox9.Text.Trim) & "' AND SS.NUMSUCURSAL <= '" & SinComillas(Me.TextBox8.Text.Trim) & "'"
        End If
        If Me.TextBox9.Text.Trim.Length = 0 And Me.TextBox8.Text.Trim.Length > 0 Then
            condiciones &= " AND SS.NUMSUCURSAL" & " <='" & SinComillas(Me.TextBox8.Text.Trim) & "'"
        End If
        If Me.TextBox9.Text.Trim.Length > 0 And Me.TextBox8.Text.Trim.Length = 0 Then
            condiciones &= " AND SS.NUMSUCURSAL >='" & SinComillas(Me.TextBox9.Text.Trim) & "'"
        End If

        If Me.TextBox1.Text.Trim.Length > 0 And Me.TextBox2.Text.Trim.Length > 0 Then
            condiciones &= " AND DI.NUMDIVISION >= '" & SinComillas(Me.TextBox1.Text.Trim) & "' AND DI.NUMDIVISION <= '" & SinComillas(Me.TextBox2.Text.Trim) & "'"
        End If
        If Me.TextBox1.Text.Trim.Length = 0 And Me.TextBox2.Text.Trim.Length > 0 Then
            condiciones &= " AND DI.NUMDIVISION" & " <='" & SinComillas(Me.TextBox2.Text.Trim) & "'"
        End If
        If Me.TextBox1.Text.Trim.Length > 0 And Me.TextBox2.Text.Trim.Length = 0 Then
            condiciones &= " AND DI.NUMDIVISION >='" & SinComillas(Me.TextBox1.Text.Trim) & "'"
        End If

        If Me.TextBox3.Text.Trim.Length > 0 And Me.TextBox4.Text.Trim.Length > 0 Then
            condiciones &= " AND D.NUMDEPARTAMENTO >='" & SinComillas(Me.TextBox3.Text.Trim) & "' AND D.NUMDEPARTAMENTO <='" & SinComillas(Me.TextBox4.Text.Trim) & "'"
        End If
        If Me.TextBox3.Text.Trim.Length = 0 And Me.TextBox4.Text.Trim.Length > 0 Then
            condiciones &= " AND D.NUMDEPARTAMENTO" & " <='" & SinComillas(Me.TextBox4.Text.Trim) & "'"
        End If
        If Me.TextBox3.Text.Trim.Length > 0 And Me.TextBox4.Text.Trim.Length = 0 Then
            condiciones &= " AND D.NUMDEPARTAMENTO >='" & SinComillas(Me.TextBox3.Text.Trim) & "'"
        End If

        If Me.TextBox5.Text.Trim.Length > 0 And Me.TextBox6.Text.Trim.Length > 0 Then
            condiciones &= " AND E.NUMEMPLEADO >='" & SinComillas(Me.TextBox5.Text.Trim) & "' AND E.NUMEMPLEADO <='" & SinComillas(Me.TextBox6.Text.Trim) & "'"
        End If
        If Me.TextBox5.Text.Trim.Length = 0 And Me.TextBox6.Text.Trim.Length > 0 Then
            condiciones &= " AND E.NUMEMPLEADO" & " <='" & SinComillas(Me.TextBox6.Text.Trim) & "'"
        End If
        If Me.TextBox5.Text.Trim.Length > 0 And Me.TextBox6.Text.Trim.Length = 0 Then
            condiciones &= " AND E.NUMEMPLEADO >='" & SinComillas(Me.TextBox5.Text.Trim) & "'"
        End If

        If Me.RadioButton1.Checked Then
            opcion = "Todos"
        ElseIf Me.RadioButton2.Checked Then
            opcion = "Pendientes"
            condiciones &= " AND (SELECT SUM(PP.SALDOCUOTA) FROM PRESTAMOEMPLEADODETALLE PP WHERE PP.CODPRESTAMO = PD.CODPRESTAMO) > 0 "
        ElseIf Me.RadioButton3.Checked Then
            opcion = "Cancelados"
            condiciones &= " AND (SELECT SUM(PP.SALDOCUOTA) FROM PRESTAMOEMPLEADODETALLE PP WHERE PP.CODPRESTAMO = PD.CODPRESTAMO) = 0 "
        End If


    End Sub

    ''' <summary>
    ''' Builds the report from the current fields and opens it. The title flag is 1 when
    ''' FlatCheckBox1 is checked and 0 otherwise. Ver and reporte are assigned fresh on each call,
    ''' so every click opens a new viewer with a new report.
    ''' </summary>
    Private Sub infMovimientos()
        Dim IMprimeTitulo As Byte

        If Me.FlatCheckBox1.Checked = True Then
            IMprimeTitulo = 1
        Else
            IMprimeTitulo = 0
        End If

        Ver = New VerInformes
        reporte = New Reportes.InfListadoPrestamos

        ' Each range caption is the box text, a space and its description label. For example, "3"
        ' and "X" give "3 X", and two empty fields give a single space. Raw date text,
        ' condiciones, the title flag, opcion and EmpCodigo are passed along with the captions.
        reporte.SetDataSource(informe.InfListadoPrestamos(Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, _
                                                         Me.TextBox7.Text + " " + Me.Label14.Text, Me.TextBox10.Text + " " + Me.Label15.Text, _
                                                         Me.TextBox9.Text + " " + Me.Label18.Text, Me.TextBox8.Text + " " + Me.Label17.Text, _
                                                         Me.TextBox3.Text + " " + Me.Label10.Text, Me.TextBox4.Text + " " + Me.Label11.Text, _
                                                         Me.TextBox1.Text + " " + Me.Label2.Text, Me.TextBox2.Text + " " + Me.Label4.Text, _
                                                         Me.TextBox5.Text + " " + Me.Label12.Text, Me.TextBox6.Text + " " + Me.Label13.Text, _
                                                         condiciones, IMprimeTitulo, opcion, EmpCodigo))

        ' The group tree panel is hidden, and the viewer is shown maximized and non-modal, so this
        ' form stays usable and several reports can be open at once.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False

        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

#End Region

End Class
