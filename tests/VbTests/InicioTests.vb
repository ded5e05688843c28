''' <summary>The start: the login with its checks, and Zona opened from the menu, saved and reported.</summary>
Public Class InicioTests
    Inherits Prueba

    Private Function Login(ByVal usuario As String, ByVal clave As String) As frmLogin
        CargarConfiguracion()
        Dim f As New frmLogin
        f.Show()
        f.txtUsuario.Text = usuario
        f.txtPassword.Text = clave
        f.cmdAceptar.PerformClick()
        f.Close()
        Return f
    End Function

    <Fact>
    Public Sub LoginRechazaUsuarioVacioClaveErradaYClaveCaducada()
        Assert.Equal("Ingrese el usuario", Login("", "admin").lblMensaje.Text)
        Assert.Equal("Usuario o contraseña incorrectos", Login("ADMIN", "otra").lblMensaje.Text)
        Dim f As New Funcion.Funcion
        f.Insertar("INSERT INTO USUARIO(CODUSUARIO, CODEMPRESA, DESUSUARIO, CONTRASEÑA, NIVELCUENTA, HABILITADO, CADUCA, FECHACADUCIDAD) " &
                   "VALUES (90, 1, 'VIEJO', 'clave', '3', 1, 1, DATEADD(DAY, -1, GETDATE()))")
        Assert.Equal("La contraseña ha caducado", Login("VIEJO", "clave").lblMensaje.Text)
    End Sub

    <Fact>
    Public Sub ZonaSeGuardaDesdeElMenuYUnaNuevaPantallaLaLee()
        Dim zona As Zona = Abrir(Of Zona)("Maestros", "Zona")
        zona.cmdNuevo.PerformClick()
        zona.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un código", MDI.lblMensaje.Text)
        zona.TextBox1.Text = "N1"
        zona.TextBox2.Text = "ZONA NORTE"
        zona.TextBox3.Tag = 1
        zona.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        zona.cmdReporte.PerformClick()
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).Last()
        Dim informe As CrystalDecisions.CrystalReports.Engine.ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "zonas_" & Guid.NewGuid.ToString("N") & ".xls")
        informe.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Dim hoja As NPOI.SS.UserModel.ISheet = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheetAt(0)
            Assert.Equal("ZONA NORTE", hoja.GetRow(1).GetCell(1).StringCellValue)
        End Using
        ver.Close()
        zona.Close()

        Dim otra As Zona = Abrir(Of Zona)("Maestros", "Zona")
        Assert.Equal("ZONA NORTE", otra.TextBox2.Text)
        AlAbrirseDialogo(Sub(d)
                             Dim b As BuscadoresGrilla = d
                             b.txtBuscar.Text = "NORTE"
                             b.cmdAceptar.PerformClick()
                         End Sub)
        otra.cmdBuscar.PerformClick()
        Assert.Equal("N1", otra.TextBox1.Text)
        otra.cmdModificar.PerformClick()
        otra.TextBox2.Text = "ZONA NORESTE"
        otra.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Responder(DialogResult.Yes)
        otra.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        otra.Close()
    End Sub

    <Fact>
    Public Sub FechaYMontoTecleadosLleganComoLosLeeElSql()
        Dim f As AnticipoSalario = Abrir(Of AnticipoSalario)("Generación", "Generación de Anticipo de Salarios")
        f.Fecha1.Text = "31/02/2024"
        PrestamosTests.Dejar(f.Fecha1)
        Assert.Equal("La fecha 31/02/2024 no es válida, ingrésela como dd/mm/aaaa", MDI.lblMensaje.Text)
        Assert.Equal("", f.Fecha1.FechaCadena)
        f.Fecha1.Text = "5/3/24"
        Assert.Equal("05/03/2024", f.Fecha1.FechaCadena)
        f.TxtMoneda3.Text = "1500,5"
        PrestamosTests.Dejar(f.TxtMoneda3)
        Assert.Equal(1500.5D, CDec(f.TxtMoneda3.TxtMonedaBase))
        f.Dispose()
    End Sub

End Class
