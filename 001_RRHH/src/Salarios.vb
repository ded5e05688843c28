Imports System.IO
Imports Reportes
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Form for keeping employee salary lines: an employee list is loaded once into dtCodigo and paged
''' with the navigation buttons, and the chosen employee's salary lines are copied into dtSalarios
''' for the read-only grid. The entry controls below the grid are used both to edit a line and as a
''' staging area while dtSalarios is rebuilt. FlatCheckBox2 switches the whole form between the
''' normal and the additional salary data.
''' </summary>
Public Class Salarios
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Data-access object. Every read, insert, update and delete of salary lines and of the
    ''' employee list goes through it.
    ''' </summary>
    Dim sentSalarios As New SentSalarios.Salarios

    ''' <summary>
    ''' When True, the next VerificarDatos call reloads dtCodigo. It starts True so the first load
    ''' happens in _Load, and FlatCheckBox2_CheckedChanged sets it again.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Employee list the navigation buttons move through with BindingContext. It must exist before
    ''' VerificarDatos runs, because that method clears its rows first; Texto creates it.
    ''' </summary>
    Dim dtCodigo As DataTable

    ''' <summary>
    ''' Grid buffer of the current employee's salary lines. Its table name "dtSalarios" is what
    ''' MakeStyleSalarios maps its style to.
    ''' </summary>
    Dim dtSalarios As DataTable
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Detail state: 0 after a line is added to the buffer or deleted, 2 after a grid line is
    ''' picked.
    ''' </summary>
    Dim estadoDetalle As Integer
    ''' <summary>
    ''' Index in dtSalarios of the line last picked in the grid. CargarLineaSalarios reads from it
    ''' and EliminarSalarios exits when it is negative.
    ''' </summary>
    Dim linea As Integer
    ''' <summary>
    ''' Class-level scratch values shared with MakeDatasetSalarios. CargarSalarios declares its own
    ''' local i, so its loop counter does not touch this field.
    ''' </summary>
    Dim newRow1 As DataRow
    Dim i As Integer
    ''' <summary>
    ''' Report scope for infSalarios: 1 limits the report to the current employee, 0 includes all
    ''' employees. It stays 0 until the right-click prompt sets it.
    ''' </summary>
    Dim tipo As Integer
    Dim adicional As Integer
    ''' <summary>
    ''' Decimal places for amounts. Texto sets it from the currency table, and both the amount boxes
    ''' and the report use it.
    ''' </summary>
    Dim canDecimales As Integer
#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Repaints so the gradient follows the picked colours. Color.Name gives the known name for
    ''' named colours and a hex ARGB string otherwise.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub


    ''' <summary>
    ''' Paints the client area as a diagonal gradient from TopLeftColor to BottomRightColor. A
    ''' zero-size client area, as when minimized, makes the brush constructor throw; the empty Catch
    ''' then leaves the background unpainted, and Finally still disposes any brush that was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim lgBrush As Drawing.Brush = Nothing
        Try
            lgBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)
        Catch
        Finally
            If (Not (lgBrush Is Nothing)) Then lgBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the gradient at the new size and rebuilds the grid style, because the IMPORTE
    ''' column width is computed from the form width.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
        MakeStyleSalarios()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly. Among the "add" entries under
    ''' configuration/Usuario, it looks for the keys formed from this form's Name plus "Color1" or
    ''' "Color2" and applies their values to the two gradient colours. Keys that are not found leave
    ''' the designer colours.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As System.Reflection.Assembly
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly

        Dim AssemblyLocation As String
        AssemblyLocation = ensamblado.Location

        Dim AppPath As String
        AppPath = System.IO.Path.GetDirectoryName(AssemblyLocation)

        Dim curFile As New FileInfo(AppPath + "\ElriVo.xml")

        Dim newXmlDoc As New Xml.XmlDocument
        ' No resolver, so loading the document fetches no external resources.
        newXmlDoc.XmlResolver = Nothing

        newXmlDoc.Load(curFile.FullName)

        Dim nodo As Xml.XmlNode

        For Each nodo In newXmlDoc.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirror of Configuraciones: on closing, it writes the current colour names back into the
    ''' matching "add" entries and saves the file. Only keys that already exist are updated; none
    ''' are added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As System.Reflection.Assembly
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly

        Dim AssemblyLocation As String
        AssemblyLocation = ensamblado.Location

        Dim AppPath As String
        AppPath = System.IO.Path.GetDirectoryName(AssemblyLocation)

        Dim curFile As New FileInfo(AppPath + "\ElriVo.xml")

        Dim newXmlDoc As New Xml.XmlDocument
        newXmlDoc.XmlResolver = Nothing

        newXmlDoc.Load(curFile.FullName)

        Dim nodo As Xml.XmlNode

        For Each nodo In newXmlDoc.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If

                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        newXmlDoc.Save(curFile.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. ASCII 27 (Escape) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case Asc(e.KeyChar)
            Case 27
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Loads the employee list for the selected company only while CargarDatos is set, then binds
    ''' the first record and clears the flag. The navigation methods call it first, so a reload
    ''' requested by FlatCheckBox2 happens before any move.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = sentSalarios.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Empties the header, the entry controls and the grid. It needs dtSalarios to exist, which is
    ''' why _Load runs Texto before it.
    ''' </summary>
    Private Sub Limpiar()
        Me.TextBox1.Tag = 0
        Me.TextBox1.Text = ""
        Me.TextBox2.Tag = 0
        Me.TextBox2.Text = ""
        Me.TextBox3.Tag = 0
        Me.TextBox3.Text = ""
        Me.Label2.Text = ""
        Me.Label7.Text = ""
        Me.Label11.Text = ""
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.FlatCheckBox1.Checked = False
        Me.TxtMoneda1.Text = ""
        Me.TxtMoneda2.Text = ""
        Me.TxtMoneda3.Text = ""
        dtSalarios.Rows.Clear()
        dgSalarios.DataSource = Nothing
        dgSalarios.TableStyles.Clear()
    End Sub

    ''' <summary>
    ''' Creates dtCodigo and dtSalarios, sets the captions and tooltips, and picks the amount
    ''' precision. If the currency row for MONEDA1 reports 0 decimals, amounts use 0 places;
    ''' otherwise they use CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")

        Call MakeTableSalarios()

        Label1.Text = "Empleado"
        Label3.Text = "Vigencia Desde"
        Label4.Text = "Vigencia Hasta"
        Label5.Text = "Importe"
        Label6.Text = "IVA"
        Label8.Text = "Dias Trabajados"
        Label9.Text = "Importe Diario"
        Label10.Text = "Tipo Salario"
        FlatCheckBox1.Text = "Vigente"
        FlatCheckBox2.Text = "Adicional"

        TxtMoneda3.Font = New Font("Microsoft Sans Serif", 9.0!, FontStyle.Bold)
        TxtMoneda3.ForeColor = Color.IndianRed

        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        TxtMoneda1.TxtMonedaDecimales = canDecimales
        TxtMoneda2.TxtMonedaDecimales = canDecimales

        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"

        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        Tool1.SetToolTip(cmdReporte, "Haga clik derecho para seleccionar el tipo de informe")

        ' Escape handling is hooked here rather than with Handles, so it only works after Texto
        ' has run.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters: Texto creates the tables that Limpiar clears and that VerificarDatos fills,
    ''' and Configuraciones loads the colours before the first paint of the loaded data.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)

        Call Texto()
        Call Limpiar()
        Call Configuraciones()

        Call VerificarDatos()
    End Sub


    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Call Eliminar()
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
        Call Buscar()
    End Sub

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        Call infSalarios()
    End Sub

    ''' <summary>
    ''' A right click asks for the report scope. Only the answer "2" limits the report to this
    ''' employee; any other input, an empty string or Cancel selects all employees.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim dato As String
            dato = InputBox("Ingrese el tipo de reporte" & Chr(13) & Chr(10) & "1 De todos los Empleados" & Chr(13) & Chr(10) & "2 Sólo de este Empleado")
            If dato = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If

        End If
    End Sub

    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarSalarios()
    End Sub

    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarSalarios()
    End Sub

    ''' <summary>
    ''' Deletes through the same sentSalarios.Eliminar call used for a single line, passing the
    ''' current employee, the line key held in Fecha1.Tag and the entered dates and amount. The grid
    ''' reloads only after a successful delete, and the entry area is cleared in every case.
    ''' </summary>
    Private Sub Eliminar()

        ' Nothing is deleted when the employee has no salary lines.
        If dtSalarios.Rows.Count = 0 Then Exit Sub

        If Val(Me.TextBox1.Tag) <> 0 Then
            Dim confirmacion As New frmMensaje
            confirmacion.lblMensaje.Text = "¿Está seguro de eliminar el/los registro/s ... Recuerde que son necesarios?"
            confirmacion.ShowDialog()
            If confirmacion.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentSalarios.Eliminar(Val(FlatCheckBox2.Checked), Val(Me.TextBox1.Tag), Val(Fecha1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) Then
                    Mensaje("Registros Eliminados", Nothing)
                    Call CargarSalarios()
                Else
                    Mensaje("Registro no fue Eliminado", Nothing)
                End If
            End If
            confirmacion.Dispose()

        End If
        Call AgregarNuevosSalarios()
    End Sub

    ''' <summary>
    ''' The four navigation methods move dtCodigo's CurrencyManager, which clamps Position to the
    ''' valid range (for example -1 becomes 0 on the first record). AsignarDataBinds then copies the
    ''' new current record into the header.
    ''' </summary>
    Private Sub Primero()
        Call VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position = 0

        Call AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        Call VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position -= 1

        Call AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        Call VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position += 1

        Call AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        Call VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position = Me.BindingContext.Item(dtCodigo).Count - 1

        Call AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' Opens the shared employee lookup. A result of 0 in Campo_clave_tablas means the lookup was
    ''' cancelled, and the form is left unchanged.
    ''' </summary>
    Private Sub Buscar()
        Call Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
        If Campo_clave_tablas = 0 Then Exit Sub
        Me.TextBox1.Tag = Campo_clave_tablas
        Call AsignarDataBindsBuscar()
    End Sub


    ''' <summary>
    ''' Removes every binding set by AsignarDataBinds, so later typing in those controls is not
    ''' written back into dtCodigo.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        Me.TextBox1.DataBindings.Clear()
        Me.Label2.DataBindings.Clear()
        Me.TxtMoneda3.DataBindings.Clear()
        Me.TxtMoneda4.DataBindings.Clear()
        Me.TxtMoneda5.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Binds the header controls to dtCodigo's current row only long enough to copy its values.
    ''' TextBox1.Tag then holds the employee key that CargarSalarios queries. The bindings are
    ''' cleared afterwards, and the copied amount is reformatted through TextoSQL.
    ''' </summary>
    Private Sub AsignarDataBinds()
        Call LimpiarDatabinds()
        Me.TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODEMPLEADO"))
        Me.TextBox1.DataBindings.Add(New Binding("Text", dtCodigo, "NUMEMPLEADO"))
        Me.Label2.DataBindings.Add(New Binding("Text", dtCodigo, "EMPLEADO"))
        Me.TxtMoneda3.DataBindings.Add(New Binding("Text", dtCodigo, "IMPORTE"))
        ' TxtMoneda5 keeps the employee amount so that AgregarNuevosSalarios can put it back into
        ' TxtMoneda3 after a line's values have been shown there.
        Me.TxtMoneda5.DataBindings.Add(New Binding("Text", dtCodigo, "IMPORTE"))
        Call CargarSalarios()
        Call LimpiarDatabinds()
        TxtMoneda3.TextoSQL(Me.TxtMoneda3.Text)
    End Sub

    ''' <summary>
    ''' Same result as AsignarDataBinds, but for an employee picked in the lookup: number, name and
    ''' amount are read by key from the database instead of from dtCodigo.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        Call LimpiarDatabinds()
        Me.TextBox1.Text = funcion.Descripcion_Tabla("NUMEMPLEADO", "EMPLEADO", "CODEMPLEADO", Val(Me.TextBox1.Tag), EmpCodigo)
        Me.Label2.Text = funcion.Descripcion_Tabla("LTRIM(APELLIDO +' '+ NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Me.TextBox1.Tag), EmpCodigo)
        ' Both amount boxes get the same value; TxtMoneda5 keeps it as the value restored into
        ' TxtMoneda3 later.
        Me.TxtMoneda3.TxtMonedaBase = funcion.Descripcion_Tabla("'') as nada,isnull(TS.IMPORTE,0", "EMPLEADO E INNER JOIN TIPOSALARIO TS ON E.CODTIPOSALARIO = TS.CODTIPOSALARIO", "E.CODEMPLEADO = " & Me.TextBox1.Tag & " AND E.CODEMPRESA = " & EmpCodigo & "-----------", Me.TextBox1.Tag, EmpCodigo)
        Me.TxtMoneda5.TxtMonedaBase = funcion.Descripcion_Tabla("'') as nada,isnull(TS.IMPORTE,0", "EMPLEADO E INNER JOIN TIPOSALARIO TS ON E.CODTIPOSALARIO = TS.CODTIPOSALARIO", "E.CODEMPLEADO = " & Me.TextBox1.Tag & " AND E.CODEMPRESA = " & EmpCodigo & "-----------", Me.TextBox1.Tag, EmpCodigo)
        Call CargarSalarios()
        Call LimpiarDatabinds()
        TxtMoneda3.TextoSQL(Me.TxtMoneda3.TxtMonedaBase)

    End Sub

    ''' <summary>
    ''' Keys not found in StringCadena are swallowed. Enter moves on to the start date, and '*'
    ''' (ASCII 42) opens the employee lookup and is itself swallowed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha1.Focus()
            End If
            If KeyAscii = 42 Then
                Call Buscar()
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to the end date; '*' shows the date control's own message.
    ''' </summary>
    Private Sub fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13 'Enter
                Fecha2.Focus()
        End Select
        If Asc(e.KeyChar) = 42 Then
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub

    Private Sub fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13 'Enter
                Me.TextBox2.Focus()
        End Select
        If Asc(e.KeyChar) = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to the amount, and '*' opens the VAT lookup. A cancelled lookup (key 0) leaves
    ''' the current VAT unchanged.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Me.TxtMoneda1.Focus()
            End If

            If KeyAscii = 42 Then
                Call Buscar_Tabla("IVA", "DESIVA", "CODIVA", " NUMIVA", "Buscar Tipo de IVA", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Me.Label7.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                FlatCheckBox1.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter on the current-line check box saves the line, the same as the save button.
    ''' </summary>
    Private Sub FlatCheckBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatCheckBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                AgregarSalarios()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' On Enter, the salary-type key is looked up from the typed number before saving, so a number
    ''' typed without using the lookup is still stored as a key. '*' opens the salary-type lookup
    ''' instead.
    ''' </summary>
    Private Sub Textbox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Tag = funcion.Descripcion_Tabla("CODTIPOSALARIO", "TIPOSALARIO", "NUMTIPOSALARIO", TextBox3.Text, EmpCodigo)
                AgregarSalarios()
            End If
            If KeyAscii = 42 Then
                Call Buscar_Tabla("TIPOSALARIO", "DESTIPOSALARIO", "CODTIPOSALARIO", " NUMTIPOSALARIO", "Buscar Tipo de Salario", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Me.Label11.Text = Campo_descripcion_tablas
                End If

                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' The KeyDown handlers give Up/Down arrow navigation between the entry fields. Down from the
    ''' salary type wraps back to the start date.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up 'arribas
                TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down ' Abajo
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up 'arribas
                TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down ' Abajo
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up 'arribas
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down ' Abajo
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up 'arribas
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down ' Abajo
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up 'arribas
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down ' Abajo
                TxtMoneda2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up 'arribas
                TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down ' Abajo
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up 'arribas
                TxtMoneda2.Focus()
                e.Handled = True
            Case Keys.Down ' Abajo
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' The three code fields are validated by a shared helper, which receives the field, its
    ''' description label and the table columns; its returned message is shown through Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox1, Label2, "CODEMPLEADO", "EMPLEADO", "LTRIM(APELLIDO +' '+ NOMBRE)", "NUMEMPLEADO", EmpCodigo, 0))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox2, Label7, "CODIVA", "IVA", "DESIVA", "NUMIVA", EmpCodigo, 0))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdEliminar, TextBox3, Label11, "CODTIPOSALARIO", "TIPOSALARIO", "DESTIPOSALARIO", "NUMTIPOSALARIO", EmpCodigo, 0))
    End Sub

    Private Sub fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' Opens the salary report maximized in the Crystal viewer. The data is filtered by the
    ''' additional flag, the decimal count, the scope chosen in tipo and the current employee key.
    ''' </summary>
    Private Sub infSalarios()

        ver = New VerInformes
        reporte = New Reportes.infSalario
        reporte.SetDataSource(informe.infSalarios(Val(FlatCheckBox2.Checked), canDecimales, tipo, Val(TextBox1.Tag)))

        ver.MyCrystalReportViewer1.DisplayGroupTree = False
        ver.MyCrystalReportViewer1.ReportSource = reporte
        ver.WindowState = FormWindowState.Maximized
        ver.Show()
    End Sub



    '--------------------------------------------------------------------------------
    'Detalle de Salarios''
    '--------------------------------------------------------------------------------
    Private Sub CargarSalarios()

        Dim dtCategoria As New DataTable
        ' Fetches the stored salary lines for the current employee, taking the additional flag
        ' into account. Each row is then pushed through the entry controls into dtSalarios.
        dtCategoria = sentSalarios.DsRecorrerSalarios(Val(FlatCheckBox2.Checked), Val(Me.TextBox1.Tag))
        Call AgregarNuevosSalarios()
        dtSalarios.Rows.Clear()
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is emptied while still
        ' bound (so it also drops the lines picked before), detached while the table is refilled,
        ' and takes no focus while it has no lines.
        dgSalarios.Enabled = dtCategoria.Rows.Count <> 0
        dgSalarios.DataSource = Nothing
        'Agregar Salarios'
        Try
            Dim i As Integer
            For i = 0 To dtCategoria.Rows.Count - 1
                ' Fecha1.Tag carries the line's database key, so MakeDatasetSalarios stores it in
                ' CODIGO; later a non-zero Tag marks a loaded line as one to update or delete.
                Fecha1.Tag = dtCategoria.Rows(i).Item("CODIGO")
                Fecha1.Text = dtCategoria.Rows(i).Item("FECHAVIGENCIADESDE")
                Fecha2.Text = dtCategoria.Rows(i).Item("FECHAVIGENCIAHASTA")

                TextBox2.Tag = dtCategoria.Rows(i).Item("CODIVA")
                TextBox2.Text = dtCategoria.Rows(i).Item("NUMIVA")
                Label7.Text = dtCategoria.Rows(i).Item("DESIVA")

                TextBox3.Tag = dtCategoria.Rows(i).Item("CODTIPOSALARIO")
                TextBox3.Text = funcion.Descripcion_Tabla("NUMTIPOSALARIO", "TIPOSALARIO", "CODTIPOSALARIO", dtCategoria.Rows(i).Item("CODTIPOSALARIO"), EmpCodigo)
                Label11.Text = funcion.Descripcion_Tabla("DESTIPOSALARIO", "TIPOSALARIO", "CODTIPOSALARIO", dtCategoria.Rows(i).Item("CODTIPOSALARIO"), EmpCodigo)

                ' TextoSQL formats each amount into the control's text; MakeDatasetSalarios then
                ' copies that text, so dtSalarios holds formatted strings, not decimals.
                TxtMoneda1.TextoSQL(CDec(dtCategoria.Rows(i).Item("IMPORTE")))
                TxtMoneda2.TextoSQL(CDec(dtCategoria.Rows(i).Item("DIASTRABAJADOS")))
                TxtMoneda4.TextoSQL(CDec(dtCategoria.Rows(i).Item("IMPORTEDIARIO")))

                FlatCheckBox1.Checked = dtCategoria.Rows(i).Item("TIPOSALARIO")

                ' Copies the staged values into a new dtSalarios row and clears the controls for
                ' the next row.
                Call MakeDatasetSalarios()
                Call AgregarNuevosSalarios()

            Next i
        Catch objException As Exception
            MsgBox(objException.ToString)
        Finally
            dtCategoria.Dispose()
            Call MakeStyleSalarios()
            'creacion y asignacion del estilo de la tablla''
            If dtSalarios.Rows.Count <> 0 Then
                dgSalarios.DataSource = dtSalarios
                Dim i As Integer = dtSalarios.Rows.Count - 1
                Dim a As DataGridCell = New DataGridCell(i, 0)
                dgSalarios.CurrentCell = a
            Else
                dgSalarios.TableStyles.Clear()
                dgSalarios.DataSource = Nothing
            End If
            Call AgregarNuevosSalarios()
        End Try
    End Sub
    ''' <summary>
    ''' Builds the buffer schema. It includes hidden columns (CODIGO, CODIVA, DIASTRABAJADOS,
    ''' IMPORTEDIARIO, CODTIPOSALARIO) that the grid does not show but CargarLineaSalarios needs to
    ''' refill the entry controls.
    ''' </summary>
    Private Sub MakeTableSalarios()
        'creacion del datasetdel un vector con los detalles elegidos'
        dtSalarios = New DataTable("dtSalarios")
        dtSalarios.Clear()

        Dim col1 As New DataColumn("LIN", GetType(System.Int64))
        Dim col2 As New DataColumn("CODIGO", GetType(System.Int64))
        Dim col3 As New DataColumn("CODIVA", GetType(System.Int64))
        Dim col4 As New DataColumn("IVA", GetType(System.String))
        Dim col5 As New DataColumn("FECHAVIGENCIADESDE", GetType(System.String))
        Dim col6 As New DataColumn("FECHAVIGENCIAHASTA", GetType(System.String))
        Dim col7 As New DataColumn("IMPORTE", GetType(System.String))
        Dim col8 As New DataColumn("DIASTRABAJADOS", GetType(System.String))
        Dim col9 As New DataColumn("IMPORTEDIARIO", GetType(System.String))
        Dim col10 As New DataColumn("TIPOSALARIO", GetType(System.Boolean))
        Dim col11 As New DataColumn("CODTIPOSALARIO", GetType(System.String))


        dtSalarios.Columns.Add(col1)
        dtSalarios.Columns.Add(col2)
        dtSalarios.Columns.Add(col3)
        dtSalarios.Columns.Add(col4)
        dtSalarios.Columns.Add(col5)
        dtSalarios.Columns.Add(col6)
        dtSalarios.Columns.Add(col7)
        dtSalarios.Columns.Add(col8)
        dtSalarios.Columns.Add(col9)
        dtSalarios.Columns.Add(col10)
        dtSalarios.Columns.Add(col11)

    End Sub

    ''' <summary>
    ''' Appends one row built from the current control values. LIN is 1-based: with 2 rows already
    ''' present, the new row gets LIN 3 and is written at index 2. The method also resets linea and
    ''' estadoDetalle to 0.
    ''' </summary>
    Private Sub MakeDatasetSalarios()
        'cargado del dataset con los detalles elegidos'
        linea = 0
        estadoDetalle = 0
        i = dtSalarios.Rows.Count + 1
        newRow1 = dtSalarios.NewRow()
        newRow1("LIN") = i
        dtSalarios.Rows.Add(newRow1)

        dtSalarios.Rows(i - 1).Item("CODIGO") = Fecha1.Tag
        dtSalarios.Rows(i - 1).Item("CODIVA") = TextBox2.Tag
        dtSalarios.Rows(i - 1).Item("IVA") = Label7.Text
        dtSalarios.Rows(i - 1).Item("FECHAVIGENCIADESDE") = Fecha1.FechaCadena
        dtSalarios.Rows(i - 1).Item("FECHAVIGENCIAHASTA") = Fecha2.FechaCadena
        dtSalarios.Rows(i - 1).Item("IMPORTE") = TxtMoneda1.Text
        dtSalarios.Rows(i - 1).Item("DIASTRABAJADOS") = TxtMoneda2.Text
        dtSalarios.Rows(i - 1).Item("IMPORTEDIARIO") = TxtMoneda4.Text
        dtSalarios.Rows(i - 1).Item("TIPOSALARIO") = FlatCheckBox1.Checked
        dtSalarios.Rows(i - 1).Item("CODTIPOSALARIO") = TextBox3.Tag

    End Sub

    ''' <summary>
    ''' Builds the read-only grid style. Only the dates, VAT, amount and the default flag are shown.
    ''' The style applies only because its MappingName equals dtSalarios' table name.
    ''' </summary>
    Private Sub MakeStyleSalarios()

        Dim tsConttrat As New DataGridTableStyle
        tsConttrat.MappingName = "dtSalarios"
        tsConttrat.AlternatingBackColor = Color.LightGray
        tsConttrat.AllowSorting = False
        tsConttrat.ReadOnly = True
        'creacion y asignacion del estilo de las columnas al datagrid'
        Dim td As DataGridTextBoxColumn


        td = New DataGridTextBoxColumn
        td.MappingName = "FECHAVIGENCIADESDE"
        td.HeaderText = "DESDE"
        td.Width = 100
        tsConttrat.GridColumnStyles.Add(td)

        td = New DataGridTextBoxColumn
        td.MappingName = "FECHAVIGENCIAHASTA"
        td.HeaderText = "HASTA"
        td.Width = 100
        tsConttrat.GridColumnStyles.Add(td)

        td = New DataGridTextBoxColumn
        td.MappingName = "IVA"
        td.HeaderText = "IVA"
        td.Width = 120
        tsConttrat.GridColumnStyles.Add(td)

        td = New DataGridTextBoxColumn
        td.MappingName = "IMPORTE"
        td.HeaderText = "IMPORTE"
        ' The IMPORTE column takes the width left over, for example a 900-pixel form gives 300;
        ' _Resize rebuilds the style so the column follows the form.
        td.Width = Me.Width - (600)
        tsConttrat.GridColumnStyles.Add(td)

        Dim cb As New DataGridBoolColumn
        cb.MappingName = "TIPOSALARIO"
        cb.HeaderText = "PREDETERMINADO"
        cb.Width = 115
        tsConttrat.GridColumnStyles.Add(cb)

        tsConttrat.SelectionBackColor = Color.PaleGreen

        dgSalarios.ReadOnly = True
        dgSalarios.TableStyles.Clear()
        dgSalarios.TableStyles.Add(tsConttrat)

    End Sub
    ''' <summary>
    ''' Checks the entry in a fixed order (employee, start date, date order, VAT, amount) and stops
    ''' at the first failure, putting the focus on the field at fault. A Fecha1.Tag of 0 inserts a
    ''' new line; any other value updates the line with that key. The entry is cleared and the grid
    ''' reloaded only on success; on failure the entered values stay for correction.
    ''' </summary>
    Private Sub AgregarSalarios()
        ' This local hides the report-scope field of the same name; it holds the employee's
        ' category instead.
        Dim tipo As String

        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un Empleado")
            TextBox1.Focus()
            Exit Sub
        End If

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una Fecha de Vigencia")
            Fecha1.Focus()
            Exit Sub
        End If

        ' The end date is optional and is compared only when both dates are present.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Exit Sub
            End If
        End If

        If TextBox2.Text = "" Then
            Mensaje("Ingrese un IVA")
            TextBox2.Focus()
            Exit Sub
        End If

        ' Resolves the employee's category code to its number and keeps the first character.
        ' Categories whose number starts with "O" may save an empty or zero amount.
        tipo = funcion.Validar_Tabla("CODCATEGORIA", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        tipo = funcion.Descripcion_Tabla("NUMCATEGORIA", "CATEGORIA", "CODCATEGORIA", tipo, EmpCodigo)
        tipo = tipo.Substring(0, 1)
        If TxtMoneda1.Text = "" Then
            If tipo <> "O" Then
                Mensaje("Ingrese un importe")
                TxtMoneda1.Focus()
                Exit Sub
            End If
        End If

        If TxtMoneda1.Text <> "" AndAlso Decimal.Compare(CDec(TxtMoneda1.Text), 0D) = 0 Then
            If tipo <> "O" Then
                Mensaje("Ingrese un importe")
                TxtMoneda1.Focus()
                Exit Sub
            End If
        End If

        ' Days worked defaults to 0 when left empty.
        If TxtMoneda2.Text = "" Then
            TxtMoneda2.Text = 0
        End If

        ' With no salary type entered, the employee's own salary type is used.
        If TextBox3.Text = "" Then
            TextBox3.Tag = funcion.Validar_Tabla("CODTIPOSALARIO", "EMPLEADO", "CODEMPLEADO", Val(TextBox1.Tag), EmpCodigo)
        End If

        If Val(Fecha1.Tag) = 0 Then
            If sentSalarios.Insertar(Val(FlatCheckBox2.Checked), TextBox1.Tag, Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, FlatCheckBox1.Checked, Val(TextBox2.Tag), TextBox3.Tag, UsuCodigo, EmpCodigo) Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        Else
            If sentSalarios.Modificar(Val(FlatCheckBox2.Checked), Val(Fecha1.Tag), Val(TextBox1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, FlatCheckBox1.Checked, Val(TextBox2.Tag), TextBox3.Tag, UsuCodigo, EmpCodigo) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If

        Call AgregarNuevosSalarios()
        Call CargarSalarios()
    End Sub
    ''' <summary>
    ''' Resets the entry area to the "new line" state. Fecha1.Tag becomes 0, so the next save
    ''' inserts, and TxtMoneda3 gets back the employee amount kept in TxtMoneda5.
    ''' </summary>
    Private Sub AgregarNuevosSalarios()
        Me.Fecha1.Tag = 0
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.TextBox2.Tag = 0
        Me.TextBox2.Text = ""
        Me.Label7.Text = ""
        Me.TextBox3.Tag = 0
        Me.TextBox3.Text = ""
        Me.Label11.Text = ""
        Me.TxtMoneda1.Text = ""
        Me.TxtMoneda2.Text = ""
        Me.TxtMoneda4.Text = ""
        Me.TxtMoneda3.Text = Me.TxtMoneda5.Text
        Me.FlatCheckBox1.Checked = False

        Me.Fecha1.Focus()

    End Sub
    ''' <summary>
    ''' Refills the entry controls from the grid row at index linea. VAT and salary-type numbers and
    ''' descriptions are looked up again from their keys. TxtMoneda3 shows the line's daily amount.
    ''' </summary>
    Private Sub CargarLineaSalarios()
        Me.Fecha1.Tag = dtSalarios.Rows(linea).Item("CODIGO")
        Me.TextBox2.Tag = dtSalarios.Rows(linea).Item("CODIVA")
        Me.TextBox2.Text = funcion.Descripcion_Tabla("NUMIVA", "IVA", "CODIVA", Val(TextBox2.Tag), EmpCodigo)
        Me.Label7.Text = dtSalarios.Rows(linea).Item("IVA")

        Me.TextBox3.Tag = dtSalarios.Rows(linea).Item("CODTIPOSALARIO")
        Me.TextBox3.Text = funcion.Descripcion_Tabla("NUMTIPOSALARIO", "TIPOSALARIO", "CODTIPOSALARIO", Val(TextBox3.Tag), EmpCodigo)
        Me.Label11.Text = funcion.Descripcion_Tabla("DESTIPOSALARIO", "TIPOSALARIO", "CODTIPOSALARIO", Val(TextBox3.Tag), EmpCodigo)
        Me.Fecha1.Text = dtSalarios.Rows(linea).Item("FECHAVIGENCIADESDE")
        Me.Fecha2.Text = dtSalarios.Rows(linea).Item("FECHAVIGENCIAHASTA")
        ' The stored amounts are formatted strings, so CType parses them back to Decimal before
        ' TextoSQL formats them again.
        Me.TxtMoneda1.TextoSQL(CType(dtSalarios.Rows(linea).Item("IMPORTE"), Decimal))
        Me.TxtMoneda2.TextoSQL(CType(dtSalarios.Rows(linea).Item("DIASTRABAJADOS"), Decimal))
        Me.TxtMoneda3.TextoSQL(CType(dtSalarios.Rows(linea).Item("IMPORTEDIARIO"), Decimal))
        Me.FlatCheckBox1.Checked = dtSalarios.Rows(linea).Item("TIPOSALARIO")
    End Sub

    ''' <summary>
    ''' Deletes the loaded line after confirmation. When Fecha1.Tag is 0, no stored line is loaded,
    ''' so it only clears the grid selection and returns the focus to the start date. On No, the
    ''' selection is also cleared.
    ''' </summary>
    Private Sub EliminarSalarios()
        If linea < 0 Then Exit Sub
        If Val(Fecha1.Tag) = 0 Then
            Try
                dgSalarios.UnSelect(dgSalarios.CurrentRowIndex)
            Catch objException As Exception

            Finally
                Fecha1.Focus()
            End Try
            Exit Sub

        End If
        Dim valores As New frmMensaje
        valores.lblMensaje.Text = "¿Está seguro de eliminar el registro ... Recuerde que es necesario?"
        valores.ShowDialog()
        If valores.DialogResult = DialogResult.Yes Then
            Try
                If sentSalarios.Eliminar(Val(FlatCheckBox2.Checked), Val(Me.TextBox1.Tag), Val(Fecha1.Tag), Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.TxtMonedaBase, UsuCodigo, EmpCodigo) Then

                    Call AgregarNuevosSalarios()

                    Call CargarSalarios()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            Catch objException As Exception
                Mensaje("Seleccione una Linea!")
            End Try
            estadoDetalle = 0
        Else
            dgSalarios.UnSelect(dgSalarios.CurrentRowIndex)
        End If

        valores.Dispose()

    End Sub

    ''' <summary>
    ''' Loads the clicked grid line into the entry controls. If any step throws, for example when a
    ''' click outside the rows makes HitTest report row -1, linea goes back to its previous value.
    ''' The focus always returns to the start date.
    ''' </summary>
    Private Sub dgSalarios_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgSalarios.MouseUp
        Dim linea2 As Integer
        Try
            Dim source As DataGrid = CType(sender, DataGrid)
            Dim ht As DataGrid.HitTestInfo = source.HitTest(e.X, e.Y)
            linea2 = linea
            linea = ht.Row
            dgSalarios.Select(ht.Row)
            estadoDetalle = 2
            Call CargarLineaSalarios()
        Catch objException As Exception
            linea = linea2
        Finally
            Fecha1.Focus()
        End Try
    End Sub


    ''' <summary>
    ''' Volcar1 and Volcar2 act as a hover pair: hovering shows Volcar2, which saves on click, and
    ''' leaving shows Volcar1 again. Borrar1 and Borrar2 work the same way for deleting a line.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        'volcar
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        'volcar
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        'borrar
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        'borrar
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    ''' <summary>
    ''' Switching between normal and additional salaries clears the form and forces the employee
    ''' list to reload for the new mode.
    ''' </summary>
    Private Sub FlatCheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlatCheckBox2.CheckedChanged
        Call Limpiar()
        CargarDatos = True
        Call VerificarDatos()

    End Sub

    ''' <summary>
    ''' Focus reaching the save control, for example by tabbing, also saves the line.
    ''' </summary>
    Private Sub Volcar2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.GotFocus
        Call AgregarSalarios()
    End Sub

End Class
