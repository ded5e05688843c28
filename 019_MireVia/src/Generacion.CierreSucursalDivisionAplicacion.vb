' Three routines post data for a closing period, each inside its own transaction on the shared
' connection sqlc. Two copy each employee's branch or division code from a history table into
' PROCESOCIERRE for one closing. The third recomputes loan installment balances from
' PRESTAMOAFECTADO and marks those rows as processed. Each one clears dtProceso, opens sqlc
' through ser, starts a named transaction on the shared cmd, fills dtProceso with a parameterized
' SELECT, joins one UPDATE per row into sqlInsertar, runs the whole batch once and commits.
' Because all three reuse the same cmd, dtProceso and myTrans fields, calls must run one at a
' time.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Partial Public Class Generacion


    ''' <summary>
    ''' Copies each employee's branch from HISTORICOSUCURSAL into PROCESOCIERRE for closing
    ''' CODCIERRE. Returns Nothing on success and the error text on any failure.
    ''' </summary>
    Public Function ActualizarSucursal(ByVal FECHA1 As String, ByVal FECHA2 As String, ByVal CODCIERRE As String) As String
        dtProceso.Rows.Clear()
        ser.Abrir(sqlc)

        ' The transaction is assigned to cmd because SqlClient refuses to run a command on a
        ' connection with a pending local transaction unless the command carries it. The name
        ' given here is the one Rollback uses below.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarModificacionSucursal")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        sqlInsertar = ""

        Try
            ' A history row matches when it is still open (FECHAVIGENCIAHASTA null) and began on
            ' or before FECHA2. It also matches when its closed window covers the whole period,
            ' starting on or before FECHA1 and ending on or after FECHA2; AND binds tighter than
            ' OR, so the open-ended test stays grouped.
            sqlInsertar = "SELECT CODSUCURSAL,CODEMPLEADO " & _
                          "FROM HISTORICOSUCURSAL H  WHERE   (H.FECHAVIGENCIAHASTA IS NULL AND H.FECHAVIGENCIADESDE<= " & _
                          "@FECHA2" & " OR " & _
                          "(@FECHA1" & ">=" & "FECHAVIGENCIADESDE AND " & _
                          "@FECHA2" & "<=" & "FECHAVIGENCIAHASTA))"

            cmd.Parameters.Clear()
            ' Null arguments become empty strings, so AddWithValue never receives Nothing.
            ' @CODCIERRE is not used by the SELECT, but every UPDATE in the batch reuses it.
            cmd.Parameters.AddWithValue("@FECHA1", If(FECHA1, ""))
            cmd.Parameters.AddWithValue("@FECHA2", If(FECHA2, ""))
            cmd.Parameters.AddWithValue("@CODCIERRE", If(CODCIERRE, ""))

            cmd.CommandText = sqlInsertar
            da = New SqlDataAdapter(cmd)
            dtProceso.Rows.Clear()
            da.Fill(dtProceso)
            sqlInsertar = ""
            ' With no matching history rows nothing is updated, and the empty transaction is still
            ' committed.
            If dtProceso.Rows.Count = 0 Then
            Else

                For p = 0 To dtProceso.Rows.Count - 1
                    Dim pa1 As Object

                    Dim pa2 As Object
                    pa1 = " " & dtProceso.Rows(p).Item("CODSUCURSAL") & " "
                    pa2 = " " & dtProceso.Rows(p).Item("CODEMPLEADO") & " "
                    ' One UPDATE per history row is appended and the batch runs in a single round
                    ' trip. If an employee has several matching rows, the statements run in result
                    ' order and the last one sets the final branch.
                    sqlInsertar = sqlInsertar & " UPDATE PROCESOCIERRE SET CODSUCURSAL = " &
                    pa1 & "  " & " WHERE CODCIERRE=" & "@CODCIERRE" & " AND CODEMPLEADO=" & pa2 & ""
                Next
                cmd.CommandText = sqlInsertar
                cmd.ExecuteNonQuery()
            End If
            myTrans.Commit()
        Catch e As Exception
            MsgBox(e.ToString())
            Try
                ' If the rollback also fails while the transaction still has a connection, the
                ' error text is returned. The Finally block runs either way.
                myTrans.Rollback("ProcesarModificacionSucursal")
            Catch ex2 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                End If
            End Try
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same flow as ActualizarSucursal, over HISTORICODIVISION and the CODDIVISION
    ''' column. Here any caught failure ends in the error text, and success falls through to return
    ''' Nothing.
    ''' </summary>
    Public Function ActualizarDivision(ByVal FECHA1 As String, ByVal FECHA2 As String, ByVal CODCIERRE As String) As String
        dtProceso.Rows.Clear()
        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarModificacionDivision")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        sqlInsertar = ""

        Try
            sqlInsertar = "SELECT CODDIVISION,CODEMPLEADO " & _
                          "FROM HISTORICODIVISION H  WHERE   (H.FECHAVIGENCIAHASTA IS NULL AND H.FECHAVIGENCIADESDE<= " & _
                          "@FECHA2" & " OR " & _
                          "(@FECHA1" & ">=" & "FECHAVIGENCIADESDE AND " & _
                          "@FECHA2" & "<=" & "FECHAVIGENCIAHASTA))"

            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@FECHA1", If(FECHA1, ""))
            cmd.Parameters.AddWithValue("@FECHA2", If(FECHA2, ""))
            cmd.Parameters.AddWithValue("@CODCIERRE", If(CODCIERRE, ""))

            cmd.CommandText = sqlInsertar
            da = New SqlDataAdapter(cmd)
            dtProceso.Rows.Clear()
            da.Fill(dtProceso)
            sqlInsertar = ""
            If dtProceso.Rows.Count = 0 Then
            Else

                For p = 0 To dtProceso.Rows.Count - 1
                    Dim pa1 As Object

                    Dim pa2 As Object
                    pa1 = " " & dtProceso.Rows(p).Item("CODDIVISION") & " "
                    pa2 = " " & dtProceso.Rows(p).Item("CODEMPLEADO") & " "
                    sqlInsertar = sqlInsertar & " UPDATE PROCESOCIERRE SET CODDIVISION= " &
                    pa1 & "" & " WHERE CODCIERRE=" & "@CODCIERRE" & " AND CODEMPLEADO=" & pa2 & ""
                Next
                cmd.CommandText = sqlInsertar
                cmd.ExecuteNonQuery()
            End If
            myTrans.Commit()
        Catch e As Exception
            MsgBox(e.ToString())
            Try
                myTrans.Rollback("ProcesarModificacionDivision")
            Catch ex2 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                End If
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    Public Function PROCESARAPLICACION(ByVal FECHA As String, ByVal CODEMPRESA As Int64, ByVal CODUSUARIO As Int64, ByVal barra As System.Windows.Forms.ProgressBar) As String
        dtProceso.Rows.Clear()
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarAplicacionAdelanto")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Dim CANTIDAD As Decimal

        sqlInsertar = ""

        Try
            sql = ""

            ' Only PRESTAMOAFECTADO rows not yet marked GENERADO = 2 are read, so each affected
            ' installment is applied once. CODEMPRESA is an Int64 and is written straight into the
            ' query text.
            sql = " SELECT E.CODEMPLEADO AS EMPLEADO, PA.CODAFECTADO AS CODAFECTADO, PA.CODNUMEROCUOTA AS NUMEROCUOTA, PA.CODPRESTAMO, " &
            " PA.IMPORTETOTAL AS IMPORTETOTAL, PA.IMPORTEAFECTADO AS IMPORTEAFECTADO " &
            " FROM PRESTAMOAFECTADO PA " &
            " INNER JOIN  EMPLEADO E ON PA.CODEMPLEADO = E.CODEMPLEADO " &
            " WHERE PA.FECHAGENERACION <= " & "@FECHA" & " AND PA.CODEMPRESA = " & CODEMPRESA & " " &
            " AND PA.GENERADO NOT IN (2) "
            Dim dato As String

            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@FECHA", If(FECHA, ""))

            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            dtProceso.Rows.Clear()
            da.Fill(dtProceso)
            If dtProceso.Rows.Count = 0 Then
                ' Returning here still runs the Finally block, which hides the bar's parent and
                ' closes the connection.
                Return "No existen Registros Pendientes que Procesar"
            Else
                ' The bar is set up only when its parent container is hidden, and Finally hides it
                ' again, so each call starts from zero. barra must have a parent.
                If barra.Parent.Visible = False Then
                    barra.Maximum = dtProceso.Rows.Count
                    barra.Step = 1
                    barra.Value = 0
                    barra.Parent.Visible = True
                End If
                For p = 0 To dtProceso.Rows.Count - 1
                    barra.Value = p
                    Dim pa1 As String
                    dato = dtProceso.Rows(p).Item("IMPORTEAFECTADO")
                    dato = dato.Replace(".", "")
                    dato = dato.Replace(",", ".")
                    ' The new installment balance is what remains unpaid: a total of 500 with 200
                    ' affected gives 300, while 600 affected against 500 gives 0.
                    If dtProceso.Rows(p).Item("IMPORTEAFECTADO") < dtProceso.Rows(p).Item("IMPORTETOTAL") Then
                        CANTIDAD = dtProceso.Rows(p).Item("IMPORTETOTAL") - dtProceso.Rows(p).Item("IMPORTEAFECTADO")
                    ElseIf dtProceso.Rows(p).Item("IMPORTEAFECTADO") >= dtProceso.Rows(p).Item("IMPORTETOTAL") Then
                        CANTIDAD = 0
                    End If
                    ' Traced for 1234.5, InvariantCulture gives "1234.5" and the first Replace
                    ' makes "1234,5". Removing dots then changes nothing, and the last Replace
                    ' gives "1234.5", so the SQL literal uses a dot as the decimal separator.
                    pa1 = CANTIDAD.ToString(System.Globalization.CultureInfo.InvariantCulture).Replace(".", ",")
                    pa1 = pa1.Replace(".", "")
                    pa1 = pa1.Replace(",", ".")
                    sqlInsertar = sqlInsertar + "UPDATE PRESTAMOEMPLEADODETALLE SET SALDOCUOTA = " & pa1 & " " _
                                  & " WHERE CODPRESTAMO = " & dtProceso.Rows(p).Item("CODPRESTAMO") _
                                  & " AND NUMEROCUOTA = " & dtProceso.Rows(p).Item("NUMEROCUOTA") & " " & vbCrLf
                    ' Setting GENERADO to 2 keeps this row out of the next run's SELECT.
                    sqlInsertar = sqlInsertar + "UPDATE PRESTAMOAFECTADO SET GENERADO = " & 2 & " WHERE CODPRESTAMO = " _
                                  & dtProceso.Rows(p).Item("CODPRESTAMO") & " " _
                                  & " AND CODAFECTADO = " & dtProceso.Rows(p).Item("CODAFECTADO") & " " & vbCrLf

                Next p
                cmd.CommandText = sqlInsertar
                cmd.ExecuteNonQuery()
                ' Both UPDATEs for every row share one batch and one transaction, so the balances
                ' and marks are committed together or discarded together by the rollback below.
                myTrans.Commit()
                Return "El Proceso de Generación ha terminado"
            End If
        Catch e As Exception
            MsgBox(e.ToString())
            Try
                myTrans.Rollback("ProcesarAplicacionAdelanto")
            Catch ex2 As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                End If
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally
            ' Hiding the parent here, whatever the outcome, lets the next call set up the bar
            ' again.
            barra.Parent.Visible = False
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try

    End Function

End Class
