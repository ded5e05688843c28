''' <summary>
''' The data of the bank payment screens of salaries, their complements and vacations. A salary is
''' what a month's closing left to pay each employee: the net of the closing's rows in PROCESOCIERRE
''' (IMPORTEMOV added when its SUMARESTA is 1, taken off otherwise), for the closings of the month
''' that pay the salary (TIPOCIERRE 1 and 3, as P_CIERRE_MENSUAL writes them) or, for the screens
''' of the complement (tipo 3), the complement closing (TIPOCIERRE 4, P_CIERRE_COMPLEMENTO).
''' Vacations are the vacation payment movements (the concept PAGOVACACIONES) of the range. The
''' rows go through the layouts of Informes.Pagos.vb: the same accounts, widths and files as the
''' advances and the year-end bonus.
''' </summary>
Partial Public Class Informes

#Region "Pagos de sueldo: datos comunes"

    ''' <summary>
    ''' One row per employee with a net salary above zero in the closings of the kind given whose
    ''' period lies between desde and hasta (dd/MM/yyyy), with the columns of Acreditaciones:
    ''' CODEMPLEADO, NUMEMPLEADO, NOMBRE, APELLIDO, DOCUMENTO, CUENTA, TIPOCUENTA, CARGO, NUMMOVI
    ''' (the closing's code) and IMPORTE (the net). tipo 3 reads the complement closing, any other
    ''' the month's salary closings. condicion is the screen's own filter on E (EMPLEADO) or TL
    ''' (TIPOLIQUIDACION). The company is the one that owns the bank or the account chosen.
    ''' </summary>
    Private Function Liquidaciones(ByVal tipo As Integer, ByVal desde As String, ByVal hasta As String, ByVal banco As String, ByVal cuenta As String, _
                                   Optional ByVal condicion As String = "") As DataTable
        Dim dt As New DataTable("Detalle")
        Dim columnaCuenta As String = ColumnaCuentaBanco(banco)
        sql = "SELECT E.CODEMPLEADO, RTRIM(ISNULL(E.NUMEMPLEADO,'')) AS NUMEMPLEADO, RTRIM(ISNULL(E.NOMBRE,'')) AS NOMBRE, " & vbCrLf & _
        " RTRIM(ISNULL(E.APELLIDO,'')) AS APELLIDO, RTRIM(ISNULL(E.DOCUMENTOIDENTIDAD,'')) AS DOCUMENTO, RTRIM(E." & columnaCuenta & ") AS CUENTA, " & vbCrLf & _
        " ISNULL(RTRIM(TC.NUMTIPOCUENTA),'') AS TIPOCUENTA, ISNULL(RTRIM(CA.DESCARGO),'') AS CARGO, MAX(P.CODCIERRE) AS NUMMOVI," & vbCrLf & _
        " SUM(CASE WHEN P.SUMARESTA = 1 THEN ISNULL(P.IMPORTEMOV, 0) ELSE -ISNULL(P.IMPORTEMOV, 0) END) AS IMPORTE" & vbCrLf & _
        " FROM PROCESOCIERRE P WITH(NOLOCK) INNER JOIN EMPLEADO E WITH(NOLOCK) ON P.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN TIPOLIQUIDACION TL WITH(NOLOCK) ON E.CODLIQUIDACION = TL.CODLIQUIDACION" & vbCrLf & _
        " LEFT JOIN TIPOCUENTA TC WITH(NOLOCK) ON E.CODTIPOCUENTA = TC.CODTIPOCUENTA" & vbCrLf & _
        " LEFT JOIN CARGO CA WITH(NOLOCK) ON E.CODCARGO = CA.CODCARGO" & vbCrLf & _
        " WHERE P.TIPOCIERRE " & If(tipo = 3, "= 4", "IN (1, 3)") & " AND P.FECHADESDE >= @DESDE AND P.FECHAHASTA <= @HASTA" & vbCrLf & _
        " AND ISNULL(RTRIM(E." & columnaCuenta & "),'') NOT IN ('', '0')" & vbCrLf & _
        " AND P.CODEMPRESA IN (SELECT B.CODEMPRESA FROM BANCO B LEFT JOIN CUENTABANCARIA C ON C.CODBANCO = B.CODBANCO" & vbCrLf & _
        "   WHERE B.NUMBANCO = @BANCO OR C.NUMCUENTA = @CUENTA)" & vbCrLf & _
        " " & condicion & vbCrLf & _
        " GROUP BY E.CODEMPLEADO, E.NUMEMPLEADO, E.NOMBRE, E.APELLIDO, E.DOCUMENTOIDENTIDAD, E." & columnaCuenta & ", TC.NUMTIPOCUENTA, CA.DESCARGO" & vbCrLf & _
        " HAVING SUM(CASE WHEN P.SUMARESTA = 1 THEN ISNULL(P.IMPORTEMOV, 0) ELSE -ISNULL(P.IMPORTEMOV, 0) END) > 0" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE"
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@DESDE", FechaSql(desde))
            cmd.Parameters.AddWithValue("@HASTA", FechaSql(If(hasta = "", desde, hasta)))
            cmd.Parameters.AddWithValue("@BANCO", If(banco, ""))
            cmd.Parameters.AddWithValue("@CUENTA", If(cuenta, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dt
    End Function

    ''' <summary>The salary concept (SUELDOCONFIG.MOVI7) of the company that owns the bank or the account.</summary>
    Private Function ConceptoSueldo(ByVal banco As String, ByVal cuenta As String) As Long
        Dim concepto As Object = Nothing
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = "SELECT MAX(S.MOVI7) FROM SUELDOCONFIG S WHERE S.CODEMPRESA IN (SELECT B.CODEMPRESA FROM BANCO B" & _
                              " LEFT JOIN CUENTABANCARIA C ON C.CODBANCO = B.CODBANCO WHERE B.NUMBANCO = @BANCO OR C.NUMCUENTA = @CUENTA)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@BANCO", If(banco, ""))
            cmd.Parameters.AddWithValue("@CUENTA", If(cuenta, ""))
            concepto = cmd.ExecuteScalar()
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return Codigo(concepto)
    End Function

    ''' <summary>The payer of a salary: the company, its bank and the salary concept.</summary>
    Private Function PagadorSueldo(ByVal banco As String, ByVal cuenta As String, Optional ByVal codUsuario As Long = 0) As DataRow
        Return DatosPagador(banco, cuenta, ConceptoSueldo(banco, cuenta), codUsuario)
    End Function

    ''' <summary>The decimals of a currency (MONEDA.DECIMALES), 0 when it has none.</summary>
    Private Function DecimalesMoneda(ByVal codMoneda As Long) As Integer
        Dim decimales As Object = Nothing
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = "SELECT MAX(DECIMALES) FROM MONEDA WHERE CODMONEDA = @MONEDA"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@MONEDA", codMoneda)
            decimales = cmd.ExecuteScalar()
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return CInt(Codigo(decimales))
    End Function

    ''' <summary>A number typed or counted on the screen (days, an amount), 0 when there is none.</summary>
    Private Shared Function Numero(ByVal valor As Object) As Decimal
        If valor Is Nothing OrElse IsDBNull(valor) Then Return 0D
        Return CDec(Val(CStr(valor)))
    End Function

    ''' <summary>
    ''' The ITAU transfer file with the names of the complement screen: one row per employee (TIPO
    ''' "1", the lines of the file) and the control record (TIPO "2") with the total.
    ''' </summary>
    Private Shared Function ArchivoItauComplemento(ByVal itau As DataTable) As DataTable
        Dim dt As DataTable = NuevoDetalle("TIPO", "TIPOREGISTRO", "TIPOTRANSFERENCIA", "CODIGOEMPRESA", "NROCUENTAEMPRESA", "NROBANCO", "NROCUENTAEMPL", "TIPODC", _
                                           "NOMBREEMPLEADO", "MONEDA", "MONTO", "MONTO2", "NRODOCUMENTO", "TIPOFACTURA", "NROFACTURA", "NROCUOTA", "FECHAPROCESO", _
                                           "FECHAPROCESO2", "CONCEPTO", "REFERENCIA", "FECHATRANSACCION", "HORATRANSACCION", "USUARIO", "ESPACIO", "CI")
        For Each r As DataRow In itau.Rows
            dt.Rows.Add(If(CStr(r("ITIREG")) = "D", "1", "2"), r("ITIREG"), r("ITITRA"), r("ICDSRV"), r("ICTDEB"), r("IBCOCR"), r("ICTCRE"), r("ITCRDB"), _
                        r("IORDEN"), r("IMONED"), r("IMTOTR"), r("IMTOT2"), r("INRODO"), r("ITIFAC"), r("INRFAC"), r("INRCUO"), r("IFCHCR"), _
                        r("IFCHC2"), r("ICEPTO"), r("INRREF"), r("IFECCA"), r("IHORCA"), r("IUSUCA"), "", r("CI"))
        Next
        Return dt
    End Function

#End Region

#Region "Pagos de sueldo: salarios y complementos"

    ''' <summary>The Continental debit-and-credit file of the month's salaries, or of their complement with tipo 3 (Aplipago; Banco Regional's BANCO).</summary>
    Public Function InfPagoSalario(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                   ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                   ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                   ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal valor As Object, ByVal canDecimales As Integer, _
                                   ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, _
                                   Optional ByVal condicion As String = "", Optional ByVal tipo As Integer = 1) As DataTable
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return ArchivoContinental(pagos, PagadorSueldo(banco, cuenta, codUsuario), cuenta, fechaAcreditacion, canDecimales)
    End Function

    ''' <summary>The web payment file of the month's salaries, or of their complement with tipo 3 (Webpago).</summary>
    Public Function InfPagoSalarioWeb(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                      ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                      ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                      ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal valor As Object, ByVal canDecimales As Integer, _
                                      ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, _
                                      ByVal condicion As String, ByVal tipo As Integer) As DataTable
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return ArchivoWeb(pagos, PagadorSueldo(banco, cuenta, codUsuario), canDecimales)
    End Function

    ''' <summary>The control list of the month's salaries, or of their complement with tipo 3.</summary>
    Public Function InfControlPagoSueldo(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                         ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                         ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                         ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal dias As Object, ByVal canDecimales As Integer, _
                                         Optional ByVal condicion As String = "", Optional ByVal tipo As Integer = 1, Optional ByVal codBanco As Object = Nothing) As DataSet
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return ListadoControl(pagos, DatosPagador(banco, cuenta, sueldo), fecha1, fechaAcreditacion, fechaProceso, cuenta)
    End Function

    ''' <summary>The request to the bank for the month's salaries, or their complement with tipo 3, with the texts typed on the screen.</summary>
    Public Function InfSolicitud(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                 ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                 ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                 ByVal banco As String, ByVal cuenta As String, ByVal atencion As String, ByVal concepto As String, ByVal valor As Object, ByVal canDecimales As Integer, _
                                 ByVal condicion As String, ByVal tipo As Integer, ByVal referencia As String, ByVal gerente As String, ByVal directorio As String, ByVal texto As String, _
                                 ByVal codBanco As Object) As DataSet
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return Solicitud(pagos, PagadorSueldo(banco, cuenta), fecha1, fechaAcreditacion, fechaProceso, cuenta, atencion, concepto, referencia, gerente, directorio, texto)
    End Function

    ''' <summary>The request to the bank for the month's salaries, without typed texts (Banco Regional, IXBEVO).</summary>
    Public Function InfSolicitud(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                 ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                 ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                 ByVal banco As String, ByVal cuenta As String, ByVal dias As Object, ByVal canDecimales As Integer) As DataSet
        Dim pagos As DataTable = Liquidaciones(1, fecha1, fecha2, banco, cuenta)
        Return Solicitud(pagos, PagadorSueldo(banco, cuenta), fecha1, fechaAcreditacion, fechaProceso, cuenta, "", "", "", "", "", "")
    End Function

    ''' <summary>The Banco Familiar request for the complement (tipo 3) or the month's salaries.</summary>
    Public Function InfSolicitudBancoFamiliar(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                              ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                              ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                              ByVal banco As String, ByVal cuenta As String, ByVal atencion As String, ByVal concepto As String, ByVal valor As Object, ByVal canDecimales As Integer, _
                                              ByVal condicion As String, ByVal tipo As Integer, ByVal referencia As String, ByVal gerente As String, ByVal directorio As String, ByVal texto As String, _
                                              ByVal codBanco As Object) As DataSet
        Return InfSolicitud(fecha1, fecha2, fechaAcreditacion, fechaProceso, ausencia, extraNormal, extraNocturna, extra30, bonificacion, vacaciones, vacacionesCausadas, vacacionesVencidas, aguinaldo, horasLaborales, horas, _
                            diasLaborales, indemnizacion, preaviso, reposo, llegadasTardias, mensual, destajo, jornal, ips, anticipo, _
                            banco, cuenta, atencion, concepto, valor, canDecimales, condicion, tipo, referencia, gerente, directorio, texto, codBanco)
    End Function

    ''' <summary>The Banco Familiar sheet of the complement (tipo 3) or the month's salaries: document, name, account, amount and the total in words.</summary>
    Public Function InfControlPagoSueldoBcoFamiliar(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                    ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                    ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                    ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal valor As Object, ByVal canDecimales As Integer, _
                                                    ByVal condicion As String, ByVal tipo As Integer, ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long) As DataSet
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return ListadoFamiliar(pagos, DatosPagador(banco, cuenta, sueldo, codUsuario), If(tipo = 3, "COMPLEMENTO", "SUELDO"))
    End Function

    ''' <summary>The ITAU control list of the month's salaries, for the employees and kinds of pay of the screen's condition.</summary>
    Public Function InfControlPagoSueldoItau(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                             ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                             ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                             ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal dias As Decimal, ByVal canDecimales As Integer, _
                                             ByVal condicion As String, ByVal tipo As Integer, ByVal codBanco As Object, ByVal concepto As String, ByVal hora As String, _
                                             ByVal liquidacionDesde As String, ByVal liquidacionHasta As String, ByVal desLiquidacionDesde As String, ByVal desLiquidacionHasta As String, _
                                             ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, ByVal codEmpresaBancoOtros As String, ByVal tipoPagasto As Long) As DataSet
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return ListadoControl(pagos, DatosPagador(banco, cuenta, sueldo), fecha1, fechaAcreditacion, fechaProceso, cuenta)
    End Function

    ''' <summary>The ITAU transfer file of the month's salaries (TRANSFER): a "D" record per employee and the "C" control record.</summary>
    Public Function InfPagoSalarioItau22(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                         ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                         ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                         ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal dias As Decimal, ByVal canDecimales As Integer, _
                                         ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal condicion As String, ByVal tipo As Integer, _
                                         ByVal hora As String, ByVal liquidacionDesde As String, ByVal liquidacionHasta As String, ByVal desLiquidacionDesde As String, ByVal desLiquidacionHasta As String, _
                                         ByVal codLiquidacionDesde As Object, ByVal codLiquidacionHasta As Object, ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, _
                                         ByVal codEmpresaBancoOtros As String, ByVal tipoPagasto As Long) As DataTable
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return ArchivoItau(pagos, PagadorSueldo(banco, cuenta, codUsuario), cuenta, fechaAcreditacion, fechaProceso, hora, codEmpresaBanco, codMoneda, canDecimales, "")
    End Function

    ''' <summary>The IXBEVO sheet of the month's salaries: account, amount, name, document, position.</summary>
    Public Function InfPagoSalarioIXBEVO(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                         ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                         ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                         ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal dias As Object, ByVal canDecimales As Integer, _
                                         ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal sueldo As Long, _
                                         ByVal condicion As String, ByVal configMen As Long, ByVal ausenciaConAviso As Long, ByVal otrosBeneficios As Long, ByVal recargoNocturno As Long) As DataSet
        Return PlanillaIXBEVO(Liquidaciones(1, fecha1, fecha2, banco, cuenta, condicion), canDecimales)
    End Function

    ''' <summary>The Banco Regional sheet of the month's salaries: account (Campo5), amount (Numero3), account type (Campo7).</summary>
    Public Function InfControlPagoSueldoBancoRegional(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                      ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                      ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                      ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal dias As Object, ByVal canDecimales As Integer, _
                                                      ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal codBanco As Object) As DataSet
        Dim pagos As DataTable = Liquidaciones(1, fecha1, fecha2, banco, cuenta)
        Return ListadoCampos(pagos, DatosPagador(banco, cuenta, sueldo, codUsuario), Numero(dias))
    End Function

    ''' <summary>The Banco Regional workbook of the month's salaries (the same fields as its control sheet).</summary>
    Public Function InfControlPagoSueldoBancoRegionalCOPIAREIWIN(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                                 ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                                 ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                                 ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal dias As Object, ByVal canDecimales As Integer, _
                                                                 ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal codBanco As Object) As DataSet
        Return InfControlPagoSueldoBancoRegional(fecha1, fecha2, fechaAcreditacion, fechaProceso, ausencia, extraNormal, extraNocturna, extra30, bonificacion, vacaciones, vacacionesCausadas, vacacionesVencidas, aguinaldo, horasLaborales, horas, _
                                                 diasLaborales, indemnizacion, preaviso, reposo, llegadasTardias, mensual, destajo, jornal, ips, anticipo, _
                                                 sueldo, banco, cuenta, dias, canDecimales, codMoneda, cotizacion1, cotizacion2, codUsuario, codBanco)
    End Function

    ''' <summary>The Sudameris file of the month's salaries (SUELDOS&lt;reference&gt;; the reference is the period's first day, yyyyMMdd).</summary>
    Public Function InfPagoSalarioSUDAMERIS(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                            ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                            ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                            ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal valor As Object, ByVal canDecimales As Integer, _
                                            ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal condicion As String, ByVal tipo As Integer, _
                                            ByVal hora As String, ByVal liquidacionDesde As String, ByVal liquidacionHasta As String, ByVal desLiquidacionDesde As String, ByVal desLiquidacionHasta As String, _
                                            ByVal codLiquidacionDesde As Object, ByVal codLiquidacionHasta As Object, ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, _
                                            ByVal codEmpresaBancoOtros As String) As DataTable
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return ArchivoSudameris(pagos, PagadorSueldo(banco, cuenta, codUsuario), cuenta, fechaAcreditacion, codContratoEmpresa, codMoneda, canDecimales, ReferenciaArchivo("", fecha1))
    End Function

    ''' <summary>The Sudameris control list of the month's salaries, or of their complement with tipo 3.</summary>
    Public Function InfControlPagoSueldoSUDAMERIS(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                  ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                  ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                  ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal valor As Object, ByVal canDecimales As Integer, _
                                                  ByVal condicion As String, ByVal tipo As Integer, ByVal codBanco As Object, ByVal concepto As String, ByVal hora As String, _
                                                  ByVal liquidacionDesde As String, ByVal liquidacionHasta As String, ByVal desLiquidacionDesde As String, ByVal desLiquidacionHasta As String, _
                                                  ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, ByVal codEmpresaBancoOtros As String) As DataSet
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return ListadoControl(pagos, DatosPagador(banco, cuenta, sueldo), fecha1, fechaAcreditacion, fechaProceso, cuenta)
    End Function

    ''' <summary>The Sudameris file of the complement (tipo 3; COMPLEMENTO&lt;reference&gt;, the period's first day as yyyyMMdd).</summary>
    Public Function InfPagoSalarioComplementoSudameris(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                       ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                       ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                       ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal valor As Object, ByVal canDecimales As Integer, _
                                                       ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal condicion As String, ByVal tipo As Integer, _
                                                       ByVal hora As String, ByVal liquidacionDesde As String, ByVal liquidacionHasta As String, ByVal codLiquidacionDesde As Object, ByVal codLiquidacionHasta As Object, _
                                                       ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, ByVal codEmpresaBancoOtros As String) As DataTable
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Return ArchivoSudameris(pagos, PagadorSueldo(banco, cuenta, codUsuario), cuenta, fechaAcreditacion, codContratoEmpresa, codMoneda, canDecimales, ReferenciaArchivo("", fecha1))
    End Function

    ''' <summary>
    ''' The ITAU transfer file of the complement (tipo 3) or of the month's salaries: the layout of
    ''' TRANSFER under the names that the complement screen reads; TIPO "1" marks the employees'
    ''' lines, TIPO "2" the control record with the total.
    ''' </summary>
    Public Function InfPagoSalarioComplementoITAU(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                  ByVal cuenta As String, ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, ByVal condicion As String, _
                                                  ByVal banco As String, ByVal codBanco As Object, ByVal concepto As String, ByVal texto As String, ByVal hora As String, _
                                                  ByVal liquidacionDesde As String, ByVal liquidacionHasta As String, ByVal desLiquidacionDesde As String, ByVal desLiquidacionHasta As String, _
                                                  ByVal servicio As String, ByVal usuario As String, ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, _
                                                  ByVal codUsuario As Long, ByVal tipo As Integer) As DataTable
        Dim pagos As DataTable = Liquidaciones(tipo, fecha1, fecha2, banco, cuenta, condicion)
        Dim canDecimales As Integer = DecimalesMoneda(codMoneda)
        Return ArchivoItauComplemento(ArchivoItau(pagos, PagadorSueldo(banco, cuenta, codUsuario), cuenta, fechaAcreditacion, fechaProceso, hora, codEmpresaBanco, codMoneda, canDecimales, ""))
    End Function

    ''' <summary>The ITAU control sheet of the complement: one row per employee with the amount.</summary>
    Public Function InfControlPagoComplementoITAU(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                  ByVal cuenta As String, ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, ByVal condicion As String, _
                                                  ByVal banco As String, ByVal codBanco As Object, ByVal concepto As String, ByVal texto As String, ByVal hora As String, _
                                                  ByVal liquidacionDesde As String, ByVal liquidacionHasta As String, ByVal desLiquidacionDesde As String, ByVal desLiquidacionHasta As String, _
                                                  ByVal servicio As String, ByVal usuario As String) As DataSet
        Dim pagos As DataTable = Liquidaciones(3, fecha1, fecha2, banco, cuenta, condicion)
        Return ListadoControl(pagos, PagadorSueldo(banco, cuenta), fecha1, fechaAcreditacion, fechaProceso, cuenta, "COMPLEMENTO")
    End Function

#End Region

#Region "Pagos de vacaciones"

    ''' <summary>The IXBEVO sheet of the vacation payments (the concept pagoVacaciones) between the two dates.</summary>
    Public Function InfPagoVacacionesIXBEVO(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                            ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                            ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                            ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal dias As Object, ByVal canDecimales As Integer, _
                                            ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal sueldo As Long, _
                                            ByVal condicion As String, ByVal pagoVacaciones As Long) As DataSet
        Return PlanillaIXBEVO(Acreditaciones(pagoVacaciones, fecha1, fecha2, "", banco, cuenta, "", condicion), canDecimales)
    End Function

    ''' <summary>
    ''' The Continental web payment file of the vacation payments (the concept pagoVacaciones)
    ''' between two dates: the rows of the advances' Continental file (Webpago).
    ''' </summary>
    Public Function InfPagoVacacionesContinental(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                                 ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                 ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                 ByVal banco As String, ByVal cuenta As String, ByVal codBanco As String, ByVal codMovi As Long, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                                 ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal pagoVacaciones As Long, ByVal condicion As String) As DataTable
        Return InfPagoAdelantoContinental(fecha1, fecha2, fechaAcreditacion, fechaProceso, numero, ausencia, extraNormal, extraNocturna, extra30, bonificacion, vacaciones, vacacionesCausadas, vacacionesVencidas, aguinaldo, horasLaborales, horas, _
                                          diasLaborales, indemnizacion, preaviso, reposo, llegadasTardias, mensual, destajo, jornal, ips, pagoVacaciones, _
                                          banco, cuenta, codBanco, codMovi, canDecimales, codUsuario, codMoneda, cotizacion1, cotizacion2, condicion)
    End Function

    ''' <summary>The control list of the vacation payments (the concept pagoVacaciones) between two dates, any bank of the company.</summary>
    Public Function InfListadoVacacionesContinental(ByVal fecha1 As String, ByVal fecha2 As String, ByVal codEmpresa As Long, ByVal pagoVacaciones As Long, ByVal condicion As String) As DataSet
        Return InfListadoAdelanto(fecha1, fecha2, codEmpresa, pagoVacaciones, condicion)
    End Function

#End Region

End Class
