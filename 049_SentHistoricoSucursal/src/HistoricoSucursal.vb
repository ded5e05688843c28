Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' The branches an employee has belonged to, each for a period (table HISTORICOSUCURSAL, keyed by
''' CODHISTORICOSUCURSAL; TIPO 1 marks the period in force). Each write opens the connection,
''' runs one transaction with its audit entry and closes it again. One connection, command and
''' set of result tables serve every method, so calls on one instance must not overlap.
''' </summary>
Public Class HistoricoSucursal

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New Auditoria
    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String

    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtHistorico As New DataTable("HISTORICOSUCURSAL")
    Dim da As SqlDataAdapter

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>
    ''' Adds a period from desde to hasta (dd/MM/yyyy; empty: open-ended) in branch codSucursal to
    ''' employee codEmpleado; tipo 1 marks it as the one in force. The new code is MAX + 1.
    ''' </summary>
    Public Function Insertar(ByVal codEmpleado As Long, ByVal codSucursal As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
                             ByVal desde As String, ByVal hasta As String, ByVal tipo As Integer) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarHistoricoSucursal")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODHISTORICOSUCURSAL), 0) + 1 FROM HISTORICOSUCURSAL) " & _
                  "INSERT INTO HISTORICOSUCURSAL(CODHISTORICOSUCURSAL, CODEMPLEADO, CODSUCURSAL, FECHAVIGENCIADESDE, FECHAVIGENCIAHASTA, TIPO, CODEMPRESA, CODUSUARIO, FECGRA) " & _
                  "VALUES(@CODIGO, @CODEMPLEADO, @CODSUCURSAL, @DESDE, @HASTA, @TIPO, @CODEMPRESA, @CODUSUARIO, GETDATE())"
            Parametros(codEmpleado, codSucursal, desde, hasta, tipo, codUsuario, codEmpresa)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("HistoricoSucursal", "EMPLEADO " & CStr(codEmpleado), "Sucursal " & CStr(codSucursal) & " desde " & desde & " hasta " & hasta, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("InsertarHistoricoSucursal")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Rewrites the period codigo with the values given, as Insertar takes them.</summary>
    Public Function Modificar(ByVal codigo As Long, ByVal codEmpleado As Long, ByVal codSucursal As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
                              ByVal desde As String, ByVal hasta As String, ByVal tipo As Integer) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarHistoricoSucursal")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "UPDATE HISTORICOSUCURSAL SET CODSUCURSAL = @CODSUCURSAL, FECHAVIGENCIADESDE = @DESDE, FECHAVIGENCIAHASTA = @HASTA, TIPO = @TIPO, " & _
                  "CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() WHERE CODHISTORICOSUCURSAL = @CODIGO AND CODEMPLEADO = @CODEMPLEADO"
            Parametros(codEmpleado, codSucursal, desde, hasta, tipo, codUsuario, codEmpresa)
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("HistoricoSucursal", "EMPLEADO " & CStr(codEmpleado), "Sucursal " & CStr(codSucursal) & " desde " & desde & " hasta " & hasta, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("ModificarHistoricoSucursal")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Deletes the period codigo of employee codEmpleado, or all his periods when codigo is 0.</summary>
    Public Function Eliminar(ByVal codigo As Long, ByVal codEmpleado As Long, ByVal desde As String, ByVal hasta As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarHistoricoSucursal")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DELETE FROM HISTORICOSUCURSAL WHERE CODEMPLEADO = @CODEMPLEADO AND (@CODIGO = 0 OR CODHISTORICOSUCURSAL = @CODIGO)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("HistoricoSucursal", "EMPLEADO " & CStr(codEmpleado), "Periodo desde " & desde & " hasta " & hasta, 0, 0, 1, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("EliminarHistoricoSucursal")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>The company's employees in order of their number, for the screen to move through.</summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = "SELECT CODEMPLEADO, RTRIM(NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)) AS EMPLEADO " & _
              "FROM EMPLEADO WHERE CODEMPRESA = @CODEMPRESA ORDER BY CODEMPLEADO"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As System.Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' The periods of employee codEmpleado by start date, dates as dd/MM/yyyy ("" for an open
    ''' end), with the branch's number and name; tipo other than 0 gives only the one in force.
    ''' </summary>
    Public Function DsRecorrerHistoricoSucursal(ByVal tipo As Integer, ByVal codEmpleado As Long) As DataTable
        dtHistorico.Rows.Clear()
        ser.Abrir(sqlc)
        sql = "SELECT H.CODHISTORICOSUCURSAL AS CODIGO, ISNULL(CONVERT(VARCHAR(10), H.FECHAVIGENCIADESDE, 103), '') AS FECHAVIGENCIADESDE, " & _
              " ISNULL(CONVERT(VARCHAR(10), H.FECHAVIGENCIAHASTA, 103), '') AS FECHAVIGENCIAHASTA, H.CODSUCURSAL, " & _
              " ISNULL(RTRIM(S.NUMSUCURSAL), '') AS NUMSUCURSAL, ISNULL(RTRIM(S.DESSUCURSAL), '') AS DESSUCURSAL, ISNULL(H.TIPO, 0) AS TIPO " & _
              "FROM HISTORICOSUCURSAL H LEFT JOIN SUCURSAL S ON H.CODSUCURSAL = S.CODSUCURSAL " & _
              "WHERE H.CODEMPLEADO = @CODEMPLEADO AND (@TIPO = 0 OR H.TIPO = 1) ORDER BY H.FECHAVIGENCIADESDE"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.Parameters.AddWithValue("@TIPO", tipo)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtHistorico)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtHistorico
    End Function

    ''' <summary>The values that Insertar and Modificar write, as parameters of the shared command.</summary>
    Private Sub Parametros(ByVal codEmpleado As Long, ByVal codSucursal As Long, ByVal desde As String, ByVal hasta As String, _
                           ByVal tipo As Integer, ByVal codUsuario As Long, ByVal codEmpresa As Long)
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
        cmd.Parameters.AddWithValue("@CODSUCURSAL", codSucursal)
        cmd.Parameters.AddWithValue("@DESDE", If(desde, ""))
        cmd.Parameters.AddWithValue("@HASTA", If(String.IsNullOrEmpty(hasta), CObj(DBNull.Value), hasta))
        cmd.Parameters.AddWithValue("@TIPO", If(tipo <> 0, 1, 0))
        cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
        cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
    End Sub

End Class
