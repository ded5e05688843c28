''' <summary>
''' Test data that the program takes from the database and has no screen for (its employees come
''' from the database), written through the same connection setting as the program.
''' </summary>
Public Module Datos

    ''' <summary>Runs one statement whose values go as @p0, @p1, ... parameters.</summary>
    Public Function Ejecutar(ByVal sql As String, ByVal ParamArray valores() As Object) As Object
        Using cn As SqlClient.SqlConnection = New BD.ABD().Abrir()
            Using cmd As New SqlClient.SqlCommand(sql, cn)
                For i As Integer = 0 To valores.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(valores(i), DBNull.Value))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' An employee of company 1, branch 1, paid monthly (CODLIQUIDACION 1), category EMPLEADO,
    ''' in since ingreso, with a monthly salary in force from that day.
    ''' </summary>
    Public Sub Empleado(ByVal codigo As Long, ByVal nombre As String, ByVal ingreso As Date, ByVal salario As Decimal)
        Ejecutar("INSERT INTO EMPLEADO(CODEMPLEADO, NUMEMPLEADO, NOMBRE, APELLIDO, DOCUMENTOIDENTIDAD, LEGAJO, FECHAINGRESO, FECHAINGRESOIPS, " &
                 "CODSUCURSAL, CODEMPRESA, CODLIQUIDACION, CODTIPOSALARIO, CODCATEGORIA, CODSEXO) " &
                 "VALUES (@p0, @p1, @p2, 'PRUEBA', @p1, @p1, @p3, @p3, 1, 1, 1, 1, 2, 1)", codigo, CStr(codigo), nombre, ingreso)
        Ejecutar("INSERT INTO SALARIO(CODSALARIO, CODEMPLEADO, IMPORTE, IMPORTEDIARIO, TIPOSALARIO, FECHAVIGENCIADESDE, CODEMPRESA, CODMONEDA, CODTIPOSALARIO) " &
                 "VALUES (@p0, @p0, @p1, @p2, 1, @p3, 1, 1, 1)", codigo, salario, Math.Round(salario / 30), ingreso)
    End Sub

End Module
