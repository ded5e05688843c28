Imports System.Data.SqlClient

Partial Public Class Funcion

    ''' <summary>
    ''' The weekday name of the date that the expression gives (the screens pass
    ''' DATENAME(DW, CAST('fecha' AS DATETIME))), as the server names it; "" when it can't be read.
    ''' </summary>
    Public Function Descripcion_NOMBREDIA(ByVal expresion As String) As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = "SELECT " & expresion & " AS DESCRIPCION"
        Try
            cmd = New SqlCommand(sql, cnn)
            Dim valor As Object = cmd.ExecuteScalar
            If valor Is Nothing OrElse IsDBNull(valor) Then Return ""
            Return RTrim(CStr(valor))
        Catch ex As Exception
            Return ""
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' True when the company's main currency (PRIORIDAD = 1) is kept with decimals, so that the
    ''' amount boxes show CANDECIMALESIMPORTE decimals.
    ''' </summary>
    Public Function DecimalPrincipal(ByVal codigo_empresa As Long) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = "SELECT ISNULL(MAX(DECIMALES), 0) FROM MONEDA WHERE CODEMPRESA = @empresa AND PRIORIDAD = 1"
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@empresa", codigo_empresa)
            Return Val(cmd.ExecuteScalar) > 0
        Catch ex As Exception
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

End Class
