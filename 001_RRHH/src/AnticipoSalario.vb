' Collects a movement type, a date range, optional from/to ranges of branch, department, division
' and employee, and a percentage, then has the Generacion object create salary advance movements
' for the matching employees. On load it clears the fields, sets captions and the current-month
' range, reads window state and gradient colors from ElriVo.xml, and preloads the ANTICIPO
' movement type. Closing writes the window state and colors back to the same file. Generation
' follows a fixed order: validate, check for a closed liquidation, reload rates, build the shared
' condicion filter, and refuse to generate when a movement of that type already exists in the
' period. MonedaPredeterminada sets the currency code in TextBox8.Tag and canDecimales, and both
' feed the rate lookup and the generation.
Partial Public Class AnticipoSalario
    ''' <summary>
    ''' The generator object. Texto sets its SUELDO, and cmdGenerar_Click calls its GENERARADELANTO
    ''' and shows the text that call returns.
    ''' </summary>
    Dim sentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' SQL fragment built by ArmarCondicion. Each piece starts with "AND", so it can be appended to
    ''' a WHERE clause. It is empty when no range is filled, and both the existence query and the
    ''' generation call use it.
    ''' </summary>
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Either 0 or CANDECIMALESIMPORTE, as set by DecimalMoneda for the current currency. It is
    ''' passed to the generation call.
    ''' </summary>
    Dim canDecimales As Integer
    ''' <summary>
    ''' Read from TIPOMOVIMIENTOSUELDO for the chosen movement type each time Generate runs.
    ''' </summary>
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim codmoneda As Long
    Dim cotizacion1 As String
    Dim cotizacion2 As String
    Dim cotizacion3 As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Color1 and Color2 hold the color names of the last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        ' Repaints first, so OnPaintBackground redraws the gradient with the newly picked colors.
        Refresh()

        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient running from TopLeftColor to
    ''' BottomRightColor, in place of the plain background. Any exception while painting is caught
    ''' and ignored. The brush is disposed in Finally on every path.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As System.Drawing.Brush = Nothing

        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(b, ClientRectangle)

        Catch
        Finally

            ' Guards the case where the brush constructor threw, which leaves b as Nothing.
            If Not (b Is Nothing) Then
                b.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so a resize must repaint the whole form. Otherwise
    ''' the newly exposed area would not match the stretched gradient.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml next to the executing assembly. Under configuration/Usuario, add entries
    ''' keyed by the form's Name hold its window state ("1" maximizes, anything else restores). The
    ''' keys Name &amp; "Color1" and Name &amp; "Color2" hold color names for ColorDesdeNombre.
    ''' Renaming the form detaches it from these entries. A missing file or section throws here.
    ''' </summary>
    Private Sub Configuraciones()
        Dim oAssem As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim strFullPathAndName As String = oAssem.Location
        Dim strPathOnly As String
        strPathOnly = System.IO.Path.GetDirectoryName(strFullPathAndName)

        ' The settings file is found next to the running assembly, not in the current working
        ' directory.
        Dim oFileInfo As New System.IO.FileInfo(strPathOnly & "\ElriVo.xml")
        Dim ficheroXML As New System.Xml.XmlDocument

        Dim nodo As System.Xml.XmlNode
        ficheroXML.Load(oFileInfo.FullName)

        ' Indexing an XmlDocument by element name returns the first child with that name. The loop
        ' walks every child of configuration/Usuario, and the check below skips any that are not
        ' add elements.
        For Each nodo In ficheroXML("configuration")("Usuario")
            If nodo.Name = "add" Then
                ' Each add node is tested against all three keys independently. For a form named
                ' AnticipoSalario, the keys are AnticipoSalario, AnticipoSalarioColor1 and
                ' AnticipoSalarioColor2. Every add must carry both key and value attributes,
                ' because GetNamedItem returns Nothing for a missing one and .Value then throws.
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else : Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones but writes instead of reads. It updates only the add entries that
    ''' already exist, so keys absent from the file are never created. The whole file is then saved
    ''' back.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim oAssem As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim strFullPathAndName As String = oAssem.Location
        Dim strPathOnly As String
        strPathOnly = System.IO.Path.GetDirectoryName(strFullPathAndName)

        Dim oFileInfo As New System.IO.FileInfo(strPathOnly & "\ElriVo.xml")
        Dim ficheroXML As New System.Xml.XmlDocument

        Dim nodo As System.Xml.XmlNode
        ficheroXML.Load(oFileInfo.FullName)

        For Each nodo In ficheroXML("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Stores "1" when maximized and "0" otherwise, including when minimized. This
                    ' matches Configuraciones, which maximizes only on "1".
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else : nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.Name returns the known color name for named colors and a hex ARGB
                    ' string for others. This is the text ColorDesdeNombre receives on the next
                    ' load.
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next

        ' Overwrites the file in place. A missing file or section throws earlier, from Load or the
        ' indexer, inside the Closing handler.
        ficheroXML.Save(oFileInfo.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress by Texto. Character 27 is Escape, which closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If tecla = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets every criterion to its empty state, sets the date to today, and reloads the default
    ''' currency and rates.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()

        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        ' The employee boxes' Tags are cleared along with their Text, because Validaciones and
        ' ArmarCondicion read the employee codes from Tag.
        TextBox3.Tag = Nothing
        TextBox4.Tag = Nothing
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        ' The percentage goes back to "0", which Generate rejects, so it has to be entered again
        ' for each run.
        TxtMoneda3.Text = "0"

        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label15.Text = ""
        Label19.Text = ""
        Label23.Text = ""
        Label22.Text = ""

        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        ' Decimal places for the two rate boxes and the percentage follow DecimalPrincipal for the
        ' company: CANDECIMALESIMPORTE when it is true, 0 otherwise.
        If funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda3.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
            TxtMoneda3.TxtMonedaDecimales = 0
        End If
        ' Sets today's date. During _Load, Texto runs right after this and replaces Fecha1 with
        ' the first day of the month.
        Fecha1.Text = Now.ToShortDateString
        ' CheckBox1 starts checked. Generate skips both the existence check and the generation
        ' only when CheckBox1 and CheckBox2 are both checked.
        CheckBox1.Checked = True

        ' Currency and rates are reloaded only when the date yields a non-empty FechaCadena. The
        ' rate lookup depends on the date.
        If Fecha1.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If

    End Sub

    Private Sub Texto()
        ' The generator's SUELDO is taken from Principal.CUOTA each time the form loads.
        sentGenerar.SUELDO = Principal.CUOTA
        Label21.Text = "Desde Sucursal"
        Label20.Text = "Hasta Sucursal"
        Label5.Text = "Desde Empleado*"
        Label7.Text = "Hasta Empleado*"
        Label9.Text = "Fecha Movimiento Desde"
        Label14.Text = "Movimiento*"
        Label16.Text = "Moneda"
        Label17.Text = "Cotización 1"
        Label18.Text = "Cotización 2"


        cmdGenerar.Text = "&Generar"
        cmdLimpiar.Text = "&Limpiar"
        ' The default range covers the current month. For a 30-day month it runs from day 1 to day
        ' 30, and DaysInMonth gives 28 or 29 for February depending on the year.
        Fecha1.FechaDate = New Date(Now.Year, Now.Month, 1) : Fecha3.FechaDate = New Date(Now.Year, Now.Month, DateTime.DaysInMonth(Now.Year, Now.Month))
        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' Texto runs once, from _Load, so Salir is attached once. A second call would attach it
        ' twice, and Escape would call Close twice.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' The order matters. Limpiar sets today's date and the currency, Texto then overwrites the
    ''' date range, and Configuraciones applies the saved window state and colors last.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Limpiar()
        Me.Texto()
        Me.Configuraciones()
        ' Three queries read the same ANTICIPO row: the number goes into Text, the code into Tag,
        ' and the description into the label. Each value has vbCrLf appended. Val(TextBox7.Tag)
        ' later stops at the line break, so a Tag such as "12" & vbCrLf yields 12. The existence
        ' query uses TextBox7.Text.Trim, which removes the break.
        TextBox7.Text = funcion.ExecuteScalar(" SELECT NUMTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & ANTICIPO & " ") & vbCrLf
        TextBox7.Tag = (funcion.ExecuteScalar(" SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & ANTICIPO & " ") & vbCrLf)
        Label15.Text = funcion.ExecuteScalar(" SELECT DESTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & ANTICIPO & " ") & vbCrLf

    End Sub

    ''' <summary>
    ''' Any failed step shows a message and exits, leaving the criteria in place. Only a successful
    ''' generation clears the form.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Me.Validaciones = True Then

            ' Looks in PROCESOCIERRE for a TIPOCIERRE = 1 period of the company whose FECHADESDE
            ' to FECHAHASTA span contains Fecha1. Any result above zero blocks generation.
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbCrLf & " NO es posible Generar..", MsgBoxStyle.Information)
                Exit Sub
            End If

            Dim CantidadAusencia, TotalAusencia As Object

            ' The percentage must be present and nonzero, the same rule TxtMoneda3_Validated
            ' applies. It is checked again here before any database work.
            If TxtMoneda3.Text = "" OrElse TxtMoneda3.Text = 0 Then
                Mensaje("Ingrese el Porcentaje de Adelanto")
                Exit Sub
            End If

            ' Reloads the rates for the current Fecha1 and currency, so the base values passed to
            ' the generation match the chosen date.
            MonedaCotizacion()
            ' Must run before the existence query below, which embeds condicion as it is at that
            ' moment.
            Me.ArmarCondicion()
            ' Val(TextBox7.Tag) turns the stored code, including its trailing line break, into a
            ' number for the lookup. The result is converted to Decimal and passed to the
            ' generation as CantidadAusencia.
            CantidadAusencia = CDec(funcion.Descripcion_Tabla("''), ISNULL(tipo, 0", "CONCEPTOSFIJOS", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo))
            porcentaje = funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo)
            importe = funcion.Descripcion_Tabla("''), ISNULL(IMPORTE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo)
            ' verificar antes de generar el periodo
            If CheckBox1.Checked = True And CheckBox2.Checked = True Then
                'Si Se encuentra tildado los dos entonce no se hace nada
            Else
                ' verificacion de movimiento existente antes de generar
                TotalAusencia = funcion.ExecuteScalar("SELECT ISNULL((select MAX(M.CODMOVI) from MOVISUELDO m " & _
                         " inner join TIPOMOVIMIENTOSUELDO t on m.CODTIPOMOV=t.CODTIPOMOV " & vbCrLf & _
                         " inner join MOVISUELDODETALLE md on m.CODMOVI=md.CODMOVI " & _
                         " inner join EMPLEADO e on md.CODEMPLEADO=e.CODEMPLEADO " & vbCrLf & _
                         " inner join SUCURSAL SS on e.CODSUCURSAL=SS.CODSUCURSAL " & _
                         " left outer join DEPARTAMENTOEMPRESA d on e.CODDEPARTAMENTO=d.CODDEPARTAMENTO" & _
                         " left outer join DIVISIONEMPRESA DI on e.CODDIVISION=DI.CODDIVISION " & vbCrLf & _
                         " where FECHAMOVI between CAST('" & Replace(Me.Fecha1.Text, "'", "''") & "' AS DATETIME) and CAST('" & Replace(Me.Fecha3.Text, "'", "''") & "' AS DATETIME)" & _
                         " and t.NUMTIPOMOV= '" & Replace(TextBox7.Text.Trim, "'", "''") & "'" & vbCrLf & _
                         " " & condicion & " ),0)")

                ' ISNULL(MAX(CODMOVI), 0) yields 0 when no movement of this type falls between
                ' Fecha1 and Fecha3 for the filtered employees. Any other result means one already
                ' exists, and generation stops.
                If TotalAusencia > "0" Then

                    ' FechaCadena must have at least ten characters, since seven are taken
                    ' starting at index 3.
                    Mensaje("Ya existe un movimiento generado en el periodo. " & Fecha1.FechaCadena.Substring(3, 7))
                    Exit Sub
                Else
                    ' The generation receives the type code, the date range, the user and company,
                    ' the currency code, both base rates, and condicion with active-employee and
                    ' SS.TIPO = 0 filters added. It also receives canDecimales, CantidadAusencia,
                    ' the main progress bar and the percentage text. The text it returns is shown
                    ' to the user.
                    Mensaje(sentGenerar.GENERARADELANTO(Val(TextBox7.Tag), Fecha1.FechaCadena, Fecha3.FechaCadena, UsuCodigo, EmpCodigo, Val(TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion & "AND E.FECHASALIDA IS NULL AND SS.TIPO = 0 ", canDecimales, CantidadAusencia, MDI.ProgressBar1, TxtMoneda3.Text))
                    ' Clears the form after a generation so the next run starts from fresh
                    ' criteria.
                    Limpiar()
                End If
            End If
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Me.Limpiar()
    End Sub

    ''' <summary>
    ''' Every lookup KeyPress handler follows one pattern. Characters outside StringCadena are
    ''' dropped, Enter moves focus to the next field, and '*' opens a search whose choice fills the
    ''' box, its Tag and its label.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)

        ' A character missing from StringCadena becomes 0 and is swallowed at the end. Enter (13)
        ' and '*' (42) therefore act only if StringCadena contains them.
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            Fecha1.Focus()
        End If
        'Opcion buscar
        If tecla = 42 And Not TextBox7.ReadOnly Then
            ' Buscar_Tabla's choice is read afterwards from the shared Campo_* variables. A key of
            ' 0 means nothing was chosen, and the box keeps its previous values.
            Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", _
                         "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then

                TextBox7.Tag = Campo_clave_tablas
                TextBox7.Text = Campo_numero_tablas
                Label15.Text = Campo_descripcion_tablas

            End If
            ' Int16 Nothing is 0, so the '*' is swallowed instead of being typed into the box.
            tecla = Nothing
        End If
        If tecla = Nothing Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the lookup boxes, the date fields do not filter characters. A '*' shows the control's
    ''' message and is still passed through.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)

        If tecla = 13 Then
            Fecha3.Focus()

        End If

        If tecla = 42 Then

            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Enter moves focus forward through this chain: TextBox7, Fecha1, Fecha3, TextBox10, TextBox9,
    ''' TextBox1, TextBox2, TextBox5, TextBox6, TextBox3, TextBox4, TxtMoneda3, then the Generate
    ''' button. TextBox10 and TextBox9 are the from and to branch numbers.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox9.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", _
                         "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas <> 0 Then
                TextBox10.Tag = Campo_clave_tablas
                TextBox10.Text = Campo_numero_tablas
                Label23.Text = Campo_descripcion_tablas

            End If
            tecla = Nothing

        End If
        If tecla = Nothing Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox1.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", _
                         "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas <> 0 Then
                TextBox9.Tag = Campo_clave_tablas
                TextBox9.Text = Campo_numero_tablas
                Label22.Text = Campo_descripcion_tablas

            End If
            tecla = Nothing

        End If
        If tecla = Nothing Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox2.Focus()
        End If
        If tecla = 42 Then
            ' TextBox1 and TextBox2 hold the from and to bounds on DEPARTAMENTOEMPRESA numbers.
            ' ArmarCondicion applies them to D.NUMDEPARTAMENTO.
            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", _
                         "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas <> 0 Then

                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = Campo_numero_tablas
                Label2.Text = Campo_descripcion_tablas
            End If
            tecla = Nothing

        End If
        If tecla = Nothing Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox5.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar División de la Empresa", _
                         "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas <> 0 Then
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = Campo_numero_tablas
                Label4.Text = Campo_descripcion_tablas

            End If
            tecla = Nothing

        End If
        If tecla = Nothing Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox6.Focus()
        End If
        If tecla = 42 Then
            ' TextBox5 and TextBox6 hold the from and to bounds on DIVISIONEMPRESA numbers.
            ' ArmarCondicion applies them to DI.NUMDIVISION.
            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", _
                         "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas <> 0 Then
                TextBox5.Tag = Campo_clave_tablas
                TextBox5.Text = Campo_numero_tablas
                Label11.Text = Campo_descripcion_tablas

            End If
            tecla = Nothing

        End If
        If tecla = Nothing Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox3.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar Departamento de la Empresa", _
                         "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas <> 0 Then
                TextBox6.Tag = Campo_clave_tablas
                TextBox6.Text = Campo_numero_tablas
                Label13.Text = Campo_descripcion_tablas

            End If
            tecla = Nothing

        End If
        If tecla = Nothing Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox4.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", _
                          "", "", "", _
                          "NOMBRE", "Nombre", _
                          "DOCUMENTOIDENTIDAD", "DNI", _
                          "NUMEROIPS", "Número IPS", _
                          "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox3.Tag = Campo_clave_tablas
                ' For employees, the box shows the CODEMPLEADO key rather than a number, because
                ' the employee range filters on CODEMPLEADO. The label is rebuilt from APELLIDO
                ' and NOMBRE for that code.
                TextBox3.Text = Campo_clave_tablas
                Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            End If
            tecla = Nothing
        End If
        If tecla = Nothing Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TxtMoneda3.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", _
                          "", "", "", _
                          "NOMBRE", "Nombre", _
                          "DOCUMENTOIDENTIDAD", "DNI", _
                          "NUMEROIPS", "Número IPS", _
                          "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox4.Tag = Campo_clave_tablas
                TextBox4.Text = Campo_clave_tablas
                Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
            End If
            tecla = Nothing
        End If
        If tecla = Nothing Then
            e.Handled = True
        End If
    End Sub

    '***********************************************
    '*VALIDAR POR CAMPOS KEYDOWN Y KEYPRESS*
    '***********************************************
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        ' Up and Down follow the same chain as Enter, and e.Handled stops the default arrow
        ' behavior. Up from TextBox7 wraps to TextBox4.
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub


    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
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
                TxtMoneda3.Focus()
                e.Handled = True
        End Select
    End Sub

    '***********************************************
    '*VALIDAR POR CAMPOS VALIDATED*
    '***********************************************

    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
    End Sub

    ''' <summary>
    ''' Rates are stored per date, so changing the start date reloads the default currency and its
    ''' rates.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)

        If Fecha1.FechaCadena <> "" Then
            MonedaPredeterminada()
        End If

    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' Passes the box, its label, and the table's number and description columns to
        ' descripcion_rango. Whatever message it returns is shown.
        Mensaje(funcion.descripcion_rango(TextBox10, Label23, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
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
        Dim retorno As Object
        retorno = funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        ' The Tag is refreshed from Validar_Tabla for the typed code. Typed entries, not only
        ' searched ones, then feed the Tag-based check in Validaciones and the filter in
        ' ArmarCondicion.
        TextBox3.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox3.Text, EmpCodigo)
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim retorno As Object
        retorno = funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo)
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "CODEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
        TextBox4.Tag = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "CODEMPLEADO", TextBox4.Text, EmpCodigo)
    End Sub

    ''' <summary>
    ''' Returns False at the first failing rule, after showing a message and focusing the offending
    ''' field. Returns True only when every rule passes.
    ''' </summary>
    Public Function Validaciones() As Boolean

        If TextBox7.Text = "" Then
            Mensaje("Ingrese un tipo de Movimiento")
            TextBox7.Focus()
            Return False
        End If
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If

        ' Branch, department and division bounds are compared as text. A range from "9" to "10" is
        ' therefore rejected, because "10" sorts before "9".
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            If TextBox9.Text < TextBox10.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox9.Focus()
                Return (False)
            End If
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return (False)
            End If
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return (False)
            End If
        End If
        ' Employee bounds are compared by their Tags. An empty Tag counts as not above zero, so
        ' the order check runs only when both ends hold a code.
        If TextBox3.Tag > 0 And TextBox4.Tag > 0 Then
            If TextBox3.Tag > TextBox4.Tag Then
                Mensaje("El Hasta no puede ser menor al Desde. Favor verifique.")
                TextBox4.Focus()
                Return (False)
            End If
        End If
        Return True
    End Function

    ' Filtros Dinamicos Por Algunos Criterios 11/12/07
    Private Sub ArmarCondicion()
        ' Rebuilt from scratch on every call. For each dimension, two filled bounds give both
        ' conditions, one gives a single condition, and none adds nothing. With only TextBox10 =
        ' 01 filled, the result is "AND SS.NUMSUCURSAL >= '01'".
        condicion = ""

        ' Sucursal
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
            ' Single quotes are doubled, so text typed into the box stays inside the SQL string
            ' literal. The aliases SS, D, DI and E must exist in the query that receives
            ' condicion.
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Replace(TextBox10.Text, "'", "''") & "' AND SS.NUMSUCURSAL <= '" & Replace(TextBox9.Text, "'", "''") & "' "
        End If
        If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL >= '" & Replace(TextBox10.Text, "'", "''") & "'"
        End If
        If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
            condicion = condicion & "AND SS.NUMSUCURSAL <= '" & Replace(TextBox9.Text, "'", "''") & "' "
        End If


        'DEPARTAMENTO
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & Replace(TextBox1.Text, "'", "''") & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & Replace(TextBox2.Text, "'", "''") & "' "
        End If


        'DIVISION
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "' AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND DI.NUMDIVISION >= '" & Replace(TextBox5.Text, "'", "''") & "'"
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND DI.NUMDIVISION <= '" & Replace(TextBox6.Text, "'", "''") & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            ' The employee range uses the Tags, which hold codes from a search or from
            ' Validar_Tabla, not the visible text.
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Tag & "' AND E.CODEMPLEADO <= '" & TextBox4.Tag & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND E.CODEMPLEADO >= '" & TextBox3.Tag & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND E.CODEMPLEADO <= '" & TextBox4.Tag & "' "
        End If

        ' When the chosen movement type equals IPS, only employees with a FECHAINGRESOIPS are
        ' included.
        If TextBox7.Tag = IPS Then
            condicion = condicion & "AND E.FECHAINGRESOIPS IS NOT NULL"
        End If
    End Sub

    ''' <summary>
    ''' Predeterminado is given PRIORIDAD, and the first row returned becomes the currency. Its
    ''' CODMONEDA in TextBox8.Tag drives both the rates and the generation. DecimalMoneda must run
    ''' before MonedaCotizacion. An exception is shown, which leaves the previous currency in
    ''' place.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim presupuesto As New DataTable
            presupuesto = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If presupuesto.Rows.Count <> 0 Then
                TextBox8.Tag = presupuesto.Rows(0).Item("CODMONEDA")
                TextBox8.Text = presupuesto.Rows(0).Item("NUMMONEDA")
                Label19.Text = presupuesto.Rows(0).Item("DESMONEDA")
                Me.DecimalMoneda()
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
    ''' Rates are looked up for the currency in TextBox8.Tag on Fecha1's date, and only
    ''' COTIZACION1VENTA and COTIZACION2VENTA are kept. With no row, a message is shown and the
    ''' previous rates stay. Exceptions are shown.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim ad As New DataTable
        Try
            ' Cargando Cotizaciones según la fecha 10/10/07
            ad = funcion.Moneda_Cotizacion(EmpCodigo, TextBox8.Tag, Fecha1.FechaCadena).Tables("Table")
            If ad.Rows.Count <> 0 Then
                ' Only the two selling rates are loaded, through TextoSQL. cmdGenerar_Click later
                ' passes each box's TxtMonedaBase to the generation.
                TxtMoneda1.TextoSQL(CDec(ad.Rows(0).Item("COTIZACION1VENTA")))
                TxtMoneda2.TextoSQL(CDec(ad.Rows(0).Item("COTIZACION2VENTA")))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text & "")
            End If
        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
            ' The table is disposed in Finally, whether or not the lookup or a conversion threw.
            ad.Dispose()
        End Try
    End Sub

    Private Sub DecimalMoneda()

        ' A DECIMALES of 0 gives canDecimales 0. Any other value gives CANDECIMALESIMPORTE, so a
        ' currency with DECIMALES 2 still uses CANDECIMALESIMPORTE rather than 2.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox8.Tag), EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub

    ''' <summary>
    ''' Enter moves on to the from-branch box. A '*' shows the date control's message.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox10.Focus()
        End If
        If tecla = 42 Then

            Mensaje(Fecha3.Mensaje)
        End If
    End Sub

    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TxtMoneda3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.TextChanged

    End Sub

    ''' <summary>
    ''' Applies the same StringCadena filter as the lookup boxes. Enter moves focus to the Generate
    ''' button, and there is no search.
    ''' </summary>
    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim tecla As Int16
        tecla = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            cmdGenerar.Focus()
        End If
        If tecla = Nothing Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                ' Down keeps focus on this box, so the arrow chain ends here.
                TxtMoneda3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.Validated
        ' An empty or zero percentage shows the same message and puts focus back on the box.
        ' Generate checks the same rule again.
        If TxtMoneda3.Text = "" Then
            Mensaje("Ingrese el Porcentaje del Adelanto")
            TxtMoneda3.Focus()
            Exit Sub
        End If
        If TxtMoneda3.Text = 0 Then
            Mensaje("Ingrese el Porcentaje del Adelanto")
            TxtMoneda3.Focus()
            Exit Sub
        End If
    End Sub


    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

End Class
