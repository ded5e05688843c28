''' <summary>
''' Data of the payroll generation tests: employees 11001 and 11002 of department and
''' division 11, in since 01/01/2020 with monthly salaries of 3.000.000 and 4.500.000, and the
''' answer to the next confirmation the screen asks for.
''' </summary>
Public Module GeneracionDatos

    Private preparado As Boolean

    Public Sub PrepararEmpleados()
        Ingresar()
        If preparado Then Return
        Ejecutar("INSERT INTO DEPARTAMENTOEMPRESA(CODDEPARTAMENTO, NUMDEPARTAMENTO, DESDEPARTAMENTO, CODEMPRESA) VALUES (11, '11', 'LIQUIDACION', 1)")
        Ejecutar("INSERT INTO DIVISIONEMPRESA(CODDIVISION, NUMDIVISION, DESDIVISION, CODEMPRESA) VALUES (11, '11', 'SUELDOS', 1)")
        Empleado(11001, "ANA", New Date(2020, 1, 1), 3000000D)
        Empleado(11002, "BETO", New Date(2020, 1, 1), 4500000D)
        Ejecutar("UPDATE EMPLEADO SET CODDEPARTAMENTO = 11, CODDIVISION = 11 WHERE CODEMPLEADO IN (11001, 11002)")
        preparado = True
    End Sub

    ''' <summary>Sum of the movements of a concept written for an employee in a month.</summary>
    Public Function Movido(ByVal empleado As Long, ByVal tipo As Long, ByVal desde As Date, ByVal hasta As Date) As Decimal
        Return CDec(Ejecutar("SELECT ISNULL(SUM(MD.IMPORTE), 0) FROM MOVISUELDO M INNER JOIN MOVISUELDODETALLE MD ON M.CODMOVI = MD.CODMOVI " &
                             "WHERE MD.CODEMPLEADO = @p0 AND M.CODTIPOMOV = @p1 AND M.FECHAMOVI BETWEEN @p2 AND @p3", empleado, tipo, desde, hasta))
    End Function

    ''' <summary>A movement of one concept with one line, as the movement screen would save it.</summary>
    Public Sub Movimiento(ByVal tipo As Long, ByVal fecha As Date, ByVal empleado As Long, ByVal importe As Decimal)
        Ejecutar("INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, CODTIPOMOV, FECHAMOVI, CODMONEDA, COTIZACION1, COTIZACION2, TIPO, CODEMPRESA) " &
                 "SELECT ISNULL(MAX(CODMOVI), 0) + 1, ISNULL(MAX(CODMOVI), 0) + 1, @p0, @p1, 1, 1, 1, 1, 1 FROM MOVISUELDO", tipo, fecha)
        Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVIDETALLE, CODMOVI, CODEMPLEADO, IMPORTE, HORAS, DIAS, OBSERVACION, CODEMPRESA) " &
                 "SELECT 1, MAX(CODMOVI), @p0, @p1, 0, 0, '', 1 FROM MOVISUELDO", empleado, importe)
    End Sub

End Module
