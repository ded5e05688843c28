''' <summary>
''' The data of the bank payment screens: who is paid, on which account and how much, for an
''' advance (ANTICIPO) or a year-end bonus (AGUINALDO) movement. Each method gives its screen the
''' columns that the screen reads: the bank files are built by joining fixed-width text columns
''' (widths and padding are set here), the control lists and the request to the bank are reports.
''' The employee's account is the one the bank's code names: NROCUENTAFAMILIAR for FAMI,
''' NROCUENTAITAU for ITAU and NROCUENTA for the other banks; an employee without one is not paid
''' through the bank. The company is the one that owns the bank or the account chosen.
''' </summary>
Partial Public Class Informes

#Region "Pagos: datos comunes"

    ''' <summary>
    ''' One row per employee paid by the movements of type tipoMov between desde and hasta (dd/MM/yyyy),
    ''' with the sum of their amounts: CODEMPLEADO, NUMEMPLEADO, NOMBRE, APELLIDO, DOCUMENTO, CUENTA,
    ''' TIPOCUENTA, CARGO, NUMMOVI, IMPORTE. numero narrows to one movement number, numLiquidacion to
    ''' the employees of that kind of pay (TIPOLIQUIDACION), condicion is the screen's own filter on
    ''' M (MOVISUELDO) or E (EMPLEADO), and empresa, when given, is the company instead of the bank's.
    ''' </summary>
    Private Function Acreditaciones(ByVal tipoMov As Long, ByVal desde As String, ByVal hasta As String, ByVal numero As String, _
                                    ByVal banco As String, ByVal cuenta As String, Optional ByVal numLiquidacion As String = "", _
                                    Optional ByVal condicion As String = "", Optional ByVal empresa As Long = 0, _
                                    Optional ByVal columnaCuenta As String = "") As DataTable
        Dim dt As New DataTable("Detalle")
        If columnaCuenta = "" Then columnaCuenta = ColumnaCuentaBanco(banco)
        sql = "SELECT E.CODEMPLEADO, RTRIM(ISNULL(E.NUMEMPLEADO,'')) AS NUMEMPLEADO, RTRIM(ISNULL(E.NOMBRE,'')) AS NOMBRE, " & vbCrLf & _
        " RTRIM(ISNULL(E.APELLIDO,'')) AS APELLIDO, RTRIM(ISNULL(E.DOCUMENTOIDENTIDAD,'')) AS DOCUMENTO, RTRIM(E." & columnaCuenta & ") AS CUENTA, " & vbCrLf & _
        " ISNULL(RTRIM(TC.NUMTIPOCUENTA),'') AS TIPOCUENTA, ISNULL(RTRIM(CA.DESCARGO),'') AS CARGO, MAX(M.NUMMOVI) AS NUMMOVI, SUM(D.IMPORTE) AS IMPORTE" & vbCrLf & _
        " FROM MOVISUELDO M WITH(NOLOCK) INNER JOIN MOVISUELDODETALLE D WITH(NOLOCK) ON M.CODMOVI = D.CODMOVI" & vbCrLf & _
        " INNER JOIN EMPLEADO E WITH(NOLOCK) ON D.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " LEFT JOIN TIPOCUENTA TC WITH(NOLOCK) ON E.CODTIPOCUENTA = TC.CODTIPOCUENTA" & vbCrLf & _
        " LEFT JOIN CARGO CA WITH(NOLOCK) ON E.CODCARGO = CA.CODCARGO" & vbCrLf & _
        " WHERE M.CODTIPOMOV = @TIPOMOV AND M.FECHAMOVI >= @DESDE AND M.FECHAMOVI <= @HASTA" & vbCrLf & _
        " AND ISNULL(RTRIM(E." & columnaCuenta & "),'') NOT IN ('', '0')" & vbCrLf
        If empresa > 0 Then
            sql &= " AND M.CODEMPRESA = @EMPRESA" & vbCrLf
        Else
            sql &= " AND M.CODEMPRESA IN (SELECT B.CODEMPRESA FROM BANCO B LEFT JOIN CUENTABANCARIA C ON C.CODBANCO = B.CODBANCO" & vbCrLf & _
                   "   WHERE B.NUMBANCO = @BANCO OR C.NUMCUENTA = @CUENTA)" & vbCrLf
        End If
        If Val(numero) > 0 Then sql &= " AND M.NUMMOVI = @NUMMOVI" & vbCrLf
        If numLiquidacion <> "" Then
            sql &= " AND E.CODLIQUIDACION IN (SELECT CODLIQUIDACION FROM TIPOLIQUIDACION WHERE NUMLIQUIDACION = @NUMLIQUIDACION)" & vbCrLf
        End If
        sql &= " " & condicion & vbCrLf & _
        " GROUP BY E.CODEMPLEADO, E.NUMEMPLEADO, E.NOMBRE, E.APELLIDO, E.DOCUMENTOIDENTIDAD, E." & columnaCuenta & ", TC.NUMTIPOCUENTA, CA.DESCARGO" & vbCrLf & _
        " ORDER BY E.APELLIDO, E.NOMBRE"
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@TIPOMOV", tipoMov)
            cmd.Parameters.AddWithValue("@DESDE", FechaSql(desde))
            cmd.Parameters.AddWithValue("@HASTA", FechaSql(If(hasta = "", desde, hasta)))
            cmd.Parameters.AddWithValue("@EMPRESA", empresa)
            cmd.Parameters.AddWithValue("@BANCO", If(banco, ""))
            cmd.Parameters.AddWithValue("@CUENTA", If(cuenta, ""))
            cmd.Parameters.AddWithValue("@NUMMOVI", CLng(Val(numero)))
            cmd.Parameters.AddWithValue("@NUMLIQUIDACION", If(numLiquidacion, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dt
    End Function

    ''' <summary>The account column of EMPLEADO that the bank's code (NUMBANCO) names.</summary>
    Private Shared Function ColumnaCuentaBanco(ByVal banco As String) As String
        Select Case UCase(Trim(If(banco, "")))
            Case "FAMI" : Return "NROCUENTAFAMILIAR"
            Case "ITAU" : Return "NROCUENTAITAU"
            Case Else : Return "NROCUENTA"
        End Select
    End Function

    ''' <summary>
    ''' The company that pays, the bank and the movement's concept: EMPRESA, RUC, DESBANCO, CODBANCO,
    ''' CONCEPTO (the name of the movement type), USUARIO (the user's name).
    ''' </summary>
    Private Function DatosPagador(ByVal banco As String, ByVal cuenta As String, ByVal tipoMov As Long, Optional ByVal codUsuario As Long = 0) As DataRow
        Dim dt As New DataTable("Pagador")
        sql = "SELECT ISNULL(RTRIM(E.NOMFANTASIA),'') AS EMPRESA, ISNULL(RTRIM(E.RUCCONTRIBUYENTE),'') AS RUC, ISNULL(RTRIM(B.DESBANCO),'') AS DESBANCO, B.CODBANCO," & vbCrLf & _
        " ISNULL((SELECT RTRIM(DESTIPOMOV) FROM TIPOMOVIMIENTOSUELDO WHERE CODTIPOMOV = @TIPOMOV),'') AS CONCEPTO," & vbCrLf & _
        " ISNULL((SELECT RTRIM(DESUSUARIO) FROM USUARIO WHERE CODUSUARIO = @USUARIO),'') AS USUARIO" & vbCrLf & _
        " FROM BANCO B WITH(NOLOCK) INNER JOIN EMPRESA E WITH(NOLOCK) ON B.CODEMPRESA = E.CODEMPRESA" & vbCrLf & _
        " LEFT JOIN CUENTABANCARIA C WITH(NOLOCK) ON C.CODBANCO = B.CODBANCO" & vbCrLf & _
        " WHERE B.NUMBANCO = @BANCO OR C.NUMCUENTA = @CUENTA" & vbCrLf & _
        " ORDER BY CASE WHEN C.NUMCUENTA = @CUENTA THEN 0 ELSE 1 END"
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@BANCO", If(banco, ""))
            cmd.Parameters.AddWithValue("@CUENTA", If(cuenta, ""))
            cmd.Parameters.AddWithValue("@TIPOMOV", tipoMov)
            cmd.Parameters.AddWithValue("@USUARIO", codUsuario)
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        If dt.Columns.Count = 0 Then
            For Each c As String In New String() {"EMPRESA", "RUC", "DESBANCO", "CODBANCO", "CONCEPTO", "USUARIO"}
                dt.Columns.Add(c)
            Next
        End If
        If dt.Rows.Count = 0 Then
            dt.Rows.Add("", "", "", 0, "", "")
        End If
        Return dt.Rows(0)
    End Function

    ''' <summary>A dd/MM/yyyy date as a Date for a parameter, or DBNull when it is not one.</summary>
    Private Shared Function FechaSql(ByVal fecha As String) As Object
        Dim valor As Date
        If Date.TryParseExact(Trim(If(fecha, "")), New String() {"dd/MM/yyyy", "d/M/yyyy"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, valor) Then
            Return valor
        End If
        Return DBNull.Value
    End Function

    ''' <summary>A dd/MM/yyyy date written in the given format ("ddMMyyyy", "yyyyMMdd"...).</summary>
    Private Shared Function FechaTexto(ByVal fecha As String, ByVal formato As String) As String
        Dim valor As Object = FechaSql(fecha)
        If IsDBNull(valor) Then Return New String("0"c, formato.Length)
        Return CDate(valor).ToString(formato, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The digits of a value, zeros on the left up to the width (the rightmost ones if longer).</summary>
    Private Shared Function Ceros(ByVal valor As Object, ByVal ancho As Integer) As String
        Dim digitos As New System.Text.StringBuilder
        For Each c As Char In CStr(If(IsDBNull(valor) OrElse valor Is Nothing, "", valor))
            If Char.IsDigit(c) Then digitos.Append(c)
        Next
        Dim s As String = digitos.ToString.PadLeft(ancho, "0"c)
        Return s.Substring(s.Length - ancho)
    End Function

    ''' <summary>Text blank-padded on the right to the width, cut if longer.</summary>
    Private Shared Function Blancos(ByVal texto As Object, ByVal ancho As Integer) As String
        Dim s As String = CStr(If(IsDBNull(texto) OrElse texto Is Nothing, "", texto)).Trim
        If s.Length > ancho Then Return s.Substring(0, ancho)
        Return s.PadRight(ancho)
    End Function

    ''' <summary>An amount rounded to the currency's decimals, as digits with no separators.</summary>
    Private Shared Function Monto(ByVal importe As Decimal, ByVal canDecimales As Integer) As String
        Return CStr(Decimal.Truncate(Math.Round(importe, canDecimales, MidpointRounding.AwayFromZero) * CDec(10 ^ canDecimales)))
    End Function

    ''' <summary>
    ''' A part of an account number written as branch-currency-number-subaccount, or as
    ''' branch-number-subaccount (separated by "-", "/" or blanks): 0 branch, 1 currency, 2 number,
    ''' 3 subaccount. An account without separators is all number.
    ''' </summary>
    Private Shared Function ParteCuenta(ByVal cuenta As Object, ByVal parte As Integer) As String
        Dim partes() As String = CStr(If(IsDBNull(cuenta) OrElse cuenta Is Nothing, "", cuenta)).Split(New Char() {"-"c, "/"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
        Select Case partes.Length
            Case 4 : Return partes(parte)
            Case 3 : Return If(parte = 0, partes(0), If(parte = 2, partes(1), If(parte = 3, partes(2), "")))
            Case Else : Return If(parte = 2, String.Join("", partes), "")
        End Select
    End Function

    ''' <summary>The table Detalle of a new data set INFORME, with text columns of the given names.</summary>
    Private Shared Function NuevoDetalle(ByVal ParamArray columnas() As String) As DataTable
        Dim ds As New DataSet("INFORME")
        Dim dt As New DataTable("Detalle")
        ds.Tables.Add(dt)
        For Each c As String In columnas
            dt.Columns.Add(c, GetType(String))
        Next
        Return dt
    End Function

    ''' <summary>Adds decimal columns of the given names to a table.</summary>
    Private Shared Sub Importes(ByVal dt As DataTable, ByVal ParamArray columnas() As String)
        For Each c As String In columnas
            dt.Columns.Add(c, GetType(Decimal))
        Next
    End Sub

    Private Shared Function Total(ByVal pagos As DataTable) As Decimal
        Dim suma As Decimal = 0
        For Each r As DataRow In pagos.Rows
            suma += CDec(r("IMPORTE"))
        Next
        Return suma
    End Function

    Private Shared Function NombreCompleto(ByVal r As DataRow) As String
        Return (CStr(r("APELLIDO")) & ", " & CStr(r("NOMBRE"))).Trim(" "c, ","c)
    End Function

    ''' <summary>The number given, or the one kept in a control's Tag; 0 when there is none.</summary>
    Private Shared Function Codigo(ByVal valor As Object) As Long
        If valor Is Nothing OrElse IsDBNull(valor) Then Return 0
        Return CLng(Val(CStr(valor)))
    End Function

    ''' <summary>
    ''' The Continental debit-and-credit file (Aplipago): one credit line per employee, then the
    ''' company's debit line, last, with the total and the number of credits. Widths: branch 3,
    ''' currency 2, account 10, subaccount 3, RUC and document 15, amount 15 (zeros on the left),
    ''' date ddMMyyyy, count 5, concept 30.
    ''' </summary>
    Private Function ArchivoContinental(ByVal pagos As DataTable, ByVal pagador As DataRow, ByVal cuenta As String, ByVal fechaAcreditacion As String, ByVal canDecimales As Integer) As DataTable
        Dim dt As DataTable = NuevoDetalle("SUCURSALDEBE", "MONCUENTADEBE", "NROCUENTADEBE", "SUBCUENTADEBE", "TIPOCUENTADEBE", "INDICADOR", _
                                           "SUCURSALCRED", "MONCUENTACRED", "NROCUENTACRED", "SUBCUENTACRED", "TIPOCUENTACRED", "INDICADORCRED", _
                                           "RUC", "DOCUMENTO", "MONTO", "FECHA", "CANTREGISTROS", "NROREGISTRO", "ESPACIO", "CONCEPTO", "CEROS", "CI", "NOMBRE")
        Dim concepto As String = Blancos(pagador("CONCEPTO"), 30)
        Dim i As Integer = 0
        For Each p As DataRow In pagos.Rows
            i += 1
            dt.Rows.Add(Ceros(ParteCuenta(cuenta, 0), 3), Ceros(ParteCuenta(cuenta, 1), 2), Ceros(ParteCuenta(cuenta, 2), 10), Ceros(ParteCuenta(cuenta, 3), 3), "1", "D", _
                        Ceros(ParteCuenta(p("CUENTA"), 0), 3), Ceros(ParteCuenta(p("CUENTA"), 1), 2), Ceros(ParteCuenta(p("CUENTA"), 2), 10), Ceros(ParteCuenta(p("CUENTA"), 3), 3), "2", "C", _
                        Blancos(pagador("RUC"), 15), Blancos(p("DOCUMENTO"), 15), Ceros(Monto(CDec(p("IMPORTE")), canDecimales), 15), FechaTexto(fechaAcreditacion, "ddMMyyyy"), _
                        Ceros(1, 5), Ceros(i, 5), Space(10), concepto, Ceros(0, 10), p("DOCUMENTO"), NombreCompleto(p))
        Next
        dt.Rows.Add(Ceros(ParteCuenta(cuenta, 0), 3), Ceros(ParteCuenta(cuenta, 1), 2), Ceros(ParteCuenta(cuenta, 2), 10), Ceros(ParteCuenta(cuenta, 3), 3), "1", "D", _
                    "", "", "", "", "", "", Blancos(pagador("RUC"), 15), Blancos("", 15), Ceros(Monto(Total(pagos), canDecimales), 15), FechaTexto(fechaAcreditacion, "ddMMyyyy"), _
                    Ceros(pagos.Rows.Count, 5), Ceros(0, 5), Space(10), concepto, Ceros(0, 10), "", CStr(pagador("EMPRESA")))
        Return dt
    End Function

    ''' <summary>
    ''' The web payment file (Webpago): one row per employee with the document (CI), the employee's
    ''' account split in branch, number and subaccount (SUCURSALDEBE, NROCUENTADEBE, SUBCUENTADEBE;
    ''' SUBCUENTADEBE2 the subaccount for the layouts that write it after the number), the concept
    ''' and the amount as plain digits.
    ''' </summary>
    Private Function ArchivoWeb(ByVal pagos As DataTable, ByVal pagador As DataRow, ByVal canDecimales As Integer) As DataTable
        Dim dt As DataTable = NuevoDetalle("CI", "SUCURSALDEBE", "NROCUENTADEBE", "SUBCUENTADEBE", "SUBCUENTADEBE2", "CONCEPTO", "MONTO", "NOMBRE")
        For Each p As DataRow In pagos.Rows
            dt.Rows.Add(p("DOCUMENTO"), ParteCuenta(p("CUENTA"), 0), ParteCuenta(p("CUENTA"), 2), ParteCuenta(p("CUENTA"), 3), ParteCuenta(p("CUENTA"), 3), _
                        pagador("CONCEPTO"), Monto(CDec(p("IMPORTE")), canDecimales), NombreCompleto(p))
        Next
        Return dt
    End Function

    ''' <summary>
    ''' The control list: one row per employee with number, name, document, account, account type,
    ''' position and amount, and the payment's data (movement date, crediting and process dates,
    ''' bank, company account, company, concept, kind of pay).
    ''' </summary>
    Private Function ListadoControl(ByVal pagos As DataTable, ByVal pagador As DataRow, ByVal fecha As String, ByVal fechaAcreditacion As String, _
                                    ByVal fechaProceso As String, ByVal cuenta As String, Optional ByVal liquidacion As String = "") As DataSet
        Dim dt As DataTable = NuevoDetalle("NUMEMPLEADO", "NOMBRE", "DOCUMENTO", "CUENTA", "TIPOCUENTA", "CARGO", "FECHA", "FECHAACREDITACION", _
                                           "FECHAPROCESO", "DESBANCO", "CUENTAEMPRESA", "EMPRESA", "CONCEPTO", "LIQUIDACION")
        Importes(dt, "IMPORTE")
        For Each p As DataRow In pagos.Rows
            dt.Rows.Add(p("NUMEMPLEADO"), NombreCompleto(p), p("DOCUMENTO"), p("CUENTA"), p("TIPOCUENTA"), p("CARGO"), fecha, fechaAcreditacion, _
                        fechaProceso, pagador("DESBANCO"), cuenta, pagador("EMPRESA"), pagador("CONCEPTO"), liquidacion, CDec(p("IMPORTE")))
        Next
        Return dt.DataSet
    End Function

    ''' <summary>
    ''' The control list by generic fields, as the Excel sheets of Banco Regional and IXBEVO read it:
    ''' Campo1 employee number, Campo2 document, Campo3 name, Campo4 concept, Campo5 account, Campo6
    ''' bank, Campo7 account type, Numero1 movement number, Numero2 working days given, Numero3 amount.
    ''' </summary>
    Private Function ListadoCampos(ByVal pagos As DataTable, ByVal pagador As DataRow, ByVal dias As Decimal) As DataSet
        Dim dt As DataTable = NuevoDetalle("Campo1", "Campo2", "Campo3", "Campo4", "Campo5", "Campo6", "Campo7")
        Importes(dt, "Numero1", "Numero2", "Numero3")
        For Each p As DataRow In pagos.Rows
            dt.Rows.Add(p("NUMEMPLEADO"), p("DOCUMENTO"), NombreCompleto(p), pagador("CONCEPTO"), p("CUENTA"), pagador("DESBANCO"), p("TIPOCUENTA"), _
                        CDec(p("NUMMOVI")), dias, CDec(p("IMPORTE")))
        Next
        Return dt.DataSet
    End Function

    ''' <summary>
    ''' The Banco Familiar sheet: one row per employee (Campo10 document, Campo8 name, Campo5
    ''' account, Numero3 amount, Campo3 empty) and a last row with the total in Numero3 and in words
    ''' in Campo3, so that it sorts last by Campo3.
    ''' </summary>
    Private Function ListadoFamiliar(ByVal pagos As DataTable, ByVal pagador As DataRow, ByVal liquidacion As String) As DataSet
        Dim dt As DataTable = NuevoDetalle("Campo1", "Campo2", "Campo3", "Campo4", "Campo5", "Campo6", "Campo7", "Campo8", "Campo9", "Campo10")
        Importes(dt, "Numero1", "Numero2", "Numero3")
        For Each p As DataRow In pagos.Rows
            dt.Rows.Add(p("NUMEMPLEADO"), pagador("CONCEPTO"), "", liquidacion, p("CUENTA"), pagador("DESBANCO"), p("TIPOCUENTA"), NombreCompleto(p), p("CARGO"), p("DOCUMENTO"), _
                        CDec(p("NUMMOVI")), 0D, CDec(p("IMPORTE")))
        Next
        dt.Rows.Add("", pagador("CONCEPTO"), Funcion.Funcion.NumeroaLetras(Total(pagos)), liquidacion, "", pagador("DESBANCO"), "", "TOTAL", "", "", 0D, CDec(pagos.Rows.Count), Total(pagos))
        Return dt.DataSet
    End Function

    ''' <summary>
    ''' The request to the bank, a letter: one row with the company, bank, account, dates, the
    ''' addressee, concept and signatures typed on the screen, the number of employees and the total,
    ''' also in words.
    ''' </summary>
    Private Function Solicitud(ByVal pagos As DataTable, ByVal pagador As DataRow, ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                               ByVal cuenta As String, ByVal atencion As String, ByVal concepto As String, ByVal referencia As String, ByVal gerente As String, _
                               ByVal directorio As String, ByVal texto As String, Optional ByVal liquidacion As String = "") As DataSet
        Dim dt As DataTable = NuevoDetalle("EMPRESA", "RUC", "DESBANCO", "CUENTAEMPRESA", "FECHA", "FECHAACREDITACION", "FECHAPROCESO", "ATENCION", "CONCEPTO", _
                                           "REFERENCIA", "GERENTE", "DIRECTORIO", "TEXTO", "LIQUIDACION", "TOTALLETRAS")
        Importes(dt, "CANTIDAD", "TOTAL")
        If concepto = "" Then concepto = CStr(pagador("CONCEPTO"))
        dt.Rows.Add(pagador("EMPRESA"), pagador("RUC"), pagador("DESBANCO"), cuenta, fecha, fechaAcreditacion, fechaProceso, atencion, concepto, referencia, gerente, _
                    directorio, texto, liquidacion, Funcion.Funcion.NumeroaLetras(Total(pagos)), CDec(pagos.Rows.Count), Total(pagos))
        Return dt.DataSet
    End Function

    ''' <summary>
    ''' The ITAU transfer file (TRANSFER): one "D" record per employee and a last "C" control record
    ''' with the total and the number of records. Widths: record 1, kind 2, service 4, accounts 10,
    ''' bank 3, name 40, currency 1, amounts 15, document 12, invoice 15, instalment 3, dates
    ''' yyyyMMdd, concept 40, reference 10, time hhmmss, user 10.
    ''' </summary>
    Private Function ArchivoItau(ByVal pagos As DataTable, ByVal pagador As DataRow, ByVal cuenta As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                 ByVal hora As String, ByVal servicio As String, ByVal codMoneda As Long, ByVal canDecimales As Integer, ByVal referencia As String) As DataTable
        Dim dt As DataTable = NuevoDetalle("ITIREG", "ITITRA", "ICDSRV", "ICTDEB", "IBCOCR", "ICTCRE", "ITCRDB", "IORDEN", "IMONED", "IMTOTR", "IMTOT2", "INRODO", _
                                           "ITIFAC", "INRFAC", "INRCUO", "IFCHCR", "IFCHC2", "ICEPTO", "INRREF", "IFECCA", "IHORCA", "IUSUCA", "CI", "NOMBRE")
        Dim horaCarga As String = Ceros(hora, 6)
        If Trim(hora).Length < 8 AndAlso Trim(hora).Split(":"c).Length = 3 Then
            horaCarga = String.Join("", Array.ConvertAll(Trim(hora).Split(":"c), Function(x) x.PadLeft(2, "0"c)))
        End If
        For Each p As DataRow In pagos.Rows
            dt.Rows.Add("D", "01", Ceros(servicio, 4), Ceros(cuenta, 10), Ceros(pagador("CODBANCO"), 3), Ceros(p("CUENTA"), 10), "C", Blancos(NombreCompleto(p), 40), _
                        Ceros(codMoneda, 1), Ceros(Monto(CDec(p("IMPORTE")), canDecimales), 15), Ceros(0, 15), Blancos(p("DOCUMENTO"), 12), "F", Ceros(0, 15), Ceros(0, 3), _
                        FechaTexto(fechaAcreditacion, "yyyyMMdd"), FechaTexto(fechaAcreditacion, "yyyyMMdd"), Blancos(pagador("CONCEPTO"), 40), Ceros(referencia, 10), _
                        FechaTexto(fechaProceso, "yyyyMMdd"), horaCarga, Blancos(pagador("USUARIO"), 10), p("DOCUMENTO"), NombreCompleto(p))
        Next
        dt.Rows.Add("C", "01", Ceros(servicio, 4), Ceros(cuenta, 10), Ceros(pagador("CODBANCO"), 3), Ceros(0, 10), "D", Blancos(pagador("EMPRESA"), 40), _
                    Ceros(codMoneda, 1), Ceros(Monto(Total(pagos), canDecimales), 15), Ceros(0, 15), Blancos("", 12), "F", Ceros(pagos.Rows.Count, 15), Ceros(0, 3), _
                    FechaTexto(fechaAcreditacion, "yyyyMMdd"), FechaTexto(fechaAcreditacion, "yyyyMMdd"), Blancos(pagador("CONCEPTO"), 40), Ceros(referencia, 10), _
                    FechaTexto(fechaProceso, "yyyyMMdd"), horaCarga, Blancos(pagador("USUARIO"), 10), "", CStr(pagador("EMPRESA")))
        Return dt
    End Function

    ''' <summary>
    ''' The Sudameris file, fields separated by ";": one "D" row per employee (names, document,
    ''' amount, account) and a last "H" header row with the company's contract, total, number of
    ''' documents, payment date, reference (which names the file) and debit account.
    ''' </summary>
    Private Function ArchivoSudameris(ByVal pagos As DataTable, ByVal pagador As DataRow, ByVal cuenta As String, ByVal fechaAcreditacion As String, _
                                      ByVal contrato As String, ByVal codMoneda As Long, ByVal canDecimales As Integer, ByVal referencia As String) As DataTable
        Dim dt As DataTable = NuevoDetalle("MARCARH", "CODIGOCONTRATO", "EMAIL", "MONEDA", "IMPORTE", "CANTIDADDOC", "FECHAPAGO", "REFERENCIA", "TIPOCOBRO", _
                                           "DEBITOCREDITO", "CUENTADEBITO", "SUCURSALDEBITO", "MODULODEBITO", "MONEDADEBITO", "OPERACIONDEBITO", "SUBOPERACIONDEBITO", _
                                           "TIPOOPERACIONDEBITO", "MARCAD", "CONCEPTO", "PRIMERAPELLIDO", "SEGUNDOAPELLIDO", "PRIMERNOMBRE", "SEGUNDONOMBRE", "PAIS", _
                                           "TIPODEDOCUMENTO", "NUMERODOCUMENTO", "MONEDAEMPRESA", "IMPORTEEMPLEADO", "FECHAPAGOEM", "MODALIDADPAGO", "NUMERODECUENTA", _
                                           "SUCURSALEMPLEADO", "MONEDAEMPLEADO", "OPERACIONEMPLEADO", "TIPOOPERACIONEMPLEADO", "SUBOPERACIONEMPLEADO", "REFERENCIAEMPRESA", _
                                           "TIPODECONTRATO", "SUELDOBRUTO", "FECHAFINCONTRATO")
        Dim fechaPago As String = FechaTexto(fechaAcreditacion, "dd/MM/yyyy")
        For Each p As DataRow In pagos.Rows
            Dim apellidos() As String = (CStr(p("APELLIDO")) & " ").Split(New Char() {" "c}, 2)
            Dim nombres() As String = (CStr(p("NOMBRE")) & " ").Split(New Char() {" "c}, 2)
            Dim importe As String = Monto(CDec(p("IMPORTE")), canDecimales)
            dt.Rows.Add("", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", _
                        "D", pagador("CONCEPTO"), apellidos(0), apellidos(1).Trim, nombres(0), nombres(1).Trim, "PY", "CI", p("DOCUMENTO"), codMoneda, importe, fechaPago, _
                        "CTA", p("CUENTA"), ParteCuenta(p("CUENTA"), 0), codMoneda, ParteCuenta(p("CUENTA"), 2), "1", ParteCuenta(p("CUENTA"), 3), p("NUMEMPLEADO"), _
                        "1", importe, "")
        Next
        dt.Rows.Add("H", contrato, "", codMoneda, Monto(Total(pagos), canDecimales), pagos.Rows.Count, fechaPago, referencia, "C", "D", cuenta, ParteCuenta(cuenta, 0), _
                    "1", codMoneda, ParteCuenta(cuenta, 2), ParteCuenta(cuenta, 3), "1", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Return dt
    End Function

    ''' <summary>The reference that names a Sudameris file: the movement number, else the date as yyyyMMdd.</summary>
    Private Shared Function ReferenciaArchivo(ByVal numero As String, ByVal fecha As String) As String
        If Val(numero) > 0 Then Return CStr(CLng(Val(numero)))
        Return FechaTexto(fecha, "yyyyMMdd")
    End Function

#End Region

#Region "Pagos: anticipos"

    ''' <summary>The Continental debit-and-credit file of an advance (Aplipago).</summary>
    Public Function InfPagoAdelantoTorvelix(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                            ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                            ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                            ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal codMovi As Object, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                            ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal liquidacion As Integer) As DataTable
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha1, fecha2, If(liquidacion = 1, numero, ""), banco, cuenta)
        Return ArchivoContinental(pagos, DatosPagador(banco, cuenta, anticipo, codUsuario), cuenta, fechaAcreditacion, canDecimales)
    End Function

    ''' <summary>The web payment file of an advance (Webpago).</summary>
    Public Function InfPagoAdelantoTorvelixWeb(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                               ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                               ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                               ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal codMovi As Object, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                               ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal liquidacion As Integer) As DataTable
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha1, fecha2, If(liquidacion = 1, numero, ""), banco, cuenta)
        Return ArchivoWeb(pagos, DatosPagador(banco, cuenta, anticipo, codUsuario), canDecimales)
    End Function

    ''' <summary>
    ''' The Continental web payment file of the advances between two dates (Webpago), narrowed by
    ''' the screen's condition on M (MOVISUELDO) or E (EMPLEADO): one row per employee, whose account
    ''' the screen writes as SUBCUENTADEBE, SUCURSALDEBE, NROCUENTADEBE and SUBCUENTADEBE2. The rows
    ''' also hold the credit fields of the Aplipago layout.
    ''' </summary>
    Public Function InfPagoAdelantoContinental(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                               ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                               ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                               ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal codMovi As Object, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                               ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String) As DataTable
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha1, fecha2, "", banco, cuenta, "", condicion)
        Dim dt As DataTable = ArchivoContinental(pagos, DatosPagador(banco, cuenta, anticipo, codUsuario), cuenta, fechaAcreditacion, canDecimales)
        dt.Rows.RemoveAt(dt.Rows.Count - 1)
        dt.Columns.Add("SUBCUENTADEBE2", GetType(String))
        For i As Integer = 0 To pagos.Rows.Count - 1
            Dim cuentaEmpleado As Object = pagos.Rows(i)("CUENTA")
            dt.Rows(i)("SUBCUENTADEBE") = ""
            dt.Rows(i)("SUCURSALDEBE") = ParteCuenta(cuentaEmpleado, 0)
            dt.Rows(i)("NROCUENTADEBE") = ParteCuenta(cuentaEmpleado, 2)
            dt.Rows(i)("SUBCUENTADEBE2") = ParteCuenta(cuentaEmpleado, 3)
            dt.Rows(i)("MONTO") = Monto(CDec(pagos.Rows(i)("IMPORTE")), canDecimales)
            dt.Rows(i)("CONCEPTO") = CStr(dt.Rows(i)("CONCEPTO")).Trim
        Next
        Return dt
    End Function

    ''' <summary>The control list of the advances between two dates (the company's own, any bank).</summary>
    Public Function InfListadoAdelanto(ByVal fecha1 As String, ByVal fecha2 As String, ByVal codEmpresa As Long, ByVal anticipo As Long, ByVal condicion As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha1, fecha2, "", "", "", "", condicion, codEmpresa)
        Return ListadoControl(pagos, DatosPagador("", "", anticipo), fecha1, fecha2, "", "")
    End Function

    ''' <summary>The control list of an advance (Continental, Banco Familiar).</summary>
    Public Function InfControlPagoAnticipoSueldoTorvelix(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal numero As String, ByVal fechaProceso As String, _
                                                         ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                         ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                         ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal valor As Decimal, ByVal canDecimales As Integer, _
                                                         ByVal liquidacion As Integer) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha, fecha, If(liquidacion = 1, numero, ""), banco, cuenta)
        Return ListadoControl(pagos, DatosPagador(banco, cuenta, anticipo), fecha, fechaAcreditacion, fechaProceso, cuenta)
    End Function

    ''' <summary>
    ''' The Banco Familiar sheet of an advance (document, name, account, amount and the total in
    ''' words), for the employees of the kind of pay given, if any.
    ''' </summary>
    Public Function InfControlPagoAnticipoSueldoTorvelixBancoFamiliar(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal numero As String, _
                                                                      ByVal fechaProceso As String, _
                                                                      ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                                      ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                                      ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal valor As Decimal, ByVal canDecimales As Integer, _
                                                                      ByVal liquidacion As Integer, ByVal codMovi As Object, ByVal codBanco As Object, ByVal cotizacion1 As String, _
                                                                      ByVal cotizacion2 As String, ByVal codMoneda As Long, ByVal codUsuario As Long, ByVal numLiquidacion As String, _
                                                                      ByVal desLiquidacion As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha1, fecha2, If(liquidacion = 1, numero, ""), banco, cuenta, numLiquidacion)
        Return ListadoFamiliar(pagos, DatosPagador(banco, cuenta, anticipo, codUsuario), desLiquidacion)
    End Function

    ''' <summary>
    ''' The control list of an advance by generic fields (Banco Regional's and IXBEVO's sheets and
    ''' report); dias is the month's working days, or the amount the screen gives in its place.
    ''' </summary>
    Public Function InfControlPagoAnticipoSueldo(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal numero As String, ByVal fechaProceso As String, _
                                                 ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                 ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                 ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal dias As Decimal, ByVal canDecimales As Integer, _
                                                 ByVal codUsuario As Long, ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, _
                                                 ByVal codBanco As Object, ByVal codMovi As Object) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha, fecha, numero, banco, cuenta)
        Return ListadoCampos(pagos, DatosPagador(banco, cuenta, anticipo, codUsuario), dias)
    End Function

    ''' <summary>The request to the bank for an advance.</summary>
    Public Function InfSolicitudAdelanto(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                         ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                         ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                         ByVal banco As String, ByVal cuenta As String, ByVal atencion As String, ByVal concepto As String, ByVal canDecimales As Integer, _
                                         ByVal liquidacion As Integer, ByVal referencia As String, ByVal gerente As String, ByVal directorio As String, ByVal texto As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha, fecha, If(liquidacion = 1, numero, ""), banco, cuenta)
        Return Solicitud(pagos, DatosPagador(banco, cuenta, anticipo), fecha, fechaAcreditacion, fechaProceso, cuenta, atencion, concepto, referencia, gerente, directorio, texto)
    End Function

    ''' <summary>The request to the bank for the advance of the movement number given.</summary>
    Public Function InfSolicitudAdelanto(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                         ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                         ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                         ByVal banco As String, ByVal cuenta As String, ByVal canDecimales As Integer) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha, fecha, numero, banco, cuenta)
        Return Solicitud(pagos, DatosPagador(banco, cuenta, anticipo), fecha, fechaAcreditacion, fechaProceso, cuenta, "", "", "", "", "", "")
    End Function

    ''' <summary>The request to the bank for the advance movement whose key (CODMOVI) is given.</summary>
    Public Function InfSolicitudAdelantoLiquidacion(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                                    ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                    ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                    ByVal banco As String, ByVal cuenta As String, ByVal codMovi As Object, ByVal canDecimales As Integer) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha, fecha, numero, banco, cuenta, "", If(Codigo(codMovi) > 0, "AND M.CODMOVI = " & Codigo(codMovi), ""))
        Return Solicitud(pagos, DatosPagador(banco, cuenta, anticipo), fecha, fechaAcreditacion, fechaProceso, cuenta, "", "", "", "", "", "")
    End Function

    ''' <summary>The request to Banco Familiar for an advance, for the kind of pay given, if any.</summary>
    Public Function InfSolicitudAdelantoBancoFamiliar(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                                      ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                      ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                      ByVal banco As String, ByVal cuenta As String, ByVal atencion As String, ByVal concepto As String, ByVal canDecimales As Integer, _
                                                      ByVal liquidacion As Integer, ByVal referencia As String, ByVal gerente As String, ByVal directorio As String, ByVal texto As String, _
                                                      ByVal numLiquidacion As String, ByVal desLiquidacion As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha, fecha, If(liquidacion = 1, numero, ""), banco, cuenta, numLiquidacion)
        Return Solicitud(pagos, DatosPagador(banco, cuenta, anticipo), fecha, fechaAcreditacion, fechaProceso, cuenta, atencion, concepto, referencia, gerente, directorio, texto, desLiquidacion)
    End Function

    ''' <summary>The ITAU transfer file of an advance (TRANSFER).</summary>
    Public Function InfPagoAdelantoITAU(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                        ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                        ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                        ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal codMovi As Object, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                        ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, _
                                        ByVal codEmpresaBancoOtros As String, ByVal hora As String, ByVal fila As Integer, ByVal tipoPagasto As Long) As DataTable
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha1, fecha2, numero, banco, cuenta)
        Return ArchivoItau(pagos, DatosPagador(banco, cuenta, anticipo, codUsuario), cuenta, fechaAcreditacion, fechaProceso, hora, codEmpresaBanco, codMoneda, canDecimales, numero)
    End Function

    ''' <summary>The ITAU control list of an advance; tipo 1 keeps to the movement number given.</summary>
    Public Function InfControlPagoAnticipoSueldoTorvelixItau(ByVal numero As String, ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                             ByVal diasLaborales As String, ByVal horasLaborales As String, ByVal mensual As Long, ByVal destajo As Long, _
                                                             ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, ByVal cuenta As String, ByVal canDecimales As Integer, _
                                                             ByVal tipo As Integer, ByVal hora As String, ByVal tipoPagasto As Long, ByVal anticipoComisionista As Long, _
                                                             ByVal codEmpresaBanco As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha, fecha, If(tipo = 1, numero, ""), "", cuenta, "", "", 0, ColumnaCuentaBanco("ITAU"))
        Return ListadoControl(pagos, DatosPagador("", cuenta, anticipo), fecha, fechaAcreditacion, fechaProceso, cuenta)
    End Function

    ''' <summary>The IXBEVO sheet of the advances between two dates: account, amount, name, document, position.</summary>
    Public Function InfPagoAdelantoIXBEVO(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                          ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                          ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                          ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal codMovi As Object, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                          ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal fechaHasta As String, ByVal condicion As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha1, fechaHasta, "", banco, cuenta, "", condicion)
        Return PlanillaIXBEVO(pagos, canDecimales)
    End Function

    ''' <summary>The IXBEVO sheet: Campo1 account, Numero2 amount, Campo3 name, Campo4 document, Campo5 position.</summary>
    Private Function PlanillaIXBEVO(ByVal pagos As DataTable, ByVal canDecimales As Integer) As DataSet
        Dim dt As DataTable = NuevoDetalle("Campo1", "Campo2", "Campo3", "Campo4", "Campo5")
        Importes(dt, "Numero1", "Numero2")
        For Each p As DataRow In pagos.Rows
            dt.Rows.Add(p("CUENTA"), p("NUMEMPLEADO"), NombreCompleto(p), p("DOCUMENTO"), p("CARGO"), CDec(p("NUMMOVI")), _
                        Math.Round(CDec(p("IMPORTE")), canDecimales, MidpointRounding.AwayFromZero))
        Next
        Return dt.DataSet
    End Function

    ''' <summary>The Sudameris file of an advance (ANTICIPO&lt;reference&gt;); verificacion 1 keeps to the movement number given.</summary>
    Public Function InfPagoAdelantoTorvelixSudameris(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                                     ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                     ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                     ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal codMovi As Object, ByVal canDecimales As Integer, _
                                                     ByVal codUsuario As Long, ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, _
                                                     ByVal verificacion As Integer, ByVal hora As String, ByVal numLiquidacion As String, ByVal desLiquidacion As String, _
                                                     ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, ByVal codEmpresaBancoOtros As String) As DataTable
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha1, fecha2, If(verificacion = 1, numero, ""), banco, cuenta, numLiquidacion)
        Return ArchivoSudameris(pagos, DatosPagador(banco, cuenta, anticipo, codUsuario), cuenta, fechaAcreditacion, codContratoEmpresa, codMoneda, canDecimales, _
                                ReferenciaArchivo(If(verificacion = 1, numero, ""), fecha1))
    End Function

    ''' <summary>The Sudameris control list of an advance.</summary>
    Public Function InfControlPagoAnticipoSueldoTorvelixSUDAMERIS(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal numero As String, ByVal fechaProceso As String, _
                                                                  ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                                  ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                                  ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal valor As Decimal, ByVal canDecimales As Integer, _
                                                                  ByVal verificacion As Integer, ByVal concepto As String, ByVal hora As String, ByVal numLiquidacion As String, _
                                                                  ByVal desLiquidacion As String, ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, _
                                                                  ByVal codEmpresaBancoOtros As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(anticipo, fecha, fecha, If(verificacion = 1, numero, ""), banco, cuenta, numLiquidacion)
        Return ListadoControl(pagos, DatosPagador(banco, cuenta, anticipo), fecha, fechaAcreditacion, fechaProceso, cuenta, desLiquidacion)
    End Function

#End Region

#Region "Pagos: aguinaldo"

    ''' <summary>The Continental debit-and-credit file of the year-end bonus paid on a date (Aplipago).</summary>
    Public Function InfPagoAguinaldoTorvelix(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                             ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                             ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                             ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                             ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal fila As Integer) As DataTable
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha1, fecha2, "", banco, cuenta)
        Return ArchivoContinental(pagos, DatosPagador(banco, cuenta, aguinaldo, codUsuario), cuenta, fechaAcreditacion, canDecimales)
    End Function

    ''' <summary>The web payment file of the year-end bonus (Webpago).</summary>
    Public Function InfPagoAguinaldoTorvelixWeb(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                                ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal fila As Integer) As DataTable
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha1, fecha2, "", banco, cuenta)
        Return ArchivoWeb(pagos, DatosPagador(banco, cuenta, aguinaldo, codUsuario), canDecimales)
    End Function

    ''' <summary>The control list of the year-end bonus (Continental, Banco Familiar).</summary>
    Public Function InfControlPagoAguinaldoTorvelix(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                    ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                    ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                    ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal empleado As String, ByVal canDecimales As Integer, _
                                                    ByVal bancoOSucursal As Long) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha, fecha, "", banco, cuenta)
        Return ListadoControl(pagos, DatosPagador(banco, cuenta, aguinaldo), fecha, fechaAcreditacion, fechaProceso, cuenta)
    End Function

    ''' <summary>The request to the bank for the year-end bonus.</summary>
    Public Function InfSolicitudAguinaldo(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                          ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                          ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                          ByVal banco As String, ByVal cuenta As String, ByVal atencion As String, ByVal concepto As String, ByVal canDecimales As Integer, _
                                          ByVal bancoOSucursal As Long, ByVal referencia As String, ByVal gerente As String, ByVal directorio As String, ByVal texto As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha, fecha, "", banco, cuenta)
        Return Solicitud(pagos, DatosPagador(banco, cuenta, aguinaldo), fecha, fechaAcreditacion, fechaProceso, cuenta, atencion, concepto, referencia, gerente, directorio, texto)
    End Function

    ''' <summary>The request to the bank for the year-end bonus movement number given.</summary>
    Public Function InfSolicitudAguinaldo(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                          ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                          ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                          ByVal banco As String, ByVal cuenta As String, ByVal canDecimales As Integer) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha, fecha, numero, banco, cuenta)
        Return Solicitud(pagos, DatosPagador(banco, cuenta, aguinaldo), fecha, fechaAcreditacion, fechaProceso, cuenta, "", "", "", "", "", "")
    End Function

    ''' <summary>The request to Banco Familiar for the year-end bonus, for the kind of pay given, if any.</summary>
    Public Function InfSolicitudAguinaldoFamiliar(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                  ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                  ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                  ByVal banco As String, ByVal cuenta As String, ByVal atencion As String, ByVal concepto As String, ByVal canDecimales As Integer, _
                                                  ByVal codMoneda As Long, ByVal referencia As String, ByVal gerente As String, ByVal directorio As String, ByVal texto As String, _
                                                  ByVal numLiquidacion As String, ByVal desLiquidacion As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha, fecha, "", banco, cuenta, numLiquidacion)
        Return Solicitud(pagos, DatosPagador(banco, cuenta, aguinaldo), fecha, fechaAcreditacion, fechaProceso, cuenta, atencion, concepto, referencia, gerente, directorio, texto, desLiquidacion)
    End Function

    ''' <summary>The Banco Familiar sheet of the year-end bonus (document, name, account, amount, total in words).</summary>
    Public Function InfSolicitudAguinaldoFamiliarEXCEL(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                       ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                       ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                       ByVal banco As String, ByVal cuenta As String, ByVal atencion As String, ByVal concepto As String, ByVal canDecimales As Integer, _
                                                       ByVal fila As Integer, ByVal referencia As String, ByVal gerente As String, ByVal directorio As String, ByVal texto As String, _
                                                       ByVal codBanco As Object, ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, _
                                                       ByVal numLiquidacion As String, ByVal desLiquidacion As String, ByVal codLiquidacion As Object) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha, fecha, "", banco, cuenta, numLiquidacion)
        Return ListadoFamiliar(pagos, DatosPagador(banco, cuenta, aguinaldo, codUsuario), desLiquidacion)
    End Function

    ''' <summary>The ITAU transfer file of the year-end bonus (TRANSFER), for the kind of pay given, if any.</summary>
    Public Function InfPagoAguiITAU123(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                       ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                       ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                       ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                       ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal dia As Integer, ByVal hora As String, _
                                       ByVal numLiquidacion As String, ByVal desLiquidacion As String, ByVal codLiquidacion As Object, ByVal codEmpresaBanco As String, _
                                       ByVal codContratoEmpresa As String, ByVal codEmpresaBancoOtros As String) As DataTable
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha1, fecha2, "", banco, cuenta, numLiquidacion)
        Return ArchivoItau(pagos, DatosPagador(banco, cuenta, aguinaldo, codUsuario), cuenta, fechaAcreditacion, fechaProceso, hora, codEmpresaBanco, codMoneda, canDecimales, "")
    End Function

    ''' <summary>The ITAU control list of the year-end bonus, for the kind of pay given, if any.</summary>
    Public Function InfControlPagoAguinaldoTorvelixItau(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                        ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                        ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                        ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal valor As Decimal, ByVal canDecimales As Integer, _
                                                        ByVal canCoeficiente As Integer, ByVal concepto As String, ByVal hora As String, ByVal numLiquidacion As String, _
                                                        ByVal desLiquidacion As String, ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, _
                                                        ByVal codEmpresaBancoOtros As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha, fecha, "", banco, cuenta, numLiquidacion)
        Return ListadoControl(pagos, DatosPagador(banco, cuenta, aguinaldo), fecha, fechaAcreditacion, fechaProceso, cuenta, desLiquidacion)
    End Function

    ''' <summary>The IXBEVO sheet of the year-end bonus movement number given.</summary>
    Public Function InfPagoAguinaldoIXBEVO(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, ByVal numero As String, _
                                           ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                           ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                           ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal codMovi As Object, ByVal canDecimales As Integer, _
                                           ByVal codUsuario As Long, ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha1, fecha2, numero, banco, cuenta)
        Return PlanillaIXBEVO(pagos, canDecimales)
    End Function

    ''' <summary>The control list of the year-end bonus by generic fields (Banco Regional's and IXBEVO's reports).</summary>
    Public Function InfControlPagoAguinaldo(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal numero As String, ByVal fechaProceso As String, _
                                            ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                            ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                            ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal dias As Decimal, ByVal canDecimales As Integer) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha, fecha, numero, banco, cuenta)
        Return ListadoCampos(pagos, DatosPagador(banco, cuenta, aguinaldo), dias)
    End Function

    ''' <summary>The Banco Regional sheet of the year-end bonus: account (Campo5), amount (Numero3), account type (Campo7).</summary>
    Public Function InfControlPagoAguinaldoRegional(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal numero As String, ByVal fechaProceso As String, _
                                                    ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                    ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                    ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal dias As Decimal, ByVal canDecimales As Integer, _
                                                    ByVal codMovi As Object, ByVal codBanco As Object, ByVal codUsuario As Long, ByVal codMoneda As Long, _
                                                    ByVal cotizacion1 As String, ByVal cotizacion2 As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha, fecha, numero, banco, cuenta)
        Return ListadoCampos(pagos, DatosPagador(banco, cuenta, aguinaldo, codUsuario), dias)
    End Function

    ''' <summary>The Sudameris file of the year-end bonus (AGUINALDO&lt;reference&gt;), for the kind of pay given, if any.</summary>
    Public Function InfPagoAguinaldoTorvelixSudameris(ByVal fecha1 As String, ByVal fecha2 As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                      ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                      ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                      ByVal banco As String, ByVal cuenta As String, ByVal codBanco As Object, ByVal canDecimales As Integer, ByVal codUsuario As Long, _
                                                      ByVal codMoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal salareyo As Integer, ByVal hora As String, _
                                                      ByVal numLiquidacion As String, ByVal desLiquidacion As String, ByVal codLiquidacion As Object, ByVal codEmpresaBanco As String, _
                                                      ByVal codContratoEmpresa As String, ByVal codEmpresaBancoOtros As String) As DataTable
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha1, fecha2, "", banco, cuenta, numLiquidacion)
        Return ArchivoSudameris(pagos, DatosPagador(banco, cuenta, aguinaldo, codUsuario), cuenta, fechaAcreditacion, codContratoEmpresa, codMoneda, canDecimales, ReferenciaArchivo("", fecha1))
    End Function

    ''' <summary>The Sudameris control list of the year-end bonus, for the kind of pay given, if any.</summary>
    Public Function InfControlPagoAguinaldoTorvelixSudameris(ByVal fecha As String, ByVal fechaAcreditacion As String, ByVal fechaProceso As String, _
                                                             ByVal ausencia As Long, ByVal extraNormal As Long, ByVal extraNocturna As Long, ByVal extra30 As Long, ByVal bonificacion As Long, ByVal vacaciones As Long, ByVal vacacionesCausadas As Long, ByVal vacacionesVencidas As Long, ByVal aguinaldo As Long, ByVal horasLaborales As String, ByVal horas As Decimal, _
                                                             ByVal diasLaborales As String, ByVal indemnizacion As Long, ByVal preaviso As Long, ByVal reposo As Long, ByVal llegadasTardias As Long, ByVal mensual As Long, ByVal destajo As Long, ByVal jornal As Long, ByVal ips As Long, ByVal anticipo As Long, _
                                                             ByVal sueldo As Long, ByVal banco As String, ByVal cuenta As String, ByVal valor As Decimal, ByVal canDecimales As Integer, _
                                                             ByVal salareyo As Integer, ByVal concepto As String, ByVal hora As String, ByVal numLiquidacion As String, _
                                                             ByVal desLiquidacion As String, ByVal codEmpresaBanco As String, ByVal codContratoEmpresa As String, _
                                                             ByVal codEmpresaBancoOtros As String) As DataSet
        Dim pagos As DataTable = Acreditaciones(aguinaldo, fecha, fecha, "", banco, cuenta, numLiquidacion)
        Return ListadoControl(pagos, DatosPagador(banco, cuenta, aguinaldo), fecha, fechaAcreditacion, fechaProceso, cuenta, desLiquidacion)
    End Function

#End Region

End Class
