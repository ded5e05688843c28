''' <summary>
''' Generación de Descuentos: Cta Cte - Adelantos - Prestamos and Cta Cte Clientes: the employees'
''' customer balances (11001 owes two invoice instalments, 11002 a promissory note instalment).
''' </summary>
Public Class GeneracionDescuentosTests
    Inherits Prueba

    Private Shared cargado As Boolean

    Private Sub Saldos()
        PrepararEmpleados()
        If cargado Then Return
        cargado = True
        Ejecutar("INSERT INTO CLIENTES(CODCLIENTE, NUMCLIENTE, APELLIDO, NOMBRE, CODEMPRESA) VALUES (11001, '11001', 'PRUEBA', 'ANA', 1)")
        Ejecutar("INSERT INTO CLIENTES(CODCLIENTE, NUMCLIENTE, APELLIDO, NOMBRE, CODEMPRESA) VALUES (11002, '11002', 'PRUEBA', 'BETO', 1)")
        Ejecutar("UPDATE EMPLEADO SET CODCLIENTE = CODEMPLEADO WHERE CODEMPLEADO IN (11001, 11002)")
        Ejecutar("INSERT INTO VENTAS(CODVENTA, NUMVENTA, CODCLIENTE, FECHAVENTA, COTIZACION1, CODMONEDA, CODEMPRESA, ESTADO, MODALIDADPAGO) VALUES (11001, '11001', 11001, '01/07/2024', 1, 1, 1, 0, 1)")
        Ejecutar("INSERT INTO FACTURACOBRAR(CODVENTA, CODNUMEROCUOTA, FECHAVCTO, SALDOCUOTA, CODEMPRESA) VALUES (11001, 1, '10/08/2024', 300000, 1)")
        Ejecutar("INSERT INTO FACTURACOBRAR(CODVENTA, CODNUMEROCUOTA, FECHAVCTO, SALDOCUOTA, CODEMPRESA) VALUES (11001, 2, '10/09/2024', 300000, 1)")
        Ejecutar("INSERT INTO PAGARE(CODPAGARE, NUMPAGARE, CODCLIENTE, FECHAEMISION, COTIZACION1, IMPORTE, CODEMPRESA) VALUES (11002, '11002', 11002, '01/07/2024', 1, 150000, 1)")
        Ejecutar("INSERT INTO PAGARECUOTAS(CODPAGARE, NUMEROCUOTA, FECVENCIMIENTO, SALDO, CODEMPRESA) VALUES (11002, 1, '20/08/2024', 150000, 1)")
    End Sub

    <Fact>
    Public Sub DescuentaLasCuotasQueVencenEnElPeriodo()
        Saldos()
        Dim f As GeneracionDescuentoCtaCte2 = Abrir(Of GeneracionDescuentoCtaCte2)("Generación", "Generación de Descuentos: Cta Cte - Adelantos - Prestamos")
        f.Fecha2.Text = "01/08/2024"
        f.Fecha3.Text = "31/08/2024"
        f.TextBox3.Text = "11001" : f.TextBox3.Tag = 11001
        f.TextBox4.Text = "11002" : f.TextBox4.Tag = 11002
        f.cmdctacte.Focus()
        f.cmdctacte.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        ' "Todos": the instalments due in August only.
        Assert.Equal(300000D, Movido(11001, CTACTECLIENTES, #8/1/2024#, #8/31/2024#))
        Assert.Equal(150000D, Movido(11002, CTACTECLIENTES, #8/1/2024#, #8/31/2024#))
        ' Asked whether to generate the month again, No generates nothing.
        Responder(DialogResult.No)
        f.cmdctacte.PerformClick()
        Assert.Equal(300000D, Movido(11001, CTACTECLIENTES, #8/1/2024#, #8/31/2024#))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub DescuentaTodoLoVencidoHastaLaFecha()
        Saldos()
        Dim f As GeneracionDescuentoCtaCtedeEmpleados = Abrir(Of GeneracionDescuentoCtaCtedeEmpleados)("Generación", "Generación de Descuentos: Cta Cte Clientes")
        f.Fecha2.Text = "01/09/2024"
        f.Fecha3.Text = "30/09/2024"
        f.Fecha4.Text = "30/09/2024"
        f.TextBox3.Text = "11001"
        f.TextBox4.Text = "11002"
        f.cmdctacte.Focus()
        f.cmdctacte.PerformClick()
        ' Central staff first, then interior staff (none here): the last message is theirs.
        Assert.Equal("No existen registros de Empleados para realizar la generación", MDI.lblMensaje.Text)
        ' Pending up to the date: both invoice instalments, and the note's.
        Assert.Equal(600000D, Movido(11001, CTACTE, #9/1/2024#, #9/30/2024#))
        Assert.Equal(150000D, Movido(11002, CTACTE, #9/1/2024#, #9/30/2024#))
        f.Dispose()
    End Sub

End Class
