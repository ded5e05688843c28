''' <summary>
''' The library calls that every screen makes, through the SQL Server stand-in that tests/run.sh
''' starts on an empty database built from 001_RRHH/sql/RRHH.sql.
''' </summary>
Public Class BaseDeDatosTests

    Private ReadOnly f As New Funcion.Funcion

    Private Function Usuario(ByVal nombre As String, ByVal clave As String) As Boolean
        Using dr As SqlClient.SqlDataReader = f.usuarioEncry(nombre, clave, 1)
            Return dr.Read()
        End Using
    End Function

    <Fact>
    Public Sub UsuarioEncryAceptaLaClaveYRechazaOtra()
        Assert.True(Usuario("ADMIN", "admin"))
        Assert.False(Usuario("ADMIN", "otra"))
    End Sub

    <Fact>
    Public Sub ZonaSeGuardaSeModificaSeListaYSeElimina()
        Dim zona As New SentZona.Zona
        Assert.True(zona.Insertar("Z9", "ZONA NORTE", 1, 1, 1, 0, 1))
        Dim codigo As Long = f.Validar_Tabla_Sin_Empresa("CODZONA", "ZONA", "NUMZONA", "Z9")
        Assert.True(codigo > 0)
        Assert.True(zona.Modificar(codigo, "Z9", "ZONA SUR", codigo, 1, 1, 0, 1))
        Assert.Equal("ZONA SUR", zona.DsRecorrerDescripcion(codigo).Rows(0)("DESZONA"))
        Assert.Contains(zona.DsRecorrerCodigo(1).Rows.Cast(Of DataRow), Function(r) CLng(r("CODZONA")) = codigo)
        Assert.True(zona.Eliminar(codigo, "Z9", "ZONA SUR", 1, 1))
        Assert.Equal(0, zona.DsRecorrerDescripcion(codigo).Rows.Count)
    End Sub

End Class
