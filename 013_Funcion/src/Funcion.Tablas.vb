Imports System.Data.SqlClient

Partial Public Class Funcion
#Region " Herramientas de Accesos a la Base de Datos"

    Private b As String

#End Region
#Region " Buscar Tablas Simples"
    Function Buscar(ByVal nombre_campo_codigo As String, ByVal nombre_campo_numcodigo As String, ByVal nombre_campo_descripcion As String, ByVal nombre_tabla As String, ByVal cod_empresa As String, Optional ByVal Orden As Integer = 0) As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case Orden
            Case 0
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, " & nombre_campo_numcodigo & " as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion " & _
                      "FROM " & nombre_tabla & " WHERE CODEMPRESA = @empresa ORDER BY " & nombre_campo_codigo & ""
            Case 1
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, " & nombre_campo_numcodigo & " as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion " & _
                      "FROM " & nombre_tabla & " WHERE CODEMPRESA = @empresa ORDER BY " & nombre_campo_descripcion & ""
            Case 2
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, " & nombre_campo_numcodigo & " as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion " & _
                      "FROM " & nombre_tabla & " WHERE CODEMPRESA = @empresa ORDER BY " & nombre_campo_numcodigo & ""
        End Select
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@empresa", cod_empresa)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try
    End Function
    Function BuscarCuenta(ByVal codigo_empresa As String, ByVal orden As Integer, Optional ByVal nombre_campo_CodCuenta As String = "CODPLANCUENTA", Optional ByVal nombre_campo_NumCuenta As String = "NUMPLANCUENTA", Optional ByVal nombre_campo_DesCuenta As String = "DESPLANCUENTA", Optional ByVal nombre_campo_SubCuenta As String = "SUBCUENTA", Optional ByVal nombre_tabla As String = "PLANCUENTAS", Optional ByVal nombre_campo_empresa As String = "CODEMPRESA") As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case orden
            Case 1
                sql = "SELECT " & nombre_campo_CodCuenta & " as CodCuenta, " & nombre_campo_NumCuenta & " AS NumCuenta," & nombre_campo_DesCuenta & " as DesCuenta, " & nombre_campo_SubCuenta & " AS SubCuenta  FROM " & nombre_tabla & " WHERE " & nombre_campo_empresa & "= @empresa ORDER BY " & nombre_campo_DesCuenta & ""
            Case 2
                sql = "SELECT " & nombre_campo_CodCuenta & " as CodCuenta, " & nombre_campo_NumCuenta & " AS NumCuenta," & nombre_campo_DesCuenta & " as DesCuenta, " & nombre_campo_SubCuenta & " AS SubCuenta  FROM " & nombre_tabla & " WHERE " & nombre_campo_empresa & "= @empresa ORDER BY " & nombre_campo_NumCuenta & ""
            Case 3
                sql = "SELECT " & nombre_campo_CodCuenta & " as CodCuenta, " & nombre_campo_NumCuenta & " AS NumCuenta," & nombre_campo_DesCuenta & " as DesCuenta, " & nombre_campo_SubCuenta & " AS SubCuenta  FROM " & nombre_tabla & " WHERE " & nombre_campo_empresa & "= @empresa ORDER BY " & nombre_campo_SubCuenta & ""
        End Select
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@empresa", codigo_empresa)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr

        Finally

        End Try
    End Function
#End Region
#Region " Funciones para Empreas"
    Function Empresa() As DataSet
        ser = New BD.ABD
        cnn = New SqlConnection
        Try
            cnn = ser.Abrir
            sql = ""
            sql = "SELECT CODEMPRESA AS CODIGO, RTRIM(NOMFANTASIA) AS NOMBRE FROM EMPRESA ORDER BY NOMFANTASIA"
            da = New SqlDataAdapter(sql, cnn)
            ds = New DataSet
            da.Fill(ds)
        Catch ex As Exception
            MsgBox("No se pudo realizar la Conexión." & vbCrLf & "Verifique el Servidor.", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "Acceso")
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
#End Region
#Region " Funciones para Sucursales"
    Function Sucursal(ByVal empresa As Long) As DataSet
        'Devuelve las sucursales pertenecientes a una empresa
        cnn = New SqlConnection
        cnn = ser.Abrir
        sql = ""
        sql = "select rtrim(numsucursal) + ' ' + rtrim(dessucursal) as Nombre, codsucursal as Codigo from sucursal where codsucursalpertenece is null and codempresa = '" & empresa & "' ORDER BY NOMBRE"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
#End Region
#Region " Funciones para Marcado Prioridad"
    Public Function Predeterminado(ByVal campo_Cod As String, ByVal campo_Num As String, ByVal campo_Des As String, _
                                ByVal nombre_tabla As String, ByVal valor_empresa As Long, _
                                Optional ByVal Nombre_Campo_Prioridad As String = "PRIORIDAD") As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT  " & campo_Cod & " ," & _
                " rtrim(" & campo_Num & ") as " & campo_Num & " ," & _
                " rtrim(" & campo_Des & ") as  " & campo_Des & "  " & _
                "FROM " & nombre_tabla & "  " & _
                "WHERE CODEMPRESA = " & valor_empresa & "  " & _
                "AND " & Nombre_Campo_Prioridad & " = 1"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            cnn.Close()
        End Try
        Return ds
    End Function

    Public Function ExistePrioridad(ByVal nombre_tabla As String, ByVal nombre_campo As String, ByVal codigo_empresa As Integer, Optional ByVal nombre_campo_empresa As String = "codempresa", Optional ByVal campo_prioridad As String = "prioridad") As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "select " & _
            "case when " & _
            "(select count(*) from " & nombre_tabla & " " & _
            "where " & nombre_campo_empresa & " = " & codigo_empresa & " " & _
            "and " & campo_prioridad & " = 1) <= 0 " & _
            " then 'False' " & _
            "when " & _
            "(select count(*) from " & nombre_tabla & " " & _
            "where " & nombre_campo_empresa & " = " & codigo_empresa & " " & _
            "and " & campo_prioridad & " = 1) > 0 " & _
            " then 'True' " & _
            "end as Existe "
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader

            Try
                dr.Read()
                If dr.Item("Existe") = "True" Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception

            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)

        End Try
    End Function
    Public Function EstablerPrioridad(ByVal nombre_tabla As String, ByVal codigo_usuario As Integer, ByVal codigo_empresa As String, Optional ByVal nombre_campo_usuario As String = "CODUSUARIO", Optional ByVal nombre_campo_fecha_de_grabacion As String = "FECGRA", Optional ByVal nombre_campo_empresa As String = "codempresa", Optional ByVal nombre_campo_prioridad As String = "prioridad", Optional ByVal Valor_de_prioridad As Integer = 0) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        Try
            sql = ""
            sql = "UPDATE " & nombre_tabla & " SET " & nombre_campo_usuario & " = " & codigo_usuario & ", " & nombre_campo_fecha_de_grabacion & " = GETDATE(), " & nombre_campo_prioridad & " = 0 " & _
                  "WHERE " & nombre_campo_empresa & " = @empresa "
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@empresa", codigo_empresa)
            cmd.ExecuteNonQuery()
        Catch
            Return False
        Finally
            cnn.Close()
            ser.Cerrar(cnn)
        End Try
        Return True
    End Function
#End Region
#Region " Buscar Directo en Tabla"
    Function DsRecorrerTabla(ByVal nombre_campo_devuelto As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_buscada As String, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT rtrim(" & nombre_campo_devuelto & ") AS NUMCODIGO FROM " & nombre_tabla & " where " & campo_buscado & " = @valor and codempresa = '" & codigo_empresa & "' "
        da = New SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@valor", If(variable_buscada, String.Empty))
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
#End Region
    Public Function ExisteResgistroParaMiEmpresa(ByVal nombre_tabla As String, ByVal codigo_empresa As Long, Optional ByVal campo_de_empresa As String = "CODEMPRESA") As Boolean


        Dim x As Long = -1
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & campo_de_empresa & ") AS maximo FROM " & nombre_tabla & " where " & campo_de_empresa & " = " & codigo_empresa & " "
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                x = (dr.Item("maximo"))
                Return True

            Catch
                Return False
            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)

        End Try

    End Function

    Function Validar_Tabla(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As String) As Long
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT ISNULL(MAX(" & nombre_campo & "),0) AS maximo FROM " & nombre_tabla & " where " & campo_buscado & " = @valor and codempresa = @empresa "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, String.Empty))
            cmd.Parameters.AddWithValue("@empresa", codigo_empresa)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                Validar_Tabla = (dr.Item("maximo"))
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

    Function Validar_Tabla2(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As String) As Long
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MIN(" & nombre_campo & ") AS maximo FROM " & nombre_tabla & " where " & campo_buscado & " = @valor and codempresa = @empresa "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, String.Empty))
            cmd.Parameters.AddWithValue("@empresa", codigo_empresa)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                Return (dr.Item("maximo"))
            Catch
                Return (0)
            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)

        End Try

    End Function

#Region " Ver Moneda Predeterminada"
    Public Function Moneda_Predeterminada(ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir

        sql = ""

        sql = "SELECT  CODMONEDA, CODUSUARIO, CODEMPRESA, rtrim(NUMMONEDA) as NUMMONEDA, rtrim(DESMONEDA) as DESMONEDA, FECGRA, PRIORIDAD, rtrim(SIMBOLO) as SIMBOLO FROM MONEDA WHERE codempresa = " & codigo_empresa & " AND prioridad = 1"

        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try
        Return ds

    End Function
#End Region
#Region " Ver Cotizaciones de Monedas"
    Public Function Moneda_Cotizacion(ByVal codigo_empresa As Long, ByVal codigo_moneda As Long, Optional ByVal fecha As String = "no hay") As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        If fecha = "no hay" Then
            b = System.DateTime.Parse(Now.ToString(formato), formato)
            strFecha = b
            fecha = strFecha
        End If
        sql = ""
        sql = "DECLARE @mone numeric(9), @mone2 numeric(9), @empre numeric(9), @fecha char(30) " & _
        "set @empre = " & codigo_empresa & " " & _
        "set @mone =  " & codigo_moneda & " /*(select codmoneda from moneda WHERE CODEMPRESA = @empre AND PRIORIDAD = 1)*/ " & _
        "set @mone2 = (SELECT moneda2 FROM CONFIGURACION WHERE CODEMPRESA = @empre) " & _
        "set @fecha = @pfecha " & _
        "select C.Moneda1, (SELECT rtrim(M.DESMONEDA) FROM MONEDA M WHERE C.Moneda1 = M.CODMONEDA) AS DesMoneda1, " & _
        " (SELECT rtrim(M.NUMMONEDA) FROM MONEDA M WHERE C.Moneda1 = M.CODMONEDA) AS NumMoneda1, " & _
        "(SELECT rtrim(M.SIMBOLO) FROM MONEDA M WHERE C.Moneda1 = M.CODMONEDA) AS SimMoneda1, " & _
        "C.Moneda2, (SELECT rtrim(M.DESMONEDA) FROM MONEDA M WHERE C.Moneda2 = M.CODMONEDA) as Desmoneda2, " & _
        "(SELECT rtrim(M.NUMMONEDA) FROM MONEDA M WHERE C.Moneda2 = M.CODMONEDA) AS NumMoneda2, " & _
        "(SELECT rtrim(M.SIMBOLO) FROM MONEDA M WHERE C.Moneda2 = M.CODMONEDA) AS SimMoneda2, " & _
        "ISNULL((select factorventa " & _
        "from cotizacion where fechamovimiento = (select max(fechamovimiento) as Maximo from cotizacion where " & _
        "codempresa = @empre and codmoneda = @mone and fechamovimiento <= @fecha)AND CODEMPRESA = @empre and " & _
        "codmoneda = @mone), 0) as Cotizacion1Venta, " & _
        "ISNULL((select factorCobro " & _
        "from cotizacion where fechamovimiento = (select max(fechamovimiento) as Maximo from cotizacion where " & _
        "codempresa = @empre and codmoneda = @mone and fechamovimiento <= @fecha)AND CODEMPRESA = @empre and " & _
        "codmoneda = @mone), 0) as Cotizacion1Compra, " & _
        "ISNULL((select factorventa " & _
        "from cotizacion where fechamovimiento = (select max(fechamovimiento) as Maximo from cotizacion where " & _
        "codempresa = @empre and codmoneda = @mone2 and fechamovimiento <= @fecha)AND CODEMPRESA = @empre and " & _
        "codmoneda = @mone2), 0) as Cotizacion2Venta, " & _
        "ISNULL((select factorCobro " & _
        "from cotizacion where fechamovimiento = (select max(fechamovimiento) as Maximo from cotizacion where " & _
        "codempresa = @empre and codmoneda = @mone2 and fechamovimiento <= @fecha) AND CODEMPRESA = @empre and " & _
        "codmoneda = @mone2), 0) as Cotizacion2Compra " & _
        "FROM Configuracion C " & _
        "WHERE C.CODEMPRESA = @empre "


        da = New SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@pfecha", If(fecha, String.Empty))
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try
        Return ds

    End Function
#End Region
#Region " Descripcion de Tablas"
    Public Function Descripcion_Tabla(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As Long) As String


        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT RTRIM(" & nombre_campo & ") AS DESCRIPCION FROM " & nombre_tabla & " WHERE " & campo_buscado & " = @valor AND CODEMPRESA = " & codigo_empresa & " "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, String.Empty))
            dr = cmd.ExecuteReader
            Try

                Do While (dr.Read())
                    Return (dr.Item("DESCRIPCION"))
                Loop
                If Not dr.HasRows Then
                    Return (0)
                End If
            Catch
                Return (0)
            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            MsgBox(ex.ToString)

        Finally
            ser.Cerrar(cnn)
        End Try
        Descripcion_Tabla = 0

    End Function
#End Region
#Region " Buscar Tablas"
    Public Function Buscar_Tabla(ByVal nombre_campo_codigo As String, ByVal nombre_campo_numcodigo As String, ByVal nombre_campo_descripcion As String, ByVal nombre_tabla As String, ByVal sentencia_where As String, ByVal codigo_empresa As Long, Optional ByVal Orden As Integer = 0) As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case Orden
            Case 0
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, rtrim(" & nombre_campo_numcodigo & ") as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion " & _
                      "FROM " & nombre_tabla & " where " & sentencia_where & " " & codigo_empresa & " ORDER BY " & nombre_campo_numcodigo & " "
            Case 1
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, rtrim(" & nombre_campo_numcodigo & ") as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion " & _
                      "FROM " & nombre_tabla & " where " & sentencia_where & " " & codigo_empresa & " ORDER BY " & nombre_campo_descripcion & " "
        End Select
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr


        Finally

        End Try
    End Function
#End Region
#Region " Descripcion de Tablas Decimal"
    Public Function Descripcion_Decimal(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As Long) As Decimal


        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT (" & nombre_campo & ") AS DESCRIPCION FROM " & nombre_tabla & " WHERE " & campo_buscado & " = @valor AND CODEMPRESA = " & codigo_empresa & " "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, String.Empty))
            dr = cmd.ExecuteReader
            Try

                Do While (dr.Read())
                    Return (dr.Item("DESCRIPCION"))
                Loop
                If Not dr.HasRows Then
                    Return (0)
                End If
            Catch
                Return (0)
            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            MsgBox(ex.ToString)

        Finally
            ser.Cerrar(cnn)

        End Try
        Descripcion_Decimal = 0

    End Function
#End Region
#Region " Funciones para Publicaciones"
#Region " Funciones para Sistemas"
    Public Function SistemasExiste(ByVal Nombre_Del_Sistema_A_Buscar As String, ByVal Codigo_De_Empresa As Long) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = "SELECT CODSISTEMAS AS CODIGO FROM SISTEMAS " & _
              "WHERE Dessistemas Like(@nombre) AND CODEMPRESA = " & Codigo_De_Empresa & " "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@nombre", If(Nombre_Del_Sistema_A_Buscar, String.Empty))
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                If dr.Item("Codigo") > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch

            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)

        End Try
    End Function
    'Sistemas
    Public Function InsertarSistemas(ByVal Codigo_De_Usuario As Long, _
                                      ByVal Codigo_De_Empresa As Long, _
                                      ByVal Num_Sistemas As String, _
                                      ByVal Descripcion_De_Sistemas As String) As Boolean
        ser = New BD.ABD
        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim Codigo_Sistemas As Long = MaximoMas1("CODSISTEMAS", "SISTEMAS", cnn)
        If Codigo_Sistemas = 0 Then
            Codigo_Sistemas = 1
        End If
        Dim cmd As New SqlCommand
        cmd.Connection = cnn

        Dim trans As SqlTransaction
        trans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "Sistemas")
        cmd.Transaction = trans
        Try
            sql = ""
            sql = "INSERT INTO SISTEMAS(CODSISTEMAS, CODUSUARIO, " & _
                  "CODEMPRESA, NUMSISTEMAS, DESSISTEMAS, FECGRA) " & _
                    " VALUES (" & Codigo_Sistemas & ", " & Codigo_De_Usuario & ", " & Codigo_De_Empresa & ", @num,  " & _
                      " @des, GETDATE())"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@num", If(Num_Sistemas, String.Empty))
            cmd.Parameters.AddWithValue("@des", If(Descripcion_De_Sistemas, String.Empty))
            cmd.ExecuteNonQuery()

            trans.Commit()
            Return True
        Catch ex As Exception
            Try
                trans.Rollback("Sistemas")
            Catch ex2 As SqlException
                If (Not trans.Connection Is Nothing) Then
                    Return False
                End If
                MsgBox(ex2.ToString)
            End Try
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try
    End Function
#End Region
#Region " Funciones para Modulos"
    Public Function ModulosExiste(ByVal Codigo_De_Modulo As Long, ByVal Codigo_De_Sistemas As Long, ByVal Codigo_De_Empresa As Long) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = "SELECT CODMODULO AS CODIGO FROM MODULOS " & _
              "WHERE CODMODULO = " & Codigo_De_Modulo & " AND " & _
              "CODSISTEMAS = " & Codigo_De_Sistemas & " AND " & _
              "CODEMPRESA = " & Codigo_De_Empresa & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                If dr.Item("Codigo") > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch

            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)

        End Try
    End Function
#End Region


#End Region
End Class
