Option Strict Off
Option Explicit On
Imports BD
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.Globalization

Partial Public Class Funcion


#Region "FUNCIONES PARA INGRESO AL SISTEMA - MAYO 2012"

    Public Function InsertarModulo(ByVal Codigo_De_Modulo As Long, ByVal Codigo_De_Sistemas As Long, ByVal Descripcion_De_Modulo As String, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long) As Boolean

        ser = New ABD
        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand
        ' The transaction name "InsertarModulos" is the same name passed to Rollback below.
        ' SqlClient refuses to run a command on a connection with a pending local transaction
        ' unless the command's Transaction property is set, so the assignment two lines down is
        ' required.
        Dim SqlTran As SqlClient.SqlTransaction = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarModulos")
        cmd.Connection = cnn
        cmd.Transaction = SqlTran


        Try

            sql = ""
            sql = "INSERT INTO MODULOS(CODMODULO, CODSISTEMAS, CODEMPRESA, DESMODULO, USUARIO, FECGRA) " & _
            " VALUES (" & Codigo_De_Modulo & ", " & Codigo_De_Sistemas & ", " & Codigo_De_Empresa & ", @DESMODULO, " & Codigo_De_Usuario & ", GETDATE())"

            cmd.CommandText = sql
            ' The If fallback turns a Nothing description into an empty string, so the parameter
            ' always carries a value. AddWithValue infers a Unicode string type from it.
            cmd.Parameters.AddWithValue("@DESMODULO", If(Descripcion_De_Modulo, ""))
            cmd.ExecuteNonQuery()

            SqlTran.Commit()
            Return True


        Catch ex As Exception
            ' Only a SqlException thrown by Rollback is caught here, and both paths then return
            ' False. Any other exception type raised by Rollback leaves the function and reaches
            ' the caller.
            Try
                SqlTran.Rollback("InsertarModulos")
            Catch ex2 As SqlException
                If SqlTran.Connection IsNot Nothing Then
                    Return False
                End If
            End Try

            Return False

        Finally
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Rewrites the permission flags of the MODULOS row that matches the module, system and user
    ''' codes. Each flag integer is written straight into its column. Unlike InsertarModulo, the
    ''' FECGRA timestamp is taken from the client clock through strFecha rather than from GETDATE().
    ''' </summary>
    Public Function ModificarModulos(ByVal Codigo_De_Modulo As Long, ByVal Codigo_De_Sistemas As Long, ByVal Codigo_De_Usuario As Long, ByVal ModSelect As Integer, ByVal ModInsert As Integer, ByVal ModUpdate As Integer, ByVal ModDelete As Integer, ByVal ModPrint As Integer, ByVal ModVencidas As Integer, ByVal ModLimiteCredito As Integer, ByVal ModDesc As Integer, ByVal ModAnular As Integer, ByVal Codigo_De_Empresa As Long) As Boolean

        ser = New ABD
        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand
        ' The current time is formatted with formato and parsed back with the same formato, so the
        ' text and the parser agree. strFecha then holds that value as text, and the UPDATE embeds
        ' it between quotes.
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        Dim SqlTran As SqlClient.SqlTransaction = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "UpdateModulo")
        cmd.Connection = cnn
        cmd.Transaction = SqlTran


        Try

            ' SELECT, INSERT, UPDATE, DELETE, PRINT and DESC are T-SQL reserved words, so those
            ' column names must stay bracketed. For example, ModSelect = 1 and ModInsert = 0
            ' produce "SET [SELECT] = 1, [INSERT] = 0, ...".
            sql = "UPDATE " & _
                  "MODULOS " & _
                  "SET [SELECT] = " & ModSelect & ", [INSERT] = " & ModInsert & ", [UPDATE] = " & ModUpdate & ", [DELETE] = " & ModDelete & ", " & _
                  "[PRINT] = " & ModPrint & ", VENCIDAS = " & ModVencidas & ", " & _
                  "LIMITECREDITO = " & ModLimiteCredito & ", [DESC] = " & ModDesc & ", ANULAR = " & ModAnular & ", FECGRA = '" & strFecha & "' WHERE CODMODULO = " & Codigo_De_Modulo & " AND " & _
                  "CODSISTEMAS = " & Codigo_De_Sistemas & " AND USUARIO = " & Codigo_De_Usuario & ""


            cmd.CommandText = sql
            ' The affected row count is not checked, so the transaction commits and the function
            ' returns True even when no row matches the WHERE clause.
            cmd.ExecuteNonQuery()

            SqlTran.Commit()
            Return True


        Catch ex As Exception
            Try
                SqlTran.Rollback("UpdateModulo")
            Catch ex2 As SqlException
                If SqlTran.Connection IsNot Nothing Then
                    Return False
                End If
            End Try

            Return False

        Finally
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Looks in AUDITORIALOGIN for any row of this user where at least one of the listed area flags
    ''' equals 1 and the MAC differs from the one given. The declared return type is String, so
    ''' under Option Strict Off the True becomes "True" and the 0 becomes "0".
    ''' </summary>
    Public Function IngresoSistemas(ByVal MAC As Object, ByVal USUARIO As Object) As String
        ser = New ABD

        cnn = ser.Abrir
        sql = ""

        ' The parentheses group all the flag ORs. Without them, the USUARIO and MAC conditions
        ' would apply only to the first and last flag, and any row with another flag set would
        ' match.
        sql = "SELECT USUARIO FROM AUDITORIALOGIN WHERE USUARIO = " & " @USUARIO AND" & _
        "(STOCK = 1 OR CONTABILIDAD = 1 " & _
        " OR CLIENTES = 1 OR BANCOS = 1 OR SERVICIOS = 1 OR PROVEEDORES = 1 OR CAJA = 1 OR INTEGRACION =1 OR RRHH =1  " & _
        " OR BANDAANCHA = 1 OR TARJETAS = 1 OR TALLER = 1 OR RELOJ = 1 OR ACTIVACIONES = 1 OR INFORMES = 1 OR SEGURIDAD = 1) " & _
        " AND MAC <> " & " @MAC "

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            ' The If fallback sends an empty string whenever the converted value is Nothing, so
            ' both parameters always have a value.
            cmd.Parameters.AddWithValue("@USUARIO", If(CStr(USUARIO), ""))
            cmd.Parameters.AddWithValue("@MAC", If(CStr(MAC), ""))
            dr = cmd.ExecuteReader

            ' Only HasRows is checked and no row is read. The inner Finally closes the reader and
            ' the connection before the outer Finally runs. The return value has already been
            ' decided by that point.
            Try
                If dr.HasRows = True Then
                    Return True
                Else
                    Return 0
                End If
            Catch
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Clears one area flag for the user by setting the column named in sistema to 0. Only the
    ''' user's AUDITORIALOGIN row with the highest CODIGO among those where that flag is still 1 is
    ''' changed. For example, with sistema = "CAJA" and rows CODIGO 5 and 9 both having CAJA = 1,
    ''' only row 9 becomes 0.
    ''' </summary>
    Public Function SalirSistemas(ByVal sistema As Object, ByVal USUARIO As Object) As String
        ser = New ABD

        cnn = ser.Abrir
        sql = ""

        ' sistema becomes part of the SQL text as a column name, so it must be exactly one of the
        ' AUDITORIALOGIN flag columns. It cannot be sent as a parameter.
        sql = "UPDATE AUDITORIALOGIN SET " & _
        sistema & " = 0 WHERE USUARIO = @USUARIO" & _
        " AND CODIGO = (SELECT MAX(CODIGO) FROM AUDITORIALOGIN WHERE " & sistema & " = 1 AND USUARIO = @USUARIO)"

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@USUARIO", If(CStr(USUARIO), ""))

            ' An empty sistema returns "0" before anything runs, because the statement would
            ' otherwise read "SET  = 0", which is not valid SQL.
            If sistema = "" Then
                Return 0
            Else
                Try
                    ' The UPDATE is run through ExecuteReader. It produces no result set, so Read
                    ' simply returns False. The function reports "True" whether or not a row
                    ' matched, and "0" only when an exception occurs.
                    dr = cmd.ExecuteReader
                    dr.Read()
                    Return True
                Catch
                    Return 0
                Finally
                    dr.Close()
                    ser.Cerrar(cnn)
                End Try
            End If

        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Tells whether campo_buscado in nombre_tabla holds variable_ingresada for the given company.
    ''' The table and column names are concatenated into the SQL, while the value and the company
    ''' are parameters. The CASE yields the text 'False' when the count is 0 and 'True' otherwise.
    ''' For example, 2 matching rows give 'True', and the function returns True.
    ''' </summary>
    Public Function Validar_Tabla_cod_string(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As String) As Boolean
        ser = New ABD

        cnn = ser.Abrir

        sql = ""

        sql = "select case " & _
            "when (select count(*) from " & nombre_tabla & " where " & campo_buscado & " = @VALOR AND codempresa = @CODEMPRESA ) <= 0 " & _
            " then 'False' " & _
            "when (select count(*) from " & nombre_tabla & " where " & campo_buscado & " = @VALOR AND codempresa = @CODEMPRESA ) > 0 " & _
            " then 'True' " & _
            "end as Existe"


        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@VALOR", If(variable_ingresada, ""))
            cmd.Parameters.AddWithValue("@CODEMPRESA", If(codigo_empresa, ""))
            dr = cmd.ExecuteReader

            Try

                dr.Read()

                ' Existe is compared as text, so only the exact string 'True' produced by the CASE
                ' leads to a True result.
                If dr("Existe") = "True" Then
                    Return True
                End If

                Return False
            Catch
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Runs "SELECT RTRIM(code) FROM table WHERE &lt;sentencia_where&gt; &lt;codigo_empresa&gt;".
    ''' sentencia_where must end so that the appended number completes it. For example, "ACTIVO = 1
    ''' AND CODEMPRESA =" with 3 gives "... CODEMPRESA = 3".
    ''' </summary>
    Public Function Validar_NumCodigo(ByVal nombre_campo_codigo As String, ByVal nombre_tabla As String, ByVal sentencia_where As String, ByVal codigo_empresa As Long) As Boolean
        ser = New ABD

        cnn = ser.Abrir

        sql = "SELECT RTRIM(" & nombre_campo_codigo & ") AS CODIGO " & _
              " FROM " & nombre_tabla & _
              " WHERE " & sentencia_where & " " & codigo_empresa & ""

        Try

            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader

            Try

                ' Only the first row decides the result. Its trimmed text is compared with 0
                ' late-bound, so "12" gives True and "0" gives False. Text that is not numeric
                ' throws an exception, which the Catch shows in a message box. With no rows, the
                ' loop never runs and the function returns False by default.
                While dr.Read()
                    If dr("CODIGO") > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End While

            Catch ex As Exception
                MsgBox(ex.ToString)
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Finally
            ser.Cerrar(cnn)

        End Try

    End Function

    ''' <summary>
    ''' Checks whether a code typed on a new-record form is already taken. It acts only when the
    ''' save button is enabled, its caption is "&amp;Grabar" (the &amp; marks the access key) and
    ''' the code is not blank. If Validar_Tabla returns 0, focus moves to the next field. Otherwise
    ''' the code is cleared and refocused. The function returns the message to show, or "0" when
    ''' there is nothing to report.
    ''' </summary>
    Public Function crear_validated_codigo(ByRef BotonGrabar As Windows.Forms.Button, ByRef textbox_codigo As Windows.Forms.TextBox, ByRef textbox_siguiente As Windows.Forms.TextBox, ByVal nombre_campo_codigo As String, ByVal nombre_tabla As String, ByVal nombre_campo_numcodigo As String, ByVal codigo_empresa As String) As String
        Dim funcion As New Funcion
        Dim salida As String
        salida = "0"

        If BotonGrabar.Enabled = True And textbox_codigo.Text.Trim <> "" Then
            If BotonGrabar.Text = "&Grabar" Then
                If funcion.Validar_Tabla(nombre_campo_codigo, nombre_tabla, nombre_campo_numcodigo, textbox_codigo.Text, codigo_empresa) = 0 Then
                    salida = "Código Nuevo!!!"
                    textbox_siguiente.Focus()
                Else
                    salida = "Código Existe..!!!"
                    textbox_codigo.Text = ""
                    textbox_codigo.Focus()
                End If
            End If
        End If
        Return salida
    End Function

    ''' <summary>
    ''' Validates a code against a related table. The Validar_Tabla result is stored in the textbox
    ''' Tag, and the label is filled from Descripcion_Tabla. When Tipo is not 0, both lookups
    ''' receive the code text with "'---" appended, so the two calls always see the same value.
    ''' </summary>
    Public Function validacion_codigo_tabla_dependiente(ByRef BotonGrabar As Windows.Forms.Button, ByRef textbox_codigo As Windows.Forms.TextBox, ByRef label_descripcion As Windows.Forms.Label, ByVal nombre_campo_codigo As String, ByVal nombre_tabla As String, ByVal nombre_campo_descripcion As String, ByVal nombre_campo_numcodigo As String, ByVal codigo_empresa As String, Optional ByVal Tipo As Integer = 0) As String
        Dim funcion As New Funcion
        Dim salida As String
        salida = "0"
        If BotonGrabar.Enabled Then
            If textbox_codigo.Text.Trim <> "" Then
                If Tipo = 0 Then
                    textbox_codigo.Tag = funcion.Validar_Tabla(nombre_campo_codigo, nombre_tabla, nombre_campo_numcodigo, textbox_codigo.Text, codigo_empresa)
                Else
                    textbox_codigo.Tag = funcion.Validar_Tabla(nombre_campo_codigo, nombre_tabla, nombre_campo_numcodigo, textbox_codigo.Text & "'---", codigo_empresa)
                End If

                ' Later code can read Tag as the outcome. A Tag of 0 means not found, and the
                ' blank-code branch below also resets Tag to 0.
                If textbox_codigo.Tag = 0 Then
                    salida = "Codigo No Existe!!!"
                    textbox_codigo.Text = ""
                    label_descripcion.Text = ""
                    textbox_codigo.Focus()
                Else
                    If Tipo = 0 Then
                        label_descripcion.Text = funcion.Descripcion_Tabla(nombre_campo_descripcion, nombre_tabla, nombre_campo_numcodigo, textbox_codigo.Text, codigo_empresa)
                    Else
                        label_descripcion.Text = funcion.Descripcion_Tabla(nombre_campo_descripcion, nombre_tabla, nombre_campo_numcodigo, textbox_codigo.Text & "'---", codigo_empresa)
                    End If
                End If
            Else
                label_descripcion.Text = ""
                textbox_codigo.Tag = 0
            End If
        End If

        Return salida
    End Function

    ''' <summary>
    ''' Shows the description of the code in a range textbox. A Descripcion_Tabla result of "0" is
    ''' treated as not found: the label is emptied and a message is returned. CLng makes company
    ''' text that is not numeric throw an exception.
    ''' </summary>
    Public Function descripcion_rango(ByRef textbox_rango As Windows.Forms.TextBox, ByRef label_descripcion As Windows.Forms.Label, ByVal nombre_campo_numcodigo As String, ByVal nombre_tabla As String, ByVal nombre_campo_descripcion As String, ByVal codigo_empresa As String) As String
        Dim funcion As New Funcion
        Dim salida As String
        salida = "0"
        If textbox_rango.Text.Trim.Length > 0 Then
            label_descripcion.Text = funcion.Descripcion_Tabla(nombre_campo_descripcion, nombre_tabla, nombre_campo_numcodigo, textbox_rango.Text, CLng(codigo_empresa))
            If label_descripcion.Text = "0" Then
                label_descripcion.Text = ""
                textbox_rango.Focus()
                salida = "Codigo no existe...Verifique!!!"
            End If
        Else
            label_descripcion.Text = ""
        End If
        Return salida
    End Function

    ''' <summary>
    ''' Rejects a range whose lower bound is greater than its upper bound, and only when both fields
    ''' are filled. Only the upper field is cleared and refocused on error. The function returns "0"
    ''' when there is nothing to report.
    ''' </summary>
    Public Function validacion_rango_informe(ByRef textbox_rango_desde As Windows.Forms.TextBox, ByRef textbox_rango_hasta As Windows.Forms.TextBox) As String
        Dim funcion As New Funcion
        Dim salida As String
        salida = "0"

        If textbox_rango_desde.Text.Trim.Length <> 0 And textbox_rango_hasta.Text.Trim.Length <> 0 Then
            ' Numeric input is compared by value because a text comparison would misorder it. For
            ' example, "9" to "10" passes here (9 < 10), but as text "9" sorts after "10" and
            ' would be rejected.
            If IsNumeric(textbox_rango_desde.Text) And IsNumeric(textbox_rango_hasta.Text) Then
                If Val(textbox_rango_desde.Text) > Val(textbox_rango_hasta.Text) Then
                    salida = "El Hasta no puede ser menor al desde. Favor Verifique...."
                    textbox_rango_hasta.Text = ""
                    textbox_rango_hasta.Focus()
                End If
            Else
                ' When either field is not numeric, the bounds are compared as text, character by
                ' character.
                If textbox_rango_desde.Text > textbox_rango_hasta.Text Then
                    salida = "El Hasta no puede ser menor al desde. Favor Verifique...."
                    textbox_rango_hasta.Text = ""
                    textbox_rango_hasta.Focus()
                End If
            End If
        End If
        Return salida
    End Function

    ''' <summary>
    ''' Converts a cost from the article's currency to the report currency using each currency's
    ''' latest COTIZACION rate for the company. The result is cost × FACTORVENTA(article) /
    ''' FACTORVENTA(report). For example, cost 10, an article factor of 40 and a report factor of 8
    ''' give 10 × 40 / 8 = 50.
    ''' </summary>
    Public Function calcular_precio(ByVal ultimo_costo_articulo As String, ByVal codigo_de_moneda_del_articulo As Long, ByVal moneda_seleccionada_para_informe As Long, ByVal codigo_empresa As String) As Decimal
        Dim funcion As New Funcion
        ser = New ABD


        cnn = ser.Abrir

        ' @COSTO is sent as text, so SQL Server must be able to convert it to a number. A NULL
        ' report factor becomes 0 through isnull, and the division by zero then raises a SQL
        ' error.
        sql = "SELECT (SELECT isnull(FACTORVENTA,0)*@COSTO FROM COTIZACION WHERE CODMONEDA = " & codigo_de_moneda_del_articulo & " AND CODEMPRESA = @CODEMPRESA" & _
              " AND FECHAMOVIMIENTO = (SELECT MAX(FECHAMOVIMIENTO) FROM COTIZACION WHERE CODEMPRESA = @CODEMPRESA AND CODMONEDA = " & codigo_de_moneda_del_articulo & " ))/isnull(FACTORVENTA,0) AS PRECIO" & _
              " FROM COTIZACION" & _
              " WHERE CODMONEDA = " & moneda_seleccionada_para_informe & _
              " AND CODEMPRESA = @CODEMPRESA" & _
              " AND FECHAMOVIMIENTO = (SELECT MAX(FECHAMOVIMIENTO) FROM COTIZACION WHERE CODEMPRESA = @CODEMPRESA AND CODMONEDA = " & moneda_seleccionada_para_informe & ")"

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@COSTO", If(ultimo_costo_articulo, ""))
            cmd.Parameters.AddWithValue("@CODEMPRESA", If(codigo_empresa, ""))
            dr = cmd.ExecuteReader()

            Try
                ' With no rate row for the report currency, Read returns False and reading Precio
                ' throws. A missing article rate makes PRECIO NULL, and assigning it to the String
                ' throws. Either way the error is shown in a message box and the function returns
                ' the Decimal default, 0.
                dr.Read()
                Dim precio As String
                precio = dr("Precio")
                Return dr("Precio")
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ERROR VISUAL")
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Catch ex As Exception

            MsgBox(ex.Message)
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

#Region "Busqueda Movimiento de Compra"
    ''' <summary>
    ''' Opens a connection and passes it straight to Cerrar. It reuses the existing ser without
    ''' creating one, so ser must already be assigned. The function has no As clause and no Return,
    ''' so it yields Nothing.
    ''' </summary>
    Public Function Conectar()

        cnn = ser.Abrir()
        ser.Cerrar(cnn)

    End Function

    ''' <summary>
    ''' Returns an open reader of purchase lookup data, limited to the company period from
    ''' Periodo_Fecha_Inicio and Periodo_Fecha_Fin. Orden 1 lists suppliers with purchases in that
    ''' period. Orden 2 queries caller-named columns, and the table text must define the alias LC
    ''' with FECCOMPROBANTE. Orden 3 lists distinct voucher dates. Any other Orden leaves the SQL
    ''' empty, and ExecuteReader throws an InvalidOperationException.
    ''' </summary>
    Public Function BuscarMovimientoCompra(ByVal Codigo_De_Empresa As Long, _
                                           ByVal Orden As Integer, _
                                           Optional ByVal Nombre_Campo_Codigo As String = "", _
                                           Optional ByVal Nombre_Campo_NumCodigo As String = "", _
                                           Optional ByVal Nombre_Campo_Descripcion As String = "", _
                                           Optional ByVal Nombre_Campo_Order As String = "", _
                                           Optional ByVal Nombre_Tabla As String = "", _
                                           Optional ByVal Nombre_Campo_Empresa As String = "") As SqlClient.SqlDataReader

        ser = New ABD
        ' The local connection hides the shared field. Because of CommandBehavior.CloseConnection,
        ' it stays open until the caller closes the returned reader, and closing the reader closes
        ' the connection.
        Dim cnn As New SqlClient.SqlConnection
        cnn = ser.Abrir
        Dim Periodo_Inicio As String
        Dim Periodo_Fin As String

        sql = ""

        ' The period bounds are embedded as quoted strings in BETWEEN, which includes both ends.
        ' Their text format must therefore be one SQL Server can read as a date.
        Periodo_Inicio = Periodo_Fecha_Inicio(Codigo_De_Empresa)
        Periodo_Fin = Periodo_Fecha_Fin(Codigo_De_Empresa)

        Select Case Orden
            Case 1
                ' EXISTS keeps only suppliers with at least one purchase in the period. GROUP BY
                ' removes duplicate supplier rows, and the ORDER BY sorts by surname and then
                ' first name.
                sql = "SELECT CODPROVEEDOR AS Codigo, RTRIM(APELLIDO)+', '+ RTRIM(NOMBRE) AS Descripcion FROM PROVEEDOR " & _
                        "WHERE EXISTS(SELECT * FROM CONCOMPRAS " & _
                        "WHERE CONCOMPRAS.CODPROVEEDOR = PROVEEDOR.CODPROVEEDOR " & _
                        "AND CONCOMPRAS.CODEMPRESA = " & Codigo_De_Empresa & _
                        " AND CONCOMPRAS.FECCOMPROBANTE BETWEEN '" & Periodo_Inicio & "' AND '" & Periodo_Fin & "') AND CODEMPRESA = " & Codigo_De_Empresa & " " & _
                        " GROUP BY CODPROVEEDOR, APELLIDO, NOMBRE " & _
                        "ORDER BY APELLIDO, NOMBRE"
            Case 2
                sql = "SELECT " & Nombre_Campo_Codigo & " AS Codigo, " & Nombre_Campo_NumCodigo & " AS NumCodigo," & _
                Nombre_Campo_Descripcion & " as Descripcion, " & _
                Nombre_Campo_Order & " AS Orden " & _
                " FROM " & Nombre_Tabla & " " & _
                "WHERE " & Nombre_Campo_Empresa & "= " & Codigo_De_Empresa & " AND LC.FECCOMPROBANTE BETWEEN '" & Periodo_Inicio & "' AND '" & Periodo_Fin & "' ORDER BY " & Nombre_Campo_NumCodigo & ""
            Case 3
                sql = "SELECT FECCOMPROBANTE " & _
                        " FROM CONCOMPRAS " & _
                        "WHERE CODEMPRESA = " & Codigo_De_Empresa & _
                        " AND CONCOMPRAS.FECCOMPROBANTE BETWEEN '" & Periodo_Inicio & "' AND '" & Periodo_Fin & "'" & _
                        " GROUP BY FECCOMPROBANTE " & _
                        "ORDER BY FECCOMPROBANTE"

        End Select

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            Return dr


        Finally
        End Try

    End Function
#End Region

#Region "Busqueda Movimiento de Venta"
    ''' <summary>
    ''' Same contract as BuscarMovimientoCompra, but over CONVENTAS and CLIENTES. Orden 1 lists
    ''' customers with sales in the period, Orden 2 again relies on an LC alias, and Orden 3 lists
    ''' sale voucher dates. The caller must close the returned reader to release its connection.
    ''' </summary>
    Public Function BuscarMovimientoVenta(ByVal Codigo_De_Empresa As Long, _
                                           ByVal Orden As Integer, _
                                           Optional ByVal Nombre_Campo_Codigo As String = "", _
                                           Optional ByVal Nombre_Campo_NumCodigo As String = "", _
                                           Optional ByVal Nombre_Campo_Descripcion As String = "", _
                                           Optional ByVal Nombre_Campo_Order As String = "", _
                                           Optional ByVal Nombre_Tabla As String = "", _
                                           Optional ByVal Nombre_Campo_Empresa As String = "") As SqlClient.SqlDataReader
        ser = New ABD
        Dim cnn As New SqlClient.SqlConnection
        cnn = ser.Abrir
        Dim Periodo_Inicio As String
        Dim Periodo_Fin As String

        sql = ""

        Periodo_Inicio = Periodo_Fecha_Inicio(Codigo_De_Empresa)
        Periodo_Fin = Periodo_Fecha_Fin(Codigo_De_Empresa)

        Select Case Orden
            Case 1
                sql = "SELECT CODCLIENTE AS Codigo, RTRIM(APELLIDO)+', '+ RTRIM(NOMBRE) AS Descripcion FROM CLIENTES " & _
                        "WHERE EXISTS(SELECT * FROM CONVENTAS " & _
                        "WHERE CONVENTAS.CODCLIENTE = CLIENTES.CODCLIENTE " & _
                        "AND CONVENTAS.CODEMPRESA = " & Codigo_De_Empresa & _
                        " AND CONVENTAS.FECCOMPROBANTE BETWEEN '" & Periodo_Inicio & "' AND '" & Periodo_Fin & "') AND CODEMPRESA = " & Codigo_De_Empresa & " " & _
                        " GROUP BY CODCLIENTE, APELLIDO, NOMBRE " & _
                        "ORDER BY APELLIDO, NOMBRE"
            Case 2
                sql = "SELECT " & Nombre_Campo_Codigo & " AS Codigo, " & Nombre_Campo_NumCodigo & " AS NumCodigo," & _
                Nombre_Campo_Descripcion & " as Descripcion, " & _
                Nombre_Campo_Order & " AS Orden " & _
                " FROM " & Nombre_Tabla & " " & _
                "WHERE " & Nombre_Campo_Empresa & " = " & Codigo_De_Empresa & _
                "  AND LC.FECCOMPROBANTE BETWEEN '" & Periodo_Inicio & "' AND '" & Periodo_Fin & "' " & _
                " ORDER BY " & Nombre_Campo_NumCodigo & ""
            Case 3
                sql = "SELECT FECCOMPROBANTE " & _
                        " FROM CONVENTAS " & _
                        "WHERE CODEMPRESA = " & Codigo_De_Empresa & _
                        " AND CONVENTAS.FECCOMPROBANTE BETWEEN '" & Periodo_Inicio & "' AND '" & Periodo_Fin & "' " & _
                        " GROUP BY FECCOMPROBANTE " & _
                        "ORDER BY FECCOMPROBANTE"
        End Select

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            Return dr


        Finally
        End Try
    End Function
#End Region

#Region "Busqueda Comprobantes de Venta"
    ''' <summary>
    ''' Same reader-returning shape as the movement searches, but over VENTAS and with no period
    ''' filter, so every company sale counts. The returned reader owns its connection until the
    ''' caller closes it.
    ''' </summary>
    Public Function BuscarComprobanteVenta(ByVal Codigo_De_Empresa As Long, _
                                           ByVal Orden As Integer, _
                                           Optional ByVal Nombre_Campo_Codigo As String = "", _
                                           Optional ByVal Nombre_Campo_NumCodigo As String = "", _
                                           Optional ByVal Nombre_Campo_Descripcion As String = "", _
                                           Optional ByVal Nombre_Campo_Order As String = "", _
                                           Optional ByVal Nombre_Tabla As String = "", _
                                           Optional ByVal Nombre_Campo_Empresa As String = "") As SqlClient.SqlDataReader
        ser = New ABD
        Dim cnn As New SqlClient.SqlConnection
        cnn = ser.Abrir

        sql = ""

        Select Case Orden
            Case 1
                sql = "SELECT CODCLIENTE AS Codigo, RTRIM(APELLIDO)+', '+ RTRIM(NOMBRE) AS Descripcion FROM CLIENTES " & _
                        "WHERE EXISTS(SELECT * FROM VENTAS " & _
                        "WHERE VENTAS.CODCLIENTE = CLIENTES.CODCLIENTE " & _
                        "AND VENTAS.CODEMPRESA = " & Codigo_De_Empresa & ") AND CODEMPRESA = " & Codigo_De_Empresa & " " & _
                        " GROUP BY CODCLIENTE, APELLIDO, NOMBRE " & _
                        "ORDER BY APELLIDO, NOMBRE"
            Case 2
                sql = "SELECT " & Nombre_Campo_Codigo & " AS Codigo, " & Nombre_Campo_NumCodigo & " AS NumCodigo," & _
                Nombre_Campo_Descripcion & " as Descripcion, " & _
                Nombre_Campo_Order & " AS Orden " & _
                " FROM " & Nombre_Tabla & " " & _
                "WHERE " & Nombre_Campo_Empresa & " = " & Codigo_De_Empresa & _
                " " & _
                " ORDER BY " & Nombre_Campo_NumCodigo & ""
            Case 3
                ' The join with CLIENTES keeps only the dates of sales that have a matching
                ' customer. Aliasing FECHAVENTA as FECCOMPROBANTE lets callers read the same
                ' column name from all three search functions.
                sql = "SELECT V.FECHAVENTA AS FECCOMPROBANTE FROM VENTAS V, CLIENTES C WHERE V.CODCLIENTE = C.CODCLIENTE AND V.CODEMPRESA = " & Codigo_De_Empresa & _
                      " " & _
                      " GROUP BY V.FECHAVENTA " & _
                      "ORDER BY V.FECHAVENTA"
        End Select

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr


        Finally
        End Try
    End Function
#End Region

End Class
