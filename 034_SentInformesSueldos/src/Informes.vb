''' <summary>
''' The data sets that the payroll reports show. Each method opens the connection, fills a new
''' data set named INFORME whose table Detalle holds the report's rows, and closes it again.
''' </summary>
Partial Public Class Informes

    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim da As SqlDataAdapter
    Dim sql As String

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>
    ''' The company's zones in order of their number, with their city and branch. A zone without a
    ''' city or branch keeps its row, with empty text in their place.
    ''' </summary>
    Public Function infZona(ByVal codEmpresa As Long) As DataSet
        Dim ds As New DataSet("INFORME")
        Dim dtDetalle As New DataTable("Detalle")
        ds.Tables.Add(dtDetalle)
        sql = "SELECT RTRIM(Z.NUMZONA) AS NUMZONA, RTRIM(Z.DESZONA) AS DESZONA, " & vbCrLf & _
        " ISNULL(RTRIM(C.DESCIUDAD),'') AS DESCIUDAD, ISNULL(RTRIM(S.NUMSUCURSAL),'') AS NUMSUCURSAL, " & vbCrLf & _
        " ISNULL(RTRIM(S.DESSUCURSAL),'') AS DESSUCURSAL" & vbCrLf & _
        " FROM ZONA Z WITH(NOLOCK) LEFT JOIN CIUDAD C WITH(NOLOCK) ON Z.CODCIUDAD = C.CODCIUDAD" & vbCrLf & _
        " LEFT JOIN SUCURSAL S WITH(NOLOCK) ON Z.CODSUCURSAL = S.CODSUCURSAL" & vbCrLf & _
        " WHERE Z.CODEMPRESA = @CODEMPRESA" & vbCrLf & _
        " ORDER BY Z.NUMZONA"
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

End Class
