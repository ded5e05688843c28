' Keeps the detail lines of an HR movement form in step with the panels behind them: the salary
' detail table (dtDetalle), the panel table (dtpanel) and the advance table (dtPrestamo), with
' purchase and withholding rows (dtCompras, dtRetencion) tied to each employee. Clicking a grid
' row copies that row into the edit fields and stores its index in a form-level variable (linea,
' lineapanel, lineaprestamo). The delete routines use that same index. After each change the grids
' are rebound and the totals are recomputed. The panel and advance totals are written into
' TxtMoneda5, so the detail amount follows them. When the last panel or advance line goes, the
' detail line and the header lock go with it.
Imports System.Data.SqlClient
Imports WinPopup
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core


Partial Public Class Movimiento
    Inherits System.Windows.Forms.Form


#Region "Procedimientos Detalle"

    ''' <summary>
    ''' Checks the amount to deduct before accepting an advance line. It must be filled in and must
    ''' not exceed the total; with a total of 1000 and 1200 entered, the field is cleared and the
    ''' line is refused. Once it passes, it binds dtPrestamo, selects its last row, recomputes the
    ''' total, clears the inputs and locks the header.
    ''' </summary>
    Private Sub ActualizaDetallePrestamo()
        If TxtMoneda9.Text = "" Then
            Mensaje("Ingrese el Importe a Descontar de este Adelanto ", WinPopup1)
            TxtMoneda9.Focus()
        Else
            ' Compares the TxtMonedaBase values, not the displayed text, so formatting in the box
            ' does not affect the comparison.
            If CDec(TxtMoneda9.TxtMonedaBase) > CDec(TxtMoneda10.TxtMonedaBase) Then
                Mensaje("El Importe a descontar no puede ser mayor al Importe Total", WinPopup1)
                TxtMoneda9.Text = ""
                TxtMoneda9.Focus()
            Else
                MakeDatasetPrestamo()
                MakeStylePrestamo()
                If dtPrestamo.Rows.Count <> 0 Then
                    dgprestamo.DataSource = dtPrestamo
                    Dim i As Integer = dtPrestamo.Rows.Count - 1
                    Dim dc As New DataGridCell(i, 0)
                    dgprestamo.CurrentCell = dc
                Else
                    ' With no rows, the styles and the source are both cleared so the grid shows
                    ' nothing.
                    dgprestamo.TableStyles.Clear()
                    dgprestamo.DataSource = Nothing
                End If
                TotalPrestamo()
                limpiarprestamo()
                BloquearCabecera(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the detail inputs for a new line. A Tag of 0 in TextBox4 and TextBox7 means no
    ''' employee or tax code is chosen, and EliminarDetalle reads a 0 in TextBox4.Tag as nothing
    ''' selected.
    ''' </summary>
    Private Sub AgregarNuevoDetalle()


        TextBox4.Tag = 0
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Tag = 0
        TextBox7.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda5.Text = ""
        Fecha2.ResetText()
        Fecha3.ResetText()
        TextBox6.Text = ""
        TxtMoneda5.ReadOnly = False

        ' Focus goes to the first detail field only while saving is allowed; otherwise it goes to
        ' the New button.
        If cmdGrabar.Enabled = True Then
            TextBox4.Focus()
        Else
            cmdNuevo.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Copies the row at index linea of dtDetalle into the edit fields. The index is table
    ''' position, set by the grid click handler.
    ''' </summary>
    Private Sub CargarLineaDetalle()

        ' When any panel, advance, purchase or withholding rows exist, the amount is locked. Their
        ' totals are written into TxtMoneda5 by TotalPanel, TotalPrestamo and TotalCompra.
        If dtpanel.Rows.Count > 0 Then
            TxtMoneda5.ReadOnly = True

        ElseIf dtPrestamo.Rows.Count > 0 Then
            TxtMoneda5.ReadOnly = True

        ElseIf dtCompras.Rows.Count > 0 Then
            TxtMoneda5.ReadOnly = True
        ElseIf dtRetencion.Rows.Count > 0 Then
            TxtMoneda5.ReadOnly = True
        Else : TxtMoneda5.ReadOnly = False

        End If

        TextBox4.Tag = dtDetalle.Rows(linea)("CODIGO")
        TextBox4.Text = dtDetalle.Rows(linea)("NUMERO")
        TextBox5.Text = dtDetalle.Rows(linea)("DESCRIPCION")
        TextBox7.Tag = dtDetalle.Rows(linea)("CODIVA")
        TextBox7.Text = dtDetalle.Rows(linea)("IVA")
        ' The numeric columns go through Decimal first, so TextoSQL gets a number rather than a
        ' raw cell value.
        Dim dias As Decimal = dtDetalle.Rows(linea)("DIAS")
        Dim horas As Decimal = dtDetalle.Rows(linea)("HORAS")
        Dim Importe As Decimal = dtDetalle.Rows(linea)("IMPORTE")

        TxtMoneda3.TextoSQL(dias)
        TxtMoneda4.TextoSQL(horas)
        TxtMoneda5.TextoSQL(Importe)

        Fecha2.Text = dtDetalle.Rows(linea)("FECHADESDE")
        Fecha3.Text = dtDetalle.Rows(linea)("FECHAHASTA")
        TextBox6.Text = dtDetalle.Rows(linea)("OBSERVACION")

        TextBox4.Focus()

    End Sub

    ''' <summary>
    ''' Loads the detail row at the given table position, like CargarLineaDetalle, but also makes
    ''' that row current and sets the edit state itself. Only panel and advance rows lock the amount
    ''' here.
    ''' </summary>
    Private Sub CargarLineaDetalleOtro(ByVal Numero As Long)

        If dtpanel.Rows.Count > 0 Then
            TxtMoneda5.ReadOnly = True

        ElseIf dtPrestamo.Rows.Count > 0 Then
            TxtMoneda5.ReadOnly = True

        Else : TxtMoneda5.ReadOnly = False

        End If


        TextBox4.Tag = dtDetalle.Rows(Numero)("CODIGO")
        TextBox4.Text = dtDetalle.Rows(Numero)("NUMERO")
        TextBox5.Text = dtDetalle.Rows(Numero)("DESCRIPCION")
        TextBox7.Tag = dtDetalle.Rows(Numero)("CODIVA")
        TextBox7.Text = dtDetalle.Rows(Numero)("IVA")

        Dim dias As Decimal = dtDetalle.Rows(Numero)("DIAS")
        Dim horas As Decimal = dtDetalle.Rows(Numero)("HORAS")
        Dim Importe As Decimal = dtDetalle.Rows(Numero)("IMPORTE")

        TxtMoneda3.TextoSQL(dias)
        TxtMoneda4.TextoSQL(horas)
        TxtMoneda5.TextoSQL(Importe)

        Fecha2.Text = dtDetalle.Rows(Numero)("FECHADESDE")
        Fecha3.Text = dtDetalle.Rows(Numero)("FECHAHASTA")
        TextBox6.Text = dtDetalle.Rows(Numero)("OBSERVACION")

        linea = Numero
        estadoDetalle = 2

        TextBox4.Focus()


    End Sub

    Private Sub EliminarDetalle()

        ' A Tag of 0 means the fields hold no saved line. The grid selection is dropped, focus
        ' goes back to the header and nothing is deleted.
        If linea >= 0 Then 'Eliminar Linea Detalle
            If Val(TextBox4.Tag) = 0 Then
                Try
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                Catch ex As Exception
                Finally
                    TextBox2.Focus()
                End Try
                Exit Sub
            Else
                If MsgBox("¿Desea eliminar este detalle? ", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "RRHH - Eliminar Detalle") = MsgBoxResult.Yes Then
                    Dim dscompras As New DataSet
                    Dim i As Integer = linea
                    ' The index is copied to i and linea is reset first, so the row can still be
                    ' reached after the shared index changes.
                    linea = 0

                    Try

                        ' Filters the purchases to this employee. Each pass of the outer loop
                        ' deletes the first visible row, because a deleted row leaves the default
                        ' view; three matching rows take three passes.
                        dtCompras.DefaultView.RowFilter = "CODEMPLEADO = " & TextBox4.Tag & " "
                        Dim x As Integer = dtCompras.DefaultView.Count
                        For ii As Integer = 0 To x - 1
                            For c As Integer = 0 To dtCompras.DefaultView.Count - 1
                                ' A purchase with a withholding code above zero stops the whole
                                ' delete with a message. Rows already removed in earlier passes
                                ' stay removed, and the detail row, renumbering and grid refresh
                                ' are skipped.
                                If dtCompras.DefaultView(c)("CODRETEN") > 0 Then
                                    Mensaje("No se puede eliminar, este Detalle tiene retenciones generadas en RRHH", WinPopup1)
                                    Exit Sub
                                Else
                                    dtCompras.DefaultView(c).Delete()
                                    Exit For
                                End If
                            Next
                        Next

                        ' Removes every withholding row of the same employee, one at a time from
                        ' the front of the filtered view, in the same way.
                        dtRetencion.DefaultView.RowFilter = "CODEMPLEADO = " & TextBox4.Tag & " "
                        Dim cc As Integer = dtRetencion.DefaultView.Count
                        For jj As Integer = 0 To cc - 1
                            For r As Integer = 0 To dtRetencion.DefaultView.Count - 1
                                dtRetencion.DefaultView(r).Delete()
                                Exit For
                            Next
                        Next

                        dtDetalle.Rows(i).Delete()

                        ' Once no detail lines remain, the header fields become editable again.
                        If dtDetalle.Rows.Count = 0 Then
                            BloquearCabecera(False)
                        End If

                    Catch ex As Exception
                        ' Any failure in the deletes above is reported as a missing selection.
                        Mensaje("Seleccione una Linea!", WinPopup1)
                    End Try



                    ' Renumbers the Lin column from 1 in table order, so the line numbers stay
                    ' continuous after a delete.
                    For i = 0 To dtDetalle.Rows.Count - 1
                        dtDetalle.Rows(i)("Lin") = i + 1
                    Next
                    estadoDetalle = 0
                Else
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                End If

            End If
        End If

        If dtDetalle.Rows.Count <> 0 Then
            ' The grid is bound to a sorted copy, so grid order follows DESCRIPCION, and edits
            ' made in the grid do not reach dtDetalle.
            Dim vencabezado As DataView = dtDetalle.Copy().DefaultView
            vencabezado.Sort = "DESCRIPCION"
            If vencabezado.Count = 0 Then
                dgDetalle.DataSource = Nothing
                dgDetalle.TableStyles.Clear()
            Else
                MakeStyleDetalle()
                dgDetalle.DataSource = vencabezado
                dgDetalle.CurrentRowIndex = 0
            End If
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
        ' Mono's grid fails when the focus leaves it unbound: no focus while it has no lines.
        dgDetalle.Enabled = dgDetalle.DataSource IsNot Nothing

        ' Every path ends by clearing the inputs and recomputing the detail total.
        AgregarNuevoDetalle()
        Total()

    End Sub

#End Region

#Region "Procedimientos Panel"

    ''' <summary>
    ''' Reads the panel row at lineapanel through the default view, in the order the view shows. Its
    ''' keys go into the form-level fields CODEMPLEADO, TIPO, CODAFECTADA, CODVENTA and NUMEROCUOTA,
    ''' and its amounts into the edit boxes.
    ''' </summary>
    Private Sub CargarLineaPanel()
        CODEMPLEADO = dtpanel.DefaultView(lineapanel)("CODEMPLEADO")
        TIPO = dtpanel.DefaultView(lineapanel)("TIPO")
        CODAFECTADA = dtpanel.DefaultView(lineapanel)("CODAFECTADA")
        CODVENTA = dtpanel.DefaultView(lineapanel)("CODVENTA")
        NUMEROCUOTA = dtpanel.DefaultView(lineapanel)("NUMEROCUOTA")
        TextBox8.Tag = dtpanel.DefaultView(lineapanel)("CODIGO")
        TextBox8.Text = dtpanel.DefaultView(lineapanel)("RECIBO")
        TextBox9.Text = dtpanel.DefaultView(lineapanel)("NUMERO")
        Dim importeTotal As Decimal = dtpanel.DefaultView(lineapanel)("TOTAL")
        Dim afectado As Decimal = dtpanel.DefaultView(lineapanel)("AFECTADO")

        TxtMoneda7.TextoSQL(importeTotal)
        TxtMoneda8.TextoSQL(afectado)

    End Sub

    ''' <summary>
    ''' Reads the advance row at lineaprestamo through the default view into the form-level keys.
    ''' The type field is always set to the fixed text "ADELANTO". The total goes to TxtMoneda10 and
    ''' the deducted amount to TxtMoneda9, the two boxes ActualizaDetallePrestamo compares.
    ''' </summary>
    Private Sub CargarLineaPrestamo()
        CODEMPL = dtPrestamo.DefaultView(lineaprestamo)("CODEMPLEADO")
        CODAFECT = dtPrestamo.DefaultView(lineaprestamo)("CODAFECTADA")
        CODPRESTAMO = dtPrestamo.DefaultView(lineaprestamo)("CODPRESTAMO")
        NROCUOTA = dtPrestamo.DefaultView(lineaprestamo)("NUMEROCUOTA")
        TextBox11.Text = "ADELANTO"
        TextBox10.Text = dtPrestamo.DefaultView(lineaprestamo)("NUMERO")
        Dim importeTotal As Decimal = dtPrestamo.DefaultView(lineaprestamo)("TOTAL")
        Dim afectado As Decimal = dtPrestamo.DefaultView(lineaprestamo)("AFECTADO")

        TxtMoneda10.TextoSQL(importeTotal)
        TxtMoneda9.TextoSQL(afectado)

    End Sub

    ''' <summary>
    ''' Deletes the selected panel line after confirmation. When it is the only line, the prompt
    ''' warns that the employee will no longer be charged. Deleting that last line also runs
    ''' EliminarDetalle, hides the panel and unlocks the header.
    ''' </summary>
    Private Sub EliminarPanel()

        If lineapanel >= 0 Then  'Eliminar Articulo en el Panel
            ' A Tag of 0 in TextBox8 means no panel row has been loaded, so nothing is deleted.
            If Val(TextBox8.Tag) = 0 Then
                Try
                    dgpanel.UnSelect(dgpanel.CurrentRowIndex)
                Catch ex As Exception
                Finally
                    TextBox8.Focus()
                End Try
                Exit Sub
            Else
                Dim frm As New frmMensaje()
                If dtpanel.DefaultView.Count = 1 Then
                    frm.lblMensaje.Text = "Al eliminar esta linea no descontara al Empleado. Esta seguro de continuar?"
                    frm.ShowDialog()
                Else
                    frm.lblMensaje.Text = "Desea eliminar esta linea?"
                    frm.ShowDialog()
                End If

                ' The answer is read after ShowDialog returns, and the dialog is disposed on both
                ' branches.
                If frm.DialogResult = Windows.Forms.DialogResult.Yes Then
                    Dim dspanel As New DataSet
                    Dim i As Integer = lineapanel
                    lineapanel = 0

                    Try
                        dtpanel.DefaultView(i).Delete()
                        limpiarpanel()
                        If dtpanel.DefaultView.Count = 0 Then
                            EliminarDetalle()
                            Panel.Visible = False
                            BloquearCabecera(False)
                        End If


                    Catch ex As Exception
                        Mensaje("Seleccione una Linea!", WinPopup1)
                    End Try

                    ' Renumbers Lin in view order, starting at 1.
                    For i = 0 To dtpanel.DefaultView.Count - 1
                        dtpanel.DefaultView(i)("Lin") = i + 1
                    Next
                    estadopanel = 0
                Else
                    dgpanel.UnSelect(dgpanel.CurrentRowIndex)
                End If
                frm.Dispose()
            End If
        End If

        ' Rebinds the grid and puts the current cell on the last table row, then recomputes the
        ' deduction total.
        If dtpanel.DefaultView.Count <> 0 Then
            dgpanel.DataSource = dtpanel
            Dim i As Integer = dtpanel.Rows.Count - 1
            Dim dc As New DataGridCell(i, 0)
            dgpanel.CurrentCell = dc
        Else
            dgpanel.TableStyles.Clear()
            dgpanel.DataSource = Nothing
        End If
        TotalPanel()

    End Sub

    ''' <summary>
    ''' Works like EliminarPanel for advance lines. A value of 0 in TextBox10, the number box, means
    ''' no line is loaded. Deleting the last line removes the detail line, hides Panel2 and unlocks
    ''' the header.
    ''' </summary>
    Private Sub EliminarPrestamo()

        If lineaprestamo >= 0 Then  'Eliminar Articulos en el Prestamo
            If Val(TextBox10.Text) = 0 Then
                Try
                    dgprestamo.UnSelect(dgprestamo.CurrentRowIndex)
                Catch ex As Exception
                Finally
                    TextBox9.Focus()
                End Try
                Exit Sub
            Else
                Dim frm As New frmMensaje()
                If dtPrestamo.DefaultView.Count = 1 Then
                    frm.lblMensaje.Text = "Al eliminar esta linea no descontara al Empleado. Esta seguro de continuar?"
                    frm.ShowDialog()
                Else
                    frm.lblMensaje.Text = "Desea eliminar esta linea?"
                    frm.ShowDialog()
                End If
                If frm.DialogResult = Windows.Forms.DialogResult.Yes Then
                    Dim dspanel As New DataSet
                    Dim i As Integer = lineaprestamo
                    lineaprestamo = 0

                    Try
                        dtPrestamo.DefaultView(i).Delete()
                        limpiarprestamo()
                        If dtPrestamo.DefaultView.Count = 0 Then
                            EliminarDetalle()
                            Panel2.Visible = False
                            BloquearCabecera(False)
                        End If


                    Catch ex As Exception
                        Mensaje("Seleccione una Linea!", WinPopup1)
                    End Try

                    For i = 0 To dtPrestamo.DefaultView.Count - 1
                        dtPrestamo.DefaultView(i)("Lin") = i + 1
                    Next
                    estadoprestamo = 0
                Else
                    dgprestamo.UnSelect(dgprestamo.CurrentRowIndex)
                End If
                frm.Dispose()
            End If
        End If
        If dtPrestamo.DefaultView.Count <> 0 Then
            dgprestamo.DataSource = dtPrestamo
            Dim i As Integer = dtPrestamo.Rows.Count - 1
            Dim dc As New DataGridCell(i, 0)
            dgprestamo.CurrentCell = dc
        Else
            dgprestamo.TableStyles.Clear()
            dgprestamo.DataSource = Nothing
        End If
        TotalPrestamo()

    End Sub

#End Region

#Region "Procedimientos Generales"

    ''' <summary>
    ''' TextBox2 stays editable in both states. Only TextBox3, TxtMoneda1 and TxtMoneda2 follow the
    ''' flag, and True locks them.
    ''' </summary>
    Private Sub BloquearCabecera(ByVal estado As Boolean)

        TextBox2.ReadOnly = False
        TextBox3.ReadOnly = estado
        TxtMoneda1.ReadOnly = estado
        TxtMoneda2.ReadOnly = estado

    End Sub

    ''' <summary>
    ''' Adds IMPORTE over all rows of dtDetalle and shows the sum in TxtMoneda6; 100 and 250.5 give
    ''' 350.5.
    ''' </summary>
    Private Sub Total()

        Dim Importe As Decimal = 0
        For i = 0 To dtDetalle.Rows.Count - 1
            Importe = Importe + dtDetalle.Rows(i)("IMPORTE")
        Next
        TxtMoneda6.TextoSQL(Importe)
    End Sub

    ''' <summary>
    ''' Adds AFECTADO over the visible panel rows. With 150 and 50.5 the label shows "Total a
    ''' Descontar:" followed by 200.5, and the same value goes into TxtMoneda5 as the detail amount.
    ''' </summary>
    Private Sub TotalPanel()

        Dim suma As Decimal = 0
        For i = 0 To dtpanel.DefaultView.Count - 1
            suma = suma + dtpanel.DefaultView(i)("AFECTADO")

        Next
        Label18.Text = "Total a Descontar:    " & suma
        Label18.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        Label18.ForeColor = Color.ForestGreen
        TxtMoneda5.Text = suma
    End Sub

    ''' <summary>
    ''' Same as TotalPanel but over the visible advance rows. The sum is shown in Label19 and also
    ''' written into TxtMoneda5.
    ''' </summary>
    Private Sub TotalPrestamo()

        Dim suma As Decimal = 0
        For i = 0 To dtPrestamo.DefaultView.Count - 1
            suma = suma + dtPrestamo.DefaultView(i)("AFECTADO")

        Next
        Label19.Text = "Total a Descontar:    " & suma

        Label19.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        Label19.ForeColor = Color.ForestGreen
        TxtMoneda5.Text = suma
    End Sub

    ''' <summary>
    ''' Adds IMPORTE over the purchases as the default view shows them, so any RowFilter still set
    ''' on that view limits the sum. TextoSQL then reformats the result in place.
    ''' </summary>
    Private Sub TotalCompra()

        Dim Importe As Decimal = 0

        For i = 0 To dtCompras.DefaultView.Count - 1
            Importe = Importe + dtCompras.DefaultView(i)("IMPORTE")

        Next

        TxtMoneda5.Text = Importe
        TxtMoneda5.TextoSQL(TxtMoneda5.Text)


    End Sub

#End Region

#Region "Eventos Grillas"

    ''' <summary>
    ''' Runs only while saving is allowed and the current row is already selected. It finds the
    ''' clicked row by hit test, loads it into the edit fields and marks the detail as being edited
    ''' (state 2).
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp

        If cmdGrabar.Enabled = False Then Exit Sub
        If Not dgDetalle.IsSelected(dgDetalle.CurrentRowIndex) Then
            Exit Sub
        End If
        Dim oldLinea As Integer
        Try
            Dim dg As DataGrid
            dg = CType(sender, DataGrid)
            Dim hti As DataGrid.HitTestInfo
            hti = dg.HitTest(e.X, e.Y)
            oldLinea = linea
            ' A click outside the rows gives a row of -1. Loading then fails, and the catch puts
            ' back the previous index.
            linea = hti.Row
            dgDetalle.Select(hti.Row)
            estadoDetalle = 2
            CargarLineaDetalle()
        Catch ex As Exception
            linea = oldLinea
        Finally
            TextBox4.Focus()
        End Try


    End Sub

    ''' <summary>
    ''' Loads the clicked panel row, or moves focus to the New button when saving is off. On a
    ''' failed hit test the previous index is restored, and focus always ends on the amount box.
    ''' </summary>
    Private Sub dgpanel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgpanel.MouseUp
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
            Exit Sub
        End If
        Dim oldlineapanel As Integer
        Try
            Dim dg As DataGrid
            dg = CType(sender, DataGrid)
            Dim hti As DataGrid.HitTestInfo
            hti = dg.HitTest(e.X, e.Y)
            oldlineapanel = lineapanel
            lineapanel = hti.Row
            dgpanel.Select(hti.Row)
            estadopanel = 2
            CargarLineaPanel()
        Catch ex As Exception
            lineapanel = oldlineapanel
        Finally
            TxtMoneda8.Focus()
        End Try


    End Sub

    ''' <summary>
    ''' Same pattern as the panel grid for advance rows; focus ends on the amount-to-deduct box.
    ''' </summary>
    Private Sub dgprestamo_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgprestamo.MouseUp

        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
            Exit Sub
        End If
        Dim oldlineaprestamo As Integer
        Try
            Dim dg As DataGrid
            dg = CType(sender, DataGrid)
            Dim hti As DataGrid.HitTestInfo
            hti = dg.HitTest(e.X, e.Y)
            oldlineaprestamo = lineaprestamo
            lineaprestamo = hti.Row
            dgprestamo.Select(hti.Row)
            estadoprestamo = 2
            CargarLineaPrestamo()
        Catch ex As Exception
            lineaprestamo = oldlineaprestamo
        Finally
            TxtMoneda9.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' Scrolling moves focus out of the grid, to the amount box or to the New button depending on
    ''' whether saving is allowed.
    ''' </summary>
    Private Sub dgpanel_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgpanel.Scroll
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
            Exit Sub
        End If
        TxtMoneda8.Focus()
    End Sub

    Private Sub dgprestamo_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgprestamo.Scroll
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
            Exit Sub
        End If
        TxtMoneda9.Focus()
    End Sub

#End Region

#Region "Eventos Panel"


    ''' <summary>
    ''' Volcar1 and Volcar2 act as a hover pair: moving over the first swaps in the second, and
    ''' leaving the second swaps back.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub


    ''' <summary>
    ''' Leaving these controls only makes them visible; nothing else is changed.
    ''' </summary>
    Private Sub Volcar4_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles volcar4.MouseLeave
        volcar4.Visible = True
    End Sub

    Private Sub Volcar5_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles volcar5.MouseLeave
        volcar5.Visible = True
    End Sub

    ''' <summary>
    ''' Borrar1 and Borrar2 form the same hover pair as the Volcar controls.
    ''' </summary>
    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    Private Sub Borrar5_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles borrar5.MouseLeave
        borrar5.Visible = True
    End Sub

    Private Sub Borrar4_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles borrar4.MouseLeave
        borrar4.Visible = True
    End Sub

#End Region

    Private Sub cmdcerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcerrar.Click
        Panel.Visible = False
        TxtMoneda5.Focus()
    End Sub

    ''' <summary>
    ''' Escape closes one layer at a time in the order Panel, Panel2, Panel1. Only when none of them
    ''' is visible does it ask whether to close the form.
    ''' </summary>
    Private Sub Movimiento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            If Panel.Visible = True Then
                Panel.Visible = False

            ElseIf Panel2.Visible = True Then
                Panel2.Visible = False

            ElseIf Panel1.Visible = True Then
                Panel1.Visible = False
            Else
                If MsgBox("¿Esta seguro que va cerrar el movimiento?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Movimiento RRHH") = MsgBoxResult.Yes Then
                    Me.Close()
                End If


            End If
        End If
    End Sub

    Private Sub cmdcerrarprestamo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcerrarprestamo.Click
        Panel2.Visible = False
        TxtMoneda5.Focus()
    End Sub

    ''' <summary>
    ''' F2 and F9 run the LinkLabel1 and LinkLabel2 handlers only while those links are enabled. The
    ''' event args are passed as Nothing, so those handlers must not read them.
    ''' </summary>
    Private Sub Opciones(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F2 Then
            If LinkLabel1.Enabled = True Then
                LinkLabel1_LinkClicked(sender, Nothing)
            End If
        End If

        If e.KeyCode = Keys.F9 Then
            If LinkLabel2.Enabled = True Then
                LinkLabel2_LinkClicked(sender, Nothing)
            End If
        End If
    End Sub

End Class
