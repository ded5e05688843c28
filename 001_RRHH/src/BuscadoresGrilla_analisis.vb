''' <summary>
''' Search dialog that Buscar_Tabla1 opens, for lists drawn from several joined tables (the
''' clinical analyses: EMPLEADO E INNER JOIN ANALISISCLINICO ... INNER JOIN TIPOANALISIS ...).
''' Without a sentencia_where it filters the company on the first table named, through its alias,
''' since a bare CODEMPRESA is ambiguous when more than one joined table holds one.
''' </summary>
Public Class BuscadoresGrilla_analisis
    Inherits BuscadoresGrilla

    Private Shared ReadOnly PalabrasReservadas As String() = {"INNER", "LEFT", "RIGHT", "FULL", "CROSS", "OUTER", "JOIN", "WITH", "WHERE", "ON"}

    Protected Overrides Function CondicionWhere() As String
        If sentencia_where.Trim <> "" Then Return sentencia_where
        Return PrimeraTabla(Principal.NombretablaBus) & ".CODEMPRESA ="
    End Function

    ''' <summary>The alias of the first table in a FROM text, or its name when it has none.</summary>
    Private Shared Function PrimeraTabla(ByVal tablas As String) As String
        Dim palabras As String() = tablas.Trim.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, ","c}, StringSplitOptions.RemoveEmptyEntries)
        If palabras.Length = 0 Then Return ""
        Dim siguiente As Integer = 1
        If palabras.Length > siguiente AndAlso palabras(siguiente).ToUpperInvariant = "AS" Then siguiente += 1
        If palabras.Length > siguiente AndAlso Array.IndexOf(PalabrasReservadas, palabras(siguiente).ToUpperInvariant) < 0 _
           AndAlso Not palabras(siguiente).StartsWith("(") Then
            Return palabras(siguiente)
        End If
        Return palabras(0)
    End Function
End Class
