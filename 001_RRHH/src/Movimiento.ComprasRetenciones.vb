' Lets the user find an employee or a payroll movement, and manages two side grids of purchases
' and withholdings tied to the loaded movement. The two link handlers and Buscar_Empleado rebind
' dgDetalle from a LIN-sorted copy of dtDetalle, then select the chosen employee's line. They load
' that line for editing only while cmdGrabar is enabled. Purchases and withholdings share one
' cycle: MakeTable builds the in-memory table, Cargar refills it from sentMovimiento for the
' movement key in TextBox1.Tag and totals it, MouseUp stores the clicked row in LineaCompra or
' LineaRetencion and loads it, and Eliminar deletes that row, renumbers LIN and retotals. The
' MakeTable methods must run before the Cargar ones, because Cargar clears rows on dtCompras and
' dtRetencion.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Reportes
Imports WinPopup.WinPopup
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Partial Public Class Movimiento
    Inherits System.Windows.Forms.Form

    'Partial Class para Compras,  Retenciones o cualquier movimiento por FK con otra tabla de este sistema

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        'Bucar el empleado en el detalle

        Dim vSQL As String
        Dim dv5 As DataView

        ' The grid is bound to a copy of dtDetalle, so sorting this view by LIN leaves the source
        ' table's own default view untouched. An empty detail unbinds the grid and drops its
        ' styles.
        If dtDetalle.Rows.Count <> 0 Then

            dv5 = dtDetalle.Copy().DefaultView
            dv5.Sort = "LIN"

            If dv5.Count = 0 Then
                dgDetalle.DataSource = Nothing
                dgDetalle.TableStyles.Clear()
            Else
                MakeStyleDetalle()
                dgDetalle.DataSource = dv5
                dgDetalle.CurrentRowIndex = 0
            End If
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If

        'carga para buscador
        vSQL = ""

        ' Joins every CODIGO in the detail into a comma list; for example, codes 5, 9 and 12 give
        ' "5, 9, 12". An empty detail leaves vSQL empty, which takes the warning branch below.
        For i As Integer = 0 To dtDetalle.Rows.Count - 1
            If i = 0 Then
                vSQL = dtDetalle.Rows(i).Item("CODIGO")

            Else
                vSQL = vSQL & ", " & dtDetalle.Rows(i).Item("CODIGO")

            End If
        Next

        'Carga para el Buscador

        If vSQL <> "" Then
            ' The code list sits inside an SQL block comment, so only the CODEMPRESA condition
            ' reaches the database. The list still matters only as the emptiness check above.
            Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleados Ingresados", "/* CODEMPLEADO IN (" & vSQL & ") AND */ CODEMPRESA = ", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "CI", "NUMEROIPS", "Número IPS", "", "", "")
        Else
            Mensaje("Verifique... NO se encuentra ningun empleado..", WinPopup1)
            TextBox4.Focus()

            Exit Sub
        End If

        ' A nonzero Campo_clave_tablas is treated as the chosen employee code. The LIN-sorted copy
        ' is filtered down to that employee's detail rows.
        If Campo_clave_tablas <> 0 Then

            Dim dv6 As DataView
            dv6 = dtDetalle.Copy().DefaultView
            dv6.Sort = "LIN"
            dv6.RowFilter = "CODIGO = " & Campo_clave_tablas
            ' With cmdGrabar disabled (view mode), the matching line is only selected and made
            ' current. In edit mode it is also loaded through CargarLineaDetalleOtro. LIN is
            ' 1-based and grid rows are 0-based, so LIN 3 selects row 2; this holds while LIN runs
            ' contiguously in sort order. Exit For means only the first matching line is used.
            If cmdGrabar.Enabled = False Then
                For i As Integer = 0 To dv6.Count - 1
                    dgDetalle.Select(dv6(i)("LIN") - 1)
                    Dim cell As New DataGridCell(dv6.Item(i).Item("LIN") - 1, 0)
                    dgDetalle.CurrentCell = cell
                    Exit For
                Next
            Else
                For i As Integer = 0 To dv6.Count - 1
                    dgDetalle.Select(dv6(i)("LIN") - 1)
                    CargarLineaDetalleOtro(dv6(i)("LIN") - 1)
                    Dim cell As New DataGridCell(dv6.Item(i).Item("LIN") - 1, 0)
                    dgDetalle.CurrentCell = cell
                    Exit For
                Next
            End If

        Else

            Mensaje("El empleado buscado.. no se entra verifique..", WinPopup1)
        End If

        TextBox4.Focus()


    End Sub

    ''' <summary>
    ''' Opens the movement search and, once a movement is picked, loads it and jumps to the employee
    ''' shown in the result.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        'CARGAR EL BUSCADOR DEL MOVIMIENTO
        Dim vCampo1 As Long
        ' Leaves out any movement whose FECHAMOVI falls inside a PROCESOCIERRE range with
        ' TIPOCIERRE 1. The trailing company condition is left open for the value Buscar_Tabla
        ' appends.
        Dim Campo3 As String = " NOT EXISTS (SELECT 1 FROM PROCESOCIERRE WITH (NOLOCK) " & vbCrLf & " WHERE TIPOCIERRE = 1 AND M.FECHAMOVI BETWEEN FECHADESDE AND FECHAHASTA) AND M.CODEMPRESA =  "
        ' Joins the movement header to its detail lines, employees and movement type. A movement
        ' with several employees can therefore appear once per detail line.
        Dim vTabla1 As String = " MOVISUELDO M " & vbCrLf & " INNER JOIN MOVISUELDODETALLE MS WITH (NOLOCK) ON M.CODMOVI = MS.CODMOVI " _
        & vbCrLf & " INNER JOIN EMPLEADO E WITH (NOLOCK) ON MS.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & " INNER JOIN TIPOMOVIMIENTOSUELDO T WITH (NOLOCK) ON T.CODTIPOMOV = M.CODTIPOMOV "
        ' The displayed text is surname plus name, and the key is M.CODMOVI. The extra column
        ' shows the date as dd/mm/yyyy (style 103) followed by the type description. E.NUMEMPLEADO
        ' is offered under the label CI.
        Buscar_Tabla(vTabla1, "COALESCE(E.APELLIDO,'') + ' ' + COALESCE(E.NOMBRE,'')", "M.CODMOVI", "CAST(M.NUMMOVI AS VARCHAR)", "Buscar Movimiento", Campo3, "", _
        "", "CONVERT(VARCHAR(10),M.FECHAMOVI,103) + ' - ' + T.DESTIPOMOV", "Movimiento", "E.NUMEMPLEADO", "CI", "", "", "", "", "")

        If Campo_clave_tablas <> 0 Then
            vCampo1 = 0
            ' TextBox1.Tag carries the movement key, which CargarDetalleCompras and
            ' CargarDetalleRetencion later read with Val.
            TextBox1.Tag = Campo_clave_tablas
            ' The employee number taken from the search result becomes a CODEMPLEADO. If the
            ' lookup yields 0, Buscar_Empleado shows its not-found message instead of selecting a
            ' line.
            vCampo1 = funcion.Validar_Tabla("CODEMPLEADO", "EMPLEADO", "NUMEMPLEADO", MdBuscador.Campo2_clave, EmpCodigo) 'Buscar codigo de empleaod
            AsignarDataBindsBuscar()
            Buscar_Empleado(Val(vCampo1))

        End If
    End Sub


    ''' <summary>
    ''' Same grid rebind and line selection as LinkLabel1, but driven by an employee code passed in
    ''' rather than by a new search.
    ''' </summary>
    Private Sub Buscar_Empleado(ByVal CodEmpleado As Long)

        'carga el dtDetalle

        If dtDetalle.Rows.Count <> 0 Then

            Dim dv5 As DataView
            dv5 = dtDetalle.Copy().DefaultView
            dv5.Sort = "LIN"

            If dv5.Count = 0 Then
                dgDetalle.DataSource = Nothing
                dgDetalle.TableStyles.Clear()

            Else
                MakeStyleDetalle()
                dgDetalle.DataSource = dv5
                dgDetalle.CurrentRowIndex = 0
            End If

        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If

        'Carga para el Buscador

        If CodEmpleado <> 0 Then

            Dim dv6 As DataView
            dv6 = dtDetalle.Copy().DefaultView
            dv6.Sort = "LIN"
            dv6.RowFilter = "CODIGO = " & CodEmpleado
            If cmdGrabar.Enabled = False Then
                For i As Integer = 0 To dv6.Count - 1
                    dgDetalle.Select(dv6(i)("LIN") - 1)
                    Dim cell As New DataGridCell(dv6.Item(i).Item("LIN") - 1, 0)
                    dgDetalle.CurrentCell = cell
                    Exit For
                Next
            Else
                For i As Integer = 0 To dv6.Count - 1
                    dgDetalle.Select(dv6(i)("LIN") - 1)
                    CargarLineaDetalleOtro(dv6(i)("LIN") - 1)
                    Dim cell As New DataGridCell(dv6.Item(i).Item("LIN") - 1, 0)
                    dgDetalle.CurrentCell = cell
                    Exit For
                Next
            End If
        Else

            Mensaje("El empleado buscado.. no se encuentra verifique..", WinPopup1)
        End If

        TextBox4.Focus()

    End Sub

#Region "Totalizar  Aca importe y Retencion"

#Region "Totalizador de Compras"

    ''' <summary>
    ''' Rebuilds dtCompras from the stored purchase lines of the current movement, then recomputes
    ''' the purchase total.
    ''' </summary>
    Private Sub CargarDetalleCompras()

        'Detalle cargado sera metido al grid dtCompras

        Dim dtDetalleTemporal1 As New DataTable 'Detalle cargado

        dtDetalleTemporal1.Rows.Clear()
        ' The returned table replaces dtDetalleTemporal1. The movement key comes from
        ' TextBox1.Tag, set when a movement is chosen.
        dtDetalleTemporal1 = sentMovimiento.DsRecorrerDetalleCompra(EmpCodigo, Val(TextBox1.Tag)) 'TEXTBOX1.TAG = CODMOVI

        ' Clearing first makes a reload replace the grid contents rather than append duplicates.
        dtCompras.Rows.Clear() 'Limpiar el grid cuando ingresa a editar

        Try


            Dim i, vLinId As Integer
            vLinId = 0


            For i = 0 To dtDetalleTemporal1.Rows.Count - 1


                ' LIN is the row count plus one, so lines are numbered 1..n in load order, and
                ' index vLinId-1 is the row just added.
                vLinId = dtCompras.Rows.Count + 1 'La siguiente pocicion en el grid

                newRow1 = dtCompras.NewRow()

                newRow1("LIN") = vLinId
                dtCompras.Rows.Add(newRow1)

                'Luego cargar la COMPRA en la linea correspondiente
                dtCompras.Rows(vLinId - 1)("CODEMPLEADO") = dtDetalleTemporal1.Rows(i).Item("CODEMPLEADO")
                dtCompras.Rows(vLinId - 1)("CODCOMPRA") = dtDetalleTemporal1.Rows(i).Item("CODCOMPRA")
                dtCompras.Rows(vLinId - 1)("NUMERO") = dtDetalleTemporal1.Rows(i).Item("NUMERO")

                ' The amount passes through TxtMoneda12 so the string IMPORTE column stores that
                ' control's formatted text. The control is emptied afterwards so the edit box
                ' shows nothing.
                TxtMoneda12.TxtMonedaBase = 0
                TxtMoneda12.TextoSQL(CDec(dtDetalleTemporal1.Rows(i).Item("IMPORTE")))
                dtCompras.Rows(vLinId - 1)("IMPORTE") = TxtMoneda12.Text
                TxtMoneda12.Text = ""

                dtCompras.Rows(vLinId - 1)("CODRETEN") = dtDetalleTemporal1.Rows(i).Item("CODRETEN") 'codigo retencion
                dtCompras.Rows(vLinId - 1)("GENERADO") = dtDetalleTemporal1.Rows(i).Item("GENERADO") 'generado

            Next

        Catch ex As Exception
            ' On an error the loop stops, rows already added stay, and the total below is still
            ' computed over them.
            MsgBox(ex.ToString)
        Finally


        End Try

        TotalCompra() 'Aqui totaliza al total de Compra

    End Sub

    ''' <summary>
    ''' The table name "dtCompras" must equal the MappingName used in MakeStyleCompras, or the grid
    ''' ignores that style. IMPORTE is a string column holding formatted text, which the total and
    ''' line loaders convert back to Decimal.
    ''' </summary>
    Private Sub MakeTableCompras()
        dtCompras = New DataTable("dtCompras")
        dtCompras.Clear()
        'Campos Usados por el sistema en tiempo de Ejecusión
        Dim col0 As New DataColumn("LIN", GetType(Long)) 'Columna Linea
        Dim col1 As New DataColumn("CODEMPLEADO", GetType(Long))
        Dim col2 As New DataColumn("CODCOMPRA", GetType(Long))
        Dim col3 As New DataColumn("NUMERO", GetType(String))
        Dim col4 As New DataColumn("IMPORTE", GetType(String))
        Dim col5 As New DataColumn("CODRETEN", GetType(Long))
        Dim col6 As New DataColumn("GENERADO", GetType(String))


        dtCompras.Columns.Add(col0)
        dtCompras.Columns.Add(col1)
        dtCompras.Columns.Add(col2)
        dtCompras.Columns.Add(col3)
        dtCompras.Columns.Add(col4)
        dtCompras.Columns.Add(col5)
        dtCompras.Columns.Add(col6)

    End Sub

    ''' <summary>
    ''' Only LIN, NUMERO and IMPORTE are shown; the employee, purchase and withholding codes stay
    ''' hidden in the row. PreferredRowHeight is set twice, and the later value of 25 is the one
    ''' that applies.
    ''' </summary>
    Public Sub MakeStyleCompras()
        Dim ts1 As New DataGridTableStyle
        ts1.MappingName = "dtCompras"
        ts1.AlternatingBackColor = Color.LightGray
        ts1.AllowSorting = False
        ts1.ReadOnly = True
        Dim cs1 As New DataGridTextBoxColumn
        cs1.MappingName = "LIN"
        cs1.HeaderText = "Nº "
        cs1.Width = 42
        ts1.PreferredRowHeight = 50
        ts1.GridColumnStyles.Add(cs1)

        cs1 = New DataGridTextBoxColumn
        cs1.MappingName = "NUMERO"
        cs1.HeaderText = "Numero Compra"
        cs1.Width = 180
        ts1.GridColumnStyles.Add(cs1)

        cs1 = New DataGridTextBoxColumn
        cs1.MappingName = "IMPORTE"
        cs1.HeaderText = "Importe"
        cs1.Width = 150
        ts1.GridColumnStyles.Add(cs1)


        ts1.SelectionBackColor = Color.LightSteelBlue
        ts1.PreferredRowHeight = 25
        dg.ReadOnly = True
        dg.TableStyles.Clear()
        dg.TableStyles.Add(ts1)
    End Sub


    ''' <summary>
    ''' Closes the purchases panel, the same Panel1 that EliminarCompras hides once the last
    ''' purchase is gone.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Panel1.Visible = False
        TxtMoneda5.Focus()
    End Sub

#End Region

    Private Sub EliminarCompras()

        ' LineaCompra is the view index that dg_MouseUp recorded for the clicked row.
        If LineaCompra >= 0 Then

            ' TextBox12 holds the NUMERO loaded by CargarLineaCompra. If Val reads it as 0, for
            ' example when it is empty, nothing is treated as loaded: the grid row is unselected
            ' and nothing is deleted.
            If Val(TextBox12.Text) = 0 Then
                Try
                    dg.UnSelect(dg.CurrentRowIndex)

                Catch ex As Exception

                Finally

                    TextBox12.Focus()

                End Try

                Exit Sub
            End If

            If MsgBox("¿Esta seguro que desea eliminar?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Movimiento RRHH") = MsgBoxResult.Yes Then

                Dim i As Integer
                Dim ds As New DataSet
                ' The index is copied before LineaCompra is reset to 0, so the delete still
                ' targets the row the user picked.
                i = LineaCompra
                LineaCompra = 0
                Try

                    dtCompras.DefaultView(i).Delete()
                    LimpiarCompras()


                    ' Removing the last purchase also clears the detail, hides the purchases panel
                    ' and unlocks the header.
                    If dtCompras.DefaultView.Count = 0 Then
                        EliminarDetalle()
                        Panel1.Visible = False
                        BloquearCabecera(False)
                    End If

                Catch ex As Exception
                    ' An index that no longer exists in the view throws inside Delete and ends up
                    ' here.
                    Mensaje("Seleccione una Linea!", WinPopup1)

                End Try


                For i = 0 To dtCompras.DefaultView.Count - 1
                    dtCompras.DefaultView(i)("Lin") = i + 1
                Next
                ' Resets the line state; dg_MouseUp sets it to 2 while a purchase line is loaded
                ' for editing.
                EstadoCompra = 0

            Else

                dg.UnSelect(dg.CurrentRowIndex)

            End If
        End If

        'ACA QUE HACER... SI EL GRID PERDIO SUS DETALLES O SIGUE

        If dtCompras.DefaultView.Count <> 0 Then
            ' Rebinds and moves the cursor to the last row. An empty table unbinds the grid and
            ' drops its style, so MakeStyleCompras has to run again before rows are shown.
            dg.DataSource = dtCompras
            Dim i As Integer = dtCompras.Rows.Count - 1
            Dim cell As New DataGridCell(i, 0)
            dg.CurrentCell = cell
        Else
            dg.TableStyles.Clear()
            dg.DataSource = Nothing
        End If

        TotalCompra() 'Aqui totaliza al total de Compra

    End Sub


    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        EliminarCompras()
    End Sub

    Private Sub dg_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dg.MouseUp
        ' In view mode a click only moves focus away from the grid.
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()

        Else
            Dim vLinea As Integer
            Try
                Dim grid As DataGrid = CType(sender, DataGrid)
                Dim hti As DataGrid.HitTestInfo
                ' HitTest gives the row under the pointer, or -1 off the rows. The previous line
                ' is kept in vLinea so it can be restored.
                hti = grid.HitTest(e.X, e.Y)
                vLinea = LineaCompra
                LineaCompra = hti.Row
                dg.Select(hti.Row)

                ' A purchase already carrying a withholding code is refused and the previous
                ' selection is restored. A click off the rows makes Rows(-1) throw, and the Catch
                ' restores the old line the same way.
                If dtCompras.Rows(LineaCompra).Item("CODRETEN") > 0 Then


                    'ACA MENSAJE QUE NO PUEDE ELIMINAR PORQU TIENE MOVIMIENTO DE RETENCION EN MISMO RRHH

                    Mensaje("No se puede Eliminar esta Factura, tiene Movimiento de Retención en RRHH", WinPopup1)
                    dg.UnSelect(hti.Row)
                    LineaCompra = vLinea
                    Exit Sub

                End If

                ' State 2 marks that an existing purchase line is loaded. Rows(LineaCompra) here
                ' and DefaultView(LineaCompra) in CargarLineaCompra point to the same row while
                ' the view has no sort or filter.
                EstadoCompra = 2

                CargarLineaCompra()

            Catch ex As Exception
                LineaCompra = vLinea
            Finally
                TxtMoneda12.Focus()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scrolling moves focus off the read-only grid to the cmdNuevo button or the amount box,
    ''' depending on mode.
    ''' </summary>
    Private Sub dg_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dg.Scroll

        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
        Else
            TxtMoneda12.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected purchase into the shared CODEMPL and CODCOMPRA fields and the edit
    ''' boxes. It reads LineaCompra, so that field must be set first.
    ''' </summary>
    Private Sub CargarLineaCompra()

        '  Variable Local
        Dim vImporte As Decimal
        vImporte = 0
        TxtMoneda12.TxtMonedaDecimales = 0

        CODEMPL = dtCompras.DefaultView(LineaCompra).Item("CODEMPLEADO")
        CODCOMPRA = dtCompras.DefaultView(LineaCompra).Item("CODCOMPRA")

        TextBox13.Text = dtCompras.DefaultView(LineaCompra).Item("LIN")
        TextBox12.Text = dtCompras.DefaultView(LineaCompra).Item("NUMERO")

        ' The stored IMPORTE text is converted to Decimal on assignment, so it must be parseable
        ' under the current culture or this line throws.
        vImporte = dtCompras.DefaultView(LineaCompra).Item("IMPORTE")
        TxtMoneda12.TextoSQL(vImporte)

    End Sub

#End Region

#Region "Retencion"

    ''' <summary>
    ''' Mirror of CargarDetalleCompras for withholdings: it refills dtRetencion for the movement in
    ''' TextBox1.Tag, then updates the total.
    ''' </summary>
    Private Sub CargarDetalleRetencion()

        'CARGAR EL DGRETENCION QUE ES EL GRID EN ESTE MOVIMIENTO 'DETALLE DE RETENCION QUE ENTRE EMPLEADOS DE ESTE MOVIMIENTO 
        'ASI COMO CARGA COMPRA Y SUELDO


        Dim dtDetalleTemporal1 As New DataTable 'Detalle cargado

        dtDetalleTemporal1.Rows.Clear()
        dtDetalleTemporal1 = sentMovimiento.DsRecorrerDetalleRetencion(EmpCodigo, Val(TextBox1.Tag))

        dtRetencion.Rows.Clear() 'Limpiar el grid cuando ingresa a editar

        Try


            Dim i, vLinId As Integer
            vLinId = 0

            For i = 0 To dtDetalleTemporal1.Rows.Count - 1

                vLinId = dtRetencion.Rows.Count + 1 'La siguiente pocicion en el grid

                newRow1 = dtRetencion.NewRow()

                newRow1("LIN") = vLinId
                dtRetencion.Rows.Add(newRow1)

                'Luego cargar la RETENCION en la linea correspondiente

                dtRetencion.Rows(vLinId - 1)("CODEMPLEADO") = dtDetalleTemporal1.Rows(i).Item("CODEMPLEADO")
                dtRetencion.Rows(vLinId - 1)("CODRETEN") = dtDetalleTemporal1.Rows(i).Item("CODRETEN")
                dtRetencion.Rows(vLinId - 1)("GENERADO") = dtDetalleTemporal1.Rows(i).Item("GENERADO")
                dtRetencion.Rows(vLinId - 1)("NUMERO") = dtDetalleTemporal1.Rows(i).Item("NUMERO")

                ' As with purchases, IMPORTE is stored as the text TxtMoneda11 produces, and the
                ' control is emptied afterwards.
                TxtMoneda11.TxtMonedaBase = 0
                TxtMoneda11.TextoSQL(CDec(dtDetalleTemporal1.Rows(i).Item("IMPORTE")))

                dtRetencion.Rows(vLinId - 1)("IMPORTE") = TxtMoneda11.Text
                TxtMoneda11.Text = ""

            Next

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally

        End Try

        TotalRetencion()

    End Sub

    ''' <summary>
    ''' Same layout as dtCompras but without CODCOMPRA. The table name matches the MappingName in
    ''' MakeStyleRetencion.
    ''' </summary>
    Private Sub MakeTableRetencion()
        dtRetencion = New DataTable("dtRetencion")
        dtRetencion.Clear()
        'Campos Usados por el sistema en tiempo de Ejecusión
        Dim col11 As New DataColumn("LIN", GetType(Long)) 'Columna Linea
        Dim col12 As New DataColumn("CODEMPLEADO", GetType(Long))
        Dim col13 As New DataColumn("NUMERO", GetType(String))
        Dim col14 As New DataColumn("IMPORTE", GetType(String))
        Dim col15 As New DataColumn("CODRETEN", GetType(Long))
        Dim col16 As New DataColumn("GENERADO", GetType(String))


        dtRetencion.Columns.Add(col11)
        dtRetencion.Columns.Add(col12)
        dtRetencion.Columns.Add(col13)
        dtRetencion.Columns.Add(col14)
        dtRetencion.Columns.Add(col15)
        dtRetencion.Columns.Add(col16)

    End Sub

    Public Sub MakeStyleRetencion()
        Dim ts1 As New DataGridTableStyle
        ts1.MappingName = "dtRetencion"
        ts1.AlternatingBackColor = Color.LightGray
        ts1.AllowSorting = False
        ts1.ReadOnly = True
        Dim cs1 As New DataGridTextBoxColumn
        cs1.MappingName = "LIN"
        cs1.HeaderText = "Nº "
        cs1.Width = 45
        ts1.PreferredRowHeight = 50
        ts1.GridColumnStyles.Add(cs1)

        'Versión final de los campos que deben mostrarse
        cs1 = New DataGridTextBoxColumn
        cs1.MappingName = "NUMERO"
        cs1.HeaderText = "Numero Retención"
        cs1.Width = 200
        ts1.GridColumnStyles.Add(cs1)

        cs1 = New DataGridTextBoxColumn
        cs1.MappingName = "IMPORTE"
        cs1.HeaderText = "Importe"
        cs1.Width = 150
        ts1.GridColumnStyles.Add(cs1)

        ts1.SelectionBackColor = Color.LightSteelBlue
        ts1.PreferredRowHeight = 25
        dgRetencion.ReadOnly = True
        dgRetencion.TableStyles.Clear()
        dgRetencion.TableStyles.Add(ts1)
    End Sub

    ''' <summary>
    ''' Sums CDec of each IMPORTE string in the view, so deleted rows are left out. If the texts
    ''' convert to 1500 and 2500, TxtMoneda5 gets 4000.
    ''' </summary>
    Private Sub TotalRetencion()

        Dim vTotal As Decimal
        vTotal = 0

        For i = 0 To dtRetencion.DefaultView.Count - 1
            vTotal = vTotal + CDec(dtRetencion.DefaultView(i).Item("IMPORTE"))
        Next

        TxtMoneda5.Text = vTotal 'Totaliza cualquier importe importante

        ' The plain sum just written is passed back through TextoSQL so TxtMoneda5 shows it in its
        ' own format.
        Me.TxtMoneda5.TextoSQL(Me.TxtMoneda5.Text)

    End Sub

    ''' <summary>
    ''' Loads the withholding at LineaRetencion into the shared CODEMPL and CODRETEN fields and the
    ''' edit boxes.
    ''' </summary>
    Private Sub CargarLineaRetencion()

        '  Variable Local
        Dim vImporte As Decimal
        vImporte = 0
        TxtMoneda11.TxtMonedaDecimales = 0

        CODEMPL = dtRetencion.DefaultView(LineaRetencion).Item("CODEMPLEADO")
        CODRETEN = dtRetencion.DefaultView(LineaRetencion).Item("CODRETEN")

        TextBox15.Text = dtRetencion.DefaultView(LineaRetencion).Item("LIN")
        TextBox14.Text = dtRetencion.DefaultView(LineaRetencion).Item("NUMERO")

        vImporte = dtRetencion.DefaultView(LineaRetencion).Item("IMPORTE")
        TxtMoneda11.TextoSQL(vImporte)

    End Sub

    ''' <summary>
    ''' Unlike the purchases grid, any withholding row can be loaded; there is no CODRETEN check
    ''' here.
    ''' </summary>
    Private Sub dgRetencion_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgRetencion.MouseUp
        If cmdGrabar.Enabled = False Then

            cmdNuevo.Focus()

        Else
            Dim vLinea As Integer
            Try
                Dim grid As DataGrid = CType(sender, DataGrid)
                Dim hti As DataGrid.HitTestInfo
                hti = grid.HitTest(e.X, e.Y)
                vLinea = LineaRetencion
                LineaRetencion = hti.Row
                dgRetencion.Select(hti.Row)

                EstadoRetencion = 2

                CargarLineaRetencion()

            Catch ex As Exception
                ' A click off the rows (HitTest row -1) throws in CargarLineaRetencion, and the
                ' earlier line is restored here.
                LineaRetencion = vLinea
            Finally
                TxtMoneda11.Focus()
            End Try
        End If
    End Sub

    Private Sub dgRetencion_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgRetencion.Scroll

        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
        Else
            TxtMoneda11.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as EliminarCompras, using TextBox14, Panel3 and the withholding line state.
    ''' </summary>
    Private Sub EliminarRetencion()

        If LineaRetencion >= 0 Then

            ' TextBox14 holds the loaded withholding NUMERO; if Val reads it as 0, no line is
            ' treated as selected.
            If Val(TextBox14.Text) = 0 Then
                Try
                    dgRetencion.UnSelect(dgRetencion.CurrentRowIndex)

                Catch ex As Exception

                Finally

                    TextBox14.Focus()

                End Try

                Exit Sub

            End If
            If MsgBox("¿Esta seguro que desea eliminar?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Movimiento RRHH") = MsgBoxResult.Yes Then
                Dim i As Integer
                Dim ds As New DataSet
                i = LineaRetencion
                LineaRetencion = 0
                Try

                    dtRetencion.DefaultView(i).Delete()

                    LimpiarRetencion()

                    'ACA QUE HACER... SI EL GRID PERDIO SUS DETALLES O SIGUE
                    If dtRetencion.DefaultView.Count = 0 Then
                        ' Deleting the last withholding clears the detail, hides Panel3 and
                        ' unlocks the header.
                        EliminarDetalle()
                        Panel3.Visible = False
                        BloquearCabecera(False)
                    End If


                Catch ex As Exception
                    Mensaje("Seleccione una Linea!", WinPopup1)
                End Try


                ' Renumbers LIN 1..n so the numbers keep matching grid positions after a deletion.
                For i = 0 To dtRetencion.DefaultView.Count - 1
                    dtRetencion.DefaultView(i)("Lin") = i + 1
                Next
                EstadoRetencion = 0
            Else
                dgRetencion.UnSelect(dgRetencion.CurrentRowIndex)
            End If


        End If

        'ACA QUE HACER... SI EL GRID PERDIO SUS DETALLES O SIGUE

        If dtRetencion.DefaultView.Count <> 0 Then
            ' Rebinds and moves to the last row; an empty table unbinds the grid and drops its
            ' style.
            dgRetencion.DataSource = dtRetencion
            Dim i As Integer = dtRetencion.Rows.Count - 1
            Dim cell As New DataGridCell(i, 0)
            dgRetencion.CurrentCell = cell
        Else
            dgRetencion.TableStyles.Clear()
            dgRetencion.DataSource = Nothing
        End If

        TotalRetencion()

    End Sub


    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        EliminarRetencion()
    End Sub

    ''' <summary>
    ''' Closes the withholdings panel and returns focus to the total.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Panel3.Visible = False
        TxtMoneda5.Focus()
    End Sub

#End Region


    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' The three checkboxes act as mutually exclusive only in edit mode, and only when
        ' CheckBox1 becomes checked; unchecking it leaves the other two as they are.
        If cmdGrabar.Enabled = True Then 'Especializacion solo se ejecuta cuando está en modo edición
            If CheckBox1.Checked = True Then
                CheckBox2.Checked = False
                CheckBox3.Checked = False
            End If
        End If
    End Sub

    Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

    End Sub


    Private Sub Volcar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar1.Click

    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub dgDetalle_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgDetalle.Navigate

    End Sub

    Private Sub TxtMoneda3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.TextChanged

    End Sub

End Class
