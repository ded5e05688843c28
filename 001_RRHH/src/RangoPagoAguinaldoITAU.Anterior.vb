Imports WinPopup
Imports Funcion
Public Class RangoPagoAguinaldoITAU
    Inherits System.Windows.Forms.Form

    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim tipo As Integer
    Dim dtBanco As DataTable

#Region " TODO LO RELACIONADO A LOS COLORES "

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Me.Color1 = TopLeftColor.Color.Name.ToString
        Me.Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim lgBrush As Brush
        Try
            lgBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)

        Catch
        Finally
            If (Not lgBrush Is Nothing) Then lgBrush.Dispose()
        End Try

    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    Private Sub Configuraciones()
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ruta As String = ensamblado.Location
        Dim carpeta As String = System.IO.Path.GetDirectoryName(ruta)
        Dim DocXML As New System.IO.FileInfo(carpeta & "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.Load(DocXML.FullName)
        For Each nodo As Xml.XmlNode In doc.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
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
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Cargo el archivo .xml, el cual se encuentra en el mismo directorio que la Aplicacion
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ruta As String = ensamblado.Location
        Dim carpeta As String = System.IO.Path.GetDirectoryName(ruta)
        Dim DocXML As New System.IO.FileInfo(carpeta & "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.Load(DocXML.FullName)
        For Each nodo As Xml.XmlNode In doc.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        doc.Save(DocXML.FullName)

    End Sub
#End Region

#Region " Variables Globales"
    Dim archivo As New RichTextBox
    Dim i As Integer
    Dim codmoneda As Long
    Dim cotizacion1 As String
    Dim cotizacion2 As String
#End Region

#Region " Procedimientos del Formulario "

    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If

    End Sub

    Private Sub Limpiar()
        Me.condicion = ""
        Me.Fecha1.ResetText()
        TextBox2.Text = ""
        Label4.Text = ""
        Me.Fecha3.ResetText()
        Me.Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox10.Text = ""
        Label1.Text = ""
        Label22.Text = ""
    End Sub

    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label7.Text = "Nro. Movimiento"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco"
        Label3.Text = "Cuenta Bancaria"
        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Listado Control"
        cmdbanco.Text = "&Generar Banco Txt"

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")
        AddHandler KeyPress, AddressOf Salir
    End Sub

    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub

#End Region

    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then

            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Me.Fecha1.FechaCadena _
            & "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Principal.mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
            InfSolicitud()
        End If


    End Sub

    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then

            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Me.Fecha1.FechaCadena _
            & "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Principal.mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If
            If tipo = 0 Then
                infControlPagoSueldo()
            Else
                ExportarExcelDetalle()
            End If


        End If


    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        If KeyAscii = 42 Then
            Principal.mensaje(Me.Fecha1.Mensaje)
        End If

    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox1.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("MOVISUELDO M INNER JOIN TIPOMOVIMIENTOSUELDO T ON M.CODTIPOMOV = T.CODTIPOMOV", _
                "CAST(M.NUMMOVI AS VARCHAR) + ' - ' + T.DESTIPOMOV", "M.CODMOVI", "CONVERT(VARCHAR(10),M.FECHAMOVI,103)", _
                "Buscar Aguinaldo ", "M.CODTIPOMOV = " & Principal.AGUINALDO & " AND M.FECHAMOVI = '" & Me.Fecha1.FechaCadena & "' AND M.CODEMPRESA = ")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = MdBuscador.Campo_clave_tablas
                    TextBox2.Text = funcion.Descripcion_Tabla("NUMMOVI", "MOVISUELDO", "CODMOVI", MdBuscador.Campo_clave_tablas, EmpCodigo)
                    Me.Label4.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox10.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = MdBuscador.Campo_clave_tablas
                    TextBox1.Text = MdBuscador.Campo_numero_tablas
                    Label1.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha4.Focus()
            End If
            If KeyAscii = 42 Then
                MdBuscador.Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")
                If MdBuscador.Campo_clave_tablas <> 0 Then
                    TextBox10.Tag = MdBuscador.Campo_clave_tablas
                    TextBox10.Text = MdBuscador.Campo_numero_tablas
                    Label22.Text = MdBuscador.Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha3.Focus()
        End If
        If KeyAscii = 42 Then
            Principal.mensaje(Me.Fecha4.Mensaje)
        End If

    End Sub
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            cmdGenerar.Focus()
        End If
        If KeyAscii = 42 Then
            Principal.mensaje(Me.Fecha3.Mensaje)
        End If

    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Principal.mensaje(Me.Fecha1.Mensaje)
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Principal.mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text <> "" Then
            TextBox2.Text = funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Me.Fecha1.FechaCadena _
            & "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo)
            If TextBox2.Text = 0 Then
                Principal.mensaje("Verifique no exite ningun movimiento de Aguinaldo. En la Fecha Ingresada..")
                TextBox2.Text = ""
                Label4.Text = ""
                TextBox2.Focus()
                Exit Sub
            End If
            TextBox2.Tag = funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", TextBox2.Text, EmpCodigo)
            Label4.Text = funcion.Descripcion_Tabla("DESTIPOMOV", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", AGUINALDO, EmpCodigo)
        Else

        End If
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", _
        "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", _
        TextBox10.Text, EmpCodigo) = 0 Then
            Principal.mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        Else

        End If
    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Principal.mensaje(Me.Fecha4.Mensaje)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Principal.mensaje(Me.Fecha3.Mensaje)
    End Sub

    Function Validaciones() As Boolean
        If Me.Fecha1.FechaCadena = "" Then
            Principal.mensaje("Ingrese una fecha")
            Me.Fecha1.Focus()
            Return False
        End If
        If Me.Fecha4.FechaCadena = "" Then
            Principal.mensaje("Ingrese la Fecha de Proceso")
            Me.Fecha4.Focus()
            Return False
        End If
        If Me.Fecha3.FechaCadena = "" Then
            Principal.mensaje("Ingresela fecha de Acreditación")
            Me.Fecha3.Focus()
            Return False
        Else
            If CDate(Me.Fecha3.FechaCadena) < CDate(Me.Fecha4.FechaCadena) Then
                Principal.mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
                Me.Fecha3.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", Principal.MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = Principal.CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() Then

            If funcion.Validar_Tabla("ISNULL(NUMMOVI,0)", "MOVISUELDO", "FECHAMOVI = ' " & Me.Fecha1.FechaCadena _
            & "' AND  CODTIPOMOV = " & AGUINALDO & " AND NUMMOVI", TextBox2.Text, EmpCodigo) = 0 Then
                Principal.mensaje("Verefique el Nro del Movimiento y la Fecha .. NO existe el movimiento en esta fecha")
                TextBox2.Focus()
                Exit Sub
            End If

            'Verifica si ya se Cerro el movimiento
            If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Me.Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
                If MsgBox("Esta Generación forma parte de un Periodo de Liquidación que ya fue cerrado." & vbCrLf & " Esta Seguro que desea Continuar..", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            End If
            Dim Fol As New FolderBrowserDialog
            Dim carpeta As String
            Fol.Description = "Seleccione una carpeta para exportar el Archivo"
            Fol.RootFolder = Environment.SpecialFolder.Desktop
            If Fol.ShowDialog = Windows.Forms.DialogResult.OK Then
                carpeta = Fol.SelectedPath
                Fol.Dispose()
                archivo.Clear()
                MonedaPredeterminada()
                dtBanco = informe.InfPagoAguinaldoITAU(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, _
                                  TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, _
                                  HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, _
                                  VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, _
                                  DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, _
                                  LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, _
                                  IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, TextBox2.Tag, _
                                  canDecimales, Principal.UsuCodigo, codmoneda, cotizacion1, cotizacion2)
                If dtBanco Is Nothing OrElse dtBanco.Rows.Count = 0 Then
                    Principal.mensaje("No existen datos para exportar")
                    Exit Sub
                End If
                For i = 0 To dtBanco.Rows.Count - 2

                    archivo.AppendText(dtBanco.Rows(i)("ITIREG") & dtBanco.Rows(i)("ITITRA") & dtBanco.Rows(i)("ICDSRV") & dtBanco.Rows(i)("ICTDEB") & _
                    dtBanco.Rows(i)("IBCOCR") & dtBanco.Rows(i)("ICTCRE") & dtBanco.Rows(i)("ITCRDB") & dtBanco.Rows(i)("IORDEN") & dtBanco.Rows(i)("IMONED") & _
                    dtBanco.Rows(i)("IMTOTR") & dtBanco.Rows(i)("IMTOT2") & dtBanco.Rows(i)("INRODO") & dtBanco.Rows(i)("ITIFAC") & dtBanco.Rows(i)("INRFAC") & _
                    dtBanco.Rows(i)("INRCUO") & dtBanco.Rows(i)("IFCHCR") & dtBanco.Rows(i)("IFCHC2") & dtBanco.Rows(i)("ICEPTO") & dtBanco.Rows(i)("INRREF") & _
                    dtBanco.Rows(i)("IFECCA") & dtBanco.Rows(i)("IHORCA") & dtBanco.Rows(i)("IUSUCA") & vbNewLine)

                Next
                For i = dtBanco.Rows.Count - 1 To dtBanco.Rows.Count - 1
                    archivo.AppendText(dtBanco.Rows(i)("ITIREG") & dtBanco.Rows(i)("ITITRA") & dtBanco.Rows(i)("ICDSRV") & dtBanco.Rows(i)("ICTDEB") & _
                    dtBanco.Rows(i)("IBCOCR") & dtBanco.Rows(i)("ICTCRE") & dtBanco.Rows(i)("ITCRDB") & dtBanco.Rows(i)("IORDEN") & dtBanco.Rows(i)("IMONED") & _
                    dtBanco.Rows(i)("IMTOTR") & dtBanco.Rows(i)("IMTOT2") & dtBanco.Rows(i)("INRODO") & dtBanco.Rows(i)("ITIFAC") & dtBanco.Rows(i)("INRFAC") & _
                    dtBanco.Rows(i)("INRCUO") & dtBanco.Rows(i)("IFCHCR") & dtBanco.Rows(i)("IFCHC2") & dtBanco.Rows(i)("ICEPTO") & dtBanco.Rows(i)("INRREF") & _
                    dtBanco.Rows(i)("IFECCA") & dtBanco.Rows(i)("IHORCA") & dtBanco.Rows(i)("IUSUCA") & vbNewLine)
                Next

                If carpeta.EndsWith("\") Then
                    archivo.SaveFile(carpeta + "TRANSFER.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(carpeta + "\TRANSFER.txt", RichTextBoxStreamType.PlainText)
                End If
                Principal.mensaje("Exportación finalizada")
            Else
                Fol.Dispose()
                Principal.mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If
    End Sub

    Private Sub infControlPagoSueldo()
        Dim fec As Date = Me.Fecha1.FechaCadena
        Principal.Ver = New VerInformes
        Principal.reporte = New Reportes.InfControlPagoSueldoAguinaldo
        DecimalMoneda()

        Dim dias As String = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha1.FechaCadena & "') AND ANUAL", fec.Year, Principal.EmpCodigo)
        If dias = "" Or dias = "0" Then
            Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If

        Principal.reporte.SetDataSource(informe.InfControlPagoAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, _
                                    Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                                    VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                    HORASLABORALES, HORASLABORALES, _
                                    DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                    MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                    SUELDO, TextBox1.Text, TextBox10.Text, CDec(dias), canDecimales))

        Principal.Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Principal.Ver.MyCrystalReportViewer1.ReportSource = Principal.reporte
        Principal.Ver.WindowState = FormWindowState.Maximized
        Principal.Ver.Show()

    End Sub

    Private Sub InfSolicitud()
        Principal.Ver = New VerInformes
        Principal.reporte = New Reportes.InfSolicitudBancoAguinaldo
        DecimalMoneda()
        Principal.reporte.SetDataSource(informe.InfSolicitudAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, _
                                             Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, _
                                             HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                             VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                             HORASLABORALES, HORASLABORALES, _
                                             DIASLABORALES, INDEMNIZACION, PREAVISO, _
                                             REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, AGUINALDO, _
                                             TextBox1.Text, TextBox10.Text, canDecimales))

        Principal.Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Principal.Ver.MyCrystalReportViewer1.ReportSource = Principal.reporte
        Principal.Ver.WindowState = FormWindowState.Maximized
        Principal.Ver.Show()
    End Sub

    Private Sub InfSolicitudLiquidacion()
        Principal.Ver = New VerInformes
        Principal.reporte = New Reportes.InfSolicitudBanco
        DecimalMoneda()
        Principal.reporte.SetDataSource(informe.InfSolicitudAdelantoLiquidacion(Fecha1.FechaCadena, Fecha3.FechaCadena, _
                                              Fecha4.FechaCadena, TextBox2.Text, AUSENCIAS, HORASEXTRASNORMALES, _
                                              HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, _
                                              VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                              HORASLABORALES, HORASLABORALES, _
                                              DIASLABORALES, INDEMNIZACION, PREAVISO, _
                                              REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                              TextBox1.Text, TextBox10.Text, TextBox2.Tag, canDecimales))
        Principal.Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Principal.Ver.MyCrystalReportViewer1.ReportSource = Principal.reporte
        Principal.Ver.WindowState = FormWindowState.Maximized
        Principal.Ver.Show()
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    Private Sub ExportarExcelDetalle()
        Dim fec As Date = Me.Fecha1.FechaCadena
        Dim dias As String = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Me.Fecha1.FechaCadena & "') AND ANUAL", fec.Year, Principal.EmpCodigo)

        If dias = "" Or dias = "0" Then
            Principal.mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If

        Dim Reporte As New Reportes.InfControlPagoSueldo
        Reporte.SetDataSource(informe.InfControlPagoAguinaldo(Fecha1.FechaCadena, Fecha3.FechaCadena, TextBox2.Text, _
                                    Me.Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, _
                                    VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, _
                                    HORASLABORALES, HORASLABORALES, _
                                    DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, _
                                    MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, _
                                    SUELDO, TextBox1.Text, TextBox10.Text, CDec(dias), canDecimales))

        Dim Buscar_carpeta As New FolderBrowserDialog
        Buscar_carpeta.ShowNewFolderButton = True
        Buscar_carpeta.RootFolder = Environment.SpecialFolder.Desktop
        If Buscar_carpeta.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim vruta As String
            vruta = Buscar_carpeta.SelectedPath
            If Not vruta.EndsWith("\") Then vruta = vruta & "\"
            Dim vNom As String
            vNom = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel", "")
            If vNom = "" Then vNom = Now.ToString("ddMMyyyyHHmmss")
            Reporte.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, vruta & vNom & ".xls")

            Dim proceso As New Process()
            Dim tempo = vruta.Split(":")
            proceso.StartInfo.WorkingDirectory = tempo(0) & ":"
            proceso.StartInfo.FileName = vruta & vNom & ".xls"
            proceso.Start()
            proceso.Close()

        End If
    End Sub

    Private Sub cmdcontrol_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdcontrol.MouseDown
        Dim respuesta As String
        If e.Button = Windows.Forms.MouseButtons.Right Then
            respuesta = InputBox("Ingrese el tipo de reporte" + vbCrLf + "1 Visualizar " + vbCrLf + "2 Exportar a Excell")
            If respuesta = "2" Then
                tipo = 1
            Else
                tipo = 0
            End If

        End If
    End Sub

    Private Sub MonedaPredeterminada()
        Dim dt As New Data.DataTable
        Try
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                codmoneda = dt.Rows(0).Item("CODMONEDA")
                Me.DecimalMoneda()
                Me.MonedaCotizacion()
            Else
                Principal.mensaje("No existe una moneda predeterminada")
            End If
        Catch
            Throw
        Finally
        End Try

    End Sub
    Private Sub MonedaCotizacion()
        Dim dt As New Data.DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Me.Fecha1.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dt.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Principal.mensaje("No existe una cotización cargada para la fecha " & Me.Fecha1.Text & "")
            End If

        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
        End Try

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim x As Integer
        x = ("AGUINALDO" & Funcion.Cadenas.Replicate(" ", 41)).Length()
        MsgBox("La longitud es" & x)



    End Sub
End Class
