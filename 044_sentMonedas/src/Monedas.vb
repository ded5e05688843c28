Imports System.Data.SqlClient
''' <summary>The company's currencies (table MONEDA), for the screens' currency lists.</summary>
Public Class Monedas

    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim da As SqlDataAdapter

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>
    ''' A new data set whose table "Table" holds the company's currencies in the order of their
    ''' number: CODMONEDA, NUMMONEDA and DESMONEDA. On error it comes back empty.
    ''' </summary>
    Public Function ComBoMonedas(ByVal codEmpresa As Long) As DataSet
        Dim ds As New DataSet
        ser.Abrir(sqlc)
        Try
            cmd.Connection = sqlc
            cmd.CommandText = "SELECT CODMONEDA, RTRIM(NUMMONEDA) AS NUMMONEDA, RTRIM(DESMONEDA) AS DESMONEDA FROM MONEDA WHERE CODEMPRESA = @CODEMPRESA ORDER BY NUMMONEDA"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            da = New SqlDataAdapter(cmd)
            da.Fill(ds, "Table")
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

End Class
