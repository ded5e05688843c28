Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Partial Public Class Funcion

    Public Function validated_rango_informe(ByRef textbox_desde As TextBox, ByRef textbox_hasta As TextBox) As Boolean
        Dim cero As String = "0", longitud_codigo As String = "0000000000"
        If textbox_desde.Text.Trim.Length <> 0 And textbox_hasta.Text.Trim.Length <> 0 Then

            If Microsoft.VisualBasic.Left(longitud_codigo, Microsoft.VisualBasic.Len(longitud_codigo) - Microsoft.VisualBasic.Len(textbox_desde.Text.Trim)) + textbox_desde.Text.Trim > Microsoft.VisualBasic.Left(longitud_codigo, Microsoft.VisualBasic.Len(longitud_codigo) - Microsoft.VisualBasic.Len(textbox_hasta.Text.Trim)) + textbox_hasta.Text.Trim Then
                textbox_hasta.SelectionStart = 0
                textbox_hasta.SelectionLength = Microsoft.VisualBasic.Len(textbox_hasta.Text)
                textbox_hasta.Focus()
                Return False
            Else
                Return True

            End If
        End If
        Return True
    End Function
    Public Function armar_condiciones_informe(ByVal condiciones As String, ByVal tabla_num_or_des As String, ByRef objeto_desde As Control, ByRef objeto_hasta As Control, Optional ByVal cantidad_ceros As Integer = 10, Optional ByVal control As Integer = 0) As String
        Dim valor_desde As String = objeto_desde.Text.Trim.Replace("'", "''")
        Dim valor_hasta As String = objeto_hasta.Text.Trim.Replace("'", "''")
        Select Case control
            Case 0
                If (objeto_desde.Text.Trim.Length <> 0 And objeto_hasta.Text.Trim.Length <> 0) Then
                    condiciones = condiciones + " AND replicate('0'," & cantidad_ceros & "-len(" & tabla_num_or_des & "))+ltrim(rtrim(" & tabla_num_or_des & "))" & " >= replicate('0'," & cantidad_ceros & "-len('" + valor_desde + "'))+ltrim(rtrim(' " + valor_desde + "')) AND replicate('0'," & cantidad_ceros & "-len(" & tabla_num_or_des & "))+ltrim(rtrim(" & tabla_num_or_des & "))" & " <= replicate('0'," & cantidad_ceros & "-len('" + valor_hasta + "'))+ltrim(rtrim(' " + valor_hasta + "'))"
                End If

                If (objeto_desde.Text.Trim.Length <> 0 And objeto_hasta.Text.Trim.Length = 0) Then
                    condiciones = condiciones + " AND replicate('0'," & cantidad_ceros & "-len(" & tabla_num_or_des & "))+ltrim(rtrim(" & tabla_num_or_des & "))" & " >= replicate('0'," & cantidad_ceros & "-len('" + valor_desde + "'))+ltrim(rtrim(' " + valor_desde + "'))"
                End If

                If (objeto_desde.Text.Trim.Length = 0 And objeto_hasta.Text.Trim.Length <> 0) Then
                    condiciones = condiciones + " AND replicate('0'," & cantidad_ceros & "-len(" & tabla_num_or_des & "))+ltrim(rtrim(" & tabla_num_or_des & "))" & " <= replicate('0'," & cantidad_ceros & "-len('" + valor_hasta + "'))+ltrim(rtrim(' " + valor_hasta + "'))"
                End If

                Return condiciones
            Case 1
                If objeto_desde.Text.Trim.Length <> 0 And objeto_hasta.Text.Trim.Length <> 0 Then
                    condiciones = condiciones + " AND " + tabla_num_or_des + " >= '" + valor_desde + "' AND " + tabla_num_or_des + " <= '" + valor_hasta + "'"
                End If
                If objeto_desde.Text.Trim.Length <> 0 And objeto_hasta.Text.Trim.Length = 0 Then
                    condiciones = condiciones + " AND " + tabla_num_or_des + " >= '" + valor_desde + "'"
                End If
                If objeto_desde.Text.Trim.Length = 0 And objeto_hasta.Text.Trim.Length <> 0 Then
                    condiciones = condiciones + " AND " + tabla_num_or_des + " <= '" + valor_hasta + "'"
                End If
                Return condiciones

            Case Else
                Return Nothing

        End Select
    End Function

    Public Function validacion_rango_informe_por_COD(ByRef textbox_rango_desde As TextBox, ByRef textbox_rango_hasta As TextBox) As String
        Dim ok As String = "0"

        If textbox_rango_desde.Text.Trim.Length <> 0 And textbox_rango_hasta.Text.Trim.Length <> 0 Then
            If IsNumeric(textbox_rango_desde.Tag) And IsNumeric(textbox_rango_hasta.Tag) Then
                If Val(textbox_rango_desde.Tag) > Val(textbox_rango_hasta.Tag) Then
                    ok = "El Hasta no puede ser menor al desde. Favor Verifique...."
                    textbox_rango_hasta.Text = ""
                    textbox_rango_hasta.Focus()
                End If
            End If
        End If
        Return ok
    End Function

    Public Function codigo_rango(ByRef textbox_rango As TextBox, ByVal nombre_campo_codigo As String, ByVal nombre_tabla As String, ByVal nombre_campo_numcodigo As String, ByVal codigo_empresa As String) As String
        Dim fun As New Funcion
        Dim cero As String = "0"
        If textbox_rango.Text.Trim <> "" Then
            textbox_rango.Tag = fun.Descripcion_Tabla(nombre_campo_codigo, nombre_tabla, nombre_campo_numcodigo, textbox_rango.Text, CLng(codigo_empresa))
        End If
        Return cero
    End Function
    Public Function TraeImporte(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As String) As Decimal
        Dim var As Long = 1, importe As Decimal
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT " & nombre_campo & " AS importe FROM " & nombre_tabla & " where " & campo_buscado & " = @valor and codempresa = @codempresa "
        cmd = New SqlCommand(sql, cnn)
        cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, ""))
        cmd.Parameters.AddWithValue("@codempresa", If(codigo_empresa, ""))
        dr = Nothing
        Try
            dr = cmd.ExecuteReader()
            dr.Read()
            importe = dr("importe")
        Catch ex As Exception
            importe = 0
        Finally
            If dr IsNot Nothing Then dr.Close()
            cnn.Close()
            ser.Cerrar(cnn)
        End Try
        Return importe
    End Function

    Public Function Ajuste(importe As Decimal, candecimales As Integer) As Object
        If candecimales = 0 AndAlso importe - Int(importe) = 0.5 Then 'Detecto si importe es .5 
            importe += 0.01  'Al importe le sumo 1 centavo 
        End If
        importe = Math.Round(importe, candecimales)
        Return importe
    End Function

    Public Function textomes(ByRef mes As Integer) As String
        Dim meses(12) As String
        meses(1) = "Enero" : meses(2) = "Febrero" : meses(3) = "Marzo" : meses(4) = "Abril"
        meses(5) = "Mayo" : meses(6) = "Junio" : meses(7) = "Julio" : meses(8) = "Agosto" : meses(9) = "Setiembre" : meses(10) = "Octubre" : meses(11) = "Noviembre" : meses(12) = "Diciembre"
        Return meses.GetValue(mes)
    End Function

    Public Function SueldO(ByRef empresa As Long) As DataTable
        Dim dtTipos As New DataTable("SUELDOS")
        dtTipos.Rows.Clear()
        ser = New BD.ABD
        cnn = ser.Abrir
        Try
            sql = ""

            sql = "SELECT ISNULL(HORASLABORALES, 8) AS HORASLABORALES, ISNULL(DIASLABORALES, 30) AS DIASLABORALES, " & vbCrLf & vbCrLf &
                      "ISNULL(MOVI1,0) AS AUSENCIAS, ISNULL(MOVI2, 0) AS HORASEXTRASNORMALES, " & vbCrLf &
                      "ISNULL(MOVI3,0) AS HORASEXTRASNOCTURNAS, ISNULL(MOVI4, 0) AS BONIFICACIONFAMILIAR, " & vbCrLf &
                      "ISNULL(MOVI5,0) AS VACACIONES, ISNULL(MOVI6, 0) AS AGUINALDO, " & vbCrLf &
                      "ISNULL(MOVI7,0) AS SUELDO, ISNULL(MOVI8, 0) AS IPS, " & vbCrLf &
                      "ISNULL(MOVI9,0) AS MASCULINO, ISNULL(MOVI10, 0) AS FEMENINO, " & vbCrLf &
                      "ISNULL(MOVI11,0) AS SUPERVISOR, ISNULL(MOVI12, 0) AS EMPLEADOS, " & vbCrLf &
                      "ISNULL(MOVI13,0) AS OBRERO, ISNULL(MOVI14, 0) AS MENOR, " & vbCrLf &
                      "ISNULL(MOVI15,0) AS ANTICIPO, ISNULL(MOVI16, 0) AS INDEMNIZACION, " & vbCrLf &
                      "ISNULL(MOVI17,0) AS PREAVISO, ISNULL(MOVI18, 0) AS REPOSO, " & vbCrLf &
                      "ISNULL(MOVI19,0) AS CTACTE , ISNULL(MOVI20,0) AS MENSUAL, " & vbCrLf &
                      "ISNULL(MOVI21,0) AS DESTAJO, ISNULL(MOVI22,0) AS JORNAL, " & vbCrLf &
                      "ISNULL(MOVI25,0) AS SEMANAL, ISNULL(MOVI23,0) AS LLEGADASTARDIAS, " & vbCrLf &
                      "ISNULL(MOVI24,0) AS PRESTAMOS, ISNULL(MOVI27,0) AS TIPOMOVIMIENTO, " & vbCrLf &
                      "ISNULL(CODEMPRESABANCO,'0') AS CODEMPRESABANCO," & vbCrLf &
                      "ISNULL(CODCONTRATOEMPRESA,'0') AS CODCONTRATOEMPRESA, ISNULL(CODEMPRESABANCOOTROS,'0') AS CODEMPRESABANCOOTROS," & vbCrLf &
                      "ISNULL(MOVI31,0) AS PERMISOS,ISNULL(MOVI32,0) AS SANCIONES,ISNULL(MOVI33,0) AS SUSPENCIONTEMPORAL," & vbCrLf &
                      "ISNULL(MOVI34,0) AS VACACIONESCAUSADAS ,ISNULL(MOVI35,0) AS VACACIONESPROPORCIONALES, " & vbCrLf &
                      "ISNULL(MOVI36,0) AS AISLAMIENTO, ISNULL(MOVI37,0) AS DESCUENTOFIJO,  ISNULL(MOVI38,0) AS COBROPREAVISO, ISNULL(MOVI39,0) AS TIPOPAGO, ISNULL(MOVI40,0) AS ANTICIPOCOMISIONISTA  " & vbCrLf &
                      " FROM SUELDOCONFIG WHERE CODEMPRESA = " & empresa & ""

            cmd = New SqlCommand
            cmd.Connection = cnn
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtTipos)
            Return dtTipos

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return dtTipos
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    Public Function SueldoConfiguraciones(ByRef empresa As Long) As DataTable
        Dim dtTipos As New DataTable("SUELDOS")
        dtTipos.Rows.Clear()
        ser = New BD.ABD
        cnn = ser.Abrir
        Try
            sql = ""

            sql = "SELECT ISNULL(HORASLABORALES, 8) AS HORASLABORALES, ISNULL(DIASLABORALES, 30) AS DIASLABORALES, ISNULL(MOVI1,0) AS AUSENCIAS, ISNULL(MOVI2, 0) AS HORASEXTRASNORMALES, ISNULL(MOVI3,0) AS HORASEXTRASNOCTURNAS, ISNULL(MOVI4, 0) AS BONIFICACIONFAMILIAR, ISNULL(MOVI5,0) AS VACACIONES, ISNULL(MOVI6, 0) AS AGUINALDO, ISNULL(MOVI7,0) AS SUELDO, ISNULL(MOVI8, 0) AS IPS, ISNULL(MOVI9,0) AS MASCULINO, ISNULL(MOVI10, 0) AS FEMENINO, ISNULL(MOVI11,0) AS SUPERVISOR, ISNULL(MOVI12, 0) AS EMPLEADOS, ISNULL(MOVI13,0) AS OBRERO, ISNULL(MOVI14, 0) AS MENOR, ISNULL(MOVI15,0) AS ANTICIPO, ISNULL(MOVI16, 0) AS INDEMNIZACION, ISNULL(MOVI17,0) AS PREAVISO, ISNULL(MOVI18, 0) AS REPOSO, ISNULL(MOVI19,0) AS CTACTE , ISNULL(MOVI20,0) AS MENSUAL, ISNULL(MOVI21,0) AS DESTAJO, ISNULL(MOVI22,0) AS JORNAL, ISNULL(MOVI25,0) AS SEMANAL, ISNULL(MOVI23,0) AS LLEGADASTARDIAS, ISNULL(MOVI24,0) AS PRESTAMOS ,ISNULL(CODEMPRESABANCO,0) AS CODEMPRESABANCO, ISNULL(CODCONTRATOEMPRESA,0) AS CODCONTRATOEMPRESA, ISNULL(REFERENCIAOTROS,0) AS REFERENCIAOTROS FROM SUELDOCONFIG WHERE CODEMPRESA = " & empresa & ""

            cmd = New SqlCommand
            cmd.Connection = cnn
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtTipos)
            Return dtTipos

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return dtTipos
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function


    Public Function CargarBuscadorGrilla(ByVal nombre_tabla As String, ByVal nombre_codigo As String, ByVal nombre_numcodigo As String, ByVal nombre_descripcion As String, ByVal EmpCodigo As String, ByVal Orden As Integer, Optional ByVal sentencia_where As String = "", Optional ByVal groupby As String = "",
    Optional ByVal having As String = "", Optional ByVal ordenby As String = "", Optional ByVal Campo1 As String = "", Optional ByVal Campo2 As String = "", Optional ByVal Campo3 As String = "", Optional ByVal Campo4 As String = "") As DataTable
        Try
            dt.Rows.Clear()
            ser = New BD.ABD
            cnn = ser.Abrir
            sql = ""
            sql = "SELECT " & nombre_codigo & " AS CODIGO, " & nombre_numcodigo & " AS NUMCODIGO,  RTRIM(" & nombre_descripcion & ") AS DESCRIPCION"
            If Campo1.Trim <> "" Then
                sql = sql & ", " & Campo1.Trim & " AS CAMPO1 "
            End If
            If Campo2.Trim <> "" Then
                sql = sql & ", " & Campo2.Trim & " AS CAMPO2 "
            End If
            If Campo3.Trim <> "" Then
                sql = sql & ", " & Campo3.Trim & " AS CAMPO3 "
            End If
            If Campo4.Trim <> "" Then
                sql = sql & ", " & Campo4.Trim & " AS CAMPO4 "
            End If
            sql = sql & " FROM " & nombre_tabla & " "

            If sentencia_where.Trim = "" Then
                sql = sql & " WHERE CODEMPRESA =" & EmpCodigo & " "
            Else
                sql = sql & " WHERE " & sentencia_where & " " & EmpCodigo & " "
            End If
            If groupby.Trim <> "" Then
                sql = sql & " GROUP BY " & groupby
            End If
            If having.Trim <> "" Then
                sql = sql & " HAVING " & having
            End If
            Select Case Orden
                Case 0
                    sql = sql & " ORDER BY NUMCODIGO "
                Case 1
                    sql = sql & " ORDER BY DESCRIPCION "
                Case 2
                    sql = sql & " ORDER BY CAMPO1 "
                Case 3
                    sql = sql & " ORDER BY CAMPO2 "
                Case 4
                    sql = sql & " ORDER BY CAMPO3 "
                Case 5
                    sql = sql & " ORDER BY CAMPO4 "
            End Select

            Dim cmdcod = New SqlCommand(sql, cnn)
            cmdcod.CommandTimeout = 90
            da = New SqlDataAdapter
            da.SelectCommand = cmdcod
            da.Fill(dt)

            Return dt
        Catch ex As Exception
            MsgBox(ex.ToString)
            Exit Try
        Finally
            If ser IsNot Nothing Then ser.Cerrar(cnn)
        End Try
    End Function

    Public Shared Function NumeroaLetras(ByVal vnum As Decimal) As String
        'Convierte un número a su equivalente en letras (máximo 12 dígitos antes del decimal)
        'Ej. NumeroAletras(1234.56) = UN MIL DOSCIENTOS TREINTA Y CUATRO CON 56/100
        Dim vm As String, Numero As String, Exponente As Long, k As Long, vuelta As Long
        Dim centenas As String, miles As String, millones As String, miles_millones As String, Cadena As String
        Dim lonent As Long, valor As Long, vuelta1 As Long
        Dim Num As Decimal = vnum

        Dim CU(9), DE(9), PA(15), CE(9), MI(4)
        'k cantidad de grupos de tres cifras de la parte entera
        'cu variable tipo array que contiene los valores para unidades
        'de variable tipo array que contiene los valores para decenas
        'pa variable tipo array que contiene los valores para valores especiales 
        '   (11 al 15)
        'ce variable tipo array que contiene los valores para centenas
        'mi variable tipo array que contiene los valores para miles-millones 
        'valor indica que la decena del grupo es cero
        'exponente numero de digitos antes del decimal
        'vm grupo de tres cifras que se esta leyendo
        'lonent longitud del grupo que se esta leyendo
        'vuelta controla el grupo que se lee en el for
        CU(1) = "UN " : CU(2) = "DOS " : CU(3) = "TRES " : CU(4) = "CUATRO "
        CU(5) = "CINCO " : CU(6) = "SEIS " : CU(7) = "SIETE " : CU(8) = "OCHO "
        CU(9) = "NUEVE "

        DE(1) = "DIEZ " : DE(2) = "VEINTE " : DE(3) = "TREINTA " : DE(4) = "CUARENTA "
        DE(5) = "CINCUENTA " : DE(6) = "SESENTA " : DE(7) = "SETENTA "
        DE(8) = "OCHENTA " : DE(9) = "NOVENTA "
        PA(11) = "ONCE " : PA(12) = "DOCE " : PA(13) = "TRECE "
        PA(14) = "CATORCE " : PA(15) = "QUINCE "

        CE(1) = "CIENTO " : CE(2) = "DOSCIENTOS " : CE(3) = "TRESCIENTOS "
        CE(4) = "CUATROCIENTOS " : CE(5) = "QUINIENTOS " : CE(6) = "SEISCIENTOS "
        CE(7) = "SETECIENTOS " : CE(8) = "OCHOCIENTOS " : CE(9) = "NOVECIENTOS "

        MI(1) = "" : MI(2) = "MIL " : MI(3) = "MILLONES " : MI(4) = "MIL "


        vnum = Int(vnum)
        'se obtiene los numeros enteros descartando los decimales


        Numero = LTrim(Str(vnum))
        'se convierte en texto  y se le quitan los espacios a la izquierda

        Exponente = Len(Numero)
        'numero de digitos antes del decimal en el numero

        k = 0
        centenas = "   "
        miles = "   "
        millones = "   "
        miles_millones = "   "
        Cadena = ""
        'se inicializa la variable que va acontenter la cadena de el numero en letras

        'se separa la parte entera en grupos de tres cifras
        Select Case Exponente
            Case 1 To 3 : k = 1 : centenas = Numero
            Case 4 To 6 : k = 2 : miles = Mid(Numero, 1, Exponente - 3) : centenas = Microsoft.VisualBasic.Right(Numero, 3)
            Case 7 To 9 : k = 3 : millones = Mid(Numero, 1, Exponente - 6) : miles = Mid(Numero, Exponente - 5, 3) : centenas = Microsoft.VisualBasic.Right(Numero, 3)
            Case 10 To 12 : k = 4 : miles_millones = Mid(Numero, 1, Exponente - 9) : millones = Mid(Numero, Exponente - 8, 3) : miles = Mid(Numero, Exponente - 5, 3) : centenas = Microsoft.VisualBasic.Right(Numero, 3)
        End Select


        For vuelta = k To 1 Step -1
            Select Case vuelta
                'ciclo for para barrer los miles de millon, millones, miles y cientos del numero
                Case 4 : vm = miles_millones
                Case 3 : vm = millones
                Case 2 : vm = miles
                Case 1 : vm = centenas
            End Select
            lonent = Len(vm)

            valor = 0

            If Val(vm) <> 0 Then
                For vuelta1 = lonent To 1 Step -1

                    Select Case vuelta1
                        'ciclo para barrer las centenas,decenas y unidades del grupo
                        'segun sea el caso
                        Case 3
                            If Val(vm) = 100 Then
                                'los cientos se calculan de manera diferente pues si la 
                                'centena empieza con 1 se usara: CIENTO
                                'si esta es diferente de 1 se usara: DOSCIENTOS, TRESCIENTOS, etc.
                                Cadena = Cadena + "CIEN "
                                Exit For
                            End If
                            Cadena = Cadena + CE(Val(Mid(vm, 1, 1)))
                            If Mid(vm, 2, 2) = "00" Then Exit For
                        Case 2
                            If Val(Mid(vm, lonent - 1, 1)) <> 0 Then
                                'los numeros del 11 al 15 no combinan, a estos se les asigna 
                                'un valor de manera individual
                                'las demas decenas se combinan con las unidades usando la Y
                                If Val(Mid(vm, lonent - 1, 2)) > 10 And Val(Mid(vm, lonent - 1, 2)) < 16 Then
                                    Cadena = Cadena + PA(Val(Mid(vm, lonent - 1, 2)))
                                    Exit For
                                Else
                                    Cadena = Cadena + DE(Val(Mid(vm, lonent - 1, 1)))
                                    If Mid(vm, lonent, 1) = "0" Then Exit For
                                End If
                            Else
                                valor = 1
                            End If

                        Case 1
                            If Val(vm) > 9 And valor = 0 Then Cadena = Cadena + "Y "
                            If Val(Mid(vm, lonent, 1)) = 1 And vuelta = 1 Then
                                Cadena = Cadena + "UNO "
                            Else
                                Cadena = Cadena + CU(Val(Mid(vm, lonent, 1)))
                            End If
                    End Select
                Next vuelta1
                If vuelta = 4 And Val(vm) = 1 Then
                    Cadena = Cadena + "MIL "
                Else
                    If vuelta = 3 And Val(vm) = 1 And Val(miles_millones) = 0 Then
                        Cadena = Cadena + "MILLON "
                    Else
                        Cadena = Cadena + MI(vuelta)
                        'se le suma a CADENA los miles y millones
                    End If
                End If
            ElseIf vuelta = 3 And Val(miles_millones) <> 0 Then
                Cadena = Cadena + "MILLONES "
            End If
        Next vuelta


        If Num <> Int(Num) Then
            'si el numero tiene decimales lo agregamos AQUI
            Num = (Num - Int(Num)) * 100
            Num = Math.Round(Num, 0)
            'almacena la parte decimal redondeada
            Cadena = Cadena + "CON " + AllTrim(Str(Num)) + "/100"
        End If
        Return Cadena
    End Function
    Public Shared Function AllTrim(ByVal MiCadena As String) As String
        Return MiCadena.Trim
    End Function

    Public Function MakeTableMIVA(ByRef mIva As DataTable) As DataTable
        Dim crear As Boolean
        Try
            If mIva.Columns.Count > 0 Then
                crear = False
            Else
                crear = True
            End If
        Catch ex As Exception
            crear = True
        End Try

        If crear = True Then
            mIva = New DataTable("IVA")
            Dim column As DataColumn
            column = New DataColumn("Codigo", System.Type.GetType("System.Int32"))
            mIva.Columns.Add(column)
            column = New DataColumn("NumIVA", System.Type.GetType("System.String"))
            mIva.Columns.Add(column)
            column = New DataColumn("Descripcion", System.Type.GetType("System.String"))
            mIva.Columns.Add(column)
            column = New DataColumn("Importe", System.Type.GetType("System.Decimal"))
            mIva.Columns.Add(column)
            column = New DataColumn("Impuesto", System.Type.GetType("System.Decimal"))
            mIva.Columns.Add(column)
        End If
        Return mIva
    End Function

    Public Function EjecutarScript() As Boolean
        Dim richTextBox_script As New RichTextBox
        Dim filePath As String
        Try
            'leer el archivo
            filePath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\SCRIPT.SQL"
            sql = ""
            If System.IO.File.Exists(filePath) = False Then
                Return False
            End If
            richTextBox_script.LoadFile(filePath, RichTextBoxStreamType.PlainText)
            sql = richTextBox_script.Text
            If sql.Equals("") = False Then
                If MsgBox("¿Desea ejecutar este SCRIPT?" & vbNewLine & sql, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Función") = MsgBoxResult.Yes Then
                    ser.Abrir(cnn)
                    cmd = New SqlCommand
                    cmd.Connection = cnn
                    cmd.CommandText = sql
                    cmd.ExecuteNonQuery()
                    richTextBox_script.Dispose()
                    System.IO.File.Delete(filePath)
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    Public Function HorasDiarias(ByVal nombre_campo As String) As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT RTRIM(" & nombre_campo & ") AS DESCRIPCION "
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader()
            Try
                While dr.Read()
                    Return dr("DESCRIPCION")
                End While
            Catch ex As Exception
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            MsgBox(ex.ToString)
            ser.Cerrar(cnn)
        End Try
        Return 0
    End Function

End Class
