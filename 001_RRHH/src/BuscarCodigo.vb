''' <summary>
''' Search dialog that the screens open with "*" in a code box, after setting Principal.CodigoBus,
''' DescripcionBus, NumCodigoBus and NombretablaBus. It lists that table's rows for the company;
''' the row chosen comes back in ResultadoBusqueda.CodBuscar (its code) and NumBuscar (its number).
''' </summary>
Public Class BuscarCodigo
    Inherits BuscadoresGrilla

    Protected Overrides Function ArmarResultado(ByVal fila As DataRowView) As parametros
        Dim resultado As parametros = MyBase.ArmarResultado(fila)
        resultado.CodBuscar = resultado.CodigoBuscar
        resultado.NumBuscar = resultado.NumeroBuscar
        Return resultado
    End Function
End Class
