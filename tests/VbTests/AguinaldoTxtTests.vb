''' <summary>
''' The year-end bonus sheet (Planilla - Aguinaldo), opened from the menu: two employees (10501 and
''' 10502) with the bonus, its advance and a salary in December 2010.
''' </summary>
Public Class AguinaldoTxtTests
    Inherits Prueba

    Private Const GRUPO As String = "Liquidación de sueldos"
    Private Const TITULO As String = "Planilla - Aguinaldo"

    ''' <summary>Opens the screen from the menu with the dates given and employees 10501 to 10502.</summary>
    Private Shared Function Pantalla(ByVal desde As String, ByVal hasta As String) As RangoPlanillaAguinaldo1TXT
        Dim f As RangoPlanillaAguinaldo1TXT = Abrir(Of RangoPlanillaAguinaldo1TXT)(GRUPO, TITULO)
        f.Fecha1.Text = desde
        f.Fecha2.Text = hasta
        f.TextBox3.Text = "10501"
        f.TextBox4.Text = "10502"
        Return f
    End Function

    <Fact>
    Public Sub LaPlanillaTraeElAguinaldoDeLosDosEmpleadosMenosSuAdelanto()
        Ingresar()
        Empleado(10501, "ANA", #1/1/2009#, 3000000D)
        Empleado(10502, "BETO", #1/1/2009#, 2400000D)
        Dim movimientos As Object(,) = {{AGUINALDO, 500000, 400000}, {ADELANTOAGUINALDO, 100000, 50000}, {SUELDO, 3000000, 2400000}}
        For i As Integer = 0 To movimientos.GetLength(0) - 1
            Dim codmovi As Integer = 10500 + i
            Ejecutar("INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, FECHAMOVI, CODTIPOMOV, COTIZACION1, COTIZACION2, CODMONEDA, CODEMPRESA, CODSUCURSAL, CODUSUARIO) " &
                     "VALUES (@p0, @p0, @p1, @p2, 1, 1, 1, 1, 1, 1)", codmovi, #12/15/2010#, movimientos(i, 0))
            Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVI, CODMOVIDETALLE, CODEMPLEADO, IMPORTE, HORAS, DIAS, OBSERVACION, CODEMPRESA) VALUES (@p0, 1, 10501, @p1, 0, 0, '', 1)", codmovi, movimientos(i, 1))
            Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVI, CODMOVIDETALLE, CODEMPLEADO, IMPORTE, HORAS, DIAS, OBSERVACION, CODEMPRESA) VALUES (@p0, 2, 10502, @p1, 0, 0, '', 1)", codmovi, movimientos(i, 2))
        Next

        Dim dt As DataTable = LiquidacionTests.Informe(Pantalla("01/12/2010", "31/12/2010"), "cmdGenerar")
        Assert.Equal(400000D, CDec(dt.Select("CODEMPLEADO = 10501")(0)("NETO")))
        Assert.Equal(350000D, CDec(dt.Select("CODEMPLEADO = 10502")(0)("NETO")))
        Assert.Empty(dt.Select("CODTIPOMOV = " & SUELDO))
    End Sub

    <Fact>
    Public Sub ElEmpleadoElegidoEnLaBusquedaTraeSuAguinaldo()
        Ingresar()
        ' The employee's number (521) is not its code (10521); the search returns both.
        Empleado(10521, "ZULEMA", #1/1/2009#, 3000000D)
        Ejecutar("UPDATE EMPLEADO SET NUMEMPLEADO = '521' WHERE CODEMPLEADO = 10521")
        Ejecutar("INSERT INTO MOVISUELDO(CODMOVI, NUMMOVI, FECHAMOVI, CODTIPOMOV, COTIZACION1, COTIZACION2, CODMONEDA, CODEMPRESA, CODSUCURSAL, CODUSUARIO) " &
                 "VALUES (10521, 10521, @p0, @p1, 1, 1, 1, 1, 1, 1)", #12/15/2010#, AGUINALDO)
        Ejecutar("INSERT INTO MOVISUELDODETALLE(CODMOVI, CODMOVIDETALLE, CODEMPLEADO, IMPORTE, HORAS, DIAS, OBSERVACION, CODEMPRESA) VALUES (10521, 1, 10521, 450000, 0, 0, '', 1)")

        Dim f As RangoPlanillaAguinaldo1TXT = Abrir(Of RangoPlanillaAguinaldo1TXT)(GRUPO, TITULO)
        f.Fecha1.Text = "01/12/2010"
        f.Fecha2.Text = "31/12/2010"
        For Each caja As TextBox In New TextBox() {f.TextBox3, f.TextBox4}
            AlAbrirseDialogo(Sub(d)
                                 Dim b As BuscadoresGrilla = d
                                 b.txtBuscar.Text = "ZULEMA"
                                 b.cmdAceptar.PerformClick()
                             End Sub)
            PrestamosTests.Tecla(caja, "*"c)
            PrestamosTests.Dejar(caja)
        Next
        Dim dt As DataTable = LiquidacionTests.Informe(f, "cmdGenerar")
        Assert.Equal(450000D, CDec(dt.Select("CODEMPLEADO = 10521")(0)("NETO")))
    End Sub

    <Fact>
    Public Sub UnRangoQueEmpiezaDespuesDeSuFinDaSuMensajeYNingunInforme()
        Dim f As RangoPlanillaAguinaldo1TXT = Pantalla("31/12/2010", "01/12/2010")
        Dim antes As Integer = Application.OpenForms.OfType(Of VerInformes).Count
        f.cmdGenerar.PerformClick()
        Application.DoEvents()
        Assert.Equal(antes, Application.OpenForms.OfType(Of VerInformes).Count)
        Assert.Equal("La fecha debe ser mayor", MDI.lblMensaje.Text)
        f.Close()
    End Sub

End Class
