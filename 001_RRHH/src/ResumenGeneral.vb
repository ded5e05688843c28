' Collects a year and a branch, then sends one set of summary figures either to a Crystal report
' viewer or, row by row, into a new Excel sheet. Load runs Limpiar, then Texto, which binds the
' employer-number combo and hooks Escape, then Configuraciones, which restores window state and
' gradient colours. Closing writes those values back to the same XML file. The branch box stores
' its resolved code in TextBox9.Tag when it is validated, and Mostrar passes that code on.
' Validaciones must succeed before either the report or the export runs.
Imports LaMarvin
Imports System.Drawing.Drawing2D
Imports System.Management
Imports System.IO
Imports System.Data.OleDb
''' <summary>
''' Yearly staff summary screen. Mostrar opens the Crystal report and Exportar writes an Excel
''' workbook. Window state and the two gradient colours are kept in ElriVo.xml under
''' configuration/Usuario, keyed by this form's Name.
''' </summary>
Public Class ResumenGeneral
    Inherits MetroFramework.Forms.MetroForm
    Dim i As Integer
    Dim Color1, Color2 As String
    Dim condiciones As String = ""
    Dim canDecimales As Integer
    Dim Tipo As Integer = 0
    Dim SentEmpleado As New SentEmpleado.Empleado
    ''' <summary>
    ''' Source for the employer-number combo. CargarCombo replaces this instance with the table that
    ''' SucursalPatronal returns, so the "PATRONAL" name holds only until the first load.
    ''' </summary>
    Dim dt As New DataTable("PATRONAL")
    ''' <summary>
    ''' Repaints with the new colour and records both colour names.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh runs first, so OnPaintBackground redraws with the new colour. _Closing reads the
        ' pickers directly rather than these two fields.
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gb As Brush = Nothing
        Try
            ' ForwardDiagonal blends from the top-left picker's colour to the bottom-right one.
            ' When the form is minimized, ClientRectangle has zero size and the brush constructor
            ' throws. The empty Catch then skips that paint.
            gb = New LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(gb, ClientRectangle)
        Catch
        Finally
            ' Disposes the brush whether or not the fill succeeded. gb stays Nothing if the
            ' constructor threw.
            If Not gb Is Nothing Then
                gb.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Repaints the whole form so the gradient is recomputed across the new ClientRectangle.
        Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. The key equal to Me.Name holds
    ''' "1" for maximized and anything else for normal. The keys Me.Name + "Color1" and Me.Name +
    ''' "Color2" hold colour names read with ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()
        Dim asm As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ubicacion As String = asm.Location
        Dim DirApp As String = System.IO.Path.GetDirectoryName(ubicacion)
        ' The file is read from beside the executing assembly. Load throws if it is missing, and
        ' the configuration/Usuario elements must exist or the loop below fails.
        Dim archivoXML As New System.IO.FileInfo(DirApp & "\ElriVo.xml")
        Dim oXML As New Xml.XmlDocument
        oXML.Load(archivoXML.FullName)

        Dim node As Xml.XmlNode
        ' Only "add" children are examined, and each must carry both key and value attributes. If
        ' a key appears twice, the later node wins because each match overwrites.
        For Each node In oXML("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A value of "1" restores Maximized. "0" or any other text restores Normal.
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim asm As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ubicacion As String = asm.Location
        Dim DirApp As String = System.IO.Path.GetDirectoryName(ubicacion)
        Dim archivoXML As New System.IO.FileInfo(DirApp & "\ElriVo.xml")
        Dim oXML As New Xml.XmlDocument
        oXML.Load(archivoXML.FullName)

        Dim node As Xml.XmlNode
        ' Walks the same nodes as Configuraciones but only updates keys already present. Missing
        ' keys are never created, so a form with no entries in the file saves nothing.
        For Each node In oXML("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimized window is saved as "0", so it reopens Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color1" Then
                    ' Color.Name yields the known-colour name for named colours and hex ARGB
                    ' digits otherwise. This string is what ColorDesdeNombre receives on the next
                    ' load.
                    node.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString() + "Color2" Then
                    node.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Rewrites the whole file, keeping other forms' entries as they were loaded.
        oXML.Save(archivoXML.FullName)
    End Sub
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Attached with AddHandler in Texto rather than Handles. Character 27 is Escape.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    Private Sub Limpiar()
        ' TextBox9.Tag is not cleared here, so the previously validated branch code stays until
        ' the branch box is validated again.
        TextBox1.Text = ""
        TextBox9.Text = ""
        Label22.Text = ""
        TextBox1.Focus()
    End Sub

    Private Sub Texto()
        Label1.Text = "Año"
        Label20.Text = "Sucursal"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        Label45.Text = "Número Patronal"
        Tool1.SetToolTip(Me.cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        ' The combo is unbound before Items.Clear, because a bound ComboBox's item list cannot be
        ' cleared directly.
        FlatComboBox1.DataSource = Nothing
        FlatComboBox1.Items.Clear()
        CargarCombo()
        ' Texto runs once per Load, so this handler is attached once.
        AddHandler Me.KeyPress, AddressOf Salir
        TextBox1.Focus()
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Principal.AsignarEventos(Me)
        Call Limpiar()
        Call Texto()
        Call Configuraciones()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Call Limpiar()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Allowed characters are digits, '*', Enter and Backspace. Any other character sets
        ' KeyAscii to 0 and is swallowed at the end.
        Dim Tecla = "0123456789*" + vbCr + vbBack
        If InStr(Tecla, e.KeyChar) = 0 Then KeyAscii = 0
        ' Enter moves focus to the branch box and is not marked handled.
        If KeyAscii = 13 Then
            TextBox9.Focus()
        End If
        If KeyAscii = Asc("*") Then
            ' '*' puts the four-digit current year in the box, and the star itself is swallowed.
            TextBox1.Text = Now.Year
            Principal.Mensaje("Año Actual")
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Unlike the year box, no characters are filtered here. Enter jumps to the Mostrar button.
        If KeyAscii = 13 Then cmdMostrar.Focus()
        If KeyAscii = Asc("*") Then
            ' Buscar_Tabla opens a SUCURSAL lookup whose choice comes back in Campo_clave_tablas
            ' (code) and Campo_numero_tablas (number). Val of 0 means nothing was picked.
            Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            Else
                TextBox9.Text = Campo_numero_tablas
                ' The description is fetched by code, and a result of "0" is treated as not found
                ' and blanked.
                Label22.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
                If Label22.Text = "0" Then Label22.Text = ""
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' With only two input fields, Up and Down on either box both move to the other box.
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox9_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        ' Runs on leaving the branch box. The typed NUMSUCURSAL is resolved to its CODSUCURSAL in
        ' Tag, and cmdMostrar passes that Tag on. A number filled by the '*' lookup reaches Tag
        ' only once focus leaves and this fires.
        Principal.Mensaje(funcion.descripcion_rango(TextBox9, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
        TextBox9.Tag = funcion.Descripcion_Tabla("CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", TextBox9.Text, EmpCodigo)
    End Sub

    Private Sub CargarCombo()
        ' Rows of the old table are cleared before the reference is swapped for the new query
        ' result.
        dt.Rows.Clear()
        dt = SentEmpleado.SucursalPatronal(EmpCodigo, 1)
        ' An empty result leaves the combo unbound, since Texto already cleared its source.
        If dt.Rows.Count > 0 Then
            FlatComboBox1.DataSource = dt
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"
        End If
    End Sub

    ''' <summary>
    ''' Checks the year before a report or an export. An empty box is refused. The text is parsed as
    ''' "01/01/" plus the year; for example "2023" gives 01/01/2023, and day and month both being 01
    ''' keeps the day/month order irrelevant. An entry shorter than four characters is refused, and
    ''' MaxLength caps the entry at four characters.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim Fecha As Date
        If TextBox1.Text.Trim.Length = 0 Then
            Principal.Mensaje("Especifique el Año...")
            TextBox1.Focus()
            Return False
        End If
        ' IsDate is checked first so that CDate never receives an unparsable string.
        If Not IsDate("01/01/" + TextBox1.Text) Then
            Principal.Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If
        Fecha = CDate("01/01/" + TextBox1.Text)
        ' For example, "23" gives "01/01/23", which IsDate accepts as a two-digit year, so this
        ' length check is what refuses it. "2023" passes.
        If TextBox1.Text.Trim.Length < 4 Then
            Principal.Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() = True Then
            ' Tag is filled only by TextBox9_Validated and is converted to Long for the call.
            Call infResumenPersonasOcupadas(TextBox9.Tag)
        End If
    End Sub
    Private Sub infResumenPersonasOcupadas(ByVal codsucursal As Long)
        Ver = New VerInformes
        reporte = New Reportes.ResumenGeneral_LB
        Dim patronal As String
        ' The employer number comes from the EMPRESA column NUMREGPATRONAL, not from the combo's
        ' selection.
        patronal = funcion.Validar_Tabla("NUMREGPATRONAL", "EMPRESA", "'1'", "1", EmpCodigo)
        Try
            ' The year was already checked by Validaciones, so CInt gets four digits. A failure
            ' here only shows its message, and the viewer still opens below.
            reporte.SetDataSource(informe.infResumenGeneralInforme(AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, HORASLABORALES, DIASLABORALES, SUPERVISOR, EMPLEADOS, OBRERO, MENOR, MASCULINO, FEMENINO, canDecimales, CInt(TextBox1.Text), TextBox9.Tag, patronal, IPS))
        Catch ex As Exception
            ' mensaje
            Principal.Mensaje(ex.Message)
        End Try

        ' The group tree is hidden and the viewer opens maximized, without blocking this form.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub BuscarDireccion()
    End Sub

    Private Sub InformeExcel()
        Dim sFileName As String = ""
        ' Cancelling the dialog leaves the name empty, so the method reports it and exits before
        ' any query runs.
        If dlExportar.ShowDialog() = DialogResult.OK Then sFileName = dlExportar.FileName
        If String.IsNullOrEmpty(sFileName) Then
            Principal.Mensaje("No ha Seleccionado directorio para exportar")
            Exit Sub
        End If
        Dim patronal As String
        patronal = funcion.Validar_Tabla("NUMREGPATRONAL", "EMPRESA", "'1'", "1", EmpCodigo)
        Dim ds As New DataSet
        Dim ret As Integer = 0

        ' Takes the same arguments as the report. The returned DataSet must hold a table named
        ' Detalle for CreaObjetoExcel.
        ds = informe.infResumenGeneralExcel(AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, AGUINALDO, HORASLABORALES, DIASLABORALES, SUPERVISOR, EMPLEADOS, OBRERO, MENOR, MASCULINO, FEMENINO, canDecimales, CInt(TextBox1.Text), TextBox9.Tag, patronal, IPS)
        CreaObjetoExcel(ds, sFileName)
    End Sub
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    Private Sub dlExportar_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dlExportar.FileOk

    End Sub

    Private Sub cmdExportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportar.Click
        If Validaciones() = True Then
            InformeExcel()
        End If
    End Sub

    Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        ' This local dt hides the form's dt field, so the combo's source is untouched.
        Dim dt As New DataTable
        ' Starts a new Excel instance through COM interop, so Excel must be installed.
        Dim oExcel As New Microsoft.Office.Interop.Excel.Application
        Dim oBook As Microsoft.Office.Interop.Excel.Workbook
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        oBook = oExcel.Workbooks.Add
        oSheet = oBook.Worksheets(1)
        Dim inI As Long = 0
        Dim inJ As Long = 0
        ' nC starts at 1 and is incremented before writing, so the first record lands on row 2
        ' under header row 1. inJ counts 1, 2, 3 for the ORDEN column.
        Dim nC As Long = 1
        Dim fila As Long = 0
        ' cabecera
        For inI = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            nC = nC + 1
            inJ = inJ + 1

            oSheet.Cells(1, 1) = "NROPATRONAL"
            oSheet.Cells(1, 1).Font.Bold = True
            oSheet.Cells(1, 1).Font.Name = "Arial"
            oSheet.Cells(1, 1).Font.Size = 8
            oSheet.Range("A1", "A1").MergeCells = True
            oSheet.Range("A1", "A1").WrapText = True
            oSheet.Range("A1", "A1").HorizontalAlignment = -4108
            oSheet.Range("A1", "A1").VerticalAlignment = -4108
            oSheet.Cells(1, 1).ColumnWidth = 15

            oSheet.Cells(1, 2) = "ANHO"
            oSheet.Cells(1, 2).Font.Bold = True
            oSheet.Cells(1, 2).Font.Name = "Arial"
            oSheet.Cells(1, 2).Font.Size = 8
            oSheet.Range("B1", "B1").MergeCells = True
            oSheet.Range("B1", "B1").WrapText = True
            oSheet.Range("B1", "B1").HorizontalAlignment = -4108
            oSheet.Range("B1", "B1").VerticalAlignment = -4108
            oSheet.Cells(1, 2).ColumnWidth = 10

            oSheet.Cells(1, 3) = "SUPJEFESVARONES"
            oSheet.Cells(1, 3).Font.Bold = True
            oSheet.Cells(1, 3).Font.Name = "Arial"
            oSheet.Cells(1, 3).Font.Size = 8
            oSheet.Range("C1", "C1").MergeCells = True
            oSheet.Range("C1", "C1").WrapText = True
            oSheet.Range("C1", "C1").HorizontalAlignment = -4108
            oSheet.Range("C1", "C1").VerticalAlignment = -4108
            oSheet.Cells(1, 3).ColumnWidth = 15

            oSheet.Cells(1, 4) = "SUPJEFESMUJERES"
            oSheet.Cells(1, 4).Font.Bold = True
            oSheet.Cells(1, 4).Font.Name = "Arial"
            oSheet.Cells(1, 4).Font.Size = 8
            oSheet.Range("D1", "D1").MergeCells = True
            oSheet.Range("D1", "D1").WrapText = True
            oSheet.Range("D1", "D1").HorizontalAlignment = -4108
            oSheet.Range("D1", "D1").VerticalAlignment = -4108
            oSheet.Cells(1, 4).ColumnWidth = 15


            oSheet.Cells(1, 5) = "EMPLEADOSVARONES"
            oSheet.Cells(1, 5).Font.Bold = True
            oSheet.Cells(1, 5).Font.Name = "Arial"
            oSheet.Cells(1, 5).Font.Size = 8
            oSheet.Range("E1", "E1").MergeCells = True
            oSheet.Range("E1", "E1").WrapText = True
            oSheet.Range("E1", "E1").HorizontalAlignment = -4108
            oSheet.Range("E1", "E1").VerticalAlignment = -4108
            oSheet.Cells(1, 5).ColumnWidth = 18

            oSheet.Cells(1, 6) = "EMPLEADOSMUJERES"
            oSheet.Cells(1, 6).Font.Bold = True
            oSheet.Cells(1, 6).Font.Name = "Arial"
            oSheet.Cells(1, 6).Font.Size = 8
            oSheet.Range("F1", "F1").MergeCells = True
            oSheet.Range("F1", "F1").WrapText = True
            oSheet.Range("F1", "F1").HorizontalAlignment = -4108
            oSheet.Range("F1", "F1").VerticalAlignment = -4108
            oSheet.Cells(1, 6).ColumnWidth = 18

            oSheet.Cells(1, 7) = "OBREROSVARONES"
            oSheet.Cells(1, 7).Font.Bold = True
            oSheet.Cells(1, 7).Font.Name = "Arial"
            oSheet.Cells(1, 7).Font.Size = 8
            oSheet.Range("G1", "G1").MergeCells = True
            oSheet.Range("G1", "G1").WrapText = True
            oSheet.Range("G1", "G1").HorizontalAlignment = -4108
            oSheet.Range("G1", "G1").VerticalAlignment = -4108
            oSheet.Cells(1, 7).ColumnWidth = 15

            oSheet.Cells(1, 8) = "OBREROSMUJERES"
            oSheet.Cells(1, 8).Font.Bold = True
            oSheet.Cells(1, 8).Font.Name = "Arial"
            oSheet.Cells(1, 8).Font.Size = 8
            oSheet.Range("H1", "H1").MergeCells = True
            oSheet.Range("H1", "H1").WrapText = True
            oSheet.Range("H1", "H1").HorizontalAlignment = -4108
            oSheet.Range("H1", "H1").VerticalAlignment = -4108
            oSheet.Cells(1, 8).ColumnWidth = 15

            oSheet.Cells(1, 9) = "MENORESVARONES"
            oSheet.Cells(1, 9).Font.Bold = True
            oSheet.Cells(1, 9).Font.Name = "Arial"
            oSheet.Cells(1, 9).Font.Size = 8
            oSheet.Range("I1", "I1").MergeCells = True
            oSheet.Range("I1", "I1").WrapText = True
            oSheet.Range("I1", "I1").HorizontalAlignment = -4108
            oSheet.Range("I1", "I1").VerticalAlignment = -4108
            oSheet.Cells(1, 9).ColumnWidth = 15

            oSheet.Cells(1, 10) = "MENORESMUJERES"
            oSheet.Cells(1, 10).Font.Bold = True
            oSheet.Cells(1, 10).Font.Name = "Arial"
            oSheet.Cells(1, 10).Font.Size = 8
            oSheet.Range("J1", "J1").MergeCells = True
            oSheet.Range("J1", "J1").WrapText = True
            oSheet.Range("J1", "J1").HorizontalAlignment = -4108
            oSheet.Range("J1", "J1").VerticalAlignment = -4108
            oSheet.Cells(1, 10).ColumnWidth = 15

            oSheet.Cells(1, 11) = "ORDEN"
            oSheet.Cells(1, 11).Font.Bold = True
            oSheet.Cells(1, 11).Font.Name = "Arial"
            oSheet.Cells(1, 11).Font.Size = 8
            oSheet.Range("K1", "K1").MergeCells = True
            oSheet.Range("K1", "K1").WrapText = True
            oSheet.Range("K1", "K1").HorizontalAlignment = -4108
            oSheet.Range("K1", "K1").VerticalAlignment = -4108
            oSheet.Cells(1, 11).ColumnWidth = 8


            ' Campo3 goes to column A and the year text to B. Numero1 to Numero3 fill C to E, and
            ' Numero5 to Numero9 fill F to J; Numero4 is not written. The lowercase "detalle"
            ' finds the same table, because DataSet table lookup ignores case when only one table
            ' matches.
            oSheet.Cells(nC, 1) = dsEx.Tables("detalle").DefaultView(inI)("Campo3")
            oSheet.Cells(nC, 1).Font.Name = "Arial"
            oSheet.Cells(nC, 1).Font.Size = 8

            oSheet.Cells(nC, 2) = TextBox1.Text.Trim
            oSheet.Cells(nC, 2).Font.Name = "Arial"
            oSheet.Cells(nC, 2).Font.Size = 8

            oSheet.Cells(nC, 3) = dsEx.Tables("detalle").DefaultView(inI)("Numero1")
            oSheet.Cells(nC, 3).Font.Name = "Arial"
            oSheet.Cells(nC, 3).Font.Size = 8

            oSheet.Cells(nC, 4) = dsEx.Tables("detalle").DefaultView(inI)("Numero2")
            oSheet.Cells(nC, 4).Font.Name = "Arial"
            oSheet.Cells(nC, 4).Font.Size = 8
            oSheet.Range("D" & nC, "D" & nC).NumberFormat = "###0"
            oSheet.Cells(nC, 5) = dsEx.Tables("detalle").DefaultView(inI)("Numero3")
            oSheet.Cells(nC, 5).Font.Name = "Arial"
            oSheet.Cells(nC, 5).Font.Size = 8
            oSheet.Range("E" & nC, "E" & nC).NumberFormat = "###0"
            oSheet.Cells(nC, 6) = dsEx.Tables("detalle").DefaultView(inI)("Numero5")
            oSheet.Cells(nC, 6).Font.Name = "Arial"
            oSheet.Cells(nC, 6).Font.Size = 8

            oSheet.Cells(nC, 7) = dsEx.Tables("detalle").DefaultView(inI)("Numero6")
            oSheet.Cells(nC, 7).Font.Name = "Arial"
            oSheet.Cells(nC, 7).Font.Size = 8
            oSheet.Range("G" & nC, "G" & nC).NumberFormat = "###0"

            oSheet.Cells(nC, 8) = dsEx.Tables("detalle").DefaultView(inI)("Numero7")
            oSheet.Cells(nC, 8).Font.Name = "Arial"
            oSheet.Cells(nC, 8).Font.Size = 8

            oSheet.Cells(nC, 9) = dsEx.Tables("detalle").DefaultView(inI)("Numero8")
            oSheet.Cells(nC, 9).Font.Name = "Arial"
            oSheet.Cells(nC, 9).Font.Size = 8
            oSheet.Range("I" & nC, "I" & nC).NumberFormat = "###0"
            oSheet.Cells(nC, 10) = dsEx.Tables("detalle").DefaultView(inI)("Numero9")
            oSheet.Cells(nC, 10).Font.Name = "Arial"
            oSheet.Cells(nC, 10).Font.Size = 8
            ' ORDEN is the record's 1-based position; for example, the third record sits on row 4
            ' with ORDEN 3.
            oSheet.Cells(nC, 11) = inJ
            oSheet.Cells(nC, 11).Font.Name = "Arial"
            oSheet.Cells(nC, 11).Font.Size = 8
            oSheet.Range("K" & nC, "K" & nC).NumberFormat = "###0"
        Next
        ' Excel becomes visible before saving, and the instance stays open with the workbook
        ' afterwards. Nothing here closes or quits it.
        oExcel.Visible = True
        ' SaveAs on the sheet writes the workbook to the path chosen in dlExportar.
        oSheet.SaveAs(fileName)
    End Sub
End Class
