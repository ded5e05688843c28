''' <summary>Text helpers that work as their T-SQL namesakes do, reached as Funcion.Cadenas.</summary>
Public Class Cadenas

    ''' <summary>The text repeated the given number of times (none when the count is not positive), as REPLICATE.</summary>
    Public Function Replicate(ByVal texto As String, ByVal veces As Integer) As String
        If veces <= 0 OrElse String.IsNullOrEmpty(texto) Then Return ""
        Return String.Concat(Enumerable.Repeat(texto, veces))
    End Function

End Class

Partial Public Class Funcion

    ''' <summary>The text helpers (Replicate).</summary>
    Public Shared ReadOnly Cadenas As New Global.Funcion.Cadenas

End Class
