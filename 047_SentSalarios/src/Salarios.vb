Imports System.Data.SqlClient
Imports VelneLin
''' <summary>
''' Each employee's salaries, each for a period: the salary proper (table SALARIO, which the
''' payroll reads) or, when adicional is not 0, his additional salaries (table SALARIOADICIONAL,
''' of the same shape). TIPOSALARIO 1 marks the salary in force. Each write opens the connection,
''' runs one transaction with its audit entry and closes it again. One connection, command and set
''' of result tables serve every method, so calls on one instance must not overlap.
''' </summary>
Public Class Salarios

    Dim funcion As New Funcion.Funcion
    Dim auditoria As New Auditoria
    Dim ser As New BD.ABD

    Private sqlc As SqlConnection
    Dim cmd As SqlCommand
    Dim myTrans As SqlTransaction
    Dim sql As String

    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtSalarios As New DataTable("SALARIOS")
    Dim da As SqlDataAdapter

    Public Sub New()
        cmd = New SqlCommand
        sqlc = New SqlConnection
    End Sub

    ''' <summary>The table that adicional names.</summary>
    Private Shared Function Tabla(ByVal adicional As Integer) As String
        Return If(adicional <> 0, "SALARIOADICIONAL", "SALARIO")
    End Function

    ''' <summary>
    ''' Adds a salary for employee codEmpleado from desde to hasta (dd/MM/yyyy; empty: open-ended):
    ''' the amount, the days worked, the daily amount, whether it is the one in force, its VAT code
    ''' and salary type (the screen's amounts, in the culture's form). The new CODSALARIO is MAX + 1.
    ''' </summary>
    Public Function Insertar(ByVal adicional As Integer, ByVal codEmpleado As Long, ByVal desde As String, ByVal hasta As String, ByVal importe As String, _
                             ByVal diasTrabajados As String, ByVal importeDiario As String, ByVal vigente As Boolean, ByVal codIva As Long, _
                             ByVal codTipoSalario As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarSalario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODSALARIO), 0) + 1 FROM " & Tabla(adicional) & ") " & _
                  "INSERT INTO " & Tabla(adicional) & "(CODSALARIO, CODEMPLEADO, FECHAVIGENCIADESDE, FECHAVIGENCIAHASTA, IMPORTE, DIASTRABAJADOS, IMPORTEDIARIO, " & _
                  "TIPOSALARIO, CODIVA, CODTIPOSALARIO, CODMONEDA, CODEMPRESA, CODUSUARIO, FECGRA) " & _
                  "VALUES(@CODIGO, @CODEMPLEADO, @DESDE, @HASTA, @IMPORTE, @DIAS, @DIARIO, @TIPOSALARIO, @CODIVA, @CODTIPOSALARIO, " & _
                  "(SELECT MAX(CODMONEDA) FROM MONEDA WHERE CODEMPRESA = @CODEMPRESA AND PRIORIDAD = 1), @CODEMPRESA, @CODUSUARIO, GETDATE())"
            Parametros(codEmpleado, desde, hasta, importe, diasTrabajados, importeDiario, vigente, codIva, codTipoSalario, codUsuario, codEmpresa)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla(Tabla(adicional), "EMPLEADO " & CStr(codEmpleado), "Importe " & importe & " desde " & desde & " hasta " & hasta, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("InsertarSalario")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Rewrites the salary codigo of employee codEmpleado with the values given, as Insertar takes them.</summary>
    Public Function Modificar(ByVal adicional As Integer, ByVal codigo As Long, ByVal codEmpleado As Long, ByVal desde As String, ByVal hasta As String, ByVal importe As String, _
                              ByVal diasTrabajados As String, ByVal importeDiario As String, ByVal vigente As Boolean, ByVal codIva As Long, _
                              ByVal codTipoSalario As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarSalario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "UPDATE " & Tabla(adicional) & " SET FECHAVIGENCIADESDE = @DESDE, FECHAVIGENCIAHASTA = @HASTA, IMPORTE = @IMPORTE, DIASTRABAJADOS = @DIAS, " & _
                  "IMPORTEDIARIO = @DIARIO, TIPOSALARIO = @TIPOSALARIO, CODIVA = @CODIVA, CODTIPOSALARIO = @CODTIPOSALARIO, CODUSUARIO = @CODUSUARIO, " & _
                  "FECGRA = GETDATE() WHERE CODSALARIO = @CODIGO AND CODEMPLEADO = @CODEMPLEADO"
            Parametros(codEmpleado, desde, hasta, importe, diasTrabajados, importeDiario, vigente, codIva, codTipoSalario, codUsuario, codEmpresa)
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla(Tabla(adicional), "EMPLEADO " & CStr(codEmpleado), "Importe " & importe & " desde " & desde & " hasta " & hasta, 0, 1, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("ModificarSalario")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>Deletes the salary codigo of employee codEmpleado, or all of his when codigo is 0.</summary>
    Public Function Eliminar(ByVal adicional As Integer, ByVal codEmpleado As Long, ByVal codigo As Long, ByVal desde As String, ByVal hasta As String, _
                             ByVal importe As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarSalario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = "DELETE FROM " & Tabla(adicional) & " WHERE CODEMPLEADO = @CODEMPLEADO AND (@CODIGO = 0 OR CODSALARIO = @CODIGO)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla(Tabla(adicional), "EMPLEADO " & CStr(codEmpleado), "Importe " & importe & " desde " & desde & " hasta " & hasta, 0, 0, 1, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As System.Exception
            Try
                myTrans.Rollback("EliminarSalario")
            Catch ex_1 As Exception
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' The company's employees in order of their number, with the amount of their salary type
    ''' (0 without one), for the screen to move through.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = "SELECT E.CODEMPLEADO, RTRIM(E.NUMEMPLEADO) AS NUMEMPLEADO, LTRIM(RTRIM(E.APELLIDO) + ' ' + RTRIM(E.NOMBRE)) AS EMPLEADO, " & _
              "ISNULL(TS.IMPORTE, 0) AS IMPORTE FROM EMPLEADO E LEFT JOIN TIPOSALARIO TS ON E.CODTIPOSALARIO = TS.CODTIPOSALARIO " & _
              "WHERE E.CODEMPRESA = @CODEMPRESA ORDER BY E.CODEMPLEADO"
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
    ''' The salaries (adicional 0) or additional salaries of employee codEmpleado by start date,
    ''' dates as dd/MM/yyyy ("" for an open end), with the VAT code's number and name.
    ''' </summary>
    Public Function DsRecorrerSalarios(ByVal adicional As Integer, ByVal codEmpleado As Long) As DataTable
        dtSalarios.Rows.Clear()
        ser.Abrir(sqlc)
        sql = "SELECT S.CODSALARIO AS CODIGO, ISNULL(CONVERT(VARCHAR(10), S.FECHAVIGENCIADESDE, 103), '') AS FECHAVIGENCIADESDE, " & _
              " ISNULL(CONVERT(VARCHAR(10), S.FECHAVIGENCIAHASTA, 103), '') AS FECHAVIGENCIAHASTA, ISNULL(S.CODIVA, 0) AS CODIVA, " & _
              " ISNULL(CONVERT(VARCHAR(20), I.NUMIVA), '') AS NUMIVA, ISNULL(RTRIM(I.DESIVA), '') AS DESIVA, ISNULL(S.CODTIPOSALARIO, 0) AS CODTIPOSALARIO, " & _
              " ISNULL(S.IMPORTE, 0) AS IMPORTE, ISNULL(S.DIASTRABAJADOS, 0) AS DIASTRABAJADOS, ISNULL(S.IMPORTEDIARIO, 0) AS IMPORTEDIARIO, " & _
              " ISNULL(S.TIPOSALARIO, 0) AS TIPOSALARIO " & _
              "FROM " & Tabla(adicional) & " S LEFT JOIN IVA I ON S.CODIVA = I.CODIVA " & _
              "WHERE S.CODEMPLEADO = @CODEMPLEADO ORDER BY S.FECHAVIGENCIADESDE, S.CODSALARIO"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtSalarios)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtSalarios
    End Function

    ''' <summary>The values that Insertar and Modificar write, as parameters of the shared command.</summary>
    Private Sub Parametros(ByVal codEmpleado As Long, ByVal desde As String, ByVal hasta As String, ByVal importe As String, ByVal diasTrabajados As String, _
                           ByVal importeDiario As String, ByVal vigente As Boolean, ByVal codIva As Long, ByVal codTipoSalario As Long, _
                           ByVal codUsuario As Long, ByVal codEmpresa As Long)
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@CODEMPLEADO", codEmpleado)
        cmd.Parameters.AddWithValue("@DESDE", If(desde, ""))
        cmd.Parameters.AddWithValue("@HASTA", If(String.IsNullOrEmpty(hasta), CObj(DBNull.Value), hasta))
        cmd.Parameters.AddWithValue("@IMPORTE", Monto(importe))
        cmd.Parameters.AddWithValue("@DIAS", Monto(diasTrabajados))
        cmd.Parameters.AddWithValue("@DIARIO", Monto(importeDiario))
        cmd.Parameters.AddWithValue("@TIPOSALARIO", If(vigente, 1, 0))
        cmd.Parameters.AddWithValue("@CODIVA", codIva)
        cmd.Parameters.AddWithValue("@CODTIPOSALARIO", codTipoSalario)
        cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
        cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
    End Sub

    ''' <summary>An amount of the screen (the culture's form); empty is 0.</summary>
    Private Shared Function Monto(ByVal texto As String) As Decimal
        If String.IsNullOrEmpty(texto) OrElse Not IsNumeric(texto) Then Return 0D
        Return CDec(texto)
    End Function

End Class
