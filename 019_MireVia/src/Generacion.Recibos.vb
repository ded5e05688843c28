Imports System.Data.SqlClient
Imports BD
Imports System.Windows.Forms

Partial Public Class Generacion

    Public Function PROCESARRECIBO(ByVal TipoGeneracion As String, ByVal FECHA As String, ByVal COMPROBANTE As String, _
            ByVal NUMERO As String, ByVal CODCOBRADOR As Long, ByVal CODFORMACOBRO As Long, ByVal CODEMPRESA As Long, _
            ByVal CODSUCURSAL As Long, ByVal CODUSUARIO As Long, ByVal MONEDA1 As String, ByVal MONEDA2 As String, _
            ByVal barra As ProgressBar, Optional ByVal nro As Form = Nothing) As String

        Dim resultado As String = Nothing
        Dim sCODMONEDA As String = Nothing
        Dim sCODMONEDA1 As String = Nothing
        Dim sCODMONEDA2 As String = Nothing
        Dim NUMRECIBO As String = Nothing
        Dim NUMERORECIBOS As String = Nothing
        Dim DIFERENCIA As Decimal = 0

        FECHA = Replace(FECHA, "'", "''")

        dtProceso.Rows.Clear()

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ProcesarRecibos")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@TIPOGENERACION", TipoGeneracion)
        cmd.Parameters.AddWithValue("@COMPROBANTE", COMPROBANTE)

        sCODMONEDA = funcion.Descripcion_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", MONEDA1, CODEMPRESA)
        sCODMONEDA2 = funcion.Descripcion_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", MONEDA2, CODEMPRESA)
        sqlInsertar = ""

        Try
            sql = ""
            sql = " SELECT E.CODCLIENTE AS CLIENTE, RH.CODAFECTADA, RH.CODNUMEROCUOTA, RH.CODVENTA,  " & vbCrLf & _
                  " RTRIM(RH.TIPO) AS TIPO, RH.IMPORTETOTAL AS IMPORTETOTAL, RH.IMPORTEAFECTADO AS IMPORTEAFECTADO,  " & vbCrLf & _
                  " 0 AS COTIZACION1, 0 AS COTIZACION2, V.CODCOMPROBANTE, 1 AS ORDEN " & vbCrLf & _
                  " FROM FACTURAAFECTADARRHH RH  " & vbCrLf & _
                  " INNER JOIN  EMPLEADO E ON RH.CODEMPLEADO = E.CODEMPLEADO  " & vbCrLf & _
                  " INNER JOIN SUCURSAL S ON E.CODSUCURSAL = S.CODSUCURSAL " & vbCrLf & _
                  " INNER JOIN VENTAS V ON RH.CODVENTA = V.CODVENTA   " & vbCrLf & _
                  " WHERE RH.FECHAGENERACION <= '" & FECHA & "' AND RH.CODEMPRESA = " & CODEMPRESA & " " & vbCrLf & _
                  " AND RH.GENERADO NOT IN (2) AND RH.TIPO = 'D' AND S.TIPO = @TIPOGENERACION " & vbCrLf & _
                  " UNION ALL " & vbCrLf & _
                  " SELECT E.CODCLIENTE AS CLIENTE, RH.CODAFECTADA, RH.CODNUMEROCUOTA, RH.CODVENTA, " & vbCrLf & _
                  " RTRIM(RH.TIPO) AS TIPO, RH.IMPORTETOTAL AS IMPORTETOTAL, RH.IMPORTEAFECTADO AS IMPORTEAFECTADO, " & vbCrLf & _
                  " 0 AS COTZACION1, 0 AS COTIZACION2, P.CODCOMPROBANTE, 1 AS ORDEN " & vbCrLf & _
                  " FROM FACTURAAFECTADARRHH RH " & vbCrLf & _
                  " INNER JOIN EMPLEADO E ON RH.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " INNER JOIN SUCURSAL S ON E.CODSUCURSAL = S.CODSUCURSAL " & vbCrLf & _
                  " INNER JOIN PAGARE P ON RH.CODVENTA = P.CODPAGARE " & vbCrLf & _
                  " WHERE RH.FECHAGENERACION <= '" & FECHA & "' AND RH.CODEMPRESA = " & CODEMPRESA & " " & vbCrLf & _
                  " AND RH.GENERADO NOT IN (2) AND RH.TIPO = 'P'  AND S.TIPO = @TIPOGENERACION  " & vbCrLf & _
                  " UNION ALL " & vbCrLf & _
                  " SELECT MAX(E.CODCLIENTE) AS CLIENTE, 0 AS CODAFECTADA, 0 AS NUMEROCUOTA, 0 AS CODVENTA, " & vbCrLf & _
                  " '' AS TIPO, SUM(RH.IMPORTEAFECTADO) AS IMPORTETOTAL, SUM(RH.IMPORTEAFECTADO) AS IMPORTEAFECTADO, " & vbCrLf & _
                  " ISNULL((SELECT FACTORCOBRO FROM COTIZACION WHERE FECHAMOVIMIENTO = (SELECT MAX(FECHAMOVIMIENTO) AS MAXIMO " & vbCrLf & _
                  " FROM COTIZACION WHERE CODEMPRESA = " & CODEMPRESA & "  AND CODMONEDA = " & sCODMONEDA & "  " & vbCrLf & _
                  " AND FECHAMOVIMIENTO <=  '" & FECHA & "')AND CODEMPRESA = " & CODEMPRESA & "  AND CODMONEDA = " & sCODMONEDA & " ), 0) AS COTIZACION1, " & vbCrLf & _
                  " ISNULL((SELECT FACTORCOBRO FROM COTIZACION WHERE FECHAMOVIMIENTO = (SELECT MAX(FECHAMOVIMIENTO) AS MAXIMO " & vbCrLf & _
                  " FROM COTIZACION WHERE CODEMPRESA = " & CODEMPRESA & "  AND CODMONEDA = " & sCODMONEDA2 & " " & vbCrLf & _
                  " AND FECHAMOVIMIENTO <=  '" & FECHA & "')AND CODEMPRESA = " & CODEMPRESA & " AND CODMONEDA = " & sCODMONEDA2 & "), 0) AS COTIZACION2, " & vbCrLf & _
                  " 0 AS CODCOMPROBANTE, 2 AS ORDEN " & vbCrLf & _
                  " FROM FACTURAAFECTADARRHH RH " & vbCrLf & _
                  " INNER JOIN  EMPLEADO E ON RH.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                  " INNER JOIN SUCURSAL S ON E.CODSUCURSAL = S.CODSUCURSAL " & vbCrLf & _
                  " WHERE RH.FECHAGENERACION <= '" & FECHA & "' AND RH.CODEMPRESA = " & CODEMPRESA & " " & vbCrLf & _
                  " AND RH.GENERADO NOT IN (2)  AND S.TIPO = @TIPOGENERACION  " & vbCrLf & _
                  " GROUP BY E.CODCLIENTE " & vbCrLf & _
                  " ORDER BY E.CODCLIENTE, ORDEN DESC "

            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            dtProceso.Rows.Clear()
            da.Fill(dtProceso)

            NUMERORECIBOS = ""

            Dim hh As Integer = 0

            Dim scodcomprobante As String = Nothing
            Dim snumerocomp As String = Nothing
            Dim srango As String = Nothing

            sqlInsertar = "DECLARE @CODIGO NUMERIC(18) " & vbCrLf & _
                          " DECLARE @ACODIGO NUMERIC(18) " & vbCrLf & _
                          " DECLARE @XCODIGO NUMERIC(18) " & vbCrLf & _
                          " DECLARE @YCODIGO NUMERIC(18) "

            If dtProceso.Rows.Count = 0 Then
                resultado = "No existen Recibos Pendientes que Generar"
                GoTo salir
            End If

            If barra.Parent.Visible = False Then
                barra.Maximum = dtProceso.Rows.Count
                barra.Step = 1
                barra.Value = 0
                barra.Parent.Visible = True
            End If

            For p = 0 To dtProceso.Rows.Count - 1
                barra.Value = p

                '----NUMERO DE RECIBO
                If p = 0 Then
                    NUMRECIBO = NUMERO
                    NUMERORECIBOS = NUMERO

                ElseIf dtProceso.Rows(p)("ORDEN") = 2 Then
                    hh = hh + 1
                    NUMRECIBO = NUMERO + hh
                End If

                srango = funcion.Descripcion_Tabla("ISNULL(RANGO2, 0)", "NUMERORECIBO", "CODCOBRADOR = " & CODCOBRADOR & "  AND CODCOMPROBANTE", COMPROBANTE, CODEMPRESA)

                '---VALIDAMOS SI EL NUMERO CORRESPONDE AL RANGO ASIGNADO PARA ESTE RECIBO
                If CType(NUMRECIBO, Decimal) > CType(srango, Decimal) Then
                    If MsgBox("Debe Asignar un Nuevo Rango de Comprobante" & vbCrLf & "Desea Continuar? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Generación de Recibos") = MsgBoxResult.Yes Then
                        nro.ShowDialog()
                        If nro.DialogResult = Windows.Forms.DialogResult.Cancel Then
                            NUMRECIBO = funcion.Descripcion_Tabla("ISNULL(ULTIMO, 0) + 1", "NUMERORECIBO", "CODCOBRADOR = " & CODCOBRADOR & "  AND CODCOMPROBANTE", COMPROBANTE, CODEMPRESA)
                            '---VALIDAMOS SI EL NUMERO CORRESPONDE A ALGUN ASIGNADO ANTERIORMENTE A ESE RECIBO
                            If CType(NUMRECIBO, Decimal) >= CType(NUMERORECIBOS, Decimal) And CType(NUMRECIBO, Decimal) <= CType(srango, Decimal) Then
                                resultado = "Ha ocurrido un error! Por favor verifique el Rango de Comprobante."
                                GoTo salir
                            Else
                                NUMERO = NUMRECIBO
                                hh = 0
                            End If
                            srango = funcion.Descripcion_Tabla("ISNULL(RANGO2, 0)", "NUMERORECIBO", "CODCOBRADOR = " & CODCOBRADOR & "  AND CODCOMPROBANTE", COMPROBANTE, CODEMPRESA)
                        Else
                            resultado = "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                            GoTo salir
                        End If
                    Else
                        resultado = "El proceso de Generación ha sido cancelado."
                        GoTo salir
                    End If
                End If

                scodcomprobante = funcion.Descripcion_Tabla("ISNULL(CODCOMPROBANTE, 0)", "COBRANZAS", "CODCOMPROBANTE", COMPROBANTE, CODEMPRESA)
                snumerocomp = funcion.Descripcion_Tabla("ISNULL(NUMCOMPROBANTE, '')", "COBRANZAS", "NUMCOMPROBANTE = " & CLng(NUMRECIBO) & " AND CODCOMPROBANTE", COMPROBANTE, CODEMPRESA)

                If Not scodcomprobante = 0 And Not snumerocomp = 0 Then
                    resultado = "Verifique, el numero  " & NUMRECIBO & "  de los Numeros ya existe.."
                    GoTo salir
                End If

                sCODMONEDA1 = funcion.Descripcion_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", MONEDA1, CODEMPRESA)
                Dim IMPORTEAFECTADO As String = dtProceso.Rows(p)("IMPORTEAFECTADO")
                IMPORTEAFECTADO = IMPORTEAFECTADO.Replace(".", "")
                IMPORTEAFECTADO = IMPORTEAFECTADO.Replace(",", ".")

                If dtProceso.Rows(p)("ORDEN") = 2 Then
                    Dim COTIZACION1 As String = dtProceso.Rows(p)("COTIZACION1")
                    COTIZACION1 = COTIZACION1.Replace(".", "")
                    COTIZACION1 = COTIZACION1.Replace(",", ".")

                    Dim COTIZACION2 As String = dtProceso.Rows(p)("COTIZACION2")
                    COTIZACION2 = COTIZACION2.Replace(".", "")
                    COTIZACION2 = COTIZACION2.Replace(",", ".")

                    Dim IMPORTETOTAL As String = dtProceso.Rows(p)("IMPORTETOTAL")
                    IMPORTETOTAL = IMPORTETOTAL.Replace(".", "")
                    IMPORTETOTAL = IMPORTETOTAL.Replace(",", ".")

                    Dim CLIENTE As String = dtProceso.Rows(p)("CLIENTE")
                    CLIENTE = funcion.Descripcion_Tabla("ISNULL(RTRIM(APELLIDO) + '  ' + RTRIM(NOMBRE),'')", "CLIENTES", "CODCLIENTE", CLIENTE, CODEMPRESA)
                    CLIENTE = Replace(CLIENTE, "'", "''")

                    sqlInsertar = sqlInsertar & "SET @CODIGO = (SELECT ISNULL(MAX(CODCOBRANZA), 0) + 1 FROM COBRANZAS) " & vbCrLf & _
                                " INSERT INTO COBRANZAS(CODCOBRANZA, MON_CODMONEDA, CODFORCOBRO, " & vbCrLf & _
                                " CODCOMPROBANTE, NUMCOMPROBANTE, TIPCOBRO, IMPORTECOBRO, SALDOCOBRO,FECHACOBRO, TOTALDESCUENTO, " & vbCrLf & _
                                " COTIZACION1, COTIZACION2, COTIZACION1MR, COTIZACION2MR, CODCLIENTE, CODCOBRADOR, MONEDARECIBO, " & vbCrLf & _
                                " CODUSUARIO, CODEMPRESA, CODSUCURSAL, CODMONEDA, FECGRA, VUELTOMR, FECHAPROCESO, IMPORTERECIBO, SALDORECIBO)" & vbCrLf & _
                                " VALUES(@CODIGO, " & sCODMONEDA1 & "," & CODFORMACOBRO & ", " & vbCrLf & _
                                " " & scodcomprobante & ", " & NUMRECIBO & ", '" & 1 & "', " & IMPORTEAFECTADO & ", " & vbCrLf & _
                                " " & IMPORTETOTAL & ", '" & FECHA & "', " & vbCrLf & _
                                " 0, " & COTIZACION1 & ", " & COTIZACION2 & ", " & vbCrLf & _
                                " " & COTIZACION1 & " , " & COTIZACION2 & " , " & vbCrLf & _
                                " " & dtProceso.Rows(p)("CLIENTE") & ", " & CODCOBRADOR & ", " & sCODMONEDA1 & ", " & CODUSUARIO & ", " & CODEMPRESA & ", " & CODSUCURSAL & ", " & vbCrLf & _
                                " " & sCODMONEDA1 & ", GETDATE(), " & 0 & ", '" & FECHA & "', " & IMPORTEAFECTADO & ", 0)" & vbCrLf

                    sqlInsertar = sqlInsertar & " INSERT INTO CAJAFACTURASCREDITO(CODCOBRANZA, MON_CODMONEDA, CODFORCOBRO) " & vbCrLf & "VALUES(@CODIGO, " & sCODMONEDA1 & "," & CODFORMACOBRO & ") " & vbCrLf

                    sqlInsertar = sqlInsertar & "SET @YCODIGO = (SELECT ISNULL(MAX(CODDEFINIDO),0) + 1 FROM DEFINIDOS) " & vbCrLf & _
                                " INSERT INTO DEFINIDOS(CODDEFINIDO , CODCOBRANZA, CODMONEDA, CODFORCOBRO, DESDEFINIDO, IMPORTE) " & vbCrLf & _
                                " VALUES(@YCODIGO, @CODIGO , " & sCODMONEDA1 & ", " & CODFORMACOBRO & ", " & vbCrLf & _
                                " '" & CLIENTE & "', " & IMPORTEAFECTADO & ")" & vbCrLf

                ElseIf dtProceso.Rows(p)("TIPO") = "D" Then
                    sqlInsertar = sqlInsertar & "SET @ACODIGO = (SELECT ISNULL(MAX(CODAFECTADA),0) + 1 FROM FACTURAAFECTADA) " & vbCrLf & _
                                " INSERT INTO FACTURAAFECTADA(CODAFECTADA, CODCOBRANZA, CODVENTA, CODNUMEROCUOTA, CODMONEDA, " & vbCrLf & _
                                " CODFORCOBRO, IMPORTE, CODUSUARIO, CODEMPRESA, FECGRA) " & vbCrLf & _
                                " VALUES(@ACODIGO, @CODIGO , " & dtProceso.Rows(p)("CODVENTA") & ", " & dtProceso.Rows(p)("CODNUMEROCUOTA") & ", " & vbCrLf & _
                                " " & sCODMONEDA1 & ", " & CODFORMACOBRO & ", " & vbCrLf & _
                                " " & IMPORTEAFECTADO & ", " & CODUSUARIO & ", " & CODEMPRESA & ", Getdate())" & vbCrLf

                    If dtProceso.Rows(p)("IMPORTEAFECTADO") < dtProceso.Rows(p)("IMPORTETOTAL") Then
                        DIFERENCIA = dtProceso.Rows(p)("IMPORTETOTAL") - dtProceso.Rows(p)("IMPORTEAFECTADO")
                    Else
                        DIFERENCIA = 0
                    End If

                    Dim DIFERENCIA2 As String = DIFERENCIA
                    DIFERENCIA2 = DIFERENCIA2.Replace(".", "")
                    DIFERENCIA2 = DIFERENCIA2.Replace(",", ".")

                    sqlInsertar = sqlInsertar & "UPDATE FACTURACOBRAR SET SALDOCUOTA = " & DIFERENCIA2 & " " & vbCrLf & _
                                " WHERE CODVENTA = " & dtProceso.Rows(p)("CODVENTA") & " AND CODNUMEROCUOTA = " & dtProceso.Rows(p)("CODNUMEROCUOTA") & " " & vbCrLf

                    sqlInsertar = sqlInsertar & "UPDATE FACTURAAFECTADARRHH SET CODCOBRANZA = @CODIGO, CODFORCOBRO = " & CODFORMACOBRO & ", " & vbCrLf & _
                                " CODMONEDA = " & sCODMONEDA1 & ", GENERADO = " & 2 & " WHERE CODVENTA = " & dtProceso.Rows(p)("CODVENTA") & " " & vbCrLf & _
                                " AND CODAFECTADA = " & dtProceso.Rows(p)("CODAFECTADA") & " " & vbCrLf

                Else
                    sqlInsertar = sqlInsertar & "SET @XCODIGO = (SELECT ISNULL(MAX(CODAFECTADA2),0) + 1 FROM FACTURAAFECTADA2) " & vbCrLf & _
                                " INSERT INTO FACTURAAFECTADA2(CODAFECTADA2, CODCOBRANZA, CODPAGARE, NUMEROCUOTA, CODMONEDA, CODFORCOBRO, " & vbCrLf & _
                                " IMPORTE, CODUSUARIO, CODEMPRESA, FECGRA) " & vbCrLf & _
                                " VALUES(@XCODIGO, @CODIGO, " & dtProceso.Rows(p)("CODVENTA") & ", " & dtProceso.Rows(p)("CODNUMEROCUOTA") & ", " & vbCrLf & _
                                " " & sCODMONEDA1 & ", " & CODFORMACOBRO & ", " & vbCrLf & _
                                " " & IMPORTEAFECTADO & ", " & CODUSUARIO & ", " & CODEMPRESA & ", Getdate())" & vbCrLf

                    If dtProceso.Rows(p)("IMPORTEAFECTADO") < dtProceso.Rows(p)("IMPORTETOTAL") Then
                        DIFERENCIA = dtProceso.Rows(p)("IMPORTETOTAL") - dtProceso.Rows(p)("IMPORTEAFECTADO")
                    Else
                        DIFERENCIA = 0
                    End If

                    Dim DIFERENCIA2 As String = DIFERENCIA
                    DIFERENCIA2 = DIFERENCIA2.Replace(".", "")
                    DIFERENCIA2 = DIFERENCIA2.Replace(",", ".")

                    sqlInsertar = sqlInsertar & "UPDATE PAGARECUOTAS SET SALDO = " & DIFERENCIA2 & " " & vbCrLf & _
                                " WHERE CODPAGARE = " & dtProceso.Rows(p)("CODVENTA") & " AND NUMEROCUOTA = " & dtProceso.Rows(p)("CODNUMEROCUOTA") & " " & vbCrLf

                    sqlInsertar = sqlInsertar & "UPDATE PAGARE SET SALDOPAGARE = " & DIFERENCIA2 & " " & vbCrLf & _
                                " WHERE CODPAGARE = " & dtProceso.Rows(p)("CODVENTA") & " " & vbCrLf

                    sqlInsertar = sqlInsertar & "UPDATE FACTURAAFECTADARRHH SET CODCOBRANZA = @CODIGO, CODFORCOBRO = " & CODFORMACOBRO & ", " & vbCrLf & _
                                " CODMONEDA = " & sCODMONEDA1 & ", GENERADO = " & 2 & " WHERE CODVENTA = " & dtProceso.Rows(p)("CODVENTA") & " " & vbCrLf & _
                                " AND CODAFECTADA = " & dtProceso.Rows(p)("CODAFECTADA") & " " & vbCrLf

                End If
            Next

            cmd.Parameters.AddWithValue("@ULTIMO", NUMRECIBO)
            sqlInsertar = sqlInsertar & "UPDATE NUMERORECIBO SET ULTIMO = @ULTIMO " & vbCrLf & _
                          " WHERE CODCOMPROBANTE = @COMPROBANTE " & vbCrLf & _
                          " AND CODCOBRADOR = " & CODCOBRADOR & " AND CODEMPRESA = " & CODEMPRESA & ""

            cmd.CommandText = sqlInsertar
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            resultado = "El Proceso de Generación ha terminado"

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ProcesarRecibos")
            Catch ex1 As Exception
                If Not myTrans.Connection Is Nothing Then
                    resultado = "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
                    GoTo salir
                End If
            End Try
            resultado = "Ha ocurrido un error! El proceso de Generación ha sido cancelado."
        Finally
            barra.Parent.Visible = False
            ser.Cerrar(sqlc)
        End Try
salir:
        Return resultado
    End Function

End Class
