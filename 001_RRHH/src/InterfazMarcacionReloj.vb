' Fetches time-clock punches through Migracion.Marcacion, filtered by the checked radio button,
' and copies them into a local table. Each employee name is looked up row by row, and the table is
' shown read-only in a DataGrid with a "Procesar" checkbox column. On load, Texto builds that
' table before Limpiar empties it, and Configuraciones then restores the window state and gradient
' colours from ElriVo.xml beside the assembly. Closing the form writes those settings back to the
' same XML entries. The background is a diagonal gradient between two colour pickers, repainted
' whenever the form is resized or a colour changes.
Imports System.IO
Imports System.Xml

Public Class InterfazMarcacionReloj
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Created only by MakeTableMarcacion; Limpiar and CargarMarcacion clear it, so Texto must have
    ''' run first or they hit a null reference.
    ''' </summary>
    Dim dtMarcacion As DataTable
    Dim Color1, Color2 As String
    Dim estadoDetalle As Integer
    ''' <summary>
    ''' Grid row of the last mouse click; it is put back to its earlier value when the click
    ''' handling throws.
    ''' </summary>
    Dim linea As Integer
    ''' <summary>
    ''' A single row reference, reused for each punch copied in CargarMarcacion.
    ''' </summary>
    Dim newRow1 As DataRow
    Dim i As Integer
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' The gradient is drawn in OnPaintBackground, so a repaint is needed to show a new colour.
        ' Color1 and Color2 keep the colour names of the last change.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a ForwardDiagonal gradient, from TopLeftColor at the
    ''' top-left to BottomRightColor at the bottom-right. Errors are swallowed, so an empty client
    ''' area, where the brush constructor throws, just leaves the background unpainted. The brush is
    ''' disposed only if it was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim b As Brush
        Try
            b = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            If Not b Is Nothing Then b.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is stretched to the client rectangle, so every size change needs a full
    ''' repaint; otherwise only newly exposed parts would be painted, with the old proportions.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads the configuration/Usuario "add" entries whose key is built from the form name. For a
    ''' form named F, key "F" with value "1" maximises it and any other value leaves it normal,
    ''' while "FColor1" and "FColor2" set the two pickers. Each add element needs key and value
    ''' attributes, and both XML elements must exist, or a NullReferenceException is raised.
    ''' </summary>
    Private Sub Configuraciones()
        Dim objAsm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim strLocation As String = objAsm.Location
        Dim strDirectorio As String = System.IO.Path.GetDirectoryName(strLocation)
        Dim fname As New FileInfo(strDirectorio & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        ' With no resolver, external DTDs and entities in the file are not fetched.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(fname.FullName)
        For Each n As XmlNode In xmlDoc("configuration")("Usuario")
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If n.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = LeerColor(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = LeerColor(n.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Tries the value as a colour name first, then as hexadecimal ARGB. For example, "Red" is a
    ''' known colour and is kept. "ff336699" is not a known name, so it parses to alpha FF and RGB
    ''' 33/66/99. That is the Color.Name format _Closing saves for custom colours, so both kinds
    ''' round-trip.
    ''' </summary>
    Private Function LeerColor(ByVal valor As String) As System.Drawing.Color
        Dim c As System.Drawing.Color = System.Drawing.Color.FromName(valor)
        Dim argb As Integer
        ' Hex parsing into Integer accepts all eight digits; a leading digit of 8 or more yields a
        ' negative number, which FromArgb still reads as the full ARGB value.
        If Not c.IsKnownColor AndAlso Integer.TryParse(valor, Globalization.NumberStyles.HexNumber, Globalization.CultureInfo.InvariantCulture, argb) Then c = System.Drawing.Color.FromArgb(argb)
        Return c
    End Function
    ''' <summary>
    ''' Updates only entries already in ElriVo.xml, since missing keys are not added. A minimised
    ''' form is saved as "0" and reopens in the normal state.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim objAsm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim strLocation As String = objAsm.Location
        Dim strDirectorio As String = System.IO.Path.GetDirectoryName(strLocation)
        Dim fname As New FileInfo(strDirectorio & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(fname.FullName)
        For Each n As XmlNode In xmlDoc("configuration")("Usuario")
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        n.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        n.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    n.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If n.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    n.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole document is saved back to the same file it was read from.
        xmlDoc.Save(fname.FullName)
    End Sub
    ''' <summary>
    ''' Character 27 is Escape; the handler is attached to the form's KeyPress in Texto.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Returns the form to its initial state: Entrada/Salida filter, no rows, and an unbound grid
    ''' without styles.
    ''' </summary>
    Private Sub Limpiar()
        RadioButton1.Checked = True
        dtMarcacion.Rows.Clear()
        dgMarcacion.DataSource = Nothing
        ' Mono's grid fails when the focus leaves it unbound: no focus while it has no lines.
        dgMarcacion.Enabled = False
        dgMarcacion.TableStyles.Clear()
    End Sub
    ''' <summary>
    ''' Sets captions, tooltips and the Escape handler. Each call adds another KeyPress handler, so
    ''' it is meant to run once, from _Load.
    ''' </summary>
    Private Sub Texto()
        MakeTableMarcacion()
        GroupBox1.Text = "Tipo"
        RadioButton1.Text = "Entrada/Salida"
        RadioButton2.Text = "Entrada"
        RadioButton3.Text = "Salida"
        ' The ampersand makes the next letter an Alt shortcut for the button.
        cmdObtener.Text = "&Obtener"
        cmdProcesar.Text = "&Procesar"
        Tool1.SetToolTip(cmdObtener, "Obtiene los datos del Reloj")
        Tool1.SetToolTip(cmdProcesar, "Procesa los registros de Marcación")
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: Texto creates dtMarcacion, which Limpiar then clears, and Configuraciones
    ''' applies saved settings last.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Texto()
        Limpiar()
        Configuraciones()
    End Sub
    Private Sub cmdObtener_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdObtener.Click
        CargarMarcacion()
    End Sub
    Private Sub cmdProcesar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcesar.Click
    End Sub
    ''' <summary>
    ''' Loads punches for the chosen type into dtMarcacion and rebinds the grid, putting the current
    ''' cell on the last line.
    ''' </summary>
    Private Sub CargarMarcacion()
        Dim DtColeccion As New DataTable
        Dim Row As Integer
        Dim Tipo As String
        ' An empty type requests both kinds, "I" requests entries only and "O" exits only.
        If RadioButton1.Checked Then
            Tipo = ""
        ElseIf RadioButton2.Checked Then
            Tipo = "I"
        Else
            Tipo = "O"
        End If
        DtColeccion = Migracion.Marcacion(Tipo)
        ' Mono's grid loses its rows when its table is refilled while bound (a single line then
        ' cannot be picked) and fails when the focus leaves it unbound: it is detached while the
        ' table is refilled (once emptied, which also drops its selection of lines that may no
        ' longer exist), and takes no focus while it has no lines.
        dgMarcacion.Enabled = DtColeccion.Rows.Count <> 0
        dtMarcacion.Rows.Clear()
        dgMarcacion.DataSource = Nothing
        Try
            ' dtMarcacion was emptied just above, so the index of each new row equals Row and
            ' Rows(Row) addresses the row just added.
            For Row = 0 To DtColeccion.Rows.Count - 1
                newRow1 = dtMarcacion.NewRow()
                ' LIN stores the zero-based position, e.g. 0 to 4 for five punches; it has no grid
                ' column.
                newRow1("LIN") = Row
                dtMarcacion.Rows.Add(newRow1)
                dtMarcacion.Rows(Row)("CODEMPLEADO") = DtColeccion.Rows(Row)("CODEMPLEADO")
                ' One lookup per punch, so the number of name queries grows with the number of
                ' rows returned.
                dtMarcacion.Rows(Row)("EMPLEADO") = Principal.funcion.Descripcion_Tabla("LTRIM(RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE))", "EMPLEADO", "CODEMPLEADO", CStr(DtColeccion.Rows(Row)("CODEMPLEADO")), Principal.EmpCodigo)
                ' FECHA and HORA are culture-dependent short-format strings, so seconds are
                ' dropped and the values no longer sort as dates.
                dtMarcacion.Rows(Row)("FECHA") = CDate(DtColeccion.Rows(Row)("FECHAHORA")).ToShortDateString
                dtMarcacion.Rows(Row)("HORA") = CDate(DtColeccion.Rows(Row)("FECHAHORA")).ToShortTimeString
                ' Any type other than "I" is shown as Salida.
                If DtColeccion.Rows(Row)("TIPO") = "I" Then
                    dtMarcacion.Rows(Row)("TIPO") = "Entrada"
                Else
                    dtMarcacion.Rows(Row)("TIPO") = "Salida"
                End If
                dtMarcacion.Rows(Row)("ESTADO") = False
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' Rows copied before an exception are kept and still displayed.
            DtColeccion.Dispose()
            ' The style is rebuilt and bound only when there are lines; an empty result leaves the
            ' grid with no style and no source.
            MakeStyleMarcacion()
            If dtMarcacion.Rows.Count <> 0 Then
                dgMarcacion.DataSource = dtMarcacion
                Dim ultimaFila As Integer = dtMarcacion.Rows.Count - 1
                ' For five rows this is cell (4, 0), the last line and first column.
                Dim x As New DataGridCell(ultimaFila, 0)
                dgMarcacion.CurrentCell = x
            Else
                dgMarcacion.TableStyles.Clear()
                dgMarcacion.DataSource = Nothing
            End If
        End Try
        Me.cmdProcesar.Focus()

    End Sub
    ''' <summary>
    ''' The table name must stay "dtMarcacion", because MakeStyleMarcacion maps its style by that
    ''' name.
    ''' </summary>
    Private Sub MakeTableMarcacion()

        dtMarcacion = New DataTable("dtMarcacion")
        dtMarcacion.Clear()

        Dim LINTimeColumn As New DataColumn("LIN", GetType(Long))
        Dim CODEMPLEADOTimeColumn As New DataColumn("CODEMPLEADO", GetType(Long))
        Dim EMPLEADOTimeColumn As New DataColumn("EMPLEADO", GetType(String))
        Dim FECHATimeColumn As New DataColumn("FECHA", GetType(String))

        Dim HORATimeColumn As New DataColumn("HORA", GetType(String))
        Dim TIPOTimeColumn As New DataColumn("TIPO", GetType(String))
        Dim ESTADOTimeboolColumn As New DataColumn("ESTADO", GetType(Boolean))

        ' Add the Columns to the DataTable.
        dtMarcacion.Columns.Add(LINTimeColumn)
        dtMarcacion.Columns.Add(CODEMPLEADOTimeColumn)
        dtMarcacion.Columns.Add(EMPLEADOTimeColumn)
        dtMarcacion.Columns.Add(FECHATimeColumn)
        dtMarcacion.Columns.Add(HORATimeColumn)
        dtMarcacion.Columns.Add(TIPOTimeColumn)
        dtMarcacion.Columns.Add(ESTADOTimeboolColumn)

    End Sub
    ''' <summary>
    ''' Lists only five of the seven columns, so LIN and CODEMPLEADO stay hidden.
    ''' </summary>
    Private Sub MakeStyleMarcacion()
        Dim TableStyle As New DataGridTableStyle

        TableStyle.MappingName = "dtMarcacion"
        TableStyle.AlternatingBackColor = Color.LightGray
        ' With sorting off, grid row numbers keep matching dtMarcacion row indexes.
        TableStyle.AllowSorting = False
        TableStyle.ReadOnly = True

        Dim TextCol As New DataGridTextBoxColumn
        TextCol.MappingName = "EMPLEADO"
        TextCol.HeaderText = "Empleado"
        TextCol.Width = 300
        TableStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "FECHA"
        TextCol.HeaderText = "Fecha"
        TextCol.Width = 100
        TableStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "HORA"
        TextCol.HeaderText = "Hora"
        TextCol.Width = 50
        TableStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "TIPO"
        TextCol.HeaderText = "Tipo"
        TextCol.Width = 80
        TableStyle.GridColumnStyles.Add(TextCol)

        Dim BoolCol As New DataGridBoolColumn
        BoolCol.MappingName = "ESTADO"
        BoolCol.HeaderText = "Procesar"
        BoolCol.Width = 80
        TableStyle.GridColumnStyles.Add(BoolCol)

        TableStyle.SelectionBackColor = Color.PaleGreen
        dgMarcacion.ReadOnly = True
        ' Clearing first is required, because adding a second style with the same MappingName
        ' throws.
        dgMarcacion.TableStyles.Clear()
        dgMarcacion.TableStyles.Add(TableStyle)
    End Sub
    ''' <summary>
    ''' Records and highlights the row under the mouse; a click that hits no row gives Row -1.
    ''' </summary>
    Private Sub dgMarcacion_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgMarcacion.MouseUp
        Dim lineaAnterior As Integer
        Try
            Dim hti As DataGrid.HitTestInfo
            Dim dg As DataGrid = CType(sender, DataGrid)
            hti = dg.HitTest(e.X, e.Y)
            lineaAnterior = linea
            linea = hti.Row
            dgMarcacion.Select(hti.Row)
            estadoDetalle = 2
        Catch ex As Exception
            ' Restores the line recorded before the failed hit test or selection.
            linea = lineaAnterior
        Finally
        End Try
    End Sub
End Class
