Imports BD
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.IO
Partial Public Class Funcion
    Private a As String
    Public Function FechaSistema(ByVal Codigo_De_Sistemas As Int64, ByVal CODEMPRESA As Int64) As SqlDataReader
        Dim cme As New SqlCommand
        Dim cnn As New SqlConnection
        ser.Abrir(cnn)
        Try
            sql = ""
            sql = "SELECT RTRIM(S.NUMSISTEMAS) AS NUMSISTEMAS, RTRIM(S.DESSISTEMAS) AS DESSISTEMAS,  " & _
                  " CONVERT(DATE,S.FECHAACTUALIZACION,103) AS FECHA," & _
                  " CONVERT(DATETIME,S.FECHAACTUALIZACION,103) AS HORA, " & _
                  " S.FECHAACTUALIZACION  FROM SISTEMAS S " & _
                  "WHERE  S.CODSISTEMAS = " & Codigo_De_Sistemas & " "

            cme.Connection = cnn
            cme.CommandText = sql
            dr = cme.ExecuteReader(CommandBehavior.CloseConnection)

        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
        Return dr
    End Function

    Public Function BUSCARSALARIO(ByVal nombre_campo As String) As String

        ser = New ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT RTRIM(" & nombre_campo & ") AS DESCRIPCION "
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                While dr.Read
                    Return dr("DESCRIPCION")
                End While
            Catch
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try

        Catch ex As Exception
            MsgBox(ex.ToString)
            ser.Cerrar(cnn)
        Finally

        End Try
        Return 0
    End Function
    Public Function CargarSudameris(ByVal fecha1 As String, ByVal fecha2 As String, ByVal codbanco As String, ByVal condi As String, _
                  ByVal tipo As String, ByVal empcodigo As String, Optional ByVal codmovi As String = "") As DataTable
        Try
            dt.Rows.Clear()
            ser = New ABD
            cnn = ser.Abrir
            sql = ""
            sql = "SELECT RTRIM(ISNULL(max(L.CODLIQUIDACION),0)) AS DESCRIPCION" & _
                " FROM LIQUIDACIONBANCO L " & vbCrLf & _
                " INNER JOIN EMPLEADO E ON L.CODEMPLEADO = E.CODEMPLEADO " & vbCrLf & _
                " INNER JOIN  TIPOLIQUIDACION T ON E.CODLIQUIDACION = T.CODLIQUIDACION " & vbCrLf & _
                " WHERE FECHADESDE = @fecha1 AND FECHAHASTA = @fecha2 AND CODBANCO = @codbanco " & vbCrLf & _
                " AND TIPO = @tipo AND L.CODEMPRESA = @empcodigo " & codmovi & vbCrLf & _
                " " & vbCrLf
            da = New SqlDataAdapter(sql, cnn)
            da.SelectCommand.Parameters.AddWithValue("@fecha1", If(fecha1, ""))
            da.SelectCommand.Parameters.AddWithValue("@fecha2", If(fecha2, ""))
            da.SelectCommand.Parameters.AddWithValue("@codbanco", If(codbanco, ""))
            da.SelectCommand.Parameters.AddWithValue("@tipo", If(tipo, ""))
            da.SelectCommand.Parameters.AddWithValue("@empcodigo", If(empcodigo, ""))
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    Public Function FunFechaServidor() As String
        ser = New ABD
        cnn = ser.Abrir
        sql = ""
        sql = "select convert(varchar(10), getdate(), 103) as valor "
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                Return dr("valor")
            Catch
                Throw
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)

        End Try
    End Function
    Public Function usuarioEncry(ByVal nombre_usuario As String, ByVal password As String, ByVal codigo_empresa As Int64) As SqlDataReader

        ser = New ABD
        cnn = ser.Abrir
        sql = ""
        sql = _
        "SELECT CODUSUARIO AS codigo, " & _
        "CODEMPRESA AS empresa, " & _
        "rtrim(DESUSUARIO) AS usuario, " & _
        "ISNULL(rtrim(PASSUSUARIO),'') as password, " & _
        "NIVELCUENTA as nivel, " & _
        " RTRIM(ISNULL(dbo.fnLeeClave(CONVERT(VARBINARY(8000),CONTRASEÑA ,0)),'')) as contraseña, " & _
        "isnull(caduca,1) as caduca, " & _
        "isnull(fechacaducidad,'01/01/1900') as fechacaducidad, " & _
        "isnull(habilitado,0) as habilitado " & _
        " FROM USUARIO " & _
        "WHERE DESUSUARIO = @nombre_usuario " & _
        " AND RTRIM((SELECT dbo.fnLeeClave(CONVERT(VARBINARY(8000),CONTRASEÑA ,0)))) = @password " & _
        " AND CODEMPRESA = " & codigo_empresa & " " & " "

        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@nombre_usuario", If(nombre_usuario, ""))
            cmd.Parameters.AddWithValue("@password", If(password, ""))
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try
    End Function
    Public Function sueldoconfig_referencia(ByVal Codigo_De_Empresa As Int64) As DataTable
        Try
            dt.Rows.Clear()
            ser = New ABD
            cnn = ser.Abrir
            sql = ""
            sql = "SELECT CODEMPRESA FROM SUELDOCONFIG " & _
            "WHERE CODEMPRESA= " & Codigo_De_Empresa & " " & vbCrLf
            da = New SqlDataAdapter(sql, cnn)
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    Public Function ExecuteScalar(ByVal _consulta As String) As String
        ser = New ABD
        cnn = ser.Abrir
        sql = ""
        sql = _consulta
        Debug.WriteLine(sql)
        Try
            cmd = New SqlCommand(sql, cnn)
            Try
                Dim valor As Object = cmd.ExecuteScalar
                If valor Is Nothing OrElse IsDBNull(valor) Then Return Nothing
                Return valor
            Catch ex As Exception
                Throw
            Finally
                ser.Cerrar(cnn)
            End Try

        Finally

        End Try
    End Function
    Public Function Validar_Tabla3(ByVal nombre_campo As String, ByVal nombre_tabla As String, _
                                    ByVal campo_buscado As String, ByVal variable_ingresada As String, _
                                    ByVal codigo_empresa As String) As Int64

        ser = New ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT (" & nombre_campo & ")AS maximo " & _
              "FROM " & nombre_tabla & " where " & campo_buscado & " = @variable_ingresada " & _
              "and codempresa = @codigo_empresa "

        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@variable_ingresada", If(variable_ingresada, ""))
            cmd.Parameters.AddWithValue("@codigo_empresa", If(codigo_empresa, ""))
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                Return dr("maximo")
            Catch
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try

        Finally
            ser.Cerrar(cnn)

        End Try
    End Function
    Public Function IsValidEmail(ByVal email As String) As Boolean
        If email = String.Empty Then
            IsValidEmail = False
        Else

            If Text.RegularExpressions.Regex.Match(email, "^[\w._%-]+@[\w.-]+\.[a-zA-Z]{2,4}$").Captures.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function
    Public Shared Sub ExportarTxt(ByVal dt As DataTable, ByVal dtCabecera As DataTable, ByVal direccion As String, Optional delimiter As String = ";")
        Dim sb As New System.Text.StringBuilder
        Dim drCabecera As DataRow = dtCabecera.Rows(0)
        For index As Integer = 0 To dtCabecera.Columns.Count - 1
            sb.Append(drCabecera(dtCabecera.Columns(index).ColumnName))
            If index < dtCabecera.Columns.Count - 1 Then
                sb.Append(delimiter)
            End If
        Next
        sb.AppendLine()
        For Each dr As DataRow In dt.Rows
            For index As Integer = 0 To dt.Columns.Count - 1
                sb.Append(dr(index).ToString)
                If index < dt.Columns.Count - 1 Then
                    sb.Append(delimiter)
                End If
            Next
            sb.AppendLine()
        Next
        File.WriteAllText(direccion, sb.ToString())
    End Sub
    Public Shared Sub ExportarExcel(ByVal dt As DataTable, ByVal dtCabecera As DataTable, ByVal direccion As String)
        Dim xlApp As New Microsoft.Office.Interop.Excel.ApplicationClass()
        Dim xlWb As Microsoft.Office.Interop.Excel.Workbook
        Dim xlWs As Microsoft.Office.Interop.Excel.Worksheet

        xlWb = xlApp.Workbooks.Add()
        xlWs = DirectCast(xlWb.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet)

        Dim column As DataColumn
        Dim row As DataRow
        Dim i As Int32 = 0
        Dim fila As Int32 = 1

        If Not dtCabecera Is Nothing Then
            For Each dr As DataRow In dtCabecera.Rows
                For Each column In dtCabecera.Columns
                    i += 1
                    xlApp.Cells(1, i) = dr(column.ColumnName)
                Next
            Next
            fila += 1
        End If

        i = 0
        For Each column In dt.Columns
            i += 1
            xlApp.Cells(fila, i) = column.ColumnName
        Next

        For Each row In dt.Rows
            i = 0
            For Each column In dt.Columns
                i += 1
                xlApp.Cells(fila + 1, i) = row(column.ColumnName)
            Next
            fila += 1
        Next

        xlWs.Columns.AutoFit()


        Dim path As String = direccion
        Dim HayError As Boolean = False
        Try
            Dim filestream As FileStream = System.IO.File.OpenWrite(path)
            filestream.Close()
        Catch ex As Exception
            HayError = False
        End Try

        If System.IO.File.Exists(path) Then
            System.IO.File.Delete(path)
        End If

        xlWb.SaveAs(path)

        xlApp.Workbooks.Open(path)
        xlApp.Visible = True

        If System.Runtime.InteropServices.Marshal.IsComObject(xlApp) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlWb)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlWs)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)
        End If
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Class
    Public Class Sistema
        Public Function AppPath(Optional ByVal backSlash As Boolean = False) As String
            Dim sTemp As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly.Location)
            If backSlash Then
                sTemp = sTemp & "\"
            End If
            Return sTemp
        End Function
        Public Function AppExeName(Optional ByVal fullPath As Boolean = False) As String
            Dim sTemp As String = System.Reflection.Assembly.GetCallingAssembly.Location
            Dim info As New IO.FileInfo(sTemp)
            If fullPath Then sTemp = info.FullName Else sTemp = info.Name
            Return sTemp
        End Function
        Public Function DLLPath(Optional ByVal backSlash As Boolean = False) As String
            Dim sTemp As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
            If backSlash Then
                sTemp = sTemp & "\"
            End If
            Return sTemp
        End Function
        Public Function DLLName(Optional ByVal fullPath As Boolean = False) As String
            Dim sTemp As String = System.Reflection.Assembly.GetExecutingAssembly.Location
            Dim info As New IO.FileInfo(sTemp)
            If fullPath Then sTemp = info.FullName Else sTemp = info.Name
            Return sTemp
        End Function
    End Class
