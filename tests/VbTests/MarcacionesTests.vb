''' <summary>
''' The clock markings import of SentMovimiento.ImportarMovi, called as its code calls it: a text
''' file of markings of two employees (10511 and 10512, Monday 4 January 2010) is bulk-loaded,
''' turned into the day's hours by movement, and the revert removes both. The import screen
''' (ImportarMovimientos) reaches none of this: the handler that runs the markings has no button
''' and its Revertir button's handler is empty.
''' </summary>
Public Class MarcacionesTests
    Inherits Prueba

    Private Const DIA As String = "04/01/2010"

    Private Shared Function Horas(ByVal codempleado As Long) As String
        Dim dt As New DataTable
        Using cn As SqlClient.SqlConnection = New BD.ABD().Abrir()
            Using da As New SqlClient.SqlDataAdapter("SELECT CODMOVI, CANTIDADMINUTOS FROM HORAIMPORTACIONDIARIO WHERE CODEMPLEADO = " & codempleado & " ORDER BY CODMOVI", cn)
                da.Fill(dt)
            End Using
        End Using
        Return String.Join(";", dt.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0)).ToString("0") & "=" & CDec(r(1)).ToString("0")))
    End Function

    ''' <summary>An employee of the clock, on 07:00 to 11:00 and 12:00 to 16:00 from 2010.</summary>
    Private Shared Sub EmpleadoDelReloj(ByVal codigo As Long)
        Empleado(codigo, "RELOJ", #1/1/2009#, 3000000D)
        Ejecutar("INSERT INTO HORARIO(CODHORARIO, CODEMPLEADO, CODEMPRESA, FECHADESDE, HORASLABORALES, ENTRADAAM, SALIDAAM, ENTRADAPM, SALIDAPM) " &
                 "VALUES (@p0, @p0, 1, '01/01/2010', 8, '01/01/1900 07:00', '01/01/1900 11:00', '01/01/1900 12:00', '01/01/1900 16:00')", codigo)
    End Sub

    ''' <summary>
    ''' A new folder holding marcaciones.txt, one line a marking given as "employee day time": employee,
    ''' date and time, not processed, remark, kind, user, date written, the four columns of the hours
    ''' import left empty, company.
    ''' </summary>
    Private Shared Function Marcaciones(ByVal ParamArray marcas As String()) As String
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "reloj_" & Guid.NewGuid.ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(carpeta)
        IO.File.WriteAllText(carpeta & "marcaciones.txt", String.Join(vbLf, marcas.Select(Function(m) m.Split(" "c)).Select(Function(c) _
            c(0) & vbTab & c(1) & " " & c(2) & vbTab & "0" & vbTab & vbTab & "0" & vbTab & "1" & vbTab & c(1) & vbTab & vbTab & vbTab & vbTab & vbTab & "1")) & vbLf)
        Return carpeta
    End Function

    <Fact>
    Public Sub UnArchivoDeMarcacionesDeDosEmpleadosDaSusHorasYLaReversionLasQuita()
        Ingresar()
        EmpleadoDelReloj(10511)
        EmpleadoDelReloj(10512)
        Dim carpeta As String = Marcaciones("10511 " & DIA & " 07:30", "10511 " & DIA & " 16:00", "10512 " & DIA & " 07:00", "10512 " & DIA & " 17:00")

        Dim importar As New SentMovimiento.ImportarMovi
        Assert.Equal(4, importar.importarTxt("marcaciones.txt", carpeta))
        Dim hallazgos As DataTable = importar.ImportarMarcaciones(IpMaquina, EmpCodigo, UsuCodigo, LLEGADASTARDIAS, HORASEXTRASNORMALES, AUSENCIAS)
        Dim filas As Long() = importar.ImportarMarcacionesDiarias(hallazgos, DIA, DIA, SucCodigo, EmpCodigo, UsuCodigo)
        Assert.Equal(2L, filas(0))
        Assert.Equal(LLEGADASTARDIAS & "=30", Horas(10511))
        Assert.Equal(HORASEXTRASNORMALES & "=60", Horas(10512))

        Assert.True(importar.revertirMovimientosImportados(DIA, "", EmpCodigo, UsuCodigo, "") > 0)
        Assert.Equal("", Horas(10511) & Horas(10512))
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM MARCACIONTXT WHERE CODIGOEMPLEADO IN (10511, 10512)")))
    End Sub

    <Fact>
    Public Sub UnaObservacionConApostrofoSeGuardaConLasHorasDelDia()
        Ingresar()
        Const DIA2 As String = "05/01/2010"
        EmpleadoDelReloj(10513)
        Dim carpeta As String = Marcaciones("10513 " & DIA2 & " 07:30", "10513 " & DIA2 & " 16:00")

        Dim importar As New SentMovimiento.ImportarMovi
        Assert.Equal(2, importar.importarTxt("marcaciones.txt", carpeta))
        Dim hallazgos As DataTable = importar.ImportarMarcaciones(IpMaquina, EmpCodigo, UsuCodigo, LLEGADASTARDIAS, HORASEXTRASNORMALES, AUSENCIAS)
        ' The late arrival goes with the remark that explains it.
        hallazgos.Columns("OBS").ReadOnly = False
        For Each r As DataRow In hallazgos.Rows
            r("OBS") = "AVISÓ POR EL CORTE DE LA AVDA. O'HIGGINS"
        Next
        importar.ImportarMarcacionesDiarias(hallazgos, DIA2, DIA2, SucCodigo, EmpCodigo, UsuCodigo)
        Assert.Equal(LLEGADASTARDIAS & "=30", Horas(10513))
        Assert.Equal("AVISÓ POR EL CORTE DE LA AVDA. O'HIGGINS", Ejecutar("SELECT OBSERVACION FROM HORAIMPORTACIONDIARIO WHERE CODEMPLEADO = 10513"))

        Assert.True(importar.revertirMovimientosImportados(DIA2, "", EmpCodigo, UsuCodigo, "") > 0)
        Assert.Equal("", Horas(10513))
    End Sub

    <Fact>
    Public Sub LosMinutosNocturnosDeLosDomingosNoQuedanEnLosDelPeriodo()
        Ingresar()
        EmpleadoDelReloj(10514)
        ' Sunday 3, Monday 4 and Sunday 10 January 2010 (the last day marked), each from 08:00 to 21:00: an hour of night a day.
        For Each dia As Date In {#1/3/2010#, #1/4/2010#, #1/10/2010#}
            For Each hora As Date In {#1/1/1900 8:00:00 AM#, #1/1/1900 9:00:00 PM#}
                Ejecutar("INSERT INTO MARCACIONES(FECHAMARCACION, HORAMARCACION, CODEMPLEADO, CODEMPRESA) VALUES (@p0, @p1, 10514, 1)", dia, hora)
            Next
        Next
        ' Overtime hours,minutes ? Sunday hours,minutes ? night hours,minutes ? salary: only Monday's night hour stays.
        Dim totales As String() = New MireVia.Generacion().PROCESOMARCACIONES(10514, 1, "01/01/2010", "31/01/2010", MENSUAL, DESTAJO, JORNAL, 30, 8, "", 0, 0, 1, EmpCodigo).Split("?"c)
        Assert.Equal("1,0", totales(2))
    End Sub

    <Fact>
    Public Sub LasHorasExtraDeLasMarcacionesSeCalculanConUnaGeneracionNueva()
        Ingresar()
        ' A morning-only schedule (no afternoon shift), a holiday and an ordinary day a month later.
        Empleado(10515, "EXTRA", #1/1/2016#, 3000000D)
        Ejecutar("INSERT INTO HORARIO(CODHORARIO, CODEMPLEADO, CODEMPRESA, FECHADESDE, HORASLABORALES, ENTRADAAM, SALIDAAM) " &
                 "VALUES (@p0, @p0, 1, '01/01/2016', 4, '01/01/1900 08:00', '01/01/1900 12:00')", 10515)
        Ejecutar("INSERT INTO FERIADOS(CODFERIADO, FECHA, CODEMPRESA, DESFERIADO) VALUES (10515, @p0, 1, 'DIA DEL TRABAJADOR')", #5/1/2017#)
        For Each marca As Date In {#5/1/2017 7:00:00 AM#, #5/1/2017 12:00:00 PM#, #6/1/2017 7:00:00 AM#, #6/1/2017 1:00:00 PM#}
            Ejecutar("INSERT INTO MARCACIONES(FECHAMARCACION, HORAMARCACION, CODEMPLEADO, CODEMPRESA, TIPO) VALUES (@p0, @p1, 10515, 1, '')",
                     marca.Date, #1/1/1900#.Add(marca.TimeOfDay))
        Next
        ' 07:00 to 12:00 on the holiday: 5 hours at 100%.
        Assert.StartsWith("5,0?", New MireVia.Generacion().Totalextra100(10515, 1, "01/01/2016", "01/05/2017", "01/06/2017", 1, 0, 0, 30, 4, 100, 0, 1, 1))
        ' 07:00 to 13:00 on an ordinary day, against a 4-hour day: 2 hours at 50%.
        Assert.StartsWith("2,0?", New MireVia.Generacion().Totalextra50(10515, 1, "01/01/2016", "01/06/2017", "01/06/2017", 1, 0, 0, 30, 4, 50, 0, 0, 1, 1))
        ' The other totals of the marks run on a new Generacion too: a failure would give "0", with no "?".
        Assert.Contains("?", New MireVia.Generacion().Totalextra30(10515, 1, "01/01/2016", "01/06/2017", "01/06/2017", 1, 0, 0, 30, 4, 30, 0, 1, 0, 1))
        Assert.Contains("?", New MireVia.Generacion().Totalextra(10515, 1, "01/06/2017", "01/06/2017", 1, 0, 0, 30, 4, 1, 50, 0, 1))
        Assert.Contains("?", New MireVia.Generacion().TotalAusencia(10515, 1, 1, "01/01/2016", 0, "01/06/2017", "01/06/2017", 1, 0, 0, 30, 4, 100, 0, 1, 1))
    End Sub

    <Fact>
    Public Sub UnaLlegadaTardiaYUnaHoraExtraDelMismoDiaQuedanAmbas()
        Ingresar()
        Const DIA3 As String = "06/01/2010"
        EmpleadoDelReloj(10516)
        Dim carpeta As String = Marcaciones("10516 " & DIA3 & " 07:30", "10516 " & DIA3 & " 17:00")

        Dim importar As New SentMovimiento.ImportarMovi
        Assert.Equal(2, importar.importarTxt("marcaciones.txt", carpeta))
        Dim hallazgos As DataTable = importar.ImportarMarcaciones(IpMaquina, EmpCodigo, UsuCodigo, LLEGADASTARDIAS, HORASEXTRASNORMALES, AUSENCIAS)
        ' Late in the morning and over time in the evening: the day keeps both movements.
        Assert.Equal(2L, importar.ImportarMarcacionesDiarias(hallazgos, DIA3, DIA3, SucCodigo, EmpCodigo, UsuCodigo)(0))
        Assert.Equal(HORASEXTRASNORMALES & "=60;" & LLEGADASTARDIAS & "=30", Horas(10516))

        Assert.True(importar.revertirMovimientosImportados(DIA3, "", EmpCodigo, UsuCodigo, "") > 0)
        Assert.Equal("", Horas(10516))
    End Sub

End Class
