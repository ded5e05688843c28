''' <summary>
''' Records a change of salary type: the user gives a previous and a new salary type number with two
''' dates, and Grabar turns each number into its code through funcion.Descripcion_Tabla, asks for
''' confirmation, and passes everything to sentDivision.Insertar. On load the form clears its
''' fields, wires events, sets captions and restores its window state and gradient colours from
''' ElriVo.xml; on closing it writes the current values back under the same keys. The background is
''' a diagonal gradient between the two colour pickers, repainted on resize and colour change. Enter
''' and the arrow keys move focus round the loop TextBox1, Fecha1, TextBox4, Fecha2. Keystrokes not
''' found in StringCadena are dropped, and an asterisk opens a lookup.
''' </summary>
Public Class ActualizaSalario

    ''' <summary>
    ''' Insertar on this object performs the salary update for Grabar; one instance serves the whole
    ''' life of the form.
    ''' </summary>
    Private sentDivision As New SentActualizaSalario.ActualizaSalario

    Private Color1 As String
    Private Color2 As String

    ''' <summary>
    ''' Repaints with the new colour and keeps the colour names. Color1 and Color2 are only set
    ''' here; _Closing writes the names of the colours shown.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()

        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub
    ''' <summary>
    ''' Replaces the default background with a ForwardDiagonal gradient from TopLeftColor at the
    ''' top-left corner to BottomRightColor at the bottom-right, over the full client area. The
    ''' empty Catch means a failure while building or filling the brush leaves the background
    ''' unpainted instead of raising from the paint event. Finally disposes the brush even when
    ''' FillRectangle throws; if the constructor itself throws, b is Nothing and there is nothing to
    ''' dispose.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim b As Brush

        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            If b IsNot Nothing Then b.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The gradient is stretched over the whole client rectangle, so a size change alters every
    ''' pixel; a full Refresh repaints the form, not only the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the assembly folder. The file, its configuration element and the
    ''' Usuario child must exist, and every add node must carry key and value attributes, otherwise
    ''' Load or the loop throws. Keys are matched against the form Name. Name with "1" means
    ''' maximised and any other value means normal. Name &amp; "Color1" and Name &amp; "Color2" hold
    ''' colour names, e.g. "ActualizaSalarioColor1" = "Ivory".
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Reflection.Assembly
        Dim archivo As IO.FileInfo
        Dim ArchivoConfig As Xml.XmlDocument
        ensamblado = Reflection.Assembly.GetExecutingAssembly
        archivo = New IO.FileInfo(IO.Path.GetDirectoryName(ensamblado.Location) & "\ElriVo.xml")
        ArchivoConfig = New Xml.XmlDocument
        ArchivoConfig.Load(archivo.FullName)

        ' Each add node is tested against all three keys in turn. The keys differ, so at most one
        ' branch acts on a given node. Nodes with other names, such as comments, are skipped.
        For Each objeto As Xml.XmlNode In ArchivoConfig.Item("configuration").Item("Usuario")
            'Si el nodo actual es un add
            If objeto.Name = "add" Then
                If objeto.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    If objeto.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If objeto.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(objeto.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If objeto.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(objeto.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones: it reloads ElriVo.xml and overwrites only the value attribute of
    ''' add nodes whose key matches. A key with no node in the file is not created, so that setting
    ''' is simply not saved. Maximised is written as "1" and every other state as "0", which matches
    ''' the load rule. Colours are written as Color.Name: a named colour gives "Ivory", an unnamed
    ''' one gives its ARGB hex text. A missing file or element throws here as it does on load.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As Reflection.Assembly
        Dim archivo As IO.FileInfo
        Dim ArchivoConfig As Xml.XmlDocument
        ensamblado = Reflection.Assembly.GetExecutingAssembly
        archivo = New IO.FileInfo(IO.Path.GetDirectoryName(ensamblado.Location) & "\ElriVo.xml")
        ArchivoConfig = New Xml.XmlDocument
        ArchivoConfig.Load(archivo.FullName)

        For Each objeto As Xml.XmlNode In ArchivoConfig.Item("configuration").Item("Usuario")
            'Si el nodo actual es un add
            If objeto.Name = "add" Then
                If objeto.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        objeto.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        objeto.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If objeto.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    objeto.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If objeto.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    objeto.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Rewrites the whole file at the path it was read from, on every closing, even when
        ' nothing changed.
        ArchivoConfig.Save(archivo.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto rather than through Handles. Asc of the Escape
    ''' character is 27, the value of Keys.Escape, so Esc closes the form and in turn runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim kAscii As Short = Asc(e.KeyChar)
        If (kAscii = Keys.Escape) Then Me.Close()
    End Sub

    Private CargarDatos As Boolean = True
    Private dtCodigo As DataTable
    Private dtDescripcion As DataTable


    ''' <summary>
    ''' cmdNuevo and cmdReporte are always switched together, by this method and by
    ''' DeshabilitarBotones.
    ''' </summary>
    Private Sub HabilitarBotones()
        Me.cmdNuevo.Enabled = True
        Me.cmdReporte.Enabled = True
    End Sub
    Private Sub DeshabilitarBotones()
        Me.cmdNuevo.Enabled = False
        Me.cmdReporte.Enabled = False
    End Sub

    ''' <summary>
    ''' A Tag of 0 marks that no salary type has been picked; Buscar and the asterisk lookup store
    ''' the chosen key there. Only TextBox1's Tag is reset.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        Fecha1.Text = ""
        TextBox4.Text = ""
        Fecha2.Text = ""
    End Sub

    ''' <summary>
    ''' Creates the two empty tables and sets the captions. The &amp; before a letter makes Alt+A
    ''' and Alt+V access keys. AddHandler adds a new handler on every call, so this must run once
    ''' per form; _Load is its only caller here.
    ''' </summary>
    Private Sub Texto()

        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")

        Label1.Text = "Tipo Salario Anterior"
        Label2.Text = "Fecha Vigencia Hasta"
        Label17.Text = "Tipo Salario Nuevo"
        Label3.Text = "Fecha Vigencia Desde"

        Me.cmdNuevo.Text = "&Actualizar"
        Me.cmdReporte.Text = "&Verificar"

        Tool1.SetToolTip(Me.cmdNuevo, "Crea un registro nuevo")

        AddHandler Me.KeyPress, AddressOf Salir

    End Sub

    ''' <summary>
    ''' Limpiar runs first so the form opens empty. Configuraciones comes after the captions so that
    ''' the saved window state and colours replace the designer values. If ElriVo.xml is missing or
    ''' malformed, Configuraciones throws and HabilitarBotones and the focus call never run.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Limpiar()

        AsignarEventos(Me) 'Asigna los eventos a los TextBox
        Texto()
        Configuraciones()
        HabilitarBotones()
        TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' The button captioned Actualizar saves at once; there is no separate new-record step.
    ''' </summary>
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Grabar()
    End Sub
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Modificar()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Grabar()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Buscar()
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infDivisionEmpresa()
    End Sub
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Focus()
    End Sub
    Private Sub Modificar()
        TextBox1.ReadOnly = True
        DeshabilitarBotones()
    End Sub

    ''' <summary>
    ''' Turns the typed type numbers into codes and inserts the change after a Yes/No prompt. Only
    ''' the new type is required.
    ''' </summary>
    Private Sub Grabar()
        Dim IntTipoSalarioNuevo As Long
        Dim IntTipoSalarioAnterior As Long
        Dim desSalarioanterior As String

        If TextBox1.Text.Trim = "" Then
            mensaje("Ingrese un código")
            TextBox1.Focus()
            Exit Sub
        End If

        If Not TextBox1.Text = "" Then
            ' The trimmed number is looked up in tiposalario by numtiposalario for company
            ' EmpCodigo, and codtiposalario is returned. Typing "5" sends "5" and stores the code
            ' found.
            IntTipoSalarioNuevo = funcion.Descripcion_Tabla("codtiposalario", "tiposalario", "numtiposalario", TextBox1.Text.Trim, EmpCodigo)
        End If

        ' When TextBox4 is empty, the previous code stays 0 and the previous amount stays Nothing,
        ' and both are passed to Insertar that way.
        If Not TextBox4.Text = "" Then
            IntTipoSalarioAnterior = funcion.Descripcion_Tabla("codtiposalario", "tiposalario", "numtiposalario", TextBox4.Text.Trim, EmpCodigo)
            ' Reads the importe column of the previous type, as text, for the same number and
            ' company.
            desSalarioanterior = funcion.Descripcion_Tabla("importe", "tiposalario", "numtiposalario", TextBox4.Text.Trim, EmpCodigo)
        End If

        If MsgBox("¿Desea actualizar el tipo de salario?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' The arguments are an empty first value, the new code, the new number as typed,
            ' Fecha1's text, the previous code, Fecha2's text, the user code, the company code and
            ' the previous amount. Any non-empty result is shown and taken as success. An empty
            ' result shows a warning and leaves through Exit Sub, so the input stays for
            ' correction and the buttons are not re-enabled.
            Dim b As String = sentDivision.Insertar("", IntTipoSalarioNuevo, TextBox1.Text, Fecha1.FechaCadena, IntTipoSalarioAnterior, Fecha2.FechaCadena, UsuCodigo, EmpCodigo, desSalarioanterior)
            If b <> "" Then
                mensaje(b)
            Else
                mensaje("No se ha actualizado, verificar") : Exit Sub
            End If
        Else
            mensaje("Operación Cancelada")
        End If
        ' Runs after a successful save or a cancelled prompt: it re-enables the buttons, moves
        ' focus to Verificar and clears the fields.
        HabilitarBotones()
        cmdReporte.Focus()
        CargarDatos = True
        Limpiar()
    End Sub

    ''' <summary>
    ''' Opens the general lookup over TIPOSALARIO with no filter. Campo_clave_tablas of 0 means
    ''' nothing was chosen, so the Tag is kept. This path sets only the Tag, while the asterisk path
    ''' also fills the Text.
    ''' </summary>
    Private Sub Buscar()

        Buscar_Tabla("TIPOSALARIO", "DESTIPOSALARIO", "CODTIPOSALARIO", "NUMTIPOSALARIO", "Buscar Tipo Salario", _
                                      "", "", "", _
                                      "", _
                                      "", "", "", _
                                      "", "", "", _
                                      "", "")

        If Not Campo_clave_tablas = 0 Then
            TextBox1.Tag = Campo_clave_tablas
        End If

    End Sub
    ''' <summary>
    ''' Needs a new type number. The report query gets Fecha2, Fecha1, TextBox4, TextBox1 and the
    ''' company in that order, which must match the parameter order of
    ''' infCONTROLACTUALIZACIONSALARIO. A new viewer and report are created on each call and
    ''' assigned to Ver and reporte.
    ''' </summary>
    Private Sub infDivisionEmpresa()

        If TextBox1.Text = "" Then mensaje("Debe ingresar") : Exit Sub

        Ver = New VerInformes
        reporte = New Reportes.infControlNuevoSalario
        reporte.SetDataSource(informe.infCONTROLACTUALIZACIONSALARIO(Fecha2.FechaCadena, Fecha1.FechaCadena, TextBox4.Text, TextBox1.Text, EmpCodigo))
        ' Hides the group tree and shows the viewer maximised and modeless, so the form stays
        ' usable.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
    Private tipo As Integer
    ''' <summary>
    ''' A right-click asks for the sort order. "2" sets tipo to 1; any other answer, including a
    ''' cancelled box that returns "", sets 0. A left-click only raises Click as usual.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim respuesta As String = InputBox("Ingrese el orden del reporte" & vbCrLf & "1 Orden Alfabético" & vbCrLf & "2 Orden Numerico")

            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Limpiar()
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
    ''' <summary>
    ''' Up and Down move backward and forward through the focus loop. Handled stops the box from
    ''' also treating the arrow key.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : Fecha2.Focus() : e.Handled = True
            Case Keys.Down : Fecha1.Focus() : e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' A character missing from StringCadena is dropped by setting KeyAscii to 0, which becomes
    ''' e.Handled. Enter and the asterisk act only if StringCadena contains them.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha1.Focus()
            End If
            If KeyAscii = 42 Then
                ' An asterisk (42) opens a lookup limited by the "CODEMPRESA =" condition. A pick
                ' fills both the Tag with the key and the Text with the number, and the asterisk
                ' is then swallowed.
                Buscar_Tabla("TIPOSALARIO", "DESTIPOSALARIO", "CODTIPOSALARIO", "NUMTIPOSALARIO", "Buscar Codigo Tipo Salario", _
                                              "CODEMPRESA =", "", "", _
                                              "", _
                                              "", "", "", _
                                              "", "", "", _
                                              "", "")

                If Not Campo_clave_tablas = 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                End If
                KeyAscii = 0
            End If

        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs after focus leaves the box. The throwaway Label and enabled Button fill parameters of
    ''' validacion_codigo_tabla_dependiente, so anything it writes to them is discarded. Its
    ''' returned text is passed to mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        '------------------------------------------------------------------------------------------------
        'Esta función controla que el ID de la tabla dependiente exista en la tabla principal.---------

        Dim aux = New Label
        Dim aux2 = New Button


        aux2.Enabled = True
        mensaje(funcion.validacion_codigo_tabla_dependiente(aux2, Me.TextBox1, aux, "CODTIPOSALARIO", "TIPOSALARIO", "DESTIPOSALARIO", "NUMTIPOSALARIO", EmpCodigo))

    End Sub
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub
    ''' <summary>
    ''' Same check as TextBox1_Validated, applied to the previous salary type number.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        '------------------------------------------------------------------------------------------------
        'Esta función controla que el ID de la tabla dependiente exista en la tabla principal.---------
        '------------------------------------------------------------------------------------------------

        Dim aux = New Label
        Dim aux2 = New Button


        aux2.Enabled = True
        mensaje(funcion.validacion_codigo_tabla_dependiente(aux2, Me.TextBox4, aux, "CODTIPOSALARIO", "TIPOSALARIO", "DESTIPOSALARIO", "NUMTIPOSALARIO", EmpCodigo))

    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : Fecha1.Focus() : e.Handled = True
            Case Keys.Down : Fecha2.Focus() : e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Same filter and asterisk lookup as TextBox1, but Enter moves on to Fecha2.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then

                Fecha2.Focus()

            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("TIPOSALARIO", "DESTIPOSALARIO", "CODTIPOSALARIO", "NUMTIPOSALARIO", "Buscar Codigo Tipo Salario", _
                                              "CODEMPRESA =", "", "", _
                                              "", _
                                              "", "", "", _
                                              "", "", "", _
                                              "", "")

                If Not Campo_clave_tablas = 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                End If
                KeyAscii = 0
            End If

        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox1.Focus() : e.Handled = True
            Case Keys.Down : TextBox4.Focus() : e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' The date boxes use the same character filter with no lookup. Enter here moves to TextBox4.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox4.Focus() : e.Handled = True
            Case Keys.Down : TextBox1.Focus() : e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Enter on the last field wraps to TextBox1, which closes the focus loop.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
End Class
