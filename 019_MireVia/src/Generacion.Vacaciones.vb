Imports System.Data.SqlClient

Partial Public Class Generacion

    ''' <summary>
    ''' Turns the vacation calculations of CargaVacaciones (CARGAVACACION rows not yet generated
    ''' whose month starts between fechadesde and fechahasta) into one movement of type codtipomov:
    ''' one detail line per row with its month amount, days and dates. The rows are then marked as
    ''' generated (GENERACION = 1), so CargaVacaciones no longer lets them be reverted. condicion
    ''' filters with the aliases E, D and DI.
    ''' </summary>
    Public Function GenerarVacaciones(ByVal codtipomov As Long, ByVal fechadesde As String, ByVal fechahasta As String, ByVal codusuario As Long,
                                      ByVal codempresa As Long, ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String,
                                      ByVal condicion As String, ByVal candecimales As Integer, ByVal barra As System.Windows.Forms.ProgressBar,
                                      ByVal tipo As Object) As String
        Dim dtCarga As New System.Data.DataTable("CARGA")
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "GenerarVacaciones")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = " SELECT C.CODCARGA, C.LINEA, C.CODEMPLEADO, C.FECHAVIGENCIADESDE, C.FECHAVIGENCIAHASTA, " & vbCrLf &
                  " ISNULL(C.TOTALDIA, 0) AS TOTALDIA, ISNULL(C.MONTOPORMES, 0) AS MONTOPORMES " & vbCrLf &
                  " FROM CARGAVACACION C " & vbCrLf &
                  " INNER JOIN EMPLEADO E ON C.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf &
                  " LEFT JOIN DEPARTAMENTOEMPRESA D ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO " & vbCrLf &
                  " LEFT JOIN DIVISIONEMPRESA DI ON E.CODDIVISION = DI.CODDIVISION " & vbCrLf &
                  " WHERE E.CODEMPRESA = @CODEMPRESA AND ISNULL(C.GENERACION, 0) = 0 " & vbCrLf &
                  " AND C.FECHAVIGENCIADESDE >= CAST(@DESDE AS DATETIME) AND C.FECHAVIGENCIADESDE <= CAST(@HASTA AS DATETIME) " & vbCrLf &
                  " " & condicion & " ORDER BY C.CODEMPLEADO, C.FECHAVIGENCIADESDE "
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPRESA", codempresa)
            cmd.Parameters.AddWithValue("@DESDE", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@HASTA", If(fechahasta, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCarga)
            If dtCarga.Rows.Count = 0 Then
                myTrans.Rollback("GenerarVacaciones")
                Return "No existen Registros Pendientes que Procesar"
            End If

            Dim codmovi As Long = InsertarCabeceraVacaciones(codtipomov, fechadesde, codusuario, codempresa, codmoneda, cotizacion1, cotizacion2, tipo)
            barra.Maximum = dtCarga.Rows.Count
            barra.Value = 0
            For fila As Integer = 0 To dtCarga.Rows.Count - 1
                Dim carga As DataRow = dtCarga.Rows(fila)
                InsertarDetalleVacaciones(codmovi, fila + 1, carga("CODEMPLEADO"), Math.Round(CDec(carga("MONTOPORMES")), candecimales),
                                          carga("TOTALDIA"), carga("FECHAVIGENCIADESDE"), carga("FECHAVIGENCIAHASTA"), codempresa)
                cmd.CommandText = "UPDATE CARGAVACACION SET GENERACION = 1 WHERE CODCARGA = @CODCARGA AND LINEA = @LINEA"
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@CODCARGA", carga("CODCARGA"))
                cmd.Parameters.AddWithValue("@LINEA", carga("LINEA"))
                cmd.ExecuteNonQuery()
                barra.Value = fila + 1
            Next
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("MOVISUELDO", "Generación de Vacaciones", "Movimiento " & codmovi & ": " & dtCarga.Rows.Count & " líneas", 1, 0, 0, codusuario, codempresa, cmd)
            myTrans.Commit()
            Return "El Proceso de Generación ha terminado"
        Catch ex As Exception
            MsgBox(ex.ToString())
            Try
                myTrans.Rollback("GenerarVacaciones")
            Catch
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Gives every employee that condicion selects, with a salary in force on fechadesde, an
    ''' advance of dias vacation days: one movement of type codtipomov whose lines pay the monthly
    ''' salary divided by 30 times dias (the daily salary for other kinds of pay), rounded to
    ''' candecimales.
    ''' </summary>
    Public Function GenerarVacacionesaAnticipadas(ByVal codtipomov As Long, ByVal fechadesde As String, ByVal fechahasta As String, ByVal codusuario As Long,
                                                  ByVal codempresa As Long, ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String,
                                                  ByVal condicion As String, ByVal candecimales As Integer, ByVal barra As System.Windows.Forms.ProgressBar,
                                                  ByVal tipo As Object, ByVal dias As Integer) As String
        Dim dtSalario As New System.Data.DataTable("SALARIO")
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "GenerarVacacionesAnticipadas")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = " SELECT E.CODEMPLEADO, " & vbCrLf &
                  " CASE WHEN S.TIPOSALARIO = 1 THEN ISNULL(S.IMPORTE, 0) / 30 ELSE ISNULL(S.IMPORTEDIARIO, 0) END AS DIARIO " & vbCrLf &
                  " FROM EMPLEADO E " & vbCrLf &
                  " INNER JOIN SALARIO S ON S.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf &
                  " LEFT JOIN DEPARTAMENTOEMPRESA D ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO " & vbCrLf &
                  " LEFT JOIN DIVISIONEMPRESA DI ON E.CODDIVISION = DI.CODDIVISION " & vbCrLf &
                  " WHERE E.CODEMPRESA = @CODEMPRESA " & vbCrLf &
                  " AND S.FECHAVIGENCIADESDE <= CAST(@DESDE AS DATETIME) AND (S.FECHAVIGENCIAHASTA IS NULL OR S.FECHAVIGENCIAHASTA >= CAST(@DESDE AS DATETIME)) " & vbCrLf &
                  " " & condicion & " ORDER BY E.CODEMPLEADO "
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPRESA", codempresa)
            cmd.Parameters.AddWithValue("@DESDE", If(fechadesde, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtSalario)
            If dtSalario.Rows.Count = 0 Then
                myTrans.Rollback("GenerarVacacionesAnticipadas")
                Return "No existen Registros Pendientes que Procesar"
            End If

            Dim codmovi As Long = InsertarCabeceraVacaciones(codtipomov, fechadesde, codusuario, codempresa, codmoneda, cotizacion1, cotizacion2, tipo)
            barra.Maximum = dtSalario.Rows.Count
            barra.Value = 0
            For fila As Integer = 0 To dtSalario.Rows.Count - 1
                Dim empleado As DataRow = dtSalario.Rows(fila)
                InsertarDetalleVacaciones(codmovi, fila + 1, empleado("CODEMPLEADO"), Math.Round(CDec(empleado("DIARIO")) * dias, candecimales),
                                          dias, fechadesde, fechahasta, codempresa)
                barra.Value = fila + 1
            Next
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("MOVISUELDO", "Generación de Vacaciones Anticipadas", "Movimiento " & codmovi & ": " & dtSalario.Rows.Count & " líneas", 1, 0, 0, codusuario, codempresa, cmd)
            myTrans.Commit()
            Return "El Proceso de Generación ha terminado"
        Catch ex As Exception
            MsgBox(ex.ToString())
            Try
                myTrans.Rollback("GenerarVacacionesAnticipadas")
            Catch
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>The movement header (MOVISUELDO) under the open transaction; returns its CODMOVI.</summary>
    Private Function InsertarCabeceraVacaciones(ByVal codtipomov As Long, ByVal fecha As String, ByVal codusuario As Long, ByVal codempresa As Long,
                                                ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal tipo As Object) As Long
        cmd.CommandText = " DECLARE @CODIGO AS NUMERIC(18) " &
                          " SET @CODIGO = (SELECT ISNULL(MAX(CODMOVI), 0) + 1 FROM MOVISUELDO) " &
                          " INSERT INTO MOVISUELDO(CODMOVI, CODTIPOMOV, CODUSUARIO, CODMONEDA, CODEMPRESA, NUMMOVI, FECHAMOVI, COTIZACION1, COTIZACION2, FECGRA, TIPO) " &
                          " VALUES(@CODIGO, @CODTIPOMOV, @CODUSUARIO, @CODMONEDA, @CODEMPRESA, @CODIGO, CAST(@FECHA AS DATETIME), @COTIZACION1, @COTIZACION2, GETDATE(), @TIPO) " &
                          " SELECT @CODIGO AS CODIGO "
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@CODTIPOMOV", codtipomov)
        cmd.Parameters.AddWithValue("@CODUSUARIO", codusuario)
        cmd.Parameters.AddWithValue("@CODMONEDA", codmoneda)
        cmd.Parameters.AddWithValue("@CODEMPRESA", codempresa)
        cmd.Parameters.AddWithValue("@FECHA", If(fecha, ""))
        cmd.Parameters.AddWithValue("@COTIZACION1", Val(Replace(Replace(If(cotizacion1, "1"), ".", ""), ",", ".")))
        cmd.Parameters.AddWithValue("@COTIZACION2", Val(Replace(Replace(If(cotizacion2, "1"), ".", ""), ",", ".")))
        cmd.Parameters.AddWithValue("@TIPO", Val(tipo))
        Return CLng(cmd.ExecuteScalar())
    End Function

    ''' <summary>One detail line (MOVISUELDODETALLE) of the movement, marked as generated.</summary>
    Private Sub InsertarDetalleVacaciones(ByVal codmovi As Long, ByVal linea As Integer, ByVal codempleado As Object, ByVal importe As Decimal,
                                          ByVal dias As Object, ByVal desde As Object, ByVal hasta As Object, ByVal codempresa As Long)
        cmd.CommandText = " INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, DIAS, HORAS, FECHADESDE, FECHAHASTA, OBSERVACION, FECGRA, CODIVA, GENERADO, CODEMPRESA) " &
                          " VALUES(@LINEA, @CODMOVI, @CODEMPLEADO, @IMPORTE, @DIAS, 0, CAST(@DESDE AS DATETIME), CAST(@HASTA AS DATETIME), 'GENERACION DE VACACIONES', GETDATE(), 1, 1, @CODEMPRESA) "
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@LINEA", linea)
        cmd.Parameters.AddWithValue("@CODMOVI", codmovi)
        cmd.Parameters.AddWithValue("@CODEMPLEADO", codempleado)
        cmd.Parameters.AddWithValue("@IMPORTE", importe)
        cmd.Parameters.AddWithValue("@DIAS", dias)
        cmd.Parameters.AddWithValue("@DESDE", desde)
        cmd.Parameters.AddWithValue("@HASTA", hasta)
        cmd.Parameters.AddWithValue("@CODEMPRESA", codempresa)
        cmd.ExecuteNonQuery()
    End Sub

End Class
