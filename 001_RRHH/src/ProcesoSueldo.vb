' A Windows Forms dialog collects a salary category, a validity date range and a new amount, and
' checks that no open salary already starts on the chosen date for that category. If none does, it
' passes these values to a MireVia.Generacion instance to produce the salary movement. Load clears
' the inputs, sets captions and tooltips, then reads window state and the two gradient colours
' from ElriVo.xml beside the executable, and Closing writes the same keys back. Keyboard handlers
' move focus from category to dates to amount to the Generar button.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports CrystalDecisions.CrystalReports.Engine
Imports System.ComponentModel
Imports MireVia
Public Class ProcesoSueldo

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de llamar a InitializeComponent()

    End Sub

    ''' <summary>
    ''' One generator instance is created with the form and reused for every Generar click.
    ''' </summary>
    Dim sentGenerar As MireVia.Generacion = New MireVia.Generacion
    ''' <summary>
    ''' Cleared to empty by Limpiar and passed unchanged to GENERACIONSUELDO; nothing else in this
    ''' form assigns it.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    ''' <summary>
    ''' Starts at 0 and keeps its last right-click choice across later Generar clicks; it is the
    ''' final argument to GENERACIONSUELDO.
    ''' </summary>
    Dim tipo As Integer

    Dim control As Integer

    ''' <summary>
    ''' Color1 and Color2 are set only here. They hold the current colour names of the pickers.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, _
                            ByVal e As System.EventArgs) _
                            Handles BottomRightColor.ColorChanged, _
                                    TopLeftColor.ColorChanged
        ' Forzo el Repaint del formulario
        Me.Refresh()
        ' The repaint above reads the pickers directly, not these fields, so refreshing before the
        ' assignment still draws the new colours.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' The base method is not called; the gradient covers the whole client area, blending from
    ''' TopLeftColor at the upper right toward BottomRightColor at the lower left. An empty client
    ''' rectangle, as when minimized, makes the brush constructor throw, and the empty Catch then
    ''' leaves the background unpainted.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim LGBrush As Brush
        Try
            LGBrush = New Drawing2D.LinearGradientBrush( _
                   Me.ClientRectangle, _
                   TopLeftColor.Color, _
                   BottomRightColor.Color, _
                   Drawing2D.LinearGradientMode.BackwardDiagonal)
            ' dipingo el background
            e.Graphics.FillRectangle(LGBrush, Me.ClientRectangle)
        Catch
            ' nada
        Finally
            ' LGBrush stays Nothing when the constructor threw, so the check avoids disposing a
            ' missing brush.
            If Not LGBrush Is Nothing Then LGBrush.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so a full repaint is needed on every resize;
    ''' otherwise only newly exposed strips would be redrawn with a differently scaled gradient.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml next to the executable. Only "add" entries already under
    ''' configuration/Usuario and keyed by the form name are used. A value of "1" maximizes the
    ''' form, and anything else restores it. The keys Name&amp;"Color1" and Name&amp;"Color2" hold
    ''' colour names. A missing file or section throws.
    ''' </summary>
    Private Sub Configuraciones()

        Dim dirInfo As FileInfo
        Dim Path As String
        Dim xmlnodo As XmlNode


        ' The file is located beside the assembly that contains this form, not in the working
        ' directory.
        Path = System.Reflection.Assembly.GetExecutingAssembly.Location
        Path = System.IO.Path.GetDirectoryName(Path)
        dirInfo = New System.IO.FileInfo(Path & "\ElriVo.xml")

        Dim Archivo As New XmlDocument
        Archivo.Load(dirInfo.FullName)

        For Each xmlnodo In Archivo("configuration")("Usuario")
            If xmlnodo.Name = "add" Then
                ' An "add" node missing its key or value attribute makes GetNamedItem return
                ' Nothing and the .Value access throw.
                If xmlnodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString) Then
                    If (xmlnodo.Attributes.GetNamedItem("value").Value = "1") Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' For a form named ProcesoSueldo the three keys matched are "ProcesoSueldo",
                ' "ProcesoSueldoColor1" and "ProcesoSueldoColor2"; since they differ, a node
                ' matches at most one test.
                If xmlnodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color1") Then
                    TopLeftColor.Color = ColorDesdeNombre(xmlnodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xmlnodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color2") Then
                    BottomRightColor.Color = ColorDesdeNombre(xmlnodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones but only rewrites existing "add" entries: a key absent from the file
    ''' is never added, so that setting is not persisted. Load or save errors propagate out of the
    ''' Closing event.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim dirInfo As FileInfo
        Dim xmlnodo As XmlNode
        Dim Path As String

        Path = System.Reflection.Assembly.GetExecutingAssembly.Location
        Path = System.IO.Path.GetDirectoryName(Path)
        dirInfo = New FileInfo(Path & "\ElriVo.xml")


        Dim Archivo As New XmlDocument
        Archivo.Load(dirInfo.FullName)

        For Each xmlnodo In Archivo("configuration")("Usuario")
            If xmlnodo.Name = "add" Then
                If xmlnodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString) Then
                    ' A minimized form is stored as "0", so it reopens in the Normal state.
                    If (Me.WindowState = FormWindowState.Maximized) Then
                        xmlnodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xmlnodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xmlnodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color1") Then
                    ' Color.Name yields a known colour name or, for unnamed colours, a hex ARGB
                    ' string; whatever is written here is what Configuraciones later hands to
                    ' ColorDesdeNombre.
                    xmlnodo.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If xmlnodo.Attributes.GetNamedItem("key").Value = (Me.Name.ToString & "Color2") Then
                    xmlnodo.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If

            End If
        Next
        ' The whole document is rewritten on every close, whether or not any value changed.
        Archivo.Save(dirInfo.FullName)
    End Sub

    ''' <summary>
    ''' Attached in Texto through AddHandler rather than Handles; character code 27 is Escape.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets the inputs and sets the amount box's decimal places from funcion.DecimalPrincipal:
    ''' True gives CANDECIMALESIMPORTE, False gives 0.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha2.ResetText()
        Fecha3.ResetText()
        TextBox7.Text = ""
        Label15.Text = ""
        TxtMoneda1.Text = ""

        If funcion.DecimalPrincipal(EmpCodigo) = True Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
        End If

        Fecha3.Focus()
    End Sub

    ''' <summary>
    ''' Besides captions and tooltips, it attaches Salir to the form's KeyPress; _Load is its only
    ''' caller here, so the handler is added once per form instance.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Categoria Sueldo*:"
        Label24.Text = "Vigencia Desde:"
        Label25.Text = "Vigencia Hasta:"
        Label14.Text = "Categoria Sueldo*:"
        Label17.Text = "Importe Nuevo"
        cmdgenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"

        ' ''**** ToolTips ****
        Tool1.SetToolTip(cmdgenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")

        ' ''**** Fin de ToolTips ****
        AddHandler MyBase.KeyPress, AddressOf Salir
    End Sub


    ''' <summary>
    ''' Configuraciones runs last so the saved window state and colours override designer defaults;
    ''' if ElriVo.xml is missing it throws after the earlier steps have already run.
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
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Characters absent from StringCadena are suppressed via Handled. Enter (13) and asterisk
        ' (42) reach their branches only if StringCadena contains them.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter moves focus to Fecha3 but is not suppressed, so the character still reaches
            ' the text box.
            If KeyAscii = 13 Then
                Fecha3.Focus()
            End If
            ' Asterisk opens the CATEGORIASALARIO lookup unless the box is read-only, and the
            ' asterisk itself is always swallowed.
            If KeyAscii = 42 And TextBox7.ReadOnly = False Then
                Buscar_Tabla("CATEGORIASALARIO", "DESCATEGORIA", "CODCATEGORIASALARIO", "NUMCATEGORIA", "Buscar CATEGORIA SUELDO", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A key of 0 means no selection, leaving the fields as they were; Tag receives the
                ' key while Text shows the category number.
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox7.Tag = Campo_clave_tablas
                    TextBox7.Text = Campo_numero_tablas
                    Label15.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then

            e.Handled = True

        End If

    End Sub


    ''' <summary>
    ''' Enter advances to Fecha2 and asterisk shows the control's own message; neither key is
    ''' suppressed.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha3.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TxtMoneda1.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Leaving the category box overwrites TxtMoneda1 with that category's IMPORTE looked up by
    ''' Val(Tag), so an amount typed earlier is replaced; an empty Tag gives Val 0.
    ''' </summary>
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdgenerar, TextBox7, Label15, "CODCATEGORIASALARIO", "CATEGORIASALARIO", "DESCATEGORIA", "NUMCATEGORIA", EmpCodigo, 0))
        TxtMoneda1.Text = funcion.Validar_Tabla("IMPORTE", "CATEGORIASALARIO", "CODCATEGORIASALARIO", Val(TextBox7.Tag), EmpCodigo)
    End Sub

    ''' <summary>
    ''' Returns True only when Fecha3 is filled and Fecha2 falls in the same month and year. For
    ''' example, desde in month 3 and hasta in month 4 of the same year fails and clears Fecha2.
    ''' With Fecha3 set and Fecha2 empty, validar keeps its default False, but cmdgenerar never
    ''' calls this in that state.
    ''' </summary>
    Public Function Validaciones() As Boolean
        Dim aux As Object
        Dim validar As Boolean

        If Fecha3.FechaCadena = "" Then
            Mensaje("Ingrese La Fecha del Salario a Generar")
            Fecha3.Focus()
            validar = False

        Else
            aux = Fecha2.Text.Replace("/", "").Trim
            If aux <> "" Then
                If (Fecha3.FechaDate.Month <> Fecha2.FechaDate.Month) Or (Fecha3.FechaDate.Year <> Fecha2.FechaDate.Year) Then
                    Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                    Fecha2.ResetText()
                    Fecha2.Focus()
                    validar = False
                Else
                    validar = True
                End If
            Else

            End If
        End If
        Return validar
    End Function

    Private Sub cmdgenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdgenerar.Click
        Dim controlproceso As Integer
        ' With Fecha3 set and Fecha2 empty, no validation runs and generation proceeds with an
        ' open-ended range.
        If Fecha2.Text.Replace("/", "").Trim <> "" OrElse Fecha3.FechaCadena = "" Then
            If Not Validaciones() Then Exit Sub
        End If
        ' The checkbox state is passed to the generator as controlproceso, 1 or 0.
        If FlatCheckBox2.Checked = True Then
            controlproceso = 1
        Else
            controlproceso = 0
        End If

        ' Counts employees of the entered category who already have an open salary (no
        ' FECHAVIGENCIAHASTA) starting exactly on the Vigencia Desde date, for the current company. Single
        ' quotes in the typed text are doubled so they stay inside the SQL literals.
        Dim mensaje1 As String = funcion.ExecuteScalar("SELECT COUNT(E.CODEMPLEADO) " _
                                                 & "FROM SALARIO S WITH (NOLOCK) " _
                                                 & "INNER JOIN EMPLEADO E ON S.CODEMPLEADO=E.CODEMPLEADO " _
                                                 & " INNER JOIN CATEGORIASALARIO CS ON E.CODCATEGORIASAlARIO=CS.CODCATEGORIASALARIO " _
                                                 & " WHERE " _
                                                 & " S.FECHAVIGENCIADESDE=CAST('" & Fecha3.Text.Replace("'", "''") & "' AS DATETIME) " _
                                                 & " AND CS.NUMCATEGORIA='" & TextBox7.Text.Replace("'", "''") & "' AND S.FECHAVIGENCIAHASTA IS NULL " _
                                                 & " AND S.CODEMPRESA = " & EmpCodigo & " ")

        ' The count comes back as text and is compared as a string: "0" is not greater, while a
        ' positive count such as "3" or "12" begins with a digit above 0 and is.
        If mensaje1 > "0" Then
            Mensaje("Ya existe un Salario Vigente en este Periodo", Nothing)
        Else
            ' The category number text, not its Tag key, and the raw date texts are sent; the
            ' generator's returned text is shown to the user.
            Mensaje(sentGenerar.GENERACIONSUELDO(TextBox7.Text, Fecha3.Text, Fecha2.Text, MDI.ProgressBar1, controlproceso, EmpCodigo, condicion, TxtMoneda1.Text, UsuCodigo, Label15.Text, tipo), Nothing)
        End If

    End Sub
    Private Sub cmdgenerar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdgenerar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' An answer of "2" sets tipo to 1; "1", any other text, an empty reply or cancel sets
            ' 0.
            Dim respuesta As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 De todos los Empleados con IPS" & vbCrLf & "2 De todos los Empleados")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Up and Down arrows walk the chain TextBox7, Fecha3, Fecha2, TxtMoneda1, cmdgenerar; Handled
    ''' keeps the control from also acting on the arrow.
    ''' </summary>
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select

    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda1.TextChanged
    End Sub
    Private Sub TxtMoneda1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda1.Validated
    End Sub
    ''' <summary>
    ''' Last link of the arrow-key chain: Down leaves the amount for the Generar button.
    ''' </summary>
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                cmdgenerar.Focus()
                e.Handled = True
        End Select
    End Sub

End Class
