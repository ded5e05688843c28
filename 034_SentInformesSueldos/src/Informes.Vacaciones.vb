''' <summary>
''' The data sets of the vacation reports: the leave calculations of CargaVacaciones, the pending
''' days by the vacation scale, the annual vacations register and the printed vacation request.
''' </summary>
Partial Public Class Informes

    ''' <summary>
    ''' The leave calculations (CARGAVACACION) of one employee, or of every employee when codEmpleado
    ''' is 0, one row per month of leave, oldest first.
    ''' </summary>
    Public Function infResumenDeVacaciones(ByVal codEmpleado As Long) As DataSet
        sql = "SELECT C.CODCARGA, C.LINEA, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO, " & vbCrLf & _
        " CONVERT(VARCHAR(10), E.FECHAINGRESO, 103) AS FECHAINGRESO, " & vbCrLf & _
        " CONVERT(VARCHAR(10), C.FECHAVIGENCIADESDE, 103) AS FECHAVIGENCIADESDE, CONVERT(VARCHAR(10), C.FECHAVIGENCIAHASTA, 103) AS FECHAVIGENCIAHASTA, " & vbCrLf & _
        " ISNULL(C.TOTALDIA, 0) AS TOTALDIA, ISNULL(C.MONTOPROMEDIOULTIMO6, 0) AS MONTOPROMEDIOULTIMO6, " & vbCrLf & _
        " ISNULL(C.MONTOPORMES, 0) AS MONTOPORMES, ISNULL(C.MONTOTOTAL, 0) AS MONTOTOTAL, " & vbCrLf & _
        " CASE ISNULL(C.GENERACION, 0) WHEN 1 THEN 'Generado en Carga de Movimiento' ELSE 'No Generado en Carga de Movimiento' END AS ESTADO" & vbCrLf & _
        " FROM CARGAVACACION C WITH(NOLOCK) INNER JOIN EMPLEADO E WITH(NOLOCK) ON C.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " WHERE (@CODEMPLEADO = 0 OR C.CODEMPLEADO = @CODEMPLEADO)" & vbCrLf & _
        " ORDER BY E.NUMEMPLEADO, C.FECHAVIGENCIADESDE, C.CODCARGA"
        Return LlenarVacaciones(sql, "@CODEMPLEADO", codEmpleado)
    End Function

    ''' <summary>
    ''' The company's active employees that condiciones selects (aliases E), with their years of
    ''' service since the IPS entry date, the days the vacation scale (ESCALAVACACIONES) gives for
    ''' them and the days still pending: those the last notice left after the requests taken from
    ''' it, or the scale's days when there is no notice yet. desdeEmpleado and hastaEmpleado are the
    ''' range as shown on the screen; the employee of the lookup is within condiciones already.
    ''' </summary>
    Public Function infRegistroDíaspendientesvacaciones(ByVal codEmpleado As Object, ByVal condiciones As String, ByVal codEmpresa As Long,
                                                        ByVal fechaDesde As String, ByVal fechaHasta As String,
                                                        ByVal desdeEmpleado As String, ByVal hastaEmpleado As String) As DataSet
        Dim antiguedad As String = "(DATEDIFF(DAY, E.FECHAINGRESOIPS, GETDATE()) / 365)"
        Dim escala As String = "ISNULL((SELECT MAX(EV.CANTIDADDIAS) FROM ESCALAVACACIONES EV WHERE EV.CODEMPRESA = E.CODEMPRESA" & _
                               " AND " & antiguedad & " >= EV.DESDE AND " & antiguedad & " <= EV.HASTA), 0)"
        sql = "SELECT RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO, " & vbCrLf & _
        " CONVERT(VARCHAR(10), E.FECHAINGRESOIPS, 103) AS FECHAINGRESOIPS, " & antiguedad & " AS ANTIGUEDAD, " & vbCrLf & _
        " " & escala & " AS DIASCORRESPONDE, " & vbCrLf & _
        " ISNULL((SELECT MIN(CAST(ND.DIASPENDIENTES AS NUMERIC(18,0))) FROM NOTIFICACIONVACACIONESDETALLE ND" & vbCrLf & _
        "   WHERE ND.CODEMPLEADO = E.CODEMPLEADO AND ND.DIASPENDIENTES IS NOT NULL), " & escala & ") AS DIASPENDIENTES, " & vbCrLf & _
        " @DESDEEMPLEADO AS DESDEEMPLEADO, @HASTAEMPLEADO AS HASTAEMPLEADO, @FECHADESDE AS FECHADESDE, @FECHAHASTA AS FECHAHASTA" & vbCrLf & _
        " FROM EMPLEADO E WITH(NOLOCK)" & vbCrLf & _
        " WHERE E.CODEMPRESA = @CODEMPRESA AND E.FECHASALIDA IS NULL AND E.FECHAINGRESOIPS IS NOT NULL " & condiciones & vbCrLf & _
        " ORDER BY E.NUMEMPLEADO"
        Return LlenarVacaciones(sql, "@CODEMPRESA", codEmpresa, "@DESDEEMPLEADO", If(desdeEmpleado, ""), "@HASTAEMPLEADO", If(hastaEmpleado, ""),
                                "@FECHADESDE", If(fechaDesde, ""), "@FECHAHASTA", If(fechaHasta, ""))
    End Function

    ''' <summary>
    ''' The annual vacations register: for each employee of the branches with employer number
    ''' numPatronal (all branches when it is empty) that condiciones selects (aliases E and SS), the
    ''' vacation (concept vacaciones) and proportional vacation (concept proporcionales) movements of
    ''' the year: first and last day, days and amount.
    ''' </summary>
    Public Function infRegistroVacacionesAnuales(ByVal numPatronal As String, ByVal condiciones As String, ByVal vacaciones As Long,
                                                 ByVal anho As Integer, ByVal proporcionales As Long) As DataSet
        Return RegistroVacaciones(numPatronal, condiciones, vacaciones, anho, proporcionales)
    End Function

    ''' <summary>The annual vacations register of infRegistroVacacionesAnuales for every branch.</summary>
    Public Function infVacacionesPF(ByVal condiciones As String, ByVal vacaciones As Long, ByVal anho As Integer, ByVal proporcionales As Long) As DataSet
        If condiciones.Trim.Length > 0 Then condiciones = " AND " & condiciones
        Return RegistroVacaciones("", condiciones, vacaciones, anho, proporcionales)
    End Function

    Private Function RegistroVacaciones(ByVal numPatronal As String, ByVal condiciones As String, ByVal vacaciones As Long,
                                        ByVal anho As Integer, ByVal proporcionales As Long) As DataSet
        sql = "SELECT ISNULL(RTRIM(SS.NUMPATRONAL), '') AS NUMPATRONAL, RTRIM(SS.DESSUCURSAL) AS SUCURSAL, @ANHO AS ANHO, " & vbCrLf & _
        " RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(RTRIM(E.DOCUMENTOIDENTIDAD), '') AS DOCUMENTO, CONVERT(VARCHAR(10), E.FECHAINGRESO, 103) AS FECHAINGRESO, " & vbCrLf & _
        " CONVERT(VARCHAR(10), MIN(MD.FECHADESDE), 103) AS DESDE, CONVERT(VARCHAR(10), MAX(MD.FECHAHASTA), 103) AS HASTA, " & vbCrLf & _
        " SUM(ISNULL(MD.DIAS, 0)) AS DIAS, SUM(ISNULL(MD.IMPORTE, 0)) AS IMPORTE" & vbCrLf & _
        " FROM EMPLEADO E WITH(NOLOCK)" & vbCrLf & _
        " INNER JOIN SUCURSAL SS WITH(NOLOCK) ON E.CODSUCURSAL = SS.CODSUCURSAL" & vbCrLf & _
        " INNER JOIN MOVISUELDODETALLE MD WITH(NOLOCK) ON MD.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " INNER JOIN MOVISUELDO M WITH(NOLOCK) ON M.CODMOVI = MD.CODMOVI" & vbCrLf & _
        " WHERE M.CODTIPOMOV IN (@VACACIONES, @PROPORCIONALES) AND YEAR(M.FECHAMOVI) = @ANHO" & vbCrLf & _
        " AND (@NUMPATRONAL = '' OR SS.NUMPATRONAL = @NUMPATRONAL) " & condiciones & vbCrLf & _
        " GROUP BY SS.NUMPATRONAL, SS.DESSUCURSAL, E.NUMEMPLEADO, E.APELLIDO, E.NOMBRE, E.DOCUMENTOIDENTIDAD, E.FECHAINGRESO" & vbCrLf & _
        " ORDER BY E.NUMEMPLEADO"
        Return LlenarVacaciones(sql, "@NUMPATRONAL", If(numPatronal, ""), "@VACACIONES", vacaciones, "@PROPORCIONALES", proporcionales, "@ANHO", anho)
    End Function

    ''' <summary>
    ''' The printed vacation request: the request codigo with its employee and company, and the
    ''' dates and period as the screen shows them.
    ''' </summary>
    Public Function SolicitudDeVacaciones(ByVal desde As String, ByVal hasta As String, ByVal retorno As String, ByVal periodo As String,
                                          ByVal codigo As String, ByVal empresa As String) As DataSet
        sql = "SELECT SV.CODSOLICITUD, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, RTRIM(E.NOMBRE) + ' ' + RTRIM(E.APELLIDO) AS EMPLEADO, " & vbCrLf & _
        " ISNULL(RTRIM(E.DOCUMENTOIDENTIDAD), '') AS DOCUMENTO, CONVERT(VARCHAR(10), E.FECHAINGRESO, 103) AS FECHAINGRESO, " & vbCrLf & _
        " @DESDE AS DESDEFECHAUSO, @HASTA AS HASTAFECHAUSO, @RETORNO AS FECHARETORNO, @PERIODO AS PERIODO, " & vbCrLf & _
        " ISNULL(SV.CANTDIA, 0) AS CANTDIA, ISNULL(SV.CANTIDADUSUFRU, '') AS CANTIDADUSUFRU, ISNULL(SV.IMPORTEPAGO, 0) AS IMPORTEPAGO, " & vbCrLf & _
        " CONVERT(VARCHAR(10), SV.FECHASOLICITUD, 103) AS FECHASOLICITUD, @EMPRESA AS EMPRESA" & vbCrLf & _
        " FROM SOLICITUDVACACION SV WITH(NOLOCK) INNER JOIN EMPLEADO E WITH(NOLOCK) ON SV.CODEMPLEADO = E.CODEMPLEADO" & vbCrLf & _
        " WHERE SV.CODSOLICITUD = @CODIGO"
        Return LlenarVacaciones(sql, "@DESDE", If(desde, ""), "@HASTA", If(hasta, ""), "@RETORNO", If(retorno, ""), "@PERIODO", If(periodo, ""),
                                "@CODIGO", Val(codigo), "@EMPRESA", If(empresa, ""))
    End Function

    ''' <summary>Runs sql with the given name/value pairs as parameters into the Detalle table of a new INFORME data set.</summary>
    Private Function LlenarVacaciones(ByVal consulta As String, ByVal ParamArray parametros() As Object) As DataSet
        Dim ds As New DataSet("INFORME")
        Dim dtDetalle As New DataTable("Detalle")
        ds.Tables.Add(dtDetalle)
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            For p As Integer = 0 To parametros.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(parametros(p)), parametros(p + 1))
            Next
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

End Class
