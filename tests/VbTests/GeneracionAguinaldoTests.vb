''' <summary>Generación de Aguinaldo (four instalments) and Generación de Aguinaldo por Comisión.</summary>
Public Class GeneracionAguinaldoTests
    Inherits Prueba

    <Fact>
    Public Sub CadaCuotaCompletaLosCuartosDelAguinaldoDelAnio()
        PrepararEmpleados()
        Dim f As NUEVOGeneracionAguinaldo = Abrir(Of NUEVOGeneracionAguinaldo)("Generación", "Generación de Aguinaldo")
        f.Fecha1.Text = "31/12/2024"
        f.Fecha2.Text = "30/09/2024"
        f.TextBox3.Text = "11001"
        f.TextBox4.Text = "11002"
        f.cmdgenerar.Focus()
        f.cmdgenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        ' A twelfth of the year's salary (3.000.000 and 4.500.000), a quarter of it in September.
        Assert.Equal(750000D, Movido(11001, AGUINALDO, #9/1/2024#, #9/30/2024#))
        Assert.Equal(1125000D, Movido(11002, AGUINALDO, #9/1/2024#, #9/30/2024#))
        ' October's instalment brings it to half: what September paid is taken off.
        f.RadioButton4.Checked = True
        f.Fecha2.Text = "31/10/2024"
        f.cmdgenerar.PerformClick()
        Assert.Equal(750000D, Movido(11001, AGUINALDO, #10/1/2024#, #10/31/2024#))
        Assert.Equal(1125000D, Movido(11002, AGUINALDO, #10/1/2024#, #10/31/2024#))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub GenerarSinFechaDelMovimientoLaPide()
        Dim f As NUEVOGeneracionAguinaldo = Abrir(Of NUEVOGeneracionAguinaldo)("Generación", "Generación de Aguinaldo")
        f.Fecha1.Text = "31/12/2024"
        f.cmdgenerar.PerformClick()
        Assert.Equal("Ingrese la Fecha del Movimiento", MDI.lblMensaje.Text)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub AguinaldoPorComisionEsLaDuodecimaParteDeLasComisiones()
        PrepararEmpleados()
        Movimiento(COMISION, #3/15/2024#, 11001, 2400000D)
        Movimiento(COMISION, #6/15/2024#, 11002, 1200000D)
        ' Outside the window considered.
        Movimiento(COMISION, #12/15/2023#, 11002, 6000000D)
        Dim f As GeneracionAguinaldoComision = Abrir(Of GeneracionAguinaldoComision)("Generación", "Generación de Aguinaldo por Comisión")
        f.Fecha3.Text = "30/11/2024"
        f.Fecha2.Text = "01/01/2024"
        f.Fecha1.Text = "30/11/2024"
        f.TextBox3.Text = "11001"
        f.TextBox4.Text = "11002"
        f.cmdgenerar.Focus()
        f.cmdgenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Assert.Equal(200000D, Movido(11001, AGUINALDO, #11/1/2024#, #11/30/2024#))
        Assert.Equal(100000D, Movido(11002, AGUINALDO, #11/1/2024#, #11/30/2024#))
        f.Dispose()
    End Sub

End Class
