Imports System.Data.SqlClient
Imports Funcion
Imports System.IO.Directory
Imports System.IO.Path

''' <summary>
''' A form that loads a sheet of an Excel workbook of employee numbers and amounts and records the
''' accepted lines as one salary movement. The user picks a workbook with the browse button or types
''' its path, and the sheet names are read through Excel automation on a worker thread into
''' FlatComboBox1. The user then enters a movement type in TextBox3. cmdAceptar validates the inputs
''' and calls LeerArchivo, which imports the sheet, filters each line, builds dtDetalle and inserts
''' it once through sentMovimiento. Per-line values travel through form fields (uno, dos, coduno,
''' fecha1, moneda, the rates), which MakeDatasetDetalle and TextBox3_Validated read and can
''' overwrite. The gradient background comes from colors read from ElriVo.xml at load.
''' </summary>
Public Class productosplanilla
    Inherits Form

    ''' <summary>
    ''' Supplies Importar, which turns a workbook path, sheet name and range into the DataTable that
    ''' LeerArchivo walks.
    ''' </summary>
    Private SentOrdenTrabajo As New SentOTFennobex.Orden
    Private sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Persists the header plus dtDetalle with Insertar, and computes family bonus amounts.
    ''' </summary>
    Private sentMovimiento As New SentMovimiento.Movimiento
    ''' <summary>
    ''' Rebuilt by MakeTableDetalle at the start of each import, with one row per accepted
    ''' spreadsheet line.
    ''' </summary>
    Dim dtDetalle As DataTable

    ''' <summary>
    ''' Holds the full path of the chosen workbook file, not a folder. It is set by the file dialog
    ''' or by TextBox1_Validated.
    ''' </summary>
    Dim directorio As String = ""
    Private Archivos As OpenFileDialog

    ''' <summary>
    ''' MakeDatasetDetalle appends nothing while this equals 2.
    ''' </summary>
    Dim estadoDetalle As Integer
    ''' <summary>
    ''' The duplicate check in TextBox3_Validated skips the row at this index, so -1 compares
    ''' against every row.
    ''' </summary>
    Dim linea As Integer = -1
    Dim newRow1 As DataRow
    Dim i As Integer
    ''' <summary>
    ''' moneda, fecha1 and both rates are reassigned for every line, so Insertar receives the values
    ''' from the last processed line.
    ''' </summary>
    Dim moneda As Long
    Dim fecha1 As String
    Dim cotizacion1 As Long
    Dim cotizacion2 As Long
    Dim importe As Decimal
    Dim porcentaje As Decimal
    Dim canDecimales As Integer

    Public dtFennobex As New DataTable
    Public Orden As String
    ''' <summary>
    ''' Counts the accepted lines of the current import, and is reset to 0 after the summary
    ''' message.
    ''' </summary>
    Public CONT As Integer
    ''' <summary>
    ''' Per-line scratch values: uno is the employee number from column 0, dos the amount from
    ''' column 1, coduno the resolved employee code, and cinco the movement kind.
    ''' </summary>
    Dim dos, uno, tres, cuatro, cinco, seis, siete, ocho, coduno, cero, nueve, diez, once, doce, trece, catorce, quince, dieciseis As String
    Dim Color1, Color2 As String

    Public Sub New()
        InitializeComponent()
        MakeTableOrdenTrabajo()
    End Sub

    ''' <summary>
    ''' Refresh forces OnPaintBackground to redraw the gradient with the newly chosen colors.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
        Me.Refresh()

    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Each add element under
    ''' configuration/Usuario can set the window state or either gradient color. A missing file or
    ''' missing elements throw here, and Load does not catch them.
    ''' </summary>
    Public Sub Configuraciones()
        Dim asmb As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim rutaAplicacion As String = asmb.Location
        Dim rutaDirectorio As String

        rutaDirectorio = System.IO.Path.GetDirectoryName(rutaAplicacion)

        Dim FI As New System.IO.FileInfo(rutaDirectorio + "\ElriVo.xml")

        Dim xmlDoc As New System.Xml.XmlDocument()

        xmlDoc.Load(FI.FullName)

        Dim node As System.Xml.XmlNode

        For Each node In xmlDoc.Item("configuration").Item("Usuario")

            If node.Name = "add" Then

                If node.Attributes.GetNamedItem("key").Value = "PlanillaOrdenTrabajo" Then
                    ' Any value other than "1" leaves the form in the normal window state.
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If

                If node.Attributes.GetNamedItem("key").Value = "PlanillaOrdenTrabajoColor1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If node.Attributes.GetNamedItem("key").Value = "PlanillaOrdenTrabajoColor2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If

            End If

        Next
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' Any exception is swallowed, so a failure just leaves the background unpainted.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Brocha As System.Drawing.Brush

        Try
            Brocha = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(Brocha, Me.ClientRectangle)
        Catch
        Finally
            ' Brocha stays Nothing when the brush constructor throws. For example, a zero-size
            ' client rectangle while minimized makes LinearGradientBrush raise an
            ' ArgumentException.
            If Not Brocha Is Nothing Then
                Brocha.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears the path, the sheet name and the dtFennobex rows, then sends focus back to the browse
    ''' button.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Text = ""
        FlatComboBox1.Text = ""
        dtFennobex.Rows.Clear()
        cmdUbicacion.Focus()
    End Sub
    Private Sub LeerOtroT()
        Leerotro(directorio)
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog is confirmed. On cancel directorio keeps its earlier
    ''' value, and cmdUbicacion_Click then reuses that previous path.
    ''' </summary>
    Private Function SeleccionarDirectorio() As Boolean

        Archivos = New OpenFileDialog
        Archivos.Title = "Seleccione el Archivo de origen...."
        Archivos.Filter = "Todos los Archivos de Microsoft Excel(*.xls)|*.xls|(*.xlsx)|*.xlsx"

        If Archivos.ShowDialog() = Windows.Forms.DialogResult.OK Then

            directorio = Archivos.FileName
            Archivos.Dispose()

            Principal.MDI.Refresh() 'adelantar LABEL DE INFORMACIÓN DE CARGAS

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Excel automation runs on a thread-pool thread through Task.Run so the form stays responsive.
    ''' The code after Await resumes on the UI thread.
    ''' </summary>
    Private Async Sub cmdUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUbicacion.Click
        SeleccionarDirectorio()
        Me.FlatComboBox1.Items.Clear()
        Me.TextBox1.Text = directorio

        If directorio <> "" Then
            Await Task.Run(Sub() LeerOtroT())
        End If

        Me.FlatComboBox1.Focus()
    End Sub

    ''' <summary>
    ''' Queues LeerArchivo onto the UI thread with the current path and sheet and an empty range.
    ''' </summary>
    Private Async Sub LeerArchivoT()
        Me.BeginInvoke(Sub() LeerArchivo(TextBox1.Text, FlatComboBox1.Text, ""))
    End Sub

    ''' <summary>
    ''' Opens the workbook in a hidden Excel instance and adds every sheet name, by 1-based index,
    ''' to the combo, then selects the first one. Combo updates go through Invoke because the caller
    ''' runs this off the UI thread. Invoke waits, so each lambda reads ObjSheet before the next
    ''' iteration replaces it.
    ''' </summary>
    Private Sub Leerotro(ByVal PathLibro As String)

        Dim oApp, ObjSheet

        Try
            oApp = CreateObject("Excel.Application")
            With oApp
                ' Stops Excel from showing prompts that would block the invisible instance.
                .DisplayAlerts = False
                .Workbooks.Open(PathLibro)

                For indice As Integer = 1 To .Worksheets.Count
                    ObjSheet = .Sheets(indice)
                    Me.Invoke(Sub() FlatComboBox1.Items.Add(ObjSheet.Name))
                Next
            End With
            oApp.Quit()
            ObjSheet = Nothing
            oApp = Nothing
            Me.Invoke(Sub() FlatComboBox1.SelectedIndex = 0)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        Finally
            ' oApp is only still set here when an exception skipped the normal Quit above.
            If Not oApp Is Nothing Then oApp.Quit()
            ObjSheet = Nothing
            oApp = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Same sheet listing as Leerotro, but it runs directly on the UI thread and first checks the
    ''' path with Dir, which returns an empty string when no file matches.
    ''' </summary>
    Private Sub LeerotroOriginal(ByVal PathLibro As String)
        Dim oApp, ObjSheet

        If Len(Dir(PathLibro)) = 0 Then
            MsgBox("El archivo xls que especificó no existe. Verifique la ruta", MsgBoxStyle.Critical)
            Exit Sub
        End If


        Me.Refresh()
        oApp = CreateObject("Excel.Application")

        With oApp
            .DisplayAlerts = False
            Me.Refresh()
            .Workbooks.Open(PathLibro)
            For indice As Integer = 1 To .Worksheets.Count
                ObjSheet = .Sheets(indice)
                ObjSheet.Select()
                Me.FlatComboBox1.Items.Add(ObjSheet.Name)
            Next

        End With

        oApp.Quit()
        ObjSheet = Nothing
        oApp = Nothing

        Me.FlatComboBox1.SelectedIndex = 0


        Exit Sub
Fallo:
        MsgBox(Err.Description)

        On Error Resume Next

        oApp.Quit()
        ObjSheet = Nothing
        oApp = Nothing
    End Sub

    ''' <summary>
    ''' Checks the movement type, then the path, then the sheet name. The first missing one gets a
    ''' message and focus. The import then runs synchronously under a wait cursor and the form
    ''' closes with OK.
    ''' </summary>
    Private Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click

        If TextBox3.Text.Trim = "" Then
            Mensaje("Ingrese un Tipo de Movimiento", WinPopup1)
            TextBox3.Focus()
            Exit Sub
        End If

        If Me.TextBox1.Text = "" Then
            Mensaje("Ingrese la Ubicación del Archivo")
            Me.TextBox1.Focus()
            Exit Sub
        End If

        If Me.FlatComboBox1.Text = "" Then
            Mensaje("Ingrese el nombre de la Hoja de la Planilla")
            Me.FlatComboBox1.Focus()
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' The form closes with OK even when LeerArchivo stops early on a non-numeric amount.
        LeerArchivo(TextBox1.Text, FlatComboBox1.Text, "")
        Me.Cursor = Cursors.Default

        Me.TextBox1.Text = "" 'textboxUbicacion 
        Me.FlatComboBox1.Items.Clear()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Me.TextBox1.Text = ""
        Me.FlatComboBox1.Text = ""

    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' Imports the sheet and examines every line whose first cell is not null. Each line resolves
    ''' its employee code, checks its amount and prepares the header values. TextBox3_Validated may
    ''' then veto the line, and the line is kept only if three lookups are nonzero. All kept lines
    ''' are inserted in one Insertar call after the loop.
    ''' </summary>
    Private Sub LeerArchivo(ByVal libro As String, ByVal hoja As String, ByVal rango As String)

        Dim NO As Integer = 0
        Dim IGUAL As Integer = 0

        Dim tsec As Long

        Dim DtImportado As New DataTable
        Dim empleadosaliendo As Long
        Dim Cantidad As Long

        DtImportado.Clear()

        DtImportado = Me.SentOrdenTrabajo.Importar(libro, hoja, rango)

        CONT = 0
        NO = 0
        Try
            If DtImportado.Rows.Count > 0 Then

                MakeTableDetalle()

                For FILLA = 0 To DtImportado.Rows.Count - 1

                    ' Lines with an empty first cell are skipped and counted in neither CONT nor
                    ' NO.
                    If Not IsDBNull(DtImportado.Rows(FILLA).Item(0)) Then
                        If IsDBNull(DtImportado.Rows(FILLA).Item(0)) Then
                            uno = ""
                        Else
                            uno = DtImportado.Rows(FILLA).Item(0)
                            ' Resolves the employee number to an internal code within the current
                            ' company.
                            coduno = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", uno, CStr(EmpCodigo))
                        End If
                        If IsDBNull(DtImportado.Rows(FILLA).Item(1)) Then
                            dos = ""
                        Else
                            dos = DtImportado.Rows(FILLA).Item(1)
                            If IsNumeric(dos) = False Then
                                MsgBox("El importe " & dos & " de la cedula " & uno & " tiene que ser numerico", MsgBoxStyle.Critical)
                                ' Leaves the whole import at the first non-numeric amount. Earlier
                                ' accepted lines are discarded, because nothing is inserted until
                                ' after the loop.
                                Exit Sub
                            End If
                        End If

                        Dim i As Integer

                        '' numero de movimiento cabecera
                        i = funcion.Maximo("NUMMOVI", "MOVISUELDO WHERE CODEMPRESA = " & CStr(EmpCodigo) & "") + 1

                        fecha1 = Now.ToShortDateString
                        moneda = funcion.MinimoFecha("CODMONEDA", "MONEDA")
                        ' Movement kind passed to Insertar as Val("2").
                        cinco = "2"
                        Me.MonedaCotizacion()

                        ' coduno is a String, so this compares it numerically with 0. Lines whose
                        ' employee number did not resolve skip the movement-type checks.
                        If coduno <> 0 Then
                            Me.TextBox3_Validated(Nothing, Nothing)
                        End If

                        ' This text goes in as the column argument, so the lookup also requires an
                        ' exit date that is null or not before today's short date.
                        Dim expresionSalida = "ISNULL(FECHASALIDA,'" & fecha1 & "') >= CAST( '" & fecha1 & "' AS DATETIME) AND NUMEMPLEADO"

                        '' EMPLEADO SALIENDO  if
                        empleadosaliendo = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", expresionSalida, uno, CStr(EmpCodigo))

                        '' cantidad de cliente_empleado = 1  circuito solo if
                        Cantidad = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", uno, CStr(EmpCodigo))

                        ' Keeps the line only when the employee exists, has not left before today
                        ' and has a nonzero amount. For example, an amount cell of "0" fails the
                        ' last test and adds 1 to NO.
                        If Cantidad <> 0 And empleadosaliendo <> 0 And dos <> 0 Then


                            Me.MakeDatasetDetalle()
                            CONT = CONT + 1
                        Else
                            NO = NO + 1
                        End If

                    End If
                Next


                ' When no line was accepted, the counts are reported and nothing is inserted.
                If dtDetalle.Rows.Count = 0 Then
                    If CONT >= 0 Then
                        MessageBox.Show("Fueron cargados " & CONT & " registros.. y  " & NO & " No fueron ingresados ")
                        CONT = 0
                    End If
                    Exit Sub
                End If
                ' The header uses fecha1, moneda and the rates left by the last processed line.
                If sentMovimiento.Insertar(Val(cinco), fecha1, moneda, cotizacion1, cotizacion2, dtDetalle, tsec, UsuCodigo, EmpCodigo) Then
                    If CONT >= 0 Then

                        MessageBox.Show("Fueron cargados " & CONT & " registros.. y  " & NO & " No fueron ingresados ")
                        CONT = 0
                    End If
                End If

            Else

                Mensajes("No hay registros.. que procesar.. verifique..")
            End If
        Catch ex As Exception

            ' Shows the full exception text. If the exception came before Insertar, nothing was
            ' stored.
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Appends one detail row from coduno and dos. LIN runs 1, 2, 3… from the current row count.
    ''' The row is added before its fields are filled, so Rows(i - 1) is that new row.
    ''' </summary>
    Private Sub MakeDatasetDetalle()
        If estadoDetalle = 2 Then Exit Sub
        i = dtDetalle.Rows.Count + 1

        newRow1 = dtDetalle.NewRow()

        newRow1("LIN") = i

        dtDetalle.Rows.Add(newRow1)
        dtDetalle.Rows(i - 1)("CODIGO") = coduno
        dtDetalle.Rows(i - 1)("DESCRIPCION") = ""
        dtDetalle.Rows(i - 1)("DIAS") = 0
        dtDetalle.Rows(i - 1)("HORAS") = 0
        dtDetalle.Rows(i - 1)("CODIVA") = 1
        dtDetalle.Rows(i - 1)("IVA") = 0
        ' The amount is stored as the sheet's text, since IMPORTE is a String column.
        dtDetalle.Rows(i - 1)("IMPORTE") = dos

        dtDetalle.Rows(i - 1)("FECHADESDE") = ""
        dtDetalle.Rows(i - 1)("FECHAHASTA") = ""
        dtDetalle.Rows(i - 1)("OBSERVACION") = ""
    End Sub
    ''' <summary>
    ''' Replaces dtDetalle with an empty table, which drops rows from any earlier import. CODIVA is
    ''' added before IVA, so the column order differs from the variable numbering.
    ''' </summary>
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable("dtDetalle")
        dtDetalle.Clear()
        Dim column0 As New DataColumn("LIN", GetType(Long))
        Dim column1 As New DataColumn("CODIGO", GetType(Long))
        Dim column2 As New DataColumn("NUMERO", GetType(String))
        Dim column3 As New DataColumn("DESCRIPCION", GetType(String))
        Dim column4 As New DataColumn("DIAS", GetType(String))
        Dim column5 As New DataColumn("HORAS", GetType(String))

        Dim column7 As New DataColumn("CODIVA", GetType(Long))
        Dim column6 As New DataColumn("IVA", GetType(String))
        Dim column8 As New DataColumn("IMPORTE", GetType(String))

        Dim column9 As New DataColumn("FECHADESDE", GetType(String))
        Dim column10 As New DataColumn("FECHAHASTA", GetType(String))
        Dim column11 As New DataColumn("OBSERVACION", GetType(String))

        dtDetalle.Columns.Add(column0)
        dtDetalle.Columns.Add(column1)
        dtDetalle.Columns.Add(column2)
        dtDetalle.Columns.Add(column3)
        dtDetalle.Columns.Add(column4)
        dtDetalle.Columns.Add(column5)
        dtDetalle.Columns.Add(column7)
        dtDetalle.Columns.Add(column6)
        dtDetalle.Columns.Add(column8)
        dtDetalle.Columns.Add(column9)
        dtDetalle.Columns.Add(column10)
        dtDetalle.Columns.Add(column11)
    End Sub
    ''' <summary>
    ''' Shows an auto-hiding, fading popup for any message except "0".
    ''' </summary>
    Private Sub Mensajes(ByVal mensaje_desplegar As String)
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub
    ''' <summary>
    ''' Builds the three-column table used by Limpiar and MakeDataSetOrdenTrabajo. The constructor
    ''' calls it before the form loads.
    ''' </summary>
    Public Sub MakeTableOrdenTrabajo()
        dtFennobex = New DataTable("dtFennobex")
        Dim columnLin As New DataColumn("Lin", GetType(Long))
        Dim columnCedula As New DataColumn("Cedula", GetType(String))
        Dim columncomision As New DataColumn("comision", GetType(String))
        dtFennobex.Columns.Add(columnLin)
        dtFennobex.Columns.Add(columnCedula)
        dtFennobex.Columns.Add(columncomision)
    End Sub
    ''' <summary>
    ''' Appends a row from cero and uno. "Comision" finds the "comision" column because DataTable
    ''' column lookup ignores case when the name is unambiguous.
    ''' </summary>
    Public Sub MakeDataSetOrdenTrabajo()
        Dim i As Integer = dtFennobex.Rows.Count + 1
        Dim newRow0 As DataRow
        newRow0 = dtFennobex.NewRow
        newRow0("Lin") = i
        dtFennobex.Rows.Add(newRow0)
        dtFennobex.Rows(i - 1)("Cedula") = cero
        dtFennobex.Rows(i - 1)("Comision") = uno
    End Sub
    ''' <summary>
    ''' Reads both selling rates for moneda on fecha1. CDec followed by Convert.ToInt64 rounds half
    ''' to even, so 7350.5 becomes 7350 and 7351.5 becomes 7352. With no rate row, the previous
    ''' values remain and only a popup is shown.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, moneda, fecha1).Tables("Table")
            If dt.Rows.Count <> 0 Then
                cotizacion1 = Convert.ToInt64(CDec(dt.Rows(0).Item("COTIZACION1VENTA")))
                cotizacion2 = Convert.ToInt64(CDec(dt.Rows(0).Item("COTIZACION2VENTA")))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & fecha1, WinPopup1)
            End If
        Catch ex As Exception
            Mensaje(ex.Message, WinPopup1)

        Finally
            dt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves to the sheet selector.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then FlatComboBox1.Focus()
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Enter moves to the movement-type field.
    ''' </summary>
    Private Sub FlatComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then Me.TextBox3.Focus()

        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Loads the sheet names for a typed path on a separate thread. The loop pumps messages every
    ''' 50 ms until the thread ends. Without DoEvents the UI thread would sit blocked in Join, and
    ''' the Invoke calls inside Leerotro could never run.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated

        directorio = TextBox1.Text

        If directorio <> "" Then

            Me.FlatComboBox1.Items.Clear()
            Dim hilo As New Threading.Thread(AddressOf LeerOtroT)
            hilo.Start()
            Do Until hilo.Join(50) 'para que el resto no se ejecute hasta q termine el hilo
                Application.DoEvents()
            Loop

            Me.Refresh()

        End If
        Me.FlatComboBox1.Focus()
    End Sub

    ''' <summary>
    ''' Events are wired and the fields cleared before Configuraciones can maximize the form and
    ''' apply the saved colors.
    ''' </summary>
    Private Sub PlanillaOrdenTrabajo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Me.Limpiar()
        Me.Configuraciones()

    End Sub

    Private Sub FlatComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatComboBox1.SelectedIndexChanged
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
    ''' <summary>
    ''' Enter moves to Accept. An asterisk opens the movement-type search when TextBox2 is editable,
    ''' and the selected number and description fill TextBox3 and Label3.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then  ' Presiono la tecla enter
            cmdAceptar.Focus()
        End If

        If KeyAscii = 42 And TextBox2.ReadOnly <> True Then
            Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")

            ' A zero key means the search closed without a selection.
            If Campo_clave_tablas <> 0 Then

                TextBox3.Text = Campo_numero_tablas

                Label3.Text = Campo_descripcion_tablas

            End If

            ' Setting KeyAscii to 0 swallows the asterisk, so it never appears in the box.
            KeyAscii = 0

        End If

        If Convert.ToInt32(KeyAscii) = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Serves two purposes. When the user leaves the field, it validates the movement type. When
    ''' LeerArchivo calls it for a line, it vetoes the line by setting uno to 0. The employee
    ''' lookups that follow then search for number 0 instead of the sheet value.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' A Tag of 0 means the type code has not been resolved yet, so only the validation message
        ' runs.
        If Val(TextBox3.Tag) = 0 Then
            Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdAceptar, TextBox3, Label3, "CODTIPOMOV", "TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "NUMTIPOMOV", EmpCodigo, 0), WinPopup1)
            Exit Sub
        End If
        porcentaje = CDec(funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", CStr(Val(Me.TextBox3.Tag)), EmpCodigo))

        ' A family bonus with a computed amount of zero vetoes the line. For the IPS type, a
        ' missing IPS entry date vetoes it instead.
        If Val(Me.TextBox3.Tag) = BONIFICACIONFAMILIAR Then
            importe = sentMovimiento.RecuperaImporteBonificacion(Val(coduno), Val(Me.TextBox3.Tag), fecha1, porcentaje, HORASLABORALES, DIASLABORALES, canDecimales, EmpCodigo)
            If importe = 0 Then
                uno = 0
            End If
        ElseIf Val(Me.TextBox3.Tag) = IPS Then
            Dim FechaIngreso = funcion.Descripcion_Tabla("CONVERT(VARCHAR(10),FECHAINGRESOIPS,103)", "EMPLEADO", "CODEMPLEADO", Val(coduno), EmpCodigo)
            If FechaIngreso = "0" Then
                uno = 0
            End If
        End If
        ' Without a resolved employee there is nothing further to check.
        If Val(coduno) = 0 Then Exit Sub
        Dim FechaSalida = funcion.Descripcion_Tabla("CONVERT(VARCHAR, ISNULL(FECHASALIDA, '" & fecha1 & "'), 103)", "EMPLEADO", "CODEMPLEADO", Val(coduno), EmpCodigo)

        ' Both strings go through CDate, with fecha1 in the current short-date format and the exit
        ' date in style 103. For example, an employee who left yesterday gives today > exit date,
        ' so the line is vetoed.
        If CDate(fecha1) > CDate(FechaSalida) Then
            uno = 0
            Exit Sub
        End If

        ' If the same employee number appears on two sheet lines, the second finds the first one's
        ' CODIGO in dtDetalle and is vetoed, which counts it in NO.
        If Me.cmdAceptar.Enabled And (Val(coduno) <> 0) Then

            For fila = 0 To dtDetalle.Rows.Count - 1

                If fila <> linea Then
                    If dtDetalle.Rows(fila).Item("CODIGO") = coduno Then
                        uno = 0
                    End If

                End If
            Next
        End If

    End Sub

End Class
