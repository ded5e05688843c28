Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class Generacion

#Region "GENERACION DE MOVIMIENTOS"
    ' The generators below write one payroll movement (MOVISUELDO) of one concept, dated on the
    ' day they are given, with one line (MOVISUELDODETALLE) per employee of the company that the
    ' screen's condition lets through and whose amount is not zero. Each works out its amounts in
    ' one query that gives CODEMPLEADO, IMPORTE, HORAS and DIAS per employee; the condition uses
    ' the aliases E (EMPLEADO), SS (SUCURSAL), D (DEPARTAMENTOEMPRESA) and DI (DIVISIONEMPRESA).
    ' The query reads @DESDE, @HASTA and @FECHA as dates, @VALOR as the number the screen gives,
    ' @CANDECIMALES, and @DIASLABORALES and @HORASLABORALES from the company's SUELDOCONFIG.

    Private Const SinEmpleados As String = "No existen registros de Empleados para realizar la generación"
    Private Const Terminado As String = "El Proceso de Generación ha terminado"
    Private Const Cancelado As String = "Ha ocurrido un error! El proceso de Generación ha sido cancelado."

    ''' <summary>The employees of the company with their branch, department and division.</summary>
    Private Const DeEmpleados As String = " FROM EMPLEADO E " &
        " INNER JOIN SUCURSAL SS ON E.CODSUCURSAL = SS.CODSUCURSAL " &
        " LEFT OUTER JOIN DEPARTAMENTOEMPRESA D ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO " &
        " LEFT OUTER JOIN DIVISIONEMPRESA DI ON E.CODDIVISION = DI.CODDIVISION "

    ''' <summary>Salary earned from the later of @DESDE and the employee's entry to @HASTA.</summary>
    Private Const SalarioPeriodo As String = "ISNULL(DBO.FNIMPORTESALARIO(E.CODEMPLEADO, " &
        " CASE WHEN E.FECHAINGRESO > @DESDE THEN E.FECHAINGRESO ELSE @DESDE END, @HASTA, " &
        " @HORASLABORALES, @DIASLABORALES, @CANDECIMALES, @HASTA), 0)"

    Private Function Numero(ByVal texto As String) As Decimal
        If texto Is Nothing OrElse texto.Trim = "" OrElse Not IsNumeric(texto) Then Return 0
        Return CDec(texto)
    End Function

    ''' <summary>
    ''' Runs the query of one generator and writes what it gives as one movement of the concept
    ''' tipo dated fecha, in the transaction nombre; returns the message the screens show.
    ''' </summary>
    Private Function GenerarMovimiento(ByVal nombre As String, ByVal tipo As Long, ByVal fecha As String,
                                       ByVal fechadesde As String, ByVal fechahasta As String, ByVal valor As Decimal,
                                       ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                       ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal canDecimales As Integer,
                                       ByVal consulta As String, ByVal barra As ProgressBar) As String
        Dim lineas As New DataTable("LINEAS")
        ser.Abrir(sqlc)
        Try
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, nombre)
            cmd.Connection = sqlc
            cmd.Transaction = myTrans
            cmd.CommandTimeout = 999999999
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pDesde", If(fechadesde, ""))
            cmd.Parameters.AddWithValue("@pHasta", If(fechahasta, ""))
            cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@VALOR", valor)
            cmd.Parameters.AddWithValue("@CANDECIMALES", canDecimales)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codempresa)
            cmd.CommandText = " DECLARE @DESDE DATETIME, @HASTA DATETIME, @FECHA DATETIME, " &
                " @DIASLABORALES NUMERIC(18,5), @HORASLABORALES NUMERIC(18,5) " &
                " SET @DESDE = CAST(@pDesde AS DATETIME) " &
                " SET @HASTA = CAST(@pHasta AS DATETIME) " &
                " SET @FECHA = CAST(@pFecha AS DATETIME) " &
                " SET @DIASLABORALES = ISNULL((SELECT MAX(DIASLABORALES) FROM SUELDOCONFIG WHERE CODEMPRESA = @CODEMPRESA), 30) " &
                " SET @HORASLABORALES = ISNULL((SELECT MAX(HORASLABORALES) FROM SUELDOCONFIG WHERE CODEMPRESA = @CODEMPRESA), 8) " &
                " SELECT * FROM (" & consulta & ") AS L WHERE L.IMPORTE <> 0 ORDER BY L.CODEMPLEADO "
            da = New SqlDataAdapter(cmd)
            da.Fill(lineas)
            cmd.Parameters.Clear()
            If lineas.Rows.Count = 0 Then
                myTrans.Rollback(nombre)
                Return SinEmpleados
            End If
            If barra.Parent.Visible = False Then
                barra.Maximum = lineas.Rows.Count
                barra.Step = 1
                barra.Value = 0
                barra.Parent.Visible = True
            End If

            cmd.CommandText = " DECLARE @CODIGO NUMERIC(18) " &
                " SET @CODIGO = (SELECT ISNULL(MAX(CODMOVI), 0) + 1 FROM MOVISUELDO) " &
                " INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, CODTIPOMOV, FECHAMOVI, CODMONEDA, COTIZACION1, COTIZACION2, TIPO, " &
                " CODEMPRESA, CODSUCURSAL, CODUSUARIO, FECGRA, OBSERVACION) " &
                " VALUES(@CODIGO, @CODIGO, @pTipo, CAST(@pFecha AS DATETIME), @pMoneda, @pCotizacion1, @pCotizacion2, 1, " &
                " @pEmpresa, (SELECT MIN(CODSUCURSAL) FROM SUCURSAL WHERE CODEMPRESA = @pEmpresa AND TIPO = 0), @pUsuario, GETDATE(), @pObservacion) " &
                " SELECT @CODIGO AS CODIGO "
            cmd.Parameters.AddWithValue("@pTipo", tipo)
            cmd.Parameters.AddWithValue("@pFecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@pMoneda", codmoneda)
            cmd.Parameters.AddWithValue("@pCotizacion1", If(Numero(cotizacion1) = 0, 1D, Numero(cotizacion1)))
            cmd.Parameters.AddWithValue("@pCotizacion2", If(Numero(cotizacion2) = 0, 1D, Numero(cotizacion2)))
            cmd.Parameters.AddWithValue("@pEmpresa", codempresa)
            cmd.Parameters.AddWithValue("@pUsuario", codusuario)
            cmd.Parameters.AddWithValue("@pObservacion", "GENERACION - " & nombre)
            Dim codigo As Long = CLng(cmd.ExecuteScalar())

            For l As Integer = 0 To lineas.Rows.Count - 1
                barra.Value = l
                cmd.Parameters.Clear()
                cmd.CommandText = " INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, HORAS, DIAS, " &
                    " FECHADESDE, FECHAHASTA, OBSERVACION, GENERADO, CODIVA, CODEMPRESA, FECGRA) " &
                    " VALUES(@pLinea, @pCodigo, @pEmpleado, @pImporte, @pHoras, @pDias, " &
                    " CAST(@pDesde AS DATETIME), CAST(@pHasta AS DATETIME), @pObservacion, 1, 1, @pEmpresa, GETDATE()) "
                cmd.Parameters.AddWithValue("@pLinea", l + 1)
                cmd.Parameters.AddWithValue("@pCodigo", codigo)
                cmd.Parameters.AddWithValue("@pEmpleado", lineas.Rows(l)("CODEMPLEADO"))
                cmd.Parameters.AddWithValue("@pImporte", lineas.Rows(l)("IMPORTE"))
                cmd.Parameters.AddWithValue("@pHoras", lineas.Rows(l)("HORAS"))
                cmd.Parameters.AddWithValue("@pDias", lineas.Rows(l)("DIAS"))
                cmd.Parameters.AddWithValue("@pDesde", If(fechadesde, ""))
                cmd.Parameters.AddWithValue("@pHasta", If(fechahasta, ""))
                cmd.Parameters.AddWithValue("@pObservacion", "GENERACION - " & nombre)
                cmd.Parameters.AddWithValue("@pEmpresa", codempresa)
                cmd.ExecuteNonQuery()
            Next
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("MOVISUELDO", CStr(codigo), "GENERACION - " & nombre, 1, 0, 0, codusuario, codempresa, cmd)
            myTrans.Commit()
            Return Terminado
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback(nombre)
            Catch
            End Try
            Return Cancelado
        Finally
            cmd.Parameters.Clear()
            barra.Parent.Visible = False
            ser.Cerrar(sqlc)
        End Try
    End Function
#End Region

#Region "ANTICIPO DE SALARIO"
    ''' <summary>
    ''' Salary advance (screen AnticipoSalario): each employee gets porcentaje per cent of the
    ''' salary he earns from fechadesde (or his entry, if later) to fechahasta, rounded to
    ''' canDecimales, as one movement of the advance concept dated fechadesde.
    ''' </summary>
    Public Function GENERARADELANTO(ByVal tipomovimiento As Long, ByVal fechadesde As String, ByVal fechahasta As String,
                                    ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                    ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                    ByVal canDecimales As Integer, ByVal tipo As Object, ByVal barra As ProgressBar,
                                    ByVal porcentaje As String) As String
        ' tipo, the type of the concept's fixed lines that the screen reads, plays no part in the amount.
        Dim consulta As String = " SELECT E.CODEMPLEADO, ROUND(" & SalarioPeriodo & " * @VALOR / 100, @CANDECIMALES) AS IMPORTE, " &
            " 0 AS HORAS, 0 AS DIAS " & DeEmpleados &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESO <= @HASTA " & condicion
        Return GenerarMovimiento("ANTICIPO DE SALARIO", tipomovimiento, fechadesde, fechadesde, fechahasta, Numero(porcentaje),
                                 codusuario, codempresa, codmoneda, cotizacion1, cotizacion2, canDecimales, consulta, barra)
    End Function
#End Region

#Region "CUOTA SOCIAL"
    ''' <summary>
    ''' Social-club dues (screen CuotaSocial), as one movement of the dues concept dated
    ''' fechadesde: with the formula type 1 of the concept's fixed lines (CONCEPTOSFIJOS.TIPO)
    ''' each employee pays monto per cent of the salary he earns in the period; otherwise each
    ''' pays monto.
    ''' </summary>
    Public Function CUOTASOCIAL(ByVal tipomovimiento As Long, ByVal fechadesde As String, ByVal fechahasta As String,
                                ByVal codusuario As Long, ByVal codempresa As Long, ByVal codmoneda As Long,
                                ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal condicion As String,
                                ByVal canDecimales As Integer, ByVal barra As ProgressBar, ByVal tipoformula As Object,
                                ByVal monto As String) As String
        Dim importe As String = "@VALOR"
        If Val(tipoformula) = 1 Then importe = "ROUND(" & SalarioPeriodo & " * @VALOR / 100, @CANDECIMALES)"
        Dim consulta As String = " SELECT E.CODEMPLEADO, " & importe & " AS IMPORTE, 0 AS HORAS, 0 AS DIAS " & DeEmpleados &
            " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHAINGRESO <= @HASTA " & condicion
        Return GenerarMovimiento("CUOTA SOCIAL", tipomovimiento, fechadesde, fechadesde, fechahasta, Numero(monto),
                                 codusuario, codempresa, codmoneda, cotizacion1, cotizacion2, canDecimales, consulta, barra)
    End Function
#End Region

End Class
