Imports System.Data.SqlClient

Partial Public Class Generacion

    ''' <summary>
    ''' Moves employee codEmpleado to branch codSucursal from fechaDesde to fechaHasta (empty: from
    ''' then on): the closing-process lines of that period take the new branch, the branch history
    ''' gets the period (an open period closes the one in force the day before and becomes the
    ''' employee's branch). sucursalActual, his branch at fechaDesde, goes into the audit entry.
    ''' Returns the message to show, or "" when nothing was done.
    ''' </summary>
    Public Function ACTUALIZASUCURSAL(ByVal codSucursal As String, ByVal fechaHasta As String, ByVal codEmpleado As Long, ByVal fechaDesde As String, _
                                      ByVal codEmpresa As Long, ByVal codUsuario As String, ByVal sucursalActual As String) As String
        If Val(codSucursal) = 0 OrElse Trim(fechaDesde) = "" Then Return ""
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ActualizaSucursal")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DECLARE @DESDE DATETIME, @HASTA DATETIME " & _
                  " SET @DESDE = CAST(@FECHADESDE AS DATETIME) " & _
                  " IF @FECHAHASTA <> '' SET @HASTA = CAST(@FECHAHASTA AS DATETIME) " & _
                  " UPDATE PROCESOCIERRE SET CODSUCURSAL = @CODSUCURSAL WHERE CODEMPLEADO = @CODEMPLEADO AND CODEMPRESA = @CODEMPRESA " & _
                  "    AND FECHADESDE >= @DESDE AND (@HASTA IS NULL OR FECHAHASTA <= @HASTA) " & _
                  " IF @HASTA IS NULL " & _
                  " BEGIN " & _
                  "    UPDATE HISTORICOSUCURSAL SET FECHAVIGENCIAHASTA = DATEADD(DAY, -1, @DESDE), TIPO = 0 " & _
                  "     WHERE CODEMPLEADO = @CODEMPLEADO AND FECHAVIGENCIAHASTA IS NULL AND FECHAVIGENCIADESDE < @DESDE " & _
                  "    UPDATE EMPLEADO SET CODSUCURSAL = @CODSUCURSAL WHERE CODEMPLEADO = @CODEMPLEADO " & _
                  " END " & _
                  " INSERT INTO HISTORICOSUCURSAL(CODHISTORICOSUCURSAL, FECHAVIGENCIADESDE, FECHAVIGENCIAHASTA, CODEMPLEADO, CODSUCURSAL, CODEMPRESA, TIPO, FECGRA) " & _
                  " SELECT ISNULL(MAX(CODHISTORICOSUCURSAL), 0) + 1, @DESDE, @HASTA, @CODEMPLEADO, @CODSUCURSAL, @CODEMPRESA, CASE WHEN @HASTA IS NULL THEN 1 ELSE 0 END, GETDATE() FROM HISTORICOSUCURSAL"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@FECHADESDE", fechaDesde)
            cmd.Parameters.AddWithValue("@FECHAHASTA", If(fechaHasta, ""))
            cmd.Parameters.AddWithValue("@CODSUCURSAL", Val(codSucursal))
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Actualiza Sucursal", "empleado " & CStr(codEmpleado), "sucursal " & sucursalActual & " a " & codSucursal & _
                                    " desde " & fechaDesde & " hasta " & fechaHasta, 0, 1, 0, Val(codUsuario), codEmpresa, cmd)
            myTrans.Commit()
            Return "Se ha actualizado la sucursal del empleado"
        Catch ex As Exception
            Try
                myTrans.Rollback("ActualizaSucursal")
            Catch
            End Try
            Return ""
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' A new salary of importe for the employees of salary category numCategoria from fechaDesde
    ''' (to fechaHasta, or open-ended when empty): their salary in force closes the day before and
    ''' a new one, in force, starts, with its daily amount (importe / DIASLABORALES for monthly pay,
    ''' the amount itself otherwise); the category takes the new amount. Employees who have left
    ''' count only with controlproceso 1; tipo 0 takes only those insured at IPS (FECHAINGRESOIPS),
    ''' tipo 1 all; condicion adds the screen's own filter on E. Returns the message to show.
    ''' </summary>
    Public Function GENERACIONSUELDO(ByVal numCategoria As String, ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal barra As System.Windows.Forms.ProgressBar, _
                                     ByVal controlproceso As Integer, ByVal codEmpresa As Long, ByVal condicion As String, ByVal importeNuevo As String, _
                                     ByVal codUsuario As Long, ByVal desCategoria As String, ByVal tipo As Integer) As String
        Dim monto As Decimal
        If Trim(numCategoria) = "" Then Return "Ingrese una Categoria Sueldo"
        If Not Decimal.TryParse(importeNuevo, monto) OrElse monto <= 0 Then Return "Ingrese el Importe Nuevo"
        If Trim(fechaHasta).Replace("/", "").Trim = "" Then fechaHasta = ""
        dtProceso.Rows.Clear()
        dtProceso.Columns.Clear()
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "GeneracionSueldo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "SELECT E.CODEMPLEADO, ISNULL(E.CODLIQUIDACION, 0) AS CODLIQUIDACION, ISNULL(E.CODTIPOSALARIO, 0) AS CODTIPOSALARIO, CS.CODCATEGORIASALARIO " & _
                  " FROM EMPLEADO E INNER JOIN CATEGORIASALARIO CS ON E.CODCATEGORIASALARIO = CS.CODCATEGORIASALARIO " & _
                  " WHERE CS.NUMCATEGORIA = @NUMCATEGORIA AND E.CODEMPRESA = @CODEMPRESA " & _
                  "   AND (@CONTROL = 1 OR E.FECHASALIDA IS NULL) AND (@TIPO = 1 OR E.FECHAINGRESOIPS IS NOT NULL) " & condicion & _
                  " ORDER BY E.CODEMPLEADO"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@NUMCATEGORIA", numCategoria.Trim)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.Parameters.AddWithValue("@CONTROL", controlproceso)
            cmd.Parameters.AddWithValue("@TIPO", tipo)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtProceso)
            If dtProceso.Rows.Count = 0 Then
                myTrans.Rollback("GeneracionSueldo")
                Return "No hay empleados en la categoria " & desCategoria
            End If
            barra.Minimum = 0
            barra.Maximum = dtProceso.Rows.Count
            barra.Value = 0
            sql = "DECLARE @DESDE DATETIME, @HASTA DATETIME, @MENSUAL NUMERIC(18), @DIAS NUMERIC(18,5), @CODSALARIO NUMERIC(18), @CODMONEDA NUMERIC(18), @CODIVA NUMERIC(18) " & _
                  " SET @DESDE = CAST(@FECHADESDE AS DATETIME) " & _
                  " IF @FECHAHASTA <> '' SET @HASTA = CAST(@FECHAHASTA AS DATETIME) " & _
                  " SET @MENSUAL = -1 SET @DIAS = 30 " & _
                  " SELECT @MENSUAL = ISNULL(MOVI20, -1), @DIAS = ISNULL(DIASLABORALES, 30) FROM SUELDOCONFIG WHERE CODEMPRESA = @CODEMPRESA " & _
                  " IF @DIAS <= 0 SET @DIAS = 30 " & _
                  " SELECT @CODMONEDA = CODMONEDA, @CODIVA = CODIVA FROM SALARIO WHERE CODEMPLEADO = @CODEMPLEADO " & _
                  "    AND FECHAVIGENCIADESDE = (SELECT MAX(FECHAVIGENCIADESDE) FROM SALARIO WHERE CODEMPLEADO = @CODEMPLEADO) " & _
                  " UPDATE SALARIO SET FECHAVIGENCIAHASTA = DATEADD(DAY, -1, @DESDE), TIPOSALARIO = 0, CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() " & _
                  "  WHERE CODEMPLEADO = @CODEMPLEADO AND FECHAVIGENCIADESDE < @DESDE AND (FECHAVIGENCIAHASTA IS NULL OR FECHAVIGENCIAHASTA >= @DESDE) " & _
                  " SET @CODSALARIO = (SELECT ISNULL(MAX(CODSALARIO), 0) + 1 FROM SALARIO) " & _
                  " INSERT INTO SALARIO(CODSALARIO, CODEMPLEADO, CODEMPRESA, CODTIPOSALARIO, IMPORTE, IMPORTEDIARIO, TIPOSALARIO, " & _
                  "                     FECHAVIGENCIADESDE, FECHAVIGENCIAHASTA, CODMONEDA, CODIVA, CODUSUARIO, FECGRA) " & _
                  " VALUES (@CODSALARIO, @CODEMPLEADO, @CODEMPRESA, @CODTIPOSALARIO, @IMPORTE, " & _
                  "         CASE WHEN @CODLIQUIDACION = @MENSUAL THEN ROUND(@IMPORTE / @DIAS, 2) ELSE @IMPORTE END, 1, " & _
                  "         @DESDE, @HASTA, @CODMONEDA, @CODIVA, @CODUSUARIO, GETDATE())"
            For p = 0 To dtProceso.Rows.Count - 1
                cmd.CommandText = sql
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@FECHADESDE", fechaDesde)
                cmd.Parameters.AddWithValue("@FECHAHASTA", fechaHasta)
                cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
                cmd.Parameters.AddWithValue("@CODEMPLEADO", dtProceso.Rows(p).Item("CODEMPLEADO"))
                cmd.Parameters.AddWithValue("@CODLIQUIDACION", dtProceso.Rows(p).Item("CODLIQUIDACION"))
                cmd.Parameters.AddWithValue("@CODTIPOSALARIO", dtProceso.Rows(p).Item("CODTIPOSALARIO"))
                cmd.Parameters.AddWithValue("@IMPORTE", monto)
                cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
                cmd.ExecuteNonQuery()
                barra.Value = p + 1
            Next
            cmd.CommandText = "UPDATE CATEGORIASALARIO SET IMPORTE = @IMPORTE, CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() WHERE CODCATEGORIASALARIO = @CODCATEGORIA"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@IMPORTE", monto)
            cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
            cmd.Parameters.AddWithValue("@CODCATEGORIA", dtProceso.Rows(0).Item("CODCATEGORIASALARIO"))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Proceso Sueldo", numCategoria, desCategoria & ": " & CStr(monto) & " desde " & fechaDesde, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return "Se ha generado el sueldo de " & dtProceso.Rows.Count & " empleado(s)"
        Catch ex As Exception
            Try
                myTrans.Rollback("GeneracionSueldo")
            Catch
            End Try
            Return "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally
            cmd.Parameters.Clear()
            barra.Value = 0
            ser.Cerrar(sqlc)
        End Try
    End Function

End Class
