Imports System.Data.SqlClient

Partial Public Class Funcion

    ''' <summary>
    ''' The smallest value of a field in a table, as Maximo gives the largest; 0 when the table is
    ''' empty.
    ''' </summary>
    Public Function MinimoFecha(ByVal nombre_campo As String, ByVal nombre_tabla As String) As Long
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = "SELECT MIN(" & nombre_campo & ") AS MINIMO FROM " & nombre_tabla & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            Dim valor As Object = cmd.ExecuteScalar()
            If valor Is Nothing OrElse IsDBNull(valor) Then Return 0
            Return CLng(valor)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return 0
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' The minutes imported from the clock (HORAIMPORTACION) for one employee and movement type in
    ''' the period that starts between the two dates, as the correction screen shows and edits
    ''' them; "0" when nothing was imported.
    ''' </summary>
    Public Function TraerHorasResumen(ByVal fechaDesde As String, ByVal fechaHasta As String, ByVal codempleado As Long, ByVal codtipomov As Long) As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = "SELECT SUM(CANTIDADMINUTOS) AS MINUTOS FROM HORAIMPORTACION " &
              " WHERE FECHADESDE BETWEEN CAST(@fechaDesde AS DATE) AND CAST(@fechaHasta AS DATE) " &
              " AND CODEMPLEADO = @codempleado AND CODMOVI = @codtipomov"
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@fechaDesde", If(fechaDesde, ""))
            cmd.Parameters.AddWithValue("@fechaHasta", If(fechaHasta, ""))
            cmd.Parameters.AddWithValue("@codempleado", codempleado)
            cmd.Parameters.AddWithValue("@codtipomov", codtipomov)
            Dim valor As Object = cmd.ExecuteScalar()
            If valor Is Nothing OrElse IsDBNull(valor) Then Return "0"
            Return CStr(CDec(valor))
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return "0"
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

End Class
