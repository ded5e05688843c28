Imports System.Data.SqlClient
Imports System.Math
Imports BD.SERVER
Imports Funcion.Funciones
Partial Public Class Generacion

#Region " Metodos"


    Public Function TipoImporteBonificacion(ByVal empleado As Long, ByVal fecha As String, ByVal porcentaje As String, _
                                   ByVal HORASLABORALES As String, ByVal DIASLABORALES As String, ByVal DIASHABILES As Decimal, ByVal canDecimales As Integer, _
                                   ByVal codEmpresa As Long) As String

        porcentaje = porcentaje.Replace(".", "")
        porcentaje = porcentaje.Replace(",", ".")
        sql = ""
        sql = " DECLARE @CODEMPLEADO AS NUMERIC(18), " & _
                   " @CODEMPRESA AS NUMERIC(18), " & _
                   " @FECHAMOV AS DATETIME, " & _
                   " @FECHAINICIO AS DATETIME, " & _
                   " @FECHAINGRESOIPS AS DATETIME, " & _
                   " @FECHAULTIMO AS DATETIME, " & _
                   " @PORCENTAJE AS NUMERIC(18, 5), " & _
                   " @IMPORTEMINIMO AS NUMERIC(18, 5), " & _
                   " @IMPORTEVIGENTE AS NUMERIC(18,5), " & _
                   " @CANTIDADHIJOS AS NUMERIC(9), " & _
                   " @HORASLABORALES NUMERIC(18,5), " & _
                   " @DIASLABORALES NUMERIC(18,5), " & _
                   " @DIASHABILES NUMERIC(18,5), " & _
                   " @CANDECIMALES AS NUMERIC(5) " & _
 " SET @CODEMPLEADO = " & empleado & " " & _
 " SET @CODEMPRESA = " & codEmpresa & " " & _
 " SET @PORCENTAJE = @PPORCENTAJE " & _
 " SET @CANDECIMALES = " & canDecimales & " " & _
 " SET @HORASLABORALES = @PHORASLABORALES " & _
 " SET @DIASLABORALES = @PDIASLABORALES " & _
 " SET @DIASHABILES = " & DIASHABILES.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & _
 " SET @FECHAINICIO = '01/' + CAST(MONTH(@PFECHA) AS VARCHAR(2)) + '/' + CAST(YEAR(@PFECHA) AS VARCHAR (4)) " & _
 " SET @FECHAMOV = CAST(@PFECHA AS DATETIME) " & _
 " IF MONTH(@PFECHA) = 1 OR MONTH(@PFECHA) = 3 OR MONTH(@PFECHA) = 5 " & _
 " OR MONTH(@PFECHA) = 7 OR MONTH(@PFECHA) = 8 OR MONTH(@PFECHA) = 10 " & _
 " OR MONTH(@PFECHA) = 12  BEGIN  SET @FECHAMOV = '31/' +" & _
 " CAST(MONTH(@PFECHA) AS VARCHAR(2)) + '/' + CAST(YEAR(@PFECHA) AS VARCHAR (4))  END  ELSE IF MONTH(@PFECHA) = 4" & _
 " OR MONTH(@PFECHA) = 6  OR MONTH(@PFECHA) = 9 OR MONTH(@PFECHA) = 11  BEGIN  SET @FECHAMOV = '30/' +" & _
 " CAST(MONTH(@PFECHA) AS VARCHAR(2)) + '/' + CAST(YEAR(@PFECHA) AS VARCHAR (4))  END  ELSE IF YEAR(@FECHAMOV)% 4 = 0   BEGIN  SET @FECHAMOV = '29/' +" & _
 " CAST(MONTH(@PFECHA) AS VARCHAR(2)) + '/' + CAST(YEAR(@PFECHA) AS VARCHAR (4))  END  ELSE  BEGIN  SET @FECHAMOV = '28/' +" & _
 " CAST(MONTH(@PFECHA) AS VARCHAR(2)) + '/' + CAST(YEAR(@PFECHA) AS VARCHAR (4))  END " & _
" SET @FECHAULTIMO = @FECHAMOV " & _
" SET @IMPORTEMINIMO = ISNULL((SELECT IMPORTE AS IMPORTE " & _
" FROM SALARIOSMINIMOS S " & _
" WHERE CODEMPRESA = @CODEMPRESA " & _
" AND @FECHAMOV >= FECHADESDE " & _
" AND @FECHAMOV <= ISNULL(FECHAHASTA, @FECHAMOV)), 0) " & _
" SET @CANTIDADHIJOS = ISNULL((SELECT COUNT(*) FROM HIJOS " & _
" WHERE CODEMPLEADO = @CODEMPLEADO " & _
" AND ((DATEDIFF(YEAR, FECHANACIMIENTO, @FECHAMOV) < 17) " & _
" AND FECHANACIMIENTO <= @FECHAMOV " & _
" OR " & _
" (DATEDIFF(YEAR, FECHANACIMIENTO, @FECHAMOV) = 17 " & _
" AND MONTH(FECHANACIMIENTO) >= MONTH(@FECHAMOV)))), 0) " & _
" /* SE COMPARA EL SALARIO QUE PERCIBE EL EMPLEADO CON EL SALARIO MINIMO " & _
" LEGAL QUE NO SUPERE EL 200% O SEA QUE NO SEA MAYOR A 2 SALARIO MINIMO LEGAL */ " & _
" SET @IMPORTEVIGENTE = ISNULL(dbo.fnImporteSalario(@CODEMPLEADO,@FECHAINICIO,@FECHAMOV, " & _
" @HORASLABORALES,@DIASLABORALES,@CANDECIMALES,@FECHAULTIMO),0) " & _
" SELECT @IMPORTEMINIMO AS IMPORTEMINIMO, @IMPORTEVIGENTE AS SALARIO, @CANTIDADHIJOS AS CANTIDADHIJOS, " & _
" (ROUND((@IMPORTEMINIMO * @PORCENTAJE / 100), @CANDECIMALES) * @CANTIDADHIJOS) AS IMPORTE " & _
 " WHERE @IMPORTEVIGENTE < (@IMPORTEMINIMO * 2) AND @IMPORTEVIGENTE > 0 "

        Try
            cmd.Parameters.Clear()
            cmd.Parameters.Add("@PFECHA", SqlDbType.VarChar).Value = If(fecha, "")
            cmd.Parameters.Add("@PPORCENTAJE", SqlDbType.VarChar).Value = If(porcentaje, "")
            cmd.Parameters.Add("@PHORASLABORALES", SqlDbType.VarChar).Value = If(HORASLABORALES, "")
            cmd.Parameters.Add("@PDIASLABORALES", SqlDbType.VarChar).Value = If(DIASLABORALES, "")
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            Dim separador As Char = "?"
            importe = 0
            If dr.HasRows Then
                dr.Read()
                importe = Round(dr("IMPORTE"), canDecimales)
                Return importe & separador & dr("CANTIDADHIJOS")
            Else
                Return 0
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Throw
        Finally
            If cmd IsNot Nothing Then cmd.Parameters.Clear()
            dr.Close()
        End Try
        Return 0
    End Function


    Public Function TipoDescuentoCtacte(ByVal empleado As Long, ByVal Fechadesde As String, ByVal FechaHasta As String, ByVal FechaMovimiento As String, _
                                   ByVal opcion As Integer, ByVal canDecimales As Integer, ByVal codEmpresa As Long) As Decimal
        If opcion = 1 Then
            sql = ""
            sql = " DECLARE @EMPRE NUMERIC(9), @CODCLIENTE  NUMERIC(18) " & _
                    " SET @EMPRE = " & codEmpresa & " " & _
                    " SET @CODCLIENTE = " & empleado & " " & _
                    " SELECT 'D' AS DEBITO, ISNULL(SUM(FA.SALDOCUOTA * V.COTIZACION1),0)  AS TOTALSALDO " & _
                    " FROM FACTURACOBRAR FA " & _
                    " INNER JOIN VENTAS V ON FA.CODVENTA = V.CODVENTA " & _
                    " INNER JOIN CLIENTES C ON V.CODCLIENTE = C.CODCLIENTE " & _
                    " WHERE C.CODCLIENTE = @CODCLIENTE " & _
                    " AND FA.SALDOCUOTA > 0 AND V.FECHAVENTA <= @PFECHAHASTA AND FA.CODEMPRESA = @EMPRE " & _
                    " AND CODNUMEROCUOTA IN (SELECT MIN(CODNUMEROCUOTA) FROM FACTURACOBRAR FA " & _
                    " WHERE FA.CODVENTA = V.CODVENTA AND C.CODCLIENTE =V.CODCLIENTE AND C.CODCLIENTE = @CODCLIENTE  AND FA.CODEMPRESA = @EMPRE AND FA.SALDOCUOTA > 0" & _
                    " GROUP BY FA.CODVENTA) " & _
                    " UNION ALL " & _
                    " SELECT 'P' as DEBITO, ISNULL(SUM(PC.SALDO*P.COTIZACION1),0) AS TOTALSALDO " & _
                    " FROM PAGARECUOTAS PC " & _
                    " INNER JOIN PAGARE P ON PC.CODPAGARE = P.CODPAGARE " & _
                    " WHERE PC.SALDO <> 0 AND P.CODCLIENTE = @CODCLIENTE AND P.CODEMPRESA = @EMPRE " & _
                    " AND PC.NUMEROCUOTA IN (SELECT MIN(NUMEROCUOTA) FROM PAGARECUOTAS PC " & _
                    " INNER JOIN PAGARE P ON P.CODPAGARE = PC.CODPAGARE " & _
                    " WHERE PC.SALDO <> 0 AND P.CODCLIENTE = @CODCLIENTE AND P.FECHAEMISION <= @PFECHAHASTA AND P.CODEMPRESA = @EMPRE) "
        ElseIf opcion = 2 Then
            sql = ""
            sql = " DECLARE @EMPRE NUMERIC(9), @CODCLIENTE  NUMERIC(18) " & _
                    " SET @EMPRE = " & codEmpresa & " " & _
                    " SET @CODCLIENTE = " & empleado & " " & _
                    " SELECT 'D' as DEBITO, ISNULL(SUM(FA.SALDOCUOTA*V.COTIZACION1),0) AS TOTALSALDO " & _
                    " FROM FACTURACOBRAR FA, VENTAS V " & _
                    " WHERE FA.CODVENTA = V.CODVENTA AND FA.SALDOCUOTA <> 0 " & _
                    " AND V.CODCLIENTE = @CODCLIENTE AND V.CODEMPRESA = @EMPRE AND FA.FECHAVCTO <= @PFECHAHASTA " & _
                    " UNION ALL " & _
                    " SELECT 'P' as DEBITO, ISNULL(SUM(PC.SALDO*P.COTIZACION1),0) AS TOTALSALDO " & _
                    " FROM PAGARECUOTAS PC, PAGARE P " & _
                    " WHERE PC.CODPAGARE = P.CODPAGARE AND PC.SALDO <> 0 " & _
                    " AND P.CODCLIENTE = @CODCLIENTE AND P.CODEMPRESA = @EMPRE AND PC.FECVENCIMIENTO <= @PFECHAHASTA "
        Else
            sql = ""
            sql = " DECLARE @EMPRE NUMERIC(9), @CODCLIENTE  NUMERIC(18) " & _
                  " SET @EMPRE = " & codEmpresa & " " & _
                  " SET @CODCLIENTE = " & empleado & " " & _
                  " SELECT 'D' as DEBITO, ISNULL(SUM(FA.SALDOCUOTA*V.COTIZACION1),0) AS TOTALSALDO " & _
                    " FROM FACTURACOBRAR FA, VENTAS V " & _
                    " WHERE FA.CODVENTA = V.CODVENTA " & _
                    " AND FA.SALDOCUOTA <> 0 AND V.CODCLIENTE = @CODCLIENTE AND V.CODEMPRESA = @EMPRE " & _
                    " AND FA.FECHAVCTO BETWEEN CAST(@PFECHADESDE AS DATETIME) AND CAST(@PFECHAHASTA AS DATETIME) " & _
                    " UNION ALL " & _
                    " SELECT 'P' as DEBITO, ISNULL(SUM(PC.SALDO*P.COTIZACION1),0) AS TOTALSALDO " & _
                    " FROM PAGARECUOTAS PC, PAGARE P " & _
                    " WHERE PC.CODPAGARE = P.CODPAGARE AND PC.SALDO <> 0 AND P.CODCLIENTE = @CODCLIENTE " & _
                    " AND PC.FECVENCIMIENTO BETWEEN CAST(@PFECHADESDE AS DATETIME) AND CAST(@PFECHAHASTA AS DATETIME) " & _
                    " AND P.CODEMPRESA = @EMPRE "
        End If
        Try
            cmd.Parameters.Clear()
            cmd.Parameters.Add("@PFECHADESDE", SqlDbType.VarChar).Value = If(Fechadesde, "")
            cmd.Parameters.Add("@PFECHAHASTA", SqlDbType.VarChar).Value = If(FechaHasta, "")
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            Dim TotalDebito As Decimal = 0
            Dim TotalCredito As Decimal = 0
            While dr.Read
                If dr("DEBITO") = "D" Then
                    TotalDebito = dr("TOTALSALDO")
                Else
                    TotalCredito = dr("TOTALSALDO")
                End If
            End While
            If dr.HasRows Then
                dr.Read()
                importe = Decimal.Add(TotalDebito, TotalCredito)
                Return importe
            Else
                Return 0
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Throw
        Finally
            If cmd IsNot Nothing Then cmd.Parameters.Clear()
            dr.Close()
        End Try
        Return 0
    End Function

    Public Function Comprobar(ByVal condicion As String, ByVal codEmpresa As Long) As Decimal
        ser.Abrir(sqlc)
        cmd.Connection = sqlc
        sql = ""
        sql = " SELECT RH.CODEMPLEADO, E.NUMEMPLEADO, E.NOMBRE + ' ' + E.APELLIDO AS EMPLEADO, " & _
                " D.DESDEPARTAMENTO, DI.DESDIVISION " & _
                " FROM FACTURAAFECTADARRHH RH " & _
                " INNER JOIN EMPLEADO E ON RH.CODEMPLEADO = E.CODEMPLEADO " & _
                " INNER JOIN DEPARTAMENTOEMPRESA D ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO " & _
                " INNER JOIN DIVISIONEMPRESA DI ON E.CODDIVISION = DI.CODDIVISION " & _
                " WHERE RH.GENERADO IN (0,1) " & condicion & " AND RH.CODEMPRESA =  " & codEmpresa & " "
        Try
            cmd.CommandText = sql
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                Return -1
            Else
                Return 0
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            If dr IsNot Nothing Then dr.Close()
            ser.Cerrar(sqlc)
        End Try
        Return 0
    End Function

#End Region


End Class
