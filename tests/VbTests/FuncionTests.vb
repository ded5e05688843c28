''' <summary>Funcion's date, number and text helpers, which need no database.</summary>
Public Class FuncionTests

    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub FechasSeReordenanEntreDiaMesYMesDia()
        Assert.Equal("03/11/2025", f.ddMMyyyy("3/11/2025"))
        Assert.Equal("11/03/2025", f.MMddyyyy("3/11/2025"))
    End Sub

    <Fact>
    Public Sub AjusteRedondeaLosMediosHaciaArriba()
        Assert.Equal(3D, f.Ajuste(2.5D, 0))
        Assert.Equal(1234.57D, f.Ajuste(1234.567D, 2))
    End Sub

    <Fact>
    Public Sub AjusteConDosDecimalesNoSumaUnCentavoAlMedio()
        Assert.Equal(1234.5D, f.Ajuste(1234.5D, 2))
    End Sub

    <Fact>
    Public Sub NumeroaLetrasNombraLosMillonesAunqueSuGrupoSeaCero()
        Assert.Equal("UN MIL MILLONES DOSCIENTOS CINCUENTA MIL ", Funcion.Funcion.NumeroaLetras(1000250000D))
    End Sub

    <Fact>
    Public Sub TextomesDaElNombreDelMes()
        Assert.Equal("Setiembre", f.textomes(9))
    End Sub

    <Fact>
    Public Sub ColoresSeLeenDeLaCadenaRgb()
        Assert.Equal(12, f.ColorRed("12,34,56"))
        Assert.Equal(34, f.ColorGreen("12,34,56"))
        Assert.Equal(56, f.ColorBlue("12,34,56"))
    End Sub

    <Fact>
    Public Sub CorreoValidoYNoValido()
        Assert.True(f.IsValidEmail("ana.perez@empresa.com.py"))
        Assert.False(f.IsValidEmail("ana.perez@empresa"))
        Assert.False(f.IsValidEmail(""))
    End Sub

    <Fact>
    Public Sub NumeroaLetrasDiceMillonesTrasLosMilesDeMillones()
        Assert.Equal("UN MIL UN MILLONES QUINIENTOS MIL ", Funcion.Funcion.NumeroaLetras(1001500000D))
    End Sub

    <Fact>
    Public Sub EjecutarScriptCorreElScriptDeSuCarpetaYLoBorra()
        CargarConfiguracion()
        Vigilar()
        Dim archivo As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Funcion.Funcion).Assembly.Location), "SCRIPT.SQL")
        IO.File.WriteAllText(archivo, "CREATE TABLE SCRIPTPRUEBA (CODIGO NUMERIC(18,0) NULL)")
        Responder(DialogResult.Yes)
        Assert.True(New Funcion.Funcion().EjecutarScript())
        Assert.False(IO.File.Exists(archivo))
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM SCRIPTPRUEBA")))
    End Sub

End Class
