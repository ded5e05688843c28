Imports System.Data.SqlClient

Partial Public Class Funcion

#Region " Decimales de la Moneda Principal"
    ''' <summary>
    ''' True when the company's main currency (MONEDA.PRIORIDAD = 1) is kept with decimals, so the
    ''' amount boxes of the screens show CANDECIMALESIMPORTE places; False when it has none.
    ''' </summary>
    Public Function DecimalPrincipal(ByVal codigo_empresa As Long) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = "SELECT ISNULL(MAX(DECIMALES), 0) AS DECIMALES FROM MONEDA WHERE CODEMPRESA = @empresa AND PRIORIDAD = 1"
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@empresa", codigo_empresa)
            Return CDec(cmd.ExecuteScalar()) > 0
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
#End Region

End Class
