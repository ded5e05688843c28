Imports System.Data.SqlClient
Imports WinPopup.WinPopup
Imports System.Threading.THread
Imports System.Globalization.CultureInfo
Imports System.Globalization.DateTimeFormatInfo
Imports System.Windows.Forms
Imports Reportes.frmVistaPrevia
Partial Public Class Prestamo
    Inherits System.Windows.Forms.Form

    Public Sub AgregarNuevaCuota()
        limpiarcuota()
        TxtMoneda15.Focus()
    End Sub


    Private Sub limpiarpago()
        TextBox50.Text = ""
        TextBox51.Text = ""
        TextBox24.Text = ""
        TextBox25.Text = ""
        TxtMoneda11.Text = ""
        TxtMoneda10.Text = ""
        TxtMoneda14.Text = ""
        TxtMoneda12.Text = ""
        Label22.Text = "Total "

        TextBox4.Text = ""
        TextBox8.Text = ""
        TextBox11.Text = ""
        TextBox13.Text = ""
        TextBox14.Text = ""
        linea = 0
        estadoDetalle = 0
        TextBox4.Visible = False
        TextBox8.Visible = False
        TextBox11.Visible = False
        TextBox13.Visible = False
        TextBox14.Visible = False
        Label13.Visible = False
        Label3.Visible = False
        Label61.Visible = False
        Label63.Visible = False
        Label64.Visible = False
    End Sub


    Private Sub Total()
        'Le pasoel exitente para sumar cada detalle y calcula
        'accion

        Dim Importe As Decimal
        Importe = 0

        For i = 0 To dtFormaPago.Rows.Count - 1
            Importe = Importe + CDec(dtFormaPago.Rows(i)("IMPORTE"))
        Next
        TxtMoneda12.TextoSQL(Importe)


    End Sub

    Private Sub CargarDetallePago()
        'Consulto toda la tabla de
        Dim rspago As New DataTable
        Dim r As Integer
        'Verifica si tiene detalle
        rspago = SentPrestamo.DsRecorrerPago(Val(TextBox1.Tag))

        ' Mono's grid loses its rows when its table is refilled while bound and fails when the
        ' focus enters or leaves it unbound: it is detached while the table is refilled, and
        ' takes no focus while it has no lines.
        dgformas.Enabled = rspago.Rows.Count <> 0
        dgformas.DataSource = Nothing
        dtFormaPago.Rows.Clear()
        Try
            'Si tiene hay registro de forma de pago 
            ''De debe cargar a la colleccion de detalle
            For r = 0 To rspago.Rows.Count - 1
                'Cargo el Dataset para el detalle de forma de pago
                Dim sncuenta As String
                sncuenta = rspago.Rows(r)("NUMTIPOPAGO")
                'CARGGAR LA CABE PARA LA GRILLA
                TextBox51.Text = rspago.Rows(r)("NUMTIPOPAGO")
                TextBox51.Tag = rspago.Rows(r)("CODTIPOPAGO")
                TextBox24.Text = rspago.Rows(r)("TIPOPAGO")
                TextBox50.Tag = rspago.Rows(r)("CODMONEDA")
                TextBox50.Text = rspago.Rows(r)("NUMMONEDA")
                TextBox25.Text = rspago.Rows(r)("DESMONEDA")
                TxtMoneda11.TextoSQL(CDec(rspago.Rows(r)("COTIZACION1")))
                TxtMoneda10.TextoSQL(CDec(rspago.Rows(r)("COTIZACION2")))
                TxtMoneda14.TextoSQL(CDec(rspago.Rows(r)("IMPORTE")))
                TextBox4.Text = rspago.Rows(r)("NUMBANCO")
                TextBox8.Text = rspago.Rows(r)("NUMCUENTA")
                TextBox11.Text = rspago.Rows(r)("NUMEROCHEQUE")
                TextBox4.Tag = rspago.Rows(r)("CODBANCO")
                TextBox13.Text = rspago.Rows(r)("VENCIMIENTO")
                TextBox14.Text = rspago.Rows(r)("BENEFICIARIO")
                'esOnlel que se carga al detalle el efecti da grabar
                '2da Paso==Cargar al listview el detalle q esta cargado en la tabla temporal de 
                '==pago
                MakeDatasetPago()
                AgregarNuevoPago()

            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            rspago.Dispose()
            MakeStyleFormaPago()
            If dtFormaPago.Rows.Count <> 0 Then
                dgformas.DataSource = dtFormaPago
                'Seteo la parte de la grilla con componentes Data SEt

                Dim ultimaFila As Integer
                ultimaFila = dtFormaPago.Rows.Count - 1
                Dim ActivarCelda As DataGridCell
                ActivarCelda = New DataGridCell(ultimaFila, 0)
                ' Mono's grid takes no current line before it has a window, which it gets only
                ' when the payment panel is first shown (else opening a loan with payments fails).
                If dgformas.IsHandleCreated Then dgformas.CurrentCell = ActivarCelda
            Else
                dgformas.TableStyles.Clear()
                dgformas.DataSource = Nothing
            End If
        End Try
        Total()
    End Sub


    Private Sub TextBox51_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox51.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox50.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("TIPOPAGO", "DESTIPOPAGO", "CODTIPOPAGO", "NUMTIPOPAGO", "Buscar Tipos de Pagos") 'CODTIPOPAGO DESTIPOPAGO
                If Campo_clave_tablas <> 0 Then
                    TextBox51.Tag = Campo_clave_tablas
                    TextBox51.Text = Campo_numero_tablas
                    TextBox24.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
            MonedaPago()
            TxtMoneda14.TextoSQL(CDec(TxtMoneda2.TxtMonedaBase) - CDec(TxtMoneda12.TxtMonedaBase))
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox50_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox50.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TxtMoneda14.Focus()
            If KeyAscii = 42 Then
                Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Monedas")
                If Campo_clave_tablas <> 0 Then
                    TextBox50.Tag = Campo_clave_tablas
                    TextBox50.Text = Campo_numero_tablas
                    TextBox25.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
            MonedaFormaPago()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TxtMoneda14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda14.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
                verificaformapago()
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub


    Private Sub verificaformapago()
        Select Case TextBox51.Text.Trim()
            Case "CHE"

                If estadoDetalle = 2 Then
                    TextBox4.Visible = True
                    TextBox8.Visible = True
                    TextBox11.Visible = True
                    TextBox13.Visible = True
                    TextBox14.Visible = True

                    Label60.Visible = True
                    Label61.Visible = True
                    Label63.Visible = True
                    Label64.Visible = True
                    TextBox4.Text = ""
                    TextBox8.Text = ""
                    TextBox11.Text = ""
                    TextBox13.Text = ""
                    TextBox14.Text = ""
                    TextBox4.Focus()
                Else
                    LimpiarCheque()
                    TextBox4.Focus()
                    TextBox13.Text = Now.ToShortDateString
                    TextBox14.Text = Label7.Text
                End If

            Case "EFE"
                If estadoDetalle = 2 Then
                    Label13.Visible = True
                    TextBox4.Visible = True

                    TextBox4.Text = ""
                    TextBox8.Text = ""
                    TextBox11.Text = ""
                    TextBox13.Text = ""
                    TextBox14.Text = ""
                    TextBox4.Focus()
                Else
                    Label13.Visible = True
                    TextBox4.Visible = True
                    TextBox4.Focus()
                End If
        End Select
    End Sub

    Private Sub LimpiarCheque()
        TextBox4.Text = ""
        TextBox8.Text = ""
        TextBox11.Text = ""
        TextBox13.Text = ""
        TextBox14.Text = ""

        TextBox4.Visible = True
        TextBox8.Visible = True
        TextBox11.Visible = True

        TextBox13.Visible = True
        TextBox14.Visible = True

        Label13.Visible = True
        Label3.Visible = True
        Label61.Visible = True
        Label63.Visible = True
        Label64.Visible = True

        TextBox4.Focus()
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox8.Focus()
            End If
            If KeyAscii = 42 Then
                If TextBox51.Text = "CHE" Then
                    Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Bancos")
                    If Campo_clave_tablas <> 0 Then
                        TextBox4.Tag = Campo_clave_tablas
                        TextBox4.Text = Campo_numero_tablas
                    End If
                Else
                    Buscar_Tabla("CAJA", "NUMEROCAJA", "NUMCAJA", "NUMEROCAJA", "Buscar Caja")
                    If Campo_clave_tablas <> 0 Then
                        TextBox4.Tag = Campo_clave_tablas
                        TextBox4.Text = Campo_numero_tablas
                    End If
                End If
                KeyAscii = 0
            End If
            If KeyAscii = 13 AndAlso TextBox51.Text = "EFE" Then
                TextBox4.Tag = funcion.Validar_Tabla("NUMCAJA", "CAJA", "NUMEROCAJA", TextBox4.Text, EmpCodigo)

                If TextBox4.Tag = "0" Then
                    Mensaje("La Caja Ingresada no es valida. Verifique")
                    TextBox4.Focus()
                    Exit Sub
                End If
                detallepago()

            End If
            Total()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then TextBox11.Focus()
        If KeyAscii = 42 Then
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & TextBox4.Tag & " AND CODEMPRESA =")
            If Campo_clave_tablas <> 0 Then
                TextBox8.Tag = Campo_clave_tablas
                TextBox8.Text = Campo_numero_tablas
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox11_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then TextBox13.Focus()
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox13.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Const StringCadenaFecha As String = "0123456789/" & Chr(8) & Chr(13) & Chr(42)

        If InStr(StringCadenaFecha, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii <> 8 And (TextBox13.Text.Length = 2 Or TextBox13.Text.Length = 5) Then
                TextBox13.AppendText("/")
            End If

            If KeyAscii = 13 Then TextBox14.Focus()
            If KeyAscii = 42 Then
                'hacer el "*" que cargue la fecha de hoy
                TextBox13.Text = Now.ToShortDateString
                Mensaje("Fecha de hoy cargada como fecha ")
                e.Handled = True
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            detallepago()
            Total()
        End If
        If KeyAscii = 0 Then e.Handled = True

    End Sub


    Private Sub dgFormas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgformas.MouseUp
        Dim antlinea As Integer
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
            Exit Sub
        End If

        Try
            Dim dgd As DataGrid = CType(sender, DataGrid)
            Dim hti As DataGrid.HitTestInfo = dgd.HitTest(e.X, e.Y)
            antlinea = linea
            linea = hti.Row
            dgformas.Select(hti.Row)
            estadoDetalle = 2
            CargarLineaPago()

        Catch ex As Exception
            linea = antlinea
        Finally

            TextBox4.Focus()
        End Try
    End Sub

    Private Sub CargarLineaPago()
        TextBox51.Text = dtFormaPago.Rows(linea)("TIPOPAGO")
        TextBox51.Tag = dtFormaPago.Rows(linea)("CODTIPOPAGO")
        TextBox24.Text = dtFormaPago.Rows(linea)("DESPAGO")
        TextBox50.Tag = dtFormaPago.Rows(linea)("CODMONEDA")
        TextBox50.Text = dtFormaPago.Rows(linea)("MONEDA")
        TextBox25.Text = dtFormaPago.Rows(linea)("DESMONEDA")
        TxtMoneda11.TextoSQL(CDec(dtFormaPago.Rows(linea)("COTIZACION1")))
        TxtMoneda10.TextoSQL(CDec(dtFormaPago.Rows(linea)("COTIZACION2")))
        TxtMoneda14.TextoSQL(CDec(dtFormaPago.Rows(linea)("IMPORTE")))
        TextBox4.Text = dtFormaPago.Rows(linea)("NUMBANCO")
        TextBox8.Text = dtFormaPago.Rows(linea)("NUMCUENTA")
        TextBox11.Text = dtFormaPago.Rows(linea)("NUMEROCHEQUE")
        TextBox4.Tag = dtFormaPago.Rows(linea)("CODBANCO")
        TextBox13.Text = dtFormaPago.Rows(linea)("VENCIMIENTO")
        TextBox14.Text = dtFormaPago.Rows(linea)("BENEFICIARIO")
    End Sub

    Private Sub CargarLineaCuotas()
        TxtMoneda13.TextoSQL(CDec(dtDetalle.Rows(linea)("LIN")))
        TxtMoneda15.TextoSQL(CDec(dtDetalle.Rows(linea)("CUOTA")))
        Fecha3.Text = dtDetalle.Rows(linea)("VENCIMIENTO")
        TxtMoneda13.ReadOnly = True
        TxtMoneda15.Focus()
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        If TextBox51.Text = "EFE" Then
            TextBox4.Tag = funcion.Validar_Tabla("NUMCAJA", "CAJA", "NUMEROCAJA", TextBox4.Text, EmpCodigo)
            If TextBox4.Tag = 0 Then
                Mensaje("Esta caja no existe. Verifique.....")
                TextBox4.Focus()
            Else
            End If
        ElseIf TextBox51.Text = "CHE" Then

            TextBox4.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox4.Text, EmpCodigo)
            If TextBox4.Tag = 0 Then
                Mensaje("El Banco no existe. Verifique.....")
                TextBox4.Focus()
            Else
                If funcion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "CODBANCO", TextBox4.Tag, EmpCodigo) = 0 Then
                    Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
                    TextBox4.Focus()
                Else

                End If
            End If
        Else
            Mensaje("Debe Ingresar el Banco/Caja correspondiente")
            TextBox4.Focus()
        End If
    End Sub

    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        If TextBox8.Text <> "" Then
            If funcion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "CODBANCO = " & TextBox4.Tag & " AND NUMCUENTA ", TextBox8.Text, EmpCodigo) = 0 Then
                Mensaje("El Numero de Cuenta no existe. Verifique.....")
                TextBox8.Focus()
            Else

            End If
        Else
            Mensaje("Debe Ingresar el Numero de Cuenta")
            TextBox8.Focus()
        End If
    End Sub

    Private Sub TextBox11_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.Validated
        If TextBox11.Text <> "" Then
            If funcion.Validar_Tabla("CODBANCO", "DEBITOS", "CODBANCO = " & TextBox4.Tag & " AND NUMBOLETA", TextBox11.Text, EmpCodigo) > 0 Then
                Mensaje("El Numero de Cheque ya exite. Verifique.....")
                TextBox11.Focus()
            Else

            End If
        Else
            Mensaje("Debe Ingresar el Numero de Cheque")
            TextBox11.Focus()
        End If
    End Sub

    Private Sub EliminarDetalle()
        If linea >= 0 Then
            If Val(TextBox4.Tag) = 0 Then
                Try
                    dgformas.UnSelect(dgformas.CurrentRowIndex)
                Catch ex As Exception

                Finally
                    TextBox4.Focus()
                End Try
                Exit Sub
            End If

            Dim objmsg As New frmMensaje
            objmsg.lblMensaje.Text = "Desea eliminar este detalle?"
            objmsg.ShowDialog()
            If objmsg.DialogResult = Windows.Forms.DialogResult.Yes Then
                Dim dsdtdetalle As New DataSet
                Dim tempLinEliminar As Integer
                tempLinEliminar = linea
                linea = 0
                Try
                    dtFormaPago.Rows(tempLinEliminar).Delete()

                Catch ex As Exception
                    Mensaje("Seleccione una Linea!")
                End Try
                For tempLinEliminar = 0 To dtFormaPago.Rows.Count - 1
                    dtFormaPago.Rows(tempLinEliminar)("Lin") = tempLinEliminar + 1
                Next
                estadoDetalle = 0
            Else
                dgformas.UnSelect(dgformas.CurrentRowIndex)
            End If
            objmsg.Dispose()
        End If
        'Seteo la parte de la grilla con componentes Data SEt
        dgformas.Enabled = dtFormaPago.Rows.Count <> 0
        If dtFormaPago.Rows.Count <> 0 Then
            dgformas.DataSource = dtFormaPago
            'Seteo la parte de la grilla con componentes Data SEt

            Dim ultimaFila As Integer
            ultimaFila = dtFormaPago.Rows.Count - 1
            Dim ActivarCelda As DataGridCell
            ActivarCelda = New DataGridCell(ultimaFila, 0)
            dgformas.CurrentCell = ActivarCelda
        Else
            dgformas.TableStyles.Clear()
            dgformas.DataSource = Nothing
        End If
        AgregarNuevoPago()
        Total()
    End Sub

    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDetalle()

        'Se borra el item - es Para pago
    End Sub

    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub



    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    Private Sub TextBox51_KeyDown(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox51.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox50.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox50_KeyDown(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox50.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox51.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda14.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Txtmoneda14_KeyDown(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda14.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox50.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda14.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox8_KeyDown(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox11.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox11_KeyDown(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox11.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox13.Focus()
                e.Handled = True
        End Select
    End Sub
End Class
