' A Windows form for changing an employee's branch. On load it clears the fields, sets the label
' texts and reads the window state and gradient colours for this form from ElriVo.xml, and on
' closing it writes them back. The user types or looks up an employee, the two dates and a branch,
' and moves between these fields with Enter and the arrow keys. Grabar reads a CODSUCURSAL value
' from procesocierre for the employee and start date, then passes it with the form's values to
' ACTUALIZASUCURSAL. Lookups return their result through the shared Campo_*_tablas variables.
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Xml
Imports System.IO

''' <summary>
''' Moves an employee to another branch for the date range Fecha1 to Fecha2. Window state and
''' gradient colours are kept in ElriVo.xml beside the assembly.
''' </summary>
Public Class ActualizaSucursal
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Only its ACTUALIZASUCURSAL call is used, from Grabar.
    ''' </summary>
    Private sentDivision As New MireVia.Generacion
    ''' <summary>
    ''' Holds the colour names last set by ColorChanged; _Closing reads the pickers directly instead
    ''' of these fields.
    ''' </summary>
    Private Color1, Color2 As String
    Private CargarDatos As Boolean = True
    ''' <summary>
    ''' Both tables are created empty in Texto, named CODIGO and DESCRIPCION.
    ''' </summary>
    Private dtCodigo, dtDescripcion As DataTable
    ''' <summary>
    ''' Set by the right-click prompt on cmdReporte: 1 when the answer is "2", otherwise 0.
    ''' </summary>
    Private tipo As Integer

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Fires for either picker. _Closing writes the names of the colours shown, and ColorDesdeNombre
    ''' reads them in Configuraciones.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, _
                                                                                           TopLeftColor.ColorChanged

        ' Refresh repaints at once, so OnPaintBackground redraws the gradient with the picker's
        ' new colour.
        Me.Refresh()

        Me.Color1 = Me.TopLeftColor.Color.Name.ToString
        Me.Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim LBrush As Brush = Nothing

        Try

            ' ForwardDiagonal runs the blend from the top-left to the bottom-right corner of the
            ' client area. A zero-size client rectangle, such as when the form is minimised, makes
            ' the brush constructor throw, and the empty Catch then skips painting for that pass.
            LBrush = New LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(LBrush, Me.ClientRectangle)
        Catch
        Finally
            ' The check is needed because LBrush stays Nothing when the constructor threw.
            ' Disposing in Finally releases the GDI+ brush even when the fill fails.
            If Not LBrush Is Nothing Then
                LBrush.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient is sized to ClientRectangle, so a full repaint is needed after every
        ' resize. Without it, newly exposed areas would keep a gradient drawn for the old size.
        Me.Refresh()
    End Sub

    Private Sub Configuraciones()
        Dim ar As Assembly = Assembly.GetExecutingAssembly
        Dim strRutaArchivoCompleto, strRutaUbicacion As String
        Dim ficConfiguracion As FileInfo
        Dim UnNodo As XmlNode
        Dim UnArchivo As XmlDocument

        strRutaArchivoCompleto = ar.Location

        strRutaUbicacion = System.IO.Path.GetDirectoryName(strRutaArchivoCompleto)
        ' The file is looked for in the assembly's own folder. FileInfo does not check that it
        ' exists, so a missing file only fails at Load.
        ficConfiguracion = New IO.FileInfo(strRutaUbicacion & "\ElriVo.xml")
        UnArchivo = New XmlDocument()
        UnArchivo.Load(ficConfiguracion.FullName)

        ' Walks the children of configuration/Usuario. If either element is absent, the indexer
        ' gives Nothing and the loop throws.
        For Each UnNodo In UnArchivo("configuration")("Usuario")
            If UnNodo.Name = "add" Then
                ' Keys are matched against the form's Name. Plain Name carries the window state
                ' ("1" means maximised, anything else normal), and Name & "Color1"/"Color2" carry
                ' the two gradient colours.
                If UnNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If UnNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If UnNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The stored value is whatever _Closing wrote from Color.Name, e.g. "Blue" for
                    ' a known colour or an ARGB hex string for a custom one.
                    Me.TopLeftColor.Color = ColorDesdeNombre(UnNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If UnNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(UnNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rereads the same file and updates only add entries whose keys already exist. Keys that are
    ''' missing are never created, so a form without entries keeps nothing between runs.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ar As Assembly = Assembly.GetExecutingAssembly
        Dim strRutaArchivoCompleto, strRutaUbicacion As String
        Dim ficConfiguracion As FileInfo
        Dim UnNodo As XmlNode
        Dim UnArchivo As XmlDocument

        strRutaArchivoCompleto = ar.Location

        strRutaUbicacion = System.IO.Path.GetDirectoryName(strRutaArchivoCompleto)
        ficConfiguracion = New IO.FileInfo(strRutaUbicacion & "\ElriVo.xml")
        UnArchivo = New XmlDocument()
        UnArchivo.Load(ficConfiguracion.FullName)

        For Each UnNodo In UnArchivo("configuration")("Usuario")
            If UnNodo.Name = "add" Then
                If UnNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        UnNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        UnNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If UnNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    UnNodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If UnNodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    UnNodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is saved back even when no key matched.
        UnArchivo.Save(ficConfiguracion.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Attached to the form's KeyPress in Texto. Character 27 closes the form, which runs
        ' _Closing and so saves the settings.
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        'Escape
        If Keyascii = 27 Then Me.Close()
    End Sub
   
    ''' <summary>
    ''' The two buttons are always switched together by this pair of methods.
    ''' </summary>
    Private Sub HabilitarBotones()
        Me.cmdNuevo.Enabled = True
        Me.cmdReporte.Enabled = True
    End Sub

    Private Sub DeshabilitarBotones()
        Me.cmdNuevo.Enabled = False
        Me.cmdReporte.Enabled = False
    End Sub
    Private Sub Limpiar()

        ' A Tag of 0 stands for no employee chosen; Grabar turns this Tag into a Long, so it must
        ' stay numeric. The branch Tag goes back to Nothing instead.
        Me.TextBox1.Tag = 0
        Me.TextBox1.Text = ""
        Me.Fecha1.Text = ""
        Me.TextBox4.Text = ""
        Me.TextBox4.Tag = Nothing
        Me.Fecha2.Text = ""
        Me.Label4.Text = ""
        Me.Label5.Text = ""
    End Sub

    Private Sub Texto()
        Me.dtCodigo = New DataTable("CODIGO")
        Me.dtDescripcion = New DataTable("DESCRIPCION")
        Me.Label1.Text = "Empleado"
        Me.Label2.Text = "Fecha desde"
        Me.Label3.Text = "Fecha hasta"
        Me.Label17.Text = "Sucursal"
        Me.cmdNuevo.Text = "&Actualizar"
        Me.Tool1.SetToolTip(Me.cmdNuevo, "Crea un registro nuevo")
        'Salir del formulario
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Limpiar runs before Texto and Configuraciones. If ElriVo.xml cannot be read,
        ' Configuraciones throws and the buttons are not enabled and the focus is not set.
        Limpiar()

        Call Principal.AsignarEventos(Me)

        Call Texto()
        Configuraciones()
        Me.HabilitarBotones()
        Me.TextBox1.Focus()
    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Grabar()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Modificar()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Grabar()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Buscar()
    End Sub

    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click

        infDivisionEmpresa()
    End Sub

    Private Sub Nuevo()
        Me.DeshabilitarBotones()
        Me.Limpiar()
        Me.TextBox1.Focus()
    End Sub

    Private Sub Modificar()
        Me.TextBox1.ReadOnly = True
        Me.DeshabilitarBotones()

    End Sub
    Private Sub Grabar()
        Dim ACTUAL As Long
        Dim respuesta As String
        ' Only the employee text is checked here; the dates and the branch reach the update
        ' unchecked.
        If Me.TextBox1.Text.Trim = "" Then
            mensaje("Ingrese un código", Nothing)
            Me.TextBox1.Focus()
        Else

            ' Filters procesocierre on fechadesde equal to Fecha1's text plus the employee key and
            ' the company. Single quotes in the date are doubled so the text stays inside the SQL
            ' literal. The result travels to ACTUALIZASUCURSAL as its last argument, as a string.
            ACTUAL = funcion.Validar_Tabla("CODSUCURSAL", "procesocierre", "fechadesde = '" & Fecha1.Text.Replace("'", "''") & "' and codempleado", CStr(Me.TextBox1.Tag), CStr(EmpCodigo))

            If MsgBox("¿Desea actualizar la sucursal del empleado?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' Argument order matters: branch key from TextBox4.Tag, Fecha2, employee key from
                ' TextBox1.Tag, Fecha1, company, user, and then the value read above.
                respuesta = sentDivision.ACTUALIZASUCURSAL(CType(Me.TextBox4.Tag, String), Me.Fecha2.FechaCadena, CLng(Me.TextBox1.Tag), Me.Fecha1.FechaCadena, EmpCodigo, CStr(UsuCodigo), CStr(ACTUAL))

                ' A non-empty reply is shown to the user. An empty reply exits early, which skips
                ' the reset below, so the entered values remain for correction.
                If respuesta <> "" Then
                    mensaje(respuesta, Nothing)
                Else
                    mensaje("No se ha actualizado, verificar", Nothing)
                    Exit Sub
                End If
            
            Else

                ' After a cancel the code still falls through to the reset, so the form is cleared
                ' anyway.
                mensaje("Operación Cancelada", Nothing)

            End If


            Me.HabilitarBotones()
            Me.cmdReporte.Focus()
            Me.CargarDatos = True
            Me.Limpiar()
        End If
    End Sub
    Private Sub Buscar()

        ' Searches TIPOSALARIO. A Campo_clave_tablas of 0 means nothing was picked, and only the
        ' Tag is updated, not the text.
        Call MdBuscador.Buscar_Tabla("TIPOSALARIO", "DESTIPOSALARIO", "CODTIPOSALARIO", "NUMTIPOSALARIO", "Buscar Tipo Salario", _
                                     "", "", "", "", "", "", "", "", "", "", "", "")

        If Not Campo_clave_tablas = 0 Then
            TextBox1.Tag = Campo_clave_tablas
        End If
    End Sub
    Private Sub infDivisionEmpresa()
        ' Only the employee box must be filled; the dates and the branch may be empty.
        If Me.TextBox1.Text = "" Then
            mensaje("Debe ingresar", Nothing)
            Exit Sub
        End If
        Ver = New VerInformes
        reporte = New Reportes.infControlNuevoSalario
        ' Passes Fecha2 before Fecha1, and uses the typed employee and branch numbers (Text)
        ' rather than the keys held in Tag. Each click builds a new viewer window.
        reporte.SetDataSource(informe.infCONTROLACTUALIZACIONSALARIO(Me.Fecha2.FechaCadena, Me.Fecha1.FechaCadena, Me.TextBox4.Text, Me.TextBox1.Text, EmpCodigo))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown

        ' For example, typing "2" sets tipo to 1. Typing "1", another value, or cancelling (an
        ' empty answer) sets it to 0.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el orden del reporte" & vbNewLine & _
                       "1 Orden Alfabético" & vbNewLine & "2 Orden Numerico")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Limpiar()
    End Sub
   
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Arrow order across the fields: employee → Fecha1 → Fecha2 → branch. Up on the employee box
    ''' keeps focus there, and Down on the branch box goes back to Fecha1.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()

                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()

                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        ' StringCadena acts as an allowed-character list: InStr gives 0 for any other key, which
        ' is zeroed and then swallowed by e.Handled. Enter (13) and '*' (42) therefore act only if
        ' StringCadena contains them.
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            'Enter   
            If Keyascii = 13 Then Me.Fecha1.Focus()

            ' '*' opens the employee lookup filtered by company. A pick fills the Tag with the
            ' key, the text with the employee number and Label4 with the name. The '*' itself is
            ' never typed.
            If Keyascii = 42 Then
                Call MdBuscador.Buscar_Tabla("EMPLEADO", "APELLIDO + ' ' + NOMBRE", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "CODEMPRESA =", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox1.Tag = Campo_clave_tablas
                    Me.TextBox1.Text = Campo_numero_tablas
                    Me.Label4.Text = Campo_descripcion_tablas
                End If
                Keyascii = 0
            End If

        End If
        If Keyascii = 0 Then e.Handled = True

    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' The throwaway Label and Button only satisfy the helper's parameters; nothing reads them
        ' afterwards. The string the helper returns is shown through mensaje.
        Dim Nombre As New Label
        Dim btn_nuevo As New Button
        btn_nuevo.Enabled = True
        mensaje(funcion.validacion_codigo_tabla_dependiente(btn_nuevo, Me.TextBox1, Nombre, "codempleado", "EMPLEADO", "APELLIDO + ' ' + NOMBRE", "NUMEMPLEADO", CStr(EmpCodigo)), Nothing)
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim Nombre As New Label
        Dim btn_nuevo As New Button
        btn_nuevo.Enabled = True
        ' Same check as for the employee, run against SUCURSAL.
        mensaje(funcion.validacion_codigo_tabla_dependiente(btn_nuevo, Me.TextBox4, Nombre, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", CStr(EmpCodigo)), Nothing)
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                ' Up from the branch box goes to Fecha2, the field above it in the arrow order.
                Me.Fecha2.Focus()

                e.Handled = True
            Case Keys.Down
                Me.Fecha1.Focus()

                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            'Enter
            If Keyascii = 13 Then Me.Fecha1.Focus()

            If Keyascii = 42 Then
                ' The branch lookup works like the employee one, filling TextBox4's Tag and text
                ' and Label5.
                Call MdBuscador.Buscar_Tabla("sucursal", "dessucursal", "CODsucursal", "NUMsucursal", "Buscar Sucursal", "CODEMPRESA =", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    Me.TextBox4.Tag = Campo_clave_tablas
                    Me.TextBox4.Text = Campo_numero_tablas
                    Me.Label5.Text = Campo_descripcion_tablas
                End If
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()

                e.Handled = True
            Case Keys.Down
                Me.Fecha2.Focus()

                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        ' The dates get the same character filter but no '*' lookup; Enter moves on to Fecha2.
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            'Enter   
            If Keyascii = 13 Then Me.Fecha2.Focus()
            
        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()

                e.Handled = True
            Case Keys.Down
                Me.TextBox4.Focus()

                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        ' Enter here moves to the branch box, the last field in the order.
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            'Enter   
            If Keyascii = 13 Then Me.TextBox4.Focus()

        End If
        If Keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub Fecha2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.TextChanged

    End Sub
End Class
