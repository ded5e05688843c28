Imports BD
Imports Funcion
Imports System.Data.SqlClient
Partial Public Class Generacion

    Public Function Eliminarprocesocierre(ByVal fecha1 As String, ByVal fecha2 As String, ByVal condiciones As String, ByVal codempresa As Long, ByVal reversion As Long)

        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarCIerre")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try

            sql = ""
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@fecha1", If(fecha1, ""))
            cmd.Parameters.AddWithValue("@fecha2", If(fecha2, ""))
            If reversion = 1 Then
                sql = "DELETE PROCESOCIERRE " +
                " FROM PROCESOCIERRE P WITH(NOLOCK)" +
                " INNER JOIN SUCURSAL SS WITH(NOLOCK) ON P.CODSUCURSAL = SS.CODSUCURSAL " +
                " INNER JOIN EMPLEADO E WITH(NOLOCK) ON P.CODEMPLEADO=E.CODEMPLEADO " +
                " WHERE FECHADESDE =  @fecha1 AND FECHAHASTA = @fecha2 " +
                " " + condiciones + " AND P.TIPOCIERRE = 7 " +
                " AND P.CODEMPRESA = " & codempresa & "   "
                cmd.CommandText = sql
                cmd.CommandTimeout = 999999999
                cmd.ExecuteNonQuery()
                myTrans.Commit()
                Return "La Liquidación Final  se ha revertido correctamente"

            ElseIf reversion = 2 Then


                sql = "DELETE PROCESOCIERRE " +
                " FROM PROCESOCIERRE P WITH(NOLOCK)" +
                " INNER JOIN SUCURSAL SS WITH(NOLOCK) ON P.CODSUCURSAL = SS.CODSUCURSAL " +
                " INNER JOIN EMPLEADO E WITH(NOLOCK) ON P.CODEMPLEADO=E.CODEMPLEADO " +
                " WHERE FECHADESDE =  @fecha1 AND FECHAHASTA = @fecha2 " +
                " " + condiciones + " AND P.TIPOCIERRE in(1,3) " +
                " AND P.CODEMPRESA = " & codempresa & " "
                cmd.CommandText = sql
                cmd.CommandTimeout = 999999999
                cmd.ExecuteNonQuery()
                myTrans.Commit()
                Return "El Proceso se ha revertido correctamente"

            Else

                sql = "DELETE PROCESOCIERRE " +
                " FROM PROCESOCIERRE P WITH(NOLOCK)" +
                " INNER JOIN SUCURSAL SS WITH(NOLOCK) ON P.CODSUCURSAL = SS.CODSUCURSAL " +
                " INNER JOIN EMPLEADO E WITH(NOLOCK) ON P.CODEMPLEADO=E.CODEMPLEADO " +
                " WHERE FECHADESDE =  @fecha1 AND FECHAHASTA = @fecha2 " +
                " " + condiciones + " AND P.TIPOCIERRE in(1,7,3,5) " +
                " AND P.CODEMPRESA = " & codempresa & " "
                cmd.CommandText = sql
                cmd.CommandTimeout = 999999999
                cmd.ExecuteNonQuery()
                myTrans.Commit()
                Return "El Proceso se ha revertido correctamente"

            End If

        Catch ex As Exception
            MsgBox(ex.ToString())
            Try
                myTrans.Rollback("EliminarCIerre")
            Catch ee As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return ("Ha ocurrido un error! El proceso ha sido cancelado.")
                End If
            End Try

            Return ("Ha ocurrido un error! El proceso ha sido cancelado.")
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function
    Public Function validarfechaingresada(ByVal desde As String, ByVal hasta As String, ByVal codempresa As Long,
                                          ByVal condicion As String) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "VerificarCierre")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans


        Try
            sql = ""
            sql = " SELECT FECHADESDE, FECHAHASTA " + vbCrLf +
                " FROM PROCESOCIERRE p " + vbCrLf +
                " INNER JOIN EMPLEADO E ON P.CODEMPLEADO=E.CODEMPLEADO" + vbCrLf +
                " INNER JOIN SUCURSAL S ON P.CODSUCURSAL=S.CODSUCURSAL " + vbCrLf +
                " WHERE ((@desde >= FECHADESDE AND  @hasta <= FECHAHASTA) " + vbCrLf +
                " OR(@desde BETWEEN FECHADESDE AND FECHAHASTA) /* FECHAINICIO*/ " + vbCrLf +
                " OR(@hasta BETWEEN FECHADESDE AND FECHAHASTA)/* FECHAFIN*/ " + vbCrLf +
                " OR(FECHADESDE BETWEEN @desde AND @hasta) " + vbCrLf +
                " OR(FECHAHASTA BETWEEN @desde AND @hasta)) " + vbCrLf +
                " AND TIPOCIERRE = 1 AND P.CODEMPRESA = " & codempresa & " " + condicion + " "

            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@desde", If(desde, ""))
            cmd.Parameters.AddWithValue("@hasta", If(hasta, ""))
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.ToString())
            ' A check that could not be made counts as a clash, so the closing does not go on.
            Try
                myTrans.Rollback("VerificarCierre")
            Catch ee As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return True
                End If
            End Try

            Return True
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    Public Function Totalventas(ByVal fechadesde As String, ByVal fechahasta As String,
                                ByVal condicionesventa As String, ByVal condicionesingreso As String,
                                ByVal codempresa As String) As Decimal
        sql = ""
        sql = " /*TOTAL CANTIDAD POR FECHA*/ " +
            " SELECT MAX(RTRIM(S.DESSUCURSAL)) AS SUCURSAL, CONVERT(VARCHAR(10), MAX(V.FECHAVENTA), 103) AS FECHA, " +
            " CAST(MAX(V.FECHAVENTA) AS DATETIME) AS FECHAORDEN, " +
            " 'VEN' AS TIPO, " +
            " 0 AS DEVOLUCION, " +
            " SUM(VD.CANTIDADVENTA) AS CANTIDAD, " +
            " 0 AS CONTADO, " +
            " 0 AS CREDITO, " +
            " 0 AS PERSONAL " +
            " FROM VENTAS V INNER JOIN SUCURSAL S ON S.CODSUCURSAL = V.CODSUCURSAL " +
            " INNER JOIN VENTASDETALLE VD ON V.CODVENTA = VD.CODVENTA " +
            " INNER JOIN VENDEDOR VE ON V.CODVENDEDOR = VE.CODVENDEDOR " +
            " WHERE V.CODEMPRESA = @codempresa " + condicionesventa + " AND V.ESTADO = 0 " +
            " GROUP BY S.CODSUCURSAL, V.FECHAVENTA " +
            " UNION ALL " +
            " /*VENTAS CONTADO*/ " +
            " SELECT MAX(RTRIM(S.DESSUCURSAL)) AS SUCURSAL, CONVERT(VARCHAR(10), MAX(V.FECHAVENTA), 103) AS FECHA, " +
            " CAST(MAX(V.FECHAVENTA) AS DATETIME) AS FECHAORDEN, " +
            " 'VEN' AS TIPO, " +
            " 0 AS DEVOLUCION, " +
            " 0 AS CANTIDAD, " +
            " (SUM((V.TOTALEXENTA + V.TOTALGRAVADA + V.TOTALIVA - V.TOTALDESCUENTO) * V.COTIZACION1)) AS CONTADO, " +
            " 0 AS CREDITO, " +
            " 0 AS PERSONAL " +
            " FROM VENTAS V INNER JOIN SUCURSAL S ON S.CODSUCURSAL = V.CODSUCURSAL " +
            " INNER JOIN VENDEDOR VE ON V.CODVENDEDOR = VE.CODVENDEDOR " +
            " WHERE V.MODALIDADPAGO = 0 " +
            " AND V.CODEMPRESA = @codempresa " + condicionesventa + " AND V.ESTADO = 0 " +
            " GROUP BY S.CODSUCURSAL, V.FECHAVENTA " +
            " UNION ALL " +
            " /*DEVOLUCIONES*/ " +
            " SELECT MAX(RTRIM(S.DESSUCURSAL)) AS SUCURSAL, CONVERT(VARCHAR(10), MAX(CI.FECINGRESO), 103) AS FECHA, " +
            " CAST(MAX(CI.FECINGRESO) AS DATETIME) AS FECHAORDEN, " +
            " MAX(RTRIM(TF.NUMFORCOBRO)) AS TIPO, " +
            " SUM(CF.IMPORTE * CF.COTIZACION1) AS DEVOLUCION, " +
            " 0 AS CANTIDAD, " +
            " 0 AS CONTADO, " +
            " 0 AS CREDITO, " +
            " 0 AS PERSONAL " +
            " FROM CAJAINGRESOS CI INNER JOIN CAJA CA ON CA.NUMCAJA = CI.NUMCAJA " +
            " INNER JOIN SUCURSAL S ON S.CODSUCURSAL = CA.CODSUCURSAL " +
            " INNER JOIN CAJAFORMACOBRO CF ON CF.CODINGRESO = CI.CODINGRESO " +
            " INNER JOIN TIPOFORMACOBRO TF ON TF.CODFORCOBRO = CF.CODFORCOBRO " +
            " INNER JOIN CAJAFACTURASCOBRADAS CFC ON CFC.CODINGRESO = CI.CODINGRESO " +
            " INNER JOIN VENTAS V ON V.CODVENTA = CFC.CODVENTA " +
            " INNER JOIN VENDEDOR VE ON V.CODVENDEDOR = VE.CODVENDEDOR " +
            " WHERE TIPOINGRESO = 0 " +
            " AND (TF.NUMFORCOBRO = 'NC' OR TF.NUMFORCOBRO = 'NC2') AND CI.CODEMPRESA = @codempresa " + condicionesingreso +
            " GROUP BY S.CODSUCURSAL, CI.FECINGRESO " +
            " UNION ALL " +
            " /*VENTAS CREDITO*/ " +
            " SELECT MAX(RTRIM(S.DESSUCURSAL)) AS SUCURSAL, CONVERT(VARCHAR(10), MAX(V.FECHAVENTA), 103) AS FECHA, " +
            " CAST(MAX(V.FECHAVENTA) AS DATETIME) AS FECHAORDEN, " +
            " 'VEN' AS TIPO, " +
            " 0 AS DEVOLUCION, " +
            " 0 AS CANTIDAD, " +
            " 0 AS CONTADO, " +
            " (SUM((V.TOTALEXENTA + V.TOTALGRAVADA + V.TOTALIVA - V.TOTALDESCUENTO) * V.COTIZACION1)) AS CREDITO, " +
            " 0 AS PERSONAL " +
            " FROM VENTAS V INNER JOIN SUCURSAL S ON S.CODSUCURSAL = V.CODSUCURSAL " +
            " INNER JOIN CLIENTES CL ON CL.CODCLIENTE = V.CODCLIENTE " +
            " INNER JOIN TIPOCLIENTE TC ON TC.CODTIPOCLIENTE = CL.CODTIPOCLIENTE " +
            " INNER JOIN VENDEDOR VE ON V.CODVENDEDOR = VE.CODVENDEDOR " +
            " WHERE V.MODALIDADPAGO = 1 " +
            " AND (TC.NUMTIPOCLIENTE <> 'EMPL' AND TC.NUMTIPOCLIENTE <> 'CPER') AND V.CODEMPRESA = @codempresa " + condicionesventa + " AND V.ESTADO = 0 " +
            " GROUP BY S.CODSUCURSAL, V.FECHAVENTA " +
            " UNION ALL " +
            " /*VENTAS CREDITO AL PERSONAL*/ " +
            " SELECT MAX(RTRIM(S.DESSUCURSAL)) AS SUCURSAL, CONVERT(VARCHAR(10), MAX(V.FECHAVENTA), 103) AS FECHA, " +
            " CAST(MAX(V.FECHAVENTA) AS DATETIME) AS FECHAORDEN, " +
            " 'VEN' AS TIPO, " +
            " 0 AS DEVOLUCION, " +
            " 0 AS CANTIDAD, " +
            " 0 AS CONTADO, " +
            " 0 AS CREDITO, " +
            " (SUM((V.TOTALEXENTA + V.TOTALGRAVADA + V.TOTALIVA - V.TOTALDESCUENTO) * V.COTIZACION1)) AS PERSONAL " +
            " FROM VENTAS V INNER JOIN SUCURSAL S ON S.CODSUCURSAL = V.CODSUCURSAL " +
            " INNER JOIN CLIENTES CL ON CL.CODCLIENTE = V.CODCLIENTE " +
            " INNER JOIN TIPOCLIENTE TC ON TC.CODTIPOCLIENTE = CL.CODTIPOCLIENTE " +
            " INNER JOIN VENDEDOR VE ON V.CODVENDEDOR = VE.CODVENDEDOR " +
            " WHERE V.MODALIDADPAGO = 1 " +
            " AND (TC.NUMTIPOCLIENTE = 'EMPL' OR TC.NUMTIPOCLIENTE = 'CPER') AND V.CODEMPRESA = @codempresa " + condicionesventa + " AND V.ESTADO = 0 " +
            " GROUP BY S.CODSUCURSAL, V.FECHAVENTA " +
            " ORDER BY SUCURSAL, FECHAORDEN, TIPO "
        Try
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@codempresa", If(codempresa, ""))
            cmd.CommandText = sql
            dr = cmd.ExecuteReader()
            Dim contado, credito, personal, devolucion As Decimal
            While dr.Read
                contado = contado + dr.Item("CONTADO")
                credito = credito + dr.Item("CREDITO")
                personal = personal + dr.Item("PERSONAL")
                devolucion = devolucion + dr.Item("DEVOLUCION")
            End While
            If dr.HasRows = True Then
                dr.Read()
                importe = (contado + credito) - devolucion
                Return importe
            Else
                Return 0
            End If

        Catch ex As Exception
            MsgBox(ex.ToString())
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try
        Return 0
    End Function

End Class
