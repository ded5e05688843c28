''' <summary>Generación de Anticipo de Salarios and Generación de Cuotas Social, for division 11.</summary>
Public Class GeneracionAnticipoCuotaTests
    Inherits Prueba

    <Fact>
    Public Sub AnticipoEsElPorcentajeDelSalarioDelMes()
        PrepararEmpleados()
        Dim f As AnticipoSalario = Abrir(Of AnticipoSalario)("Generación", "Generación de Anticipo de Salarios")
        f.Fecha1.Text = "01/04/2024"
        f.Fecha3.Text = "30/04/2024"
        f.TextBox5.Text = "11"
        f.TextBox6.Text = "11"
        f.cmdGenerar.Focus()
        f.cmdGenerar.PerformClick()
        Assert.Equal("Ingrese el Porcentaje de Adelanto", MDI.lblMensaje.Text)
        f.TxtMoneda3.Text = "50"
        f.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        ' 50 % of a whole month's salary: 3.000.000 and 4.500.000.
        Assert.Equal(1500000D, Movido(11001, ANTICIPO, #4/1/2024#, #4/30/2024#))
        Assert.Equal(2250000D, Movido(11002, ANTICIPO, #4/1/2024#, #4/30/2024#))
        ' Closing would validate the empty employee boxes, whose query fails on ''.
        f.Dispose()
    End Sub

    <Fact>
    Public Sub CuotaSocialEsElMontoDadoACadaEmpleado()
        PrepararEmpleados()
        Dim f As CuotaSocial = Abrir(Of CuotaSocial)("Generación", "Generación de Cuotas Social")
        f.Fecha1.Text = "01/05/2024"
        f.Fecha3.Text = "31/05/2024"
        f.TextBox5.Text = "11"
        f.TextBox6.Text = "11"
        f.TxtMoneda3.Text = "50.000"
        f.cmdGenerar.Focus()
        f.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Assert.Equal(50000D, Movido(11001, CUOTA, #5/1/2024#, #5/31/2024#))
        Assert.Equal(50000D, Movido(11002, CUOTA, #5/1/2024#, #5/31/2024#))
        ' The same period again is refused.
        f.Fecha1.Text = "01/05/2024"
        f.TextBox5.Text = "11"
        f.TextBox6.Text = "11"
        f.TxtMoneda3.Text = "50.000"
        f.cmdGenerar.PerformClick()
        Assert.Equal("Ya existe un movimiento generado en el periodo. 05/2024", MDI.lblMensaje.Text)
        f.Dispose()
    End Sub

    ''' <summary>A digit typed in the percentage box reaches it.</summary>
    <Fact>
    Public Sub ElPorcentajeDelAnticipoSeEscribeConElTeclado()
        Dim f As AnticipoSalario = Abrir(Of AnticipoSalario)("Generación", "Generación de Anticipo de Salarios")
        Dim tecla As New KeyPressEventArgs("5"c)
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.TxtMoneda3, {tecla})
        Assert.False(tecla.Handled)
        f.Dispose()
    End Sub

    ''' <summary>A branch range filters the generation and its check for a period already generated.</summary>
    <Fact>
    Public Sub AnticipoConRangoDeSucursalSeGenera()
        PrepararEmpleados()
        Dim f As AnticipoSalario = Abrir(Of AnticipoSalario)("Generación", "Generación de Anticipo de Salarios")
        f.Fecha1.Text = "01/03/2021"
        f.Fecha3.Text = "31/03/2021"
        f.TextBox10.Text = "1"
        f.TextBox9.Text = "1"
        f.TextBox5.Text = "11"
        f.TextBox6.Text = "11"
        f.TxtMoneda3.Text = "50"
        f.cmdGenerar.Focus()
        f.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Assert.Equal(1500000D, Movido(11001, ANTICIPO, #3/1/2021#, #3/31/2021#))
        f.Dispose()
    End Sub

    ''' <summary>A branch range filters the generation and its check for a period already generated.</summary>
    <Fact>
    Public Sub CuotaSocialConRangoDeSucursalSeGenera()
        PrepararEmpleados()
        Dim f As CuotaSocial = Abrir(Of CuotaSocial)("Generación", "Generación de Cuotas Social")
        f.Fecha1.Text = "01/04/2021"
        f.Fecha3.Text = "30/04/2021"
        f.TextBox10.Text = "1"
        f.TextBox9.Text = "1"
        f.TextBox5.Text = "11"
        f.TextBox6.Text = "11"
        f.TxtMoneda3.Text = "50.000"
        f.cmdGenerar.Focus()
        f.cmdGenerar.PerformClick()
        Assert.Equal("El Proceso de Generación ha terminado", MDI.lblMensaje.Text)
        Assert.Equal(50000D, Movido(11001, CUOTA, #4/1/2021#, #4/30/2021#))
        f.Dispose()
    End Sub

    ''' <summary>A period already generated is refused again for an employee with no department or division.</summary>
    <Fact>
    Public Sub SinDepartamentoNiDivisionElPeriodoNoSeGeneraDosVeces()
        Ingresar()
        Empleado(11090, "SINDIVISION", New Date(2020, 1, 1), 3000000D)
        For Each pantalla As String In {"Generación de Anticipo de Salarios", "Generación de Cuotas Social"}
            For vez As Integer = 1 To 2
                Dim f As Form = Abrir(Of Form)("Generación", pantalla)
                Dim campo As Func(Of String, Control) = Function(n) f.Controls.Find(n, True).First()
                campo("Fecha1").Text = "01/05/2021"
                campo("Fecha3").Text = "31/05/2021"
                For Each n As String In {"TextBox3", "TextBox4"}
                    campo(n).Text = "11090"
                    campo(n).Tag = 11090
                Next
                campo("TxtMoneda3").Text = "50"
                CType(campo("cmdGenerar"), Button).PerformClick()
                Assert.Equal(If(vez = 1, "El Proceso de Generación ha terminado", "Ya existe un movimiento generado en el periodo. 05/2021"), MDI.lblMensaje.Text)
                f.Dispose()
            Next
        Next
        Assert.Equal(1500000D, Movido(11090, ANTICIPO, #5/1/2021#, #5/31/2021#))
        Assert.Equal(50D, Movido(11090, CUOTA, #5/1/2021#, #5/31/2021#))
    End Sub

End Class
