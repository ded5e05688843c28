' Handles entering one loan installment (amount and due date) and printing the loan receipt.
' Pressing Enter in the amount field moves focus to the date field. Pressing Enter in the date
' field runs detallecuotas, which validates both fields, rebuilds the installment table and grid,
' and adds a new installment. The Up and Down arrows move focus between the two fields. Printing
' loads report data keyed by TextBox1.Tag into a maximized report viewer.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Math

Partial Public Class Prestamo
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtMoneda4 As TxtMoneda.TxtMoneda
    Friend WithEvents Fecha2 As Fecha
    Friend WithEvents dgDetalle As System.Windows.Forms.DataGrid
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

#Region "Variables"
    ''' <summary>
    ''' Filled during the rebuild in detallecuotas and then bound to dgDetalle.
    ''' </summary>
    Private dtDetalle As DataTable
#End Region

#Region "Detalle de cuotas"

    Private Sub TxtMoneda4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda4.Validated
        ' When the text is empty, the message is shown and focus goes back to the field.
        If TxtMoneda4.Text = "" Then
            Mensaje("El periodo no puede ser menor a 1")
            TxtMoneda4.Focus()
            Exit Sub
        End If
    End Sub
    Public Sub detallecuotas()
        Dim Numero As Integer
        ' Checks run before any rebuild, so invalid input leaves the grid and table unchanged.
        If TxtMoneda15.Text.Length = 0 Then
            Mensaje("Ingrese el Importe de la cuota")
            TxtMoneda15.Focus()
            Exit Sub
        End If

        If Fecha3.FechaCadena = "" Then
            Mensaje("Debe Ingresar la Fecha de Vencimiento de esta Cuota")
            Fecha3.ResetText()
            Exit Sub
        End If
        MakeDatasetDetalle()
        MakeStyleDetalle()
        ' The grid is bound only if the rebuilt table has rows. Otherwise its styles and source
        ' are cleared so it shows nothing.
        If dtDetalle.Rows.Count <> 0 Then
            dgDetalle.DataSource = dtDetalle

            ' Selects the last row. For example, 3 rows give Numero = 2, so the current cell is
            ' row 2, column 0.
            Numero = dtDetalle.Rows.Count - 1
            Dim cell As New DataGridCell(Numero, 0)
            dgDetalle.CurrentCell = cell
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
        AgregarNuevaCuota()
        TextBox51.Focus()
    End Sub
#End Region

#Region "Botones"

    Private Sub TxtMoneda15_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda15.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        ' 13 is the carriage return that the Enter key produces.
        If KeyAscii = 13 Then
            Fecha3.Focus()
        End If

    End Sub
    Private Sub Fecha3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            detallecuotas()
        End If
    End Sub
    Private Sub Fecha3_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up


                TxtMoneda15.Focus()
                ' Marking the key as handled stops the control from processing the arrow after the
                ' focus change.
                eventArgs.Handled = True

            Case System.Windows.Forms.Keys.Down


                TxtMoneda15.Focus()
                eventArgs.Handled = True

        End Select
    End Sub
    Private Sub TxtMoneda15_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda15.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Up

                Fecha3.Focus()
                eventArgs.Handled = True

            Case System.Windows.Forms.Keys.Down

                Fecha3.Focus()
                eventArgs.Handled = True

        End Select
    End Sub
#End Region

#Region "Imprimir Solicitud de Prestamo"
    Private Sub InfPrestamo()
        Dim Fecha As Date
        If Fecha2.FechaCadena <> "" Then
            Fecha = CDate(Fecha2.FechaCadena)
        End If
        Ver = New VerInformes
        reporte = New Reportes.ReciboPrestamoCaldaLio
        DecimalMoneda()
        ' Val turns the tag into a number first, so a tag that does not start with digits is sent
        ' as "0".
        reporte.SetDataSource(informe.InfImpresionPrestamo(CStr(Val(TextBox1.Tag))))
        ' Hides the group tree panel so the maximized viewer shows only the report.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False

        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdimprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdimprimir.Click

        InfPrestamo()

    End Sub
#End Region

    Private Sub Label19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label19.Click

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click

    End Sub
End Class
