Imports System.Data.SqlClient

''' <summary>
''' The data of the closing reports (screen InformeCierre): what the company's payroll closings
''' (PROCESOCIERRE, the monthly ones of TIPOCIERRE 1 and 3) hold for each employee and concept.
''' </summary>
Partial Public Class Informes

    ''' <summary>The closings of the period with the employee, his department and division.</summary>
    Private Const CierresDelPeriodo As String =
        " FROM PROCESOCIERRE P " &
        " INNER JOIN EMPLEADO E ON P.CODEMPLEADO = E.CODEMPLEADO " &
        " INNER JOIN TIPOMOVIMIENTOSUELDO T ON P.CODTIPOMOV = T.CODTIPOMOV " &
        " LEFT OUTER JOIN DEPARTAMENTOEMPRESA D ON E.CODDEPARTAMENTO = D.CODDEPARTAMENTO " &
        " LEFT OUTER JOIN DIVISIONEMPRESA DI ON E.CODDIVISION = DI.CODDIVISION " &
        " WHERE P.CODEMPRESA = @CODEMPRESA AND P.TIPOCIERRE IN (1, 3) " &
        " AND P.FECHADESDE >= CAST(@DESDE AS DATETIME) AND P.FECHAHASTA <= CAST(@HASTA AS DATETIME) " &
        " AND (@INDIRECTO = 1 OR E.FECHASALIDA IS NULL OR E.FECHASALIDA > CAST(@HASTA AS DATETIME)) "

    ''' <summary>
    ''' Fills the data set INFORME with the rows of consulta, whose table Detalle also carries the
    ''' report's heading: the dates, the ranges asked for and whether the title repeats.
    ''' </summary>
    Private Function InformeDeCierre(ByVal consulta As String, ByVal fecha1 As String, ByVal fecha2 As String,
                                     ByVal departamentoDesde As String, ByVal departamentoHasta As String,
                                     ByVal divisionDesde As String, ByVal divisionHasta As String,
                                     ByVal empleadoDesde As String, ByVal empleadoHasta As String,
                                     ByVal sintitulo As Object, ByVal indirecto As Object, ByVal codEmpresa As Long) As DataSet
        Dim ds As New DataSet("INFORME")
        Dim dtDetalle As New DataTable("Detalle")
        ds.Tables.Add(dtDetalle)
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.Parameters.AddWithValue("@DESDE", If(fecha1, ""))
            cmd.Parameters.AddWithValue("@HASTA", If(fecha2, ""))
            cmd.Parameters.AddWithValue("@INDIRECTO", CInt(Val(indirecto)))
            cmd.Parameters.AddWithValue("@DEPARTAMENTODESDE", If(departamentoDesde, "").Trim)
            cmd.Parameters.AddWithValue("@DEPARTAMENTOHASTA", If(departamentoHasta, "").Trim)
            cmd.Parameters.AddWithValue("@DIVISIONDESDE", If(divisionDesde, "").Trim)
            cmd.Parameters.AddWithValue("@DIVISIONHASTA", If(divisionHasta, "").Trim)
            cmd.Parameters.AddWithValue("@EMPLEADODESDE", If(empleadoDesde, "").Trim)
            cmd.Parameters.AddWithValue("@EMPLEADOHASTA", If(empleadoHasta, "").Trim)
            cmd.Parameters.AddWithValue("@TITULO", CInt(Val(sintitulo)))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

    Private Const Encabezado As String =
        " @DESDE AS FECHADESDE, @HASTA AS FECHAHASTA, @DEPARTAMENTODESDE AS DEPARTAMENTODESDE, @DEPARTAMENTOHASTA AS DEPARTAMENTOHASTA, " &
        " @DIVISIONDESDE AS DIVISIONDESDE, @DIVISIONHASTA AS DIVISIONHASTA, @EMPLEADODESDE AS EMPLEADODESDE, " &
        " @EMPLEADOHASTA AS EMPLEADOHASTA, @TITULO AS TITULO "

    ''' <summary>
    ''' Monthly closing report: per employee and concept of the closings of fecha1..fecha2, the
    ''' hours and the amount, as an income (SUMARESTA 1) or a discount, and the employee's net
    ''' (incomes less discounts). condiciones filters with the aliases E, D and DI; indirecto 1
    ''' keeps the employees who have left.
    ''' </summary>
    Public Function InformeCierreMensual(ByVal fecha1 As String, ByVal fecha2 As String,
                                         ByVal departamentoDesde As String, ByVal departamentoHasta As String,
                                         ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal condiciones As String,
                                         ByVal sintitulo As Object, ByVal horasLaborales As Object, ByVal diasLaborales As Object,
                                         ByVal canDecimales As Integer, ByVal mensual As Long, ByVal destajo As Long,
                                         ByVal diasMes As Object, ByVal diashabiles As Object, ByVal sueldo As Long, ByVal ausencias As Long,
                                         ByVal vacaciones As Long, ByVal premio As Long, ByVal extrasNormales As Long,
                                         ByVal extrasNocturnas As Long, ByVal codEmpresa As Long, ByVal segundaLinea As Object,
                                         ByVal cuota As Object, ByVal empleadoDesde As String, ByVal empleadoHasta As String,
                                         ByVal indirecto As Object) As DataSet
        sql = " SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ', ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " &
            " ISNULL(RTRIM(D.NUMDEPARTAMENTO), '') AS NUMDEPARTAMENTO, ISNULL(RTRIM(D.DESDEPARTAMENTO), '') AS DESDEPARTAMENTO, " &
            " ISNULL(RTRIM(DI.NUMDIVISION), '') AS NUMDIVISION, ISNULL(RTRIM(DI.DESDIVISION), '') AS DESDIVISION, " &
            " RTRIM(T.NUMTIPOMOV) AS NUMTIPOMOV, RTRIM(T.DESTIPOMOV) AS DESTIPOMOV, SUM(ISNULL(P.HORAMOV, 0)) AS HORAS, " &
            " SUM(CASE WHEN P.SUMARESTA = 1 THEN P.IMPORTEMOV ELSE 0 END) AS INGRESO, " &
            " SUM(CASE WHEN P.SUMARESTA = 1 THEN 0 ELSE P.IMPORTEMOV END) AS DESCUENTO, " &
            " (SELECT SUM(CASE WHEN N.SUMARESTA = 1 THEN N.IMPORTEMOV ELSE -N.IMPORTEMOV END) FROM PROCESOCIERRE N " &
            " WHERE N.CODEMPLEADO = E.CODEMPLEADO AND N.CODEMPRESA = @CODEMPRESA AND N.TIPOCIERRE IN (1, 3) " &
            " AND N.FECHADESDE >= CAST(@DESDE AS DATETIME) AND N.FECHAHASTA <= CAST(@HASTA AS DATETIME)) AS NETO, " &
            Encabezado & CierresDelPeriodo & condiciones &
            " GROUP BY E.CODEMPLEADO, E.NUMEMPLEADO, E.APELLIDO, E.NOMBRE, D.NUMDEPARTAMENTO, D.DESDEPARTAMENTO, " &
            " DI.NUMDIVISION, DI.DESDIVISION, T.NUMTIPOMOV, T.DESTIPOMOV, T.CODTIPOMOV " &
            " ORDER BY NUMDEPARTAMENTO, EMPLEADO, T.CODTIPOMOV "
        Return InformeDeCierre(sql, fecha1, fecha2, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta,
                               empleadoDesde, empleadoHasta, sintitulo, indirecto, codEmpresa)
    End Function

    ''' <summary>
    ''' Annual closing report: per employee and concept, the amount of each month of fecha1..fecha2
    ''' (MES01 to MES12, discounts as negative amounts) and the year's TOTAL. condiciones2 filters
    ''' the closings (alias ci) by NRODEPARTAMENTO, NRODIVISION and NROEMPLEADO; indirecto 1 keeps
    ''' the employees who have left.
    ''' </summary>
    Public Function InformeCierreAnual(ByVal fecha1 As String, ByVal fecha2 As String,
                                       ByVal departamentoDesde As String, ByVal departamentoHasta As String,
                                       ByVal divisionDesde As String, ByVal divisionHasta As String, ByVal condiciones As String,
                                       ByVal sintitulo As Object, ByVal horasLaborales As Object, ByVal diasLaborales As Object,
                                       ByVal canDecimales As Integer, ByVal mensual As Long, ByVal destajo As Long,
                                       ByVal diasMes As Object, ByVal diashabiles As Object, ByVal sueldo As Long, ByVal ausencias As Long,
                                       ByVal vacaciones As Long, ByVal premio As Long, ByVal extrasNormales As Long,
                                       ByVal extrasNocturnas As Long, ByVal codEmpresa As Long, ByVal segundaLinea As Object,
                                       ByVal cuota As Object, ByVal empleadoDesde As String, ByVal empleadoHasta As String,
                                       ByVal empresa As Long, ByVal condiciones2 As String, ByVal indirecto As Object,
                                       ByVal paraCalculo As Object, ByVal tipo As Object) As DataSet
        Dim meses As String = ""
        For mes As Integer = 1 To 12
            meses &= " SUM(CASE WHEN MONTH(ci.FECHADESDE) = " & mes & " THEN ci.IMPORTE ELSE 0 END) AS MES" & mes.ToString("00") & ", "
        Next
        sql = " SELECT ci.NROEMPLEADO AS NUMEMPLEADO, MAX(ci.EMPLEADO) AS EMPLEADO, MAX(ci.NRODEPARTAMENTO) AS NUMDEPARTAMENTO, " &
            " MAX(ci.DESDEPARTAMENTO) AS DESDEPARTAMENTO, MAX(ci.NRODIVISION) AS NUMDIVISION, MAX(ci.DESDIVISION) AS DESDIVISION, " &
            " ci.NUMTIPOMOV, MAX(ci.DESTIPOMOV) AS DESTIPOMOV, " & meses & " SUM(ci.IMPORTE) AS TOTAL, " &
            Encabezado &
            " FROM (SELECT RTRIM(E.NUMEMPLEADO) AS NROEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ', ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " &
            " ISNULL(RTRIM(D.NUMDEPARTAMENTO), '') AS NRODEPARTAMENTO, ISNULL(RTRIM(D.DESDEPARTAMENTO), '') AS DESDEPARTAMENTO, " &
            " ISNULL(RTRIM(DI.NUMDIVISION), '') AS NRODIVISION, ISNULL(RTRIM(DI.DESDIVISION), '') AS DESDIVISION, " &
            " RTRIM(T.NUMTIPOMOV) AS NUMTIPOMOV, RTRIM(T.DESTIPOMOV) AS DESTIPOMOV, T.CODTIPOMOV, P.FECHADESDE, " &
            " CASE WHEN P.SUMARESTA = 1 THEN P.IMPORTEMOV ELSE -P.IMPORTEMOV END AS IMPORTE " & CierresDelPeriodo & ") AS ci " &
            " WHERE 1 = 1 " & condiciones2 &
            " GROUP BY ci.NROEMPLEADO, ci.NUMTIPOMOV, ci.CODTIPOMOV ORDER BY NUMDEPARTAMENTO, EMPLEADO, ci.CODTIPOMOV "
        Return InformeDeCierre(sql, fecha1, fecha2, departamentoDesde, departamentoHasta, divisionDesde, divisionHasta,
                               empleadoDesde, empleadoHasta, sintitulo, indirecto, codEmpresa)
    End Function

End Class
