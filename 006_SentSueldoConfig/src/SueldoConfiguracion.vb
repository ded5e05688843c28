' Reads and writes rows of SUELDOCONFIG, where each row links a company's payroll settings to
' codes in lookup tables, over one SqlConnection that the BD.ABD helper opens and closes around
' every public call. Insertar and Modificar first turn "0" (or "" for the three bank and contract
' strings) into the marker "NULL". AgregarParametro then turns that marker into DBNull while it
' fills the shared command's parameters, and each write runs in its own named ReadCommitted
' transaction. Eliminar deletes by code in the same way. DtRecorrerCodigo lists a company's
' configuration codes, and DtRecorrerDescripcion loads one configuration with each code's number
' and description joined in; both refill DataTables kept in fields and return them. The
' connection, command, transaction and SQL text are all fields, so calls on one instance must run
' one at a time.
Imports System.Data.DataTable
Imports System.Data
Imports System.String
Imports System.Data.SqlClient

''' <summary>
''' The three write methods report their outcome as a Boolean and keep exceptions raised inside
''' their Try. The two read methods let errors reach the caller. In every write, opening the
''' connection and beginning the transaction happen before the Try, so a failure there propagates
''' instead of becoming False.
''' </summary>
Public Class SueldoConfiguracion
    ''' <summary>
    ''' Holds the text of the statement being built; each method overwrites it before use.
    ''' </summary>
    Private sql As String
    ''' <summary>
    ''' Each public method calls Abrir on sqlc before its work and Cerrar in its Finally.
    ''' </summary>
    Dim ser As New BD.ABD
    ''' <summary>
    ''' Shared by the three write methods. Each one resets Connection, Transaction and CommandText,
    ''' and Insertar and Modificar also clear Parameters before adding their own.
    ''' </summary>
    Private cmd As New SqlCommand
    Private dt As DataTable
    ''' <summary>
    ''' Rebuilt in each read method from that method's SQL and the shared connection.
    ''' </summary>
    Private da As SqlDataAdapter
    ''' <summary>
    ''' One connection object reused by every method; the command and both data adapters are bound
    ''' to this same object.
    ''' </summary>
    Private sqlc As New SqlConnection
    ''' <summary>
    ''' Holds the transaction of the write in progress. It is replaced at the start of each write
    ''' and used in the Catch to roll back.
    ''' </summary>
    Private myTrans As SqlTransaction

    'NEW THINGS
    Dim dtCodigo As New DataTable("CODIGO")
    ''' <summary>
    ''' Both tables are created once per instance and refilled by the read methods, which return the
    ''' field itself. A caller that keeps the result of one call will see its rows cleared and
    ''' replaced by the next call to the same method.
    ''' </summary>
    Dim dtDescripcion As New DataTable("DESCRIPCION")

    ''' <summary>
    ''' Parameters are positional. After the hour and day values come 25 settings stored in MOVI1 to
    ''' MOVI25, then the user and company codes, the three bank and contract strings, and ten
    ''' settings stored in MOVI31 to MOVI40, in that order. Returns True only after the commit; any
    ''' exception inside the Try gives False.
    ''' </summary>
    Public Function Insertar(ByVal HorasLaborales As String, ByVal DiasLaborales As String, ByVal Ausencias As String, ByVal HorasNormales As String, ByVal HorasExtrasNocturnas As String, ByVal BonificaciónFamiliar As String, ByVal Vacaciones As String, ByVal Aguinaldos As String, ByVal Sueldos As String, ByVal ips As String, ByVal masculino As String, ByVal femenino As String, ByVal supervisor As String, ByVal empleado As String, ByVal obrero As String, ByVal menor As String, ByVal anticipo As String, ByVal indemnizacion As String, ByVal preaviso As String, ByVal reposo As String, ByVal ctacte As String, ByVal mensual As String, ByVal destajo As String, ByVal jornal As String, ByVal llegadastardias As String, ByVal anticipocomision As String, ByVal semanal As String, ByVal UsuCodigo As Long, ByVal EmpCodigo As Long, ByVal codempresabanco As String, ByVal codcontrato As String, ByVal referenciasotros As String, ByVal permiso As String, ByVal sancion As String, ByVal suspenciontemporal As String, ByVal vacacionescausada As String, ByVal vacacionesproporcionales As String, ByVal aislamiento As String, ByVal DESCUENTOFIJOS As String, ByVal COBROPREAVISO As String, ByVal TIPOPAGO As String, ByVal ANTICIPOCOMISIONISTA As String) As Boolean


        ' Runs before the Try, so an error opening the connection or starting the transaction
        ' reaches the caller rather than returning False.
        ser.Abrir(sqlc)
        ' The name given here is the one passed to Rollback in the Catch, so both strings must
        ' stay equal.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarSueldoConfig")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            ' "0" means no code chosen. It becomes the marker "NULL", which AgregarParametro
            ' stores as DBNull. For example, Ausencias "0" leaves MOVI1 NULL, and
            ' DtRecorrerDescripcion reads it back as 0 through ISNULL, so the caller sees the same
            ' "0" again. Any other text is passed on unchanged.
            If Ausencias = "0" Then
                Ausencias = "NULL"
            End If

            If HorasNormales = "0" Then
                HorasNormales = "NULL"
            End If

            If HorasExtrasNocturnas = "0" Then
                HorasExtrasNocturnas = "NULL"
            End If

            If BonificaciónFamiliar = "0" Then
                BonificaciónFamiliar = "NULL"
            End If

            If Vacaciones = "0" Then
                Vacaciones = "NULL"
            End If

            If Aguinaldos = "0" Then
                Aguinaldos = "NULL"
            End If
            If Sueldos = "0" Then
                Sueldos = "NULL"
            End If
            If ips = "0" Then
                ips = "NULL"
            End If
            If anticipo = "0" Then
                anticipo = "NULL"
            End If
            If anticipocomision = "0" Then
                anticipocomision = "NULL"
            End If
            If indemnizacion = "0" Then
                indemnizacion = "NULL"
            End If
            If preaviso = "0" Then
                preaviso = "NULL"
            End If
            If reposo = "0" Then
                reposo = "NULL"
            End If
            If ctacte = "0" Then
                ctacte = "NULL"
            End If
            If llegadastardias = "0" Then
                llegadastardias = "NULL"
            End If
            ' masculino and femenino land in MOVI9 and MOVI10, which are read back against SEXO.
            ' supervisor through menor land in MOVI11 to MOVI14, which are read back against
            ' CATEGORIA.
            If masculino = "0" Then
                masculino = "NULL"
            End If
            If femenino = "0" Then
                femenino = "NULL"
            End If
            If supervisor = "0" Then
                supervisor = "NULL"
            End If
            If empleado = "0" Then
                empleado = "NULL"
            End If
            If obrero = "0" Then
                obrero = "NULL"
            End If
            If menor = "0" Then
                menor = "NULL"
            End If

            ' mensual, destajo, jornal and semanal land in MOVI20, MOVI21, MOVI22 and MOVI25;
            ' DtRecorrerDescripcion looks these four up in TIPOLIQUIDACION.
            If mensual = "0" Then
                mensual = "NULL"
            End If

            If destajo = "0" Then
                destajo = "NULL"
            End If

            If jornal = "0" Then
                jornal = "NULL"
            End If

            If semanal = "0" Then
                semanal = "NULL"
            End If


            'NEW THIGS
            If codempresabanco = "" Then
                ' These three are text and are tested against "" rather than "0". VB's = treats
                ' Nothing as equal to "", so both a blank and Nothing become DBNull.
                codempresabanco = "NULL"
            End If

            If codcontrato = "" Then
                codcontrato = "NULL"
            End If

            If referenciasotros = "" Then
                referenciasotros = "NULL"
            End If
            If sancion = "0" Then
                sancion = "NULL"
            End If

            If permiso = "0" Then
                permiso = "NULL"
            End If

            If suspenciontemporal = "0" Then
                suspenciontemporal = "NULL"
            End If
            If vacacionescausada = "0" Then
                vacacionescausada = "NULL"
            End If
            If vacacionesproporcionales = "0" Then
                vacacionesproporcionales = "NULL"
            End If

            If aislamiento = "0" Then
                aislamiento = "NULL"
            End If
            If DESCUENTOFIJOS = "0" Then
                DESCUENTOFIJOS = "NULL"
            End If
            If COBROPREAVISO = "0" Then
                COBROPREAVISO = "NULL"
            End If
            ' TIPOPAGO lands in MOVI39, the only column that DtRecorrerDescripcion joins to the
            ' TIPOPAGO table.
            If TIPOPAGO = "0" Then
                TIPOPAGO = "NULL"
            End If
            If ANTICIPOCOMISIONISTA = "0" Then
                ANTICIPOCOMISIONISTA = "NULL"
            End If

            sql = ""
            ' @CODIGO is the highest CODCONFIG across all companies plus one, and ISNULL makes it
            ' 1 when the table is empty. With codes 1, 2 and 7 present, the new row gets 8.
            ' UsuCodigo and EmpCodigo are Long values written into the text, every other value
            ' goes through a parameter, and FECGRA takes the server's GETDATE().
            sql = " DECLARE @CODIGO AS NUMERIC(18) " & vbCrLf & _
                  " SET @CODIGO =(SELECT ISNULL(MAX(CODCONFIG),0) FROM SUELDOCONFIG) + 1 " & vbCrLf & _
                  " INSERT INTO SUELDOCONFIG(CODCONFIG,CODUSUARIO, CODEMPRESA,HORASLABORALES,DIASLABORALES, " & _
                "MOVI1,MOVI2,MOVI3,MOVI4,MOVI5,MOVI6,MOVI7,MOVI8,MOVI9,MOVI10,MOVI11,MOVI12,MOVI13,MOVI14,  " & _
                "MOVI15,MOVI16,MOVI17,MOVI18,MOVI19,MOVI20,MOVI21,MOVI22,MOVI23,MOVI24, MOVI25, " & _
                " FECGRA,CODEMPRESABANCO,CODCONTRATOEMPRESA,CODEMPRESABANCOOTROS,MOVI31,MOVI32,MOVI33,MOVI34,MOVI35,MOVI36,MOVI37,MOVI38, MOVI39, MOVI40) " & _
                " VALUES (@CODIGO," & UsuCodigo & ", " & EmpCodigo & ", @HORASLABORALES, @DIASLABORALES, " & _
                "@MOVI1, @MOVI2, @MOVI3, @MOVI4, @MOVI5, @MOVI6, @MOVI7, @MOVI8, @MOVI9, @MOVI10, @MOVI11, @MOVI12, @MOVI13, @MOVI14, " & _
                "@MOVI15, @MOVI16, @MOVI17, @MOVI18, @MOVI19, @MOVI20, @MOVI21, @MOVI22, @MOVI23, @MOVI24, @MOVI25 , GETDATE()," & _
                "@CODEMPRESABANCO, @CODCONTRATOEMPRESA,  @CODEMPRESABANCOOTROS,@MOVI31,@MOVI32,@MOVI33, @MOVI34,@MOVI35,@MOVI36,@MOVI37,  @MOVI38 , @MOVI39, @MOVI40 )"
            cmd.CommandText = sql
            ' Removes parameters left by an earlier Insertar or Modificar on this shared command;
            ' otherwise names such as @MOVI1 would be added a second time.
            cmd.Parameters.Clear()
            ' The hour and day values skip the "0" mapping, so "0" is stored as the text "0" and
            ' Nothing as an empty string.
            AgregarParametro("@HORASLABORALES", HorasLaborales)
            AgregarParametro("@DIASLABORALES", DiasLaborales)
            ' Parameters bind by name, so each call only has to match a placeholder in the INSERT
            ' text; the number after MOVI is the column the setting lands in.
            AgregarParametro("@MOVI1", Ausencias)
            AgregarParametro("@MOVI2", HorasNormales)
            AgregarParametro("@MOVI3", HorasExtrasNocturnas)
            AgregarParametro("@MOVI4", BonificaciónFamiliar)
            AgregarParametro("@MOVI5", Vacaciones)
            AgregarParametro("@MOVI6", Aguinaldos)
            AgregarParametro("@MOVI7", Sueldos)
            AgregarParametro("@MOVI8", ips)
            AgregarParametro("@MOVI9", masculino)
            AgregarParametro("@MOVI10", femenino)
            AgregarParametro("@MOVI11", supervisor)
            AgregarParametro("@MOVI12", empleado)
            AgregarParametro("@MOVI13", obrero)
            AgregarParametro("@MOVI14", menor)
            AgregarParametro("@MOVI15", anticipo)
            AgregarParametro("@MOVI16", indemnizacion)
            AgregarParametro("@MOVI17", preaviso)
            AgregarParametro("@MOVI18", reposo)
            AgregarParametro("@MOVI19", ctacte)
            AgregarParametro("@MOVI20", mensual)
            AgregarParametro("@MOVI21", destajo)
            AgregarParametro("@MOVI22", jornal)
            AgregarParametro("@MOVI23", llegadastardias)
            AgregarParametro("@MOVI24", anticipocomision)
            AgregarParametro("@MOVI25", semanal)
            ' CODEMPRESABANCOOTROS is filled from the referenciasotros argument.
            AgregarParametro("@CODEMPRESABANCO", codempresabanco)
            AgregarParametro("@CODCONTRATOEMPRESA", codcontrato)
            AgregarParametro("@CODEMPRESABANCOOTROS", referenciasotros)
            AgregarParametro("@MOVI31", permiso)
            AgregarParametro("@MOVI32", sancion)
            AgregarParametro("@MOVI33", suspenciontemporal)
            AgregarParametro("@MOVI34", vacacionescausada)
            AgregarParametro("@MOVI35", vacacionesproporcionales)
            AgregarParametro("@MOVI36", aislamiento)
            AgregarParametro("@MOVI37", DESCUENTOFIJOS)
            AgregarParametro("@MOVI38", COBROPREAVISO)
            AgregarParametro("@MOVI39", TIPOPAGO)
            AgregarParametro("@MOVI40", ANTICIPOCOMISIONISTA)
            cmd.ExecuteNonQuery()
            ' Reached only if the INSERT raised no error; a failure jumps to the Catch with the
            ' transaction still open.
            myTrans.Commit()

            Return True
        Catch reg As Exception
            ' Rolls back under the name given to BeginTransaction. If the rollback itself throws a
            ' SqlException, the method still returns False whether or not the transaction keeps a
            ' connection, so the caller sees False on every failure path.
            Try
                myTrans.Rollback("InsertarSueldoConfig")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            ' Also reached after a successful rollback, so every failure ends in False before the
            ' Finally closes the connection.
            Return False
        Finally

            ' Runs after both Return paths, so the connection is closed whether the insert was
            ' committed or rolled back.
            ser.Cerrar(sqlc)
        End Try

    End Function
    ''' <summary>
    ''' Deletes one configuration by its CODCONFIG in its own transaction. A code that matches no
    ''' row deletes nothing but still commits and returns True; only an exception gives False.
    ''' </summary>
    Public Function Eliminar(ByVal Codigo As Long) As Boolean

        ser.Abrir(sqlc)
        ' Named to match the Rollback in the Catch below.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarSueldoConfig")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Codigo is a Long written directly into the text, so the statement needs no
            ' placeholders.
            sql = "DELETE FROM SUELDOCONFIG WHERE CODCONFIG = " & Codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            myTrans.Commit()

            Return True
        Catch reg As Exception
            Try
                myTrans.Rollback("EliminarSueldoConfig")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally

            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same positional layout as Insertar, except that the slot after UsuCodigo takes the
    ''' CODCONFIG of the row to update instead of a company code. The row's CODEMPRESA is never
    ''' changed. A code with no row updates nothing and still returns True.
    ''' </summary>
    Public Function Modificar( _
   ByVal HorasLaborales As String, _
ByVal DiasLaborales As String, _
ByVal Ausencias As String, _
ByVal HorasNormales As String, _
ByVal HorasExtrasNocturnas As String, _
ByVal BonificaciónFamiliar As String, _
ByVal Vacaciones As String, _
ByVal Aguinaldos As String, _
ByVal Sueldos As String, _
ByVal ips As String, _
ByVal masculino As String, _
ByVal femenino As String, _
ByVal supervisor As String, _
ByVal empleado As String, _
ByVal obrero As String, _
ByVal menor As String, _
ByVal anticipo As String, _
ByVal indemnizacion As String, _
ByVal preaviso As String, _
ByVal reposo As String, _
ByVal ctacte As String, _
ByVal mensual As String, _
ByVal destajo As String, _
ByVal jornal As String, _
ByVal llegadastardias As String, _
ByVal anticipocomision As String, _
ByVal semanal As String, _
ByVal UsuCodigo As Long, _
ByVal Codigo As Long, _
ByVal codempresabanco As String, _
ByVal codcontratoempresa As String, _
ByVal referenciasotros As String, _
ByVal permiso As String, _
ByVal sanciones As String, _
ByVal suspenciontemporal As String, _
ByVal vacacionescausada As String, _
ByVal vacacionesproporcionales As String, _
ByVal AISLAMIENTO As String, _
ByVal DESCUENTOFIJOS As String, _
ByVal COBROPREAVISO As String, _
ByVal TIPOPAGO As String, _
ByVal ANTICIPOCOMISIONISTA As String _
) As Boolean

        ' As in Insertar, opening the connection and beginning the transaction sit outside the
        ' Try, so their errors reach the caller.
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarSueldoConfig")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            ' Same "0" to NULL mapping as in Insertar, in another order. The order has no effect
            ' because each check touches only its own argument.
            If Ausencias = "0" Then
                Ausencias = "NULL"
            End If

            If HorasNormales = "0" Then
                HorasNormales = "NULL"
            End If

            If HorasExtrasNocturnas = "0" Then
                HorasExtrasNocturnas = "NULL"
            End If

            If BonificaciónFamiliar = "0" Then
                BonificaciónFamiliar = "NULL"
            End If

            If Vacaciones = "0" Then
                Vacaciones = "NULL"
            End If

            If Aguinaldos = "0" Then
                Aguinaldos = "NULL"
            End If
            If Sueldos = "0" Then
                Sueldos = "NULL"
            End If
            If ips = "0" Then
                ips = "NULL"
            End If
            If permiso = "0" Then
                permiso = "NULL"
            End If
            If anticipo = "0" Then
                anticipo = "NULL"
            End If

            If anticipocomision = "0" Then
                anticipocomision = "NULL"
            End If
            If indemnizacion = "0" Then
                indemnizacion = "NULL"
            End If
            If preaviso = "0" Then
                preaviso = "NULL"
            End If
            If reposo = "0" Then
                reposo = "NULL"
            End If
            If sanciones = "0" Then
                sanciones = "NULL"
            End If

            If ctacte = "0" Then
                ctacte = "NULL"
            End If
            If llegadastardias = "0" Then
                llegadastardias = "NULL"
            End If
            If masculino = "0" Then
                masculino = "NULL"
            End If
            If femenino = "0" Then
                femenino = "NULL"
            End If
            If supervisor = "0" Then
                supervisor = "NULL"
            End If
            If empleado = "0" Then
                empleado = "NULL"
            End If
            If obrero = "0" Then
                obrero = "NULL"
            End If
            If menor = "0" Then
                menor = "NULL"
            End If

            If mensual = "0" Then
                mensual = "NULL"
            End If

            If destajo = "0" Then
                destajo = "NULL"
            End If

            If jornal = "0" Then
                jornal = "NULL"
            End If

            If semanal = "0" Then
                semanal = "NULL"
            End If
            'NEW THIGS
            If codempresabanco = "" Then
                codempresabanco = "NULL"
            End If

            If codcontratoempresa = "" Then
                codcontratoempresa = "NULL"
            End If

            If referenciasotros = "" Then
                referenciasotros = "NULL"
            End If

            If suspenciontemporal = "0" Then
                suspenciontemporal = "NULL"
            End If
            If vacacionescausada = "0" Then
                vacacionescausada = "NULL"
            End If
            If vacacionesproporcionales = "0" Then
                vacacionesproporcionales = "NULL"
            End If
            If AISLAMIENTO = "0" Then
                AISLAMIENTO = "NULL"
            End If
            If DESCUENTOFIJOS = "0" Then
                DESCUENTOFIJOS = "NULL"
            End If
            ' Only COBROPREAVISO also checks Nothing. Because VB's = treats Nothing and "" as
            ' equal, a blank value here becomes DBNull too, while a blank in the other settings is
            ' passed on as an empty string.
            If COBROPREAVISO = "0" Or COBROPREAVISO = Nothing Then
                COBROPREAVISO = "NULL"
            End If
            If TIPOPAGO = "0" Then
                TIPOPAGO = "NULL"
            End If
            If ANTICIPOCOMISIONISTA = "0" Then
                ANTICIPOCOMISIONISTA = "NULL"
            End If

            sql = ""
            ' Every setting column is rewritten, so a caller must pass all current values and not
            ' only the changed ones. CODUSUARIO is replaced by UsuCodigo and FECGRA by the
            ' server's time. CODCONFIG and CODEMPRESA keep their values, and the row is chosen by
            ' the Long Codigo written into the WHERE text.
            sql = "UPDATE SUELDOCONFIG SET HORASLABORALES = @HORASLABORALES, " & vbCrLf & _
            "DIASLABORALES = @DIASLABORALES, " & vbCrLf & _
            "MOVI1 = @MOVI1, MOVI2  = @MOVI2, " & vbCrLf & _
            "MOVI3 = @MOVI3, MOVI4 = @MOVI4, " & vbCrLf & _
            "MOVI5 = @MOVI5, MOVI6 = @MOVI6, " & vbCrLf & _
            "MOVI7 = @MOVI7, MOVI8 = @MOVI8, " & vbCrLf & _
            "MOVI9 = @MOVI9, MOVI10 = @MOVI10, " & vbCrLf & _
            "MOVI11 = @MOVI11, MOVI12 = @MOVI12, " & vbCrLf & _
            "MOVI13 = @MOVI13, MOVI14 = @MOVI14, " & vbCrLf & _
            "MOVI15 = @MOVI15, " & _
            "MOVI16 = @MOVI16, " & vbCrLf & _
                "MOVI17 = @MOVI17, " & _
                "MOVI18 = @MOVI18, " & vbCrLf & _
                "MOVI19 = @MOVI19 , " & _
                "MOVI20 = @MOVI20, " & vbCrLf & _
                "MOVI21 = @MOVI21, MOVI22 = @MOVI22, " & vbCrLf & _
                "MOVI23 = @MOVI23, MOVI24 = @MOVI24," + vbCrLf + _
                "MOVI31=  @MOVI31,MOVI32=  @MOVI32,MOVI33=  @MOVI33, " + vbCrLf + _
                "MOVI34=  @MOVI34,MOVI35=  @MOVI35," + vbCrLf + _
                "MOVI36=  @MOVI36,MOVI37=  @MOVI37,MOVI38=  @MOVI38," + vbCrLf + _
                "MOVI25 = @MOVI25, CODUSUARIO = " & UsuCodigo & ", FECGRA = GETDATE()" & vbCrLf + _
                ",CODEMPRESABANCO= @CODEMPRESABANCO" & vbCrLf + _
                ", CODCONTRATOEMPRESA= @CODCONTRATOEMPRESA" + _
                ",CODEMPRESABANCOOTROS= @CODEMPRESABANCOOTROS , MOVI39= @MOVI39, MOVI40 =@MOVI40  " & vbCrLf & _
              " WHERE CODCONFIG = " & Codigo & " "

            cmd.CommandText = sql
            ' Clears parameters left on the shared command by an earlier write before this call
            ' adds its own.
            cmd.Parameters.Clear()
            AgregarParametro("@HORASLABORALES", HorasLaborales)
            AgregarParametro("@DIASLABORALES", DiasLaborales)
            AgregarParametro("@MOVI1", Ausencias)
            AgregarParametro("@MOVI2", HorasNormales)
            AgregarParametro("@MOVI3", HorasExtrasNocturnas)
            AgregarParametro("@MOVI4", BonificaciónFamiliar)
            AgregarParametro("@MOVI5", Vacaciones)
            AgregarParametro("@MOVI6", Aguinaldos)
            AgregarParametro("@MOVI7", Sueldos)
            AgregarParametro("@MOVI8", ips)
            AgregarParametro("@MOVI9", masculino)
            AgregarParametro("@MOVI10", femenino)
            AgregarParametro("@MOVI11", supervisor)
            AgregarParametro("@MOVI12", empleado)
            AgregarParametro("@MOVI13", obrero)
            AgregarParametro("@MOVI14", menor)
            AgregarParametro("@MOVI15", anticipo)
            AgregarParametro("@MOVI16", indemnizacion)
            AgregarParametro("@MOVI17", preaviso)
            AgregarParametro("@MOVI18", reposo)
            AgregarParametro("@MOVI19", ctacte)
            AgregarParametro("@MOVI20", mensual)
            AgregarParametro("@MOVI21", destajo)
            AgregarParametro("@MOVI22", jornal)
            AgregarParametro("@MOVI23", llegadastardias)
            AgregarParametro("@MOVI24", anticipocomision)
            ' These are added in a different order from the SET list. Binding is by name, so
            ' @MOVI25, added after @MOVI38, still reaches MOVI25.
            AgregarParametro("@MOVI31", permiso)
            AgregarParametro("@MOVI32", sanciones)
            AgregarParametro("@MOVI33", suspenciontemporal)
            AgregarParametro("@MOVI34", vacacionescausada)
            AgregarParametro("@MOVI35", vacacionesproporcionales)
            AgregarParametro("@MOVI36", AISLAMIENTO)
            AgregarParametro("@MOVI37", DESCUENTOFIJOS)
            AgregarParametro("@MOVI38", COBROPREAVISO)
            AgregarParametro("@MOVI25", semanal)
            AgregarParametro("@CODEMPRESABANCO", codempresabanco)
            AgregarParametro("@CODCONTRATOEMPRESA", codcontratoempresa)
            AgregarParametro("@CODEMPRESABANCOOTROS", referenciasotros)
            AgregarParametro("@MOVI39", TIPOPAGO)
            AgregarParametro("@MOVI40", ANTICIPOCOMISIONISTA)
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            Return True
        Catch reg As Exception
            ' Shows the exception text in a modal message box before the rollback, so the
            ' transaction stays open until the user closes it. Insertar and Eliminar go straight
            ' to the rollback.
            MsgBox(reg.ToString)

            Try
                myTrans.Rollback("ModificarSueldoConfig")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    ''' <summary>
    ''' Adds one parameter to the shared command. The marker "NULL" becomes DBNull.Value, Nothing
    ''' becomes an empty string, and any other value is passed as a string, so AddWithValue types
    ''' every parameter as text and SQL Server converts it to the column's type. For example, "NULL"
    ''' stores SQL NULL, while "12" is sent as the text "12".
    ''' </summary>
    Private Sub AgregarParametro(ByVal nombre As String, ByVal valor As String)
        ' A caller passing the literal text "NULL" also gets DBNull, because the marker cannot be
        ' told apart from real text.
        If valor = "NULL" Then
            cmd.Parameters.AddWithValue(nombre, DBNull.Value)
        Else
            cmd.Parameters.AddWithValue(nombre, If(valor, ""))
        End If
    End Sub


    'SOBRE CARGA DE LOS DATATABLES QUE USAMOS EN EL PROGRAMA
    'FUNCION DtRecorrerCodigo
    Public Function DtRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataTable
        ' Clears earlier rows so the result holds only this company's codes; Fill adds rows to a
        ' table that already has them.
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Codes come back in ascending CODCONFIG order under the column name CODIGO; a company
        ' with none gives an empty table.
        sql = "SELECT CODCONFIG AS CODIGO " & _
              "FROM SUELDOCONFIG " & _
              "WHERE CODEMPRESA = " + Codigo_De_Empresa.ToString() + " " & _
              "ORDER BY CODCONFIG"
        Try
            da = New SqlDataAdapter(sql, sqlc)
            ' Any error while filling reaches the caller after the connection is closed, so it is
            ' not mistaken for a company with no configurations.
            da.Fill(dtCodigo)
        Catch ex As Exception
            Throw
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function
    'FUNCION DtRecorrerDescripcion

    Public Function DtRecorrerDescripcion(ByVal codigo As Long) As DataTable
        ' Clears the previous configuration's rows so that only rows for this code remain after
        ' Fill.
        dtDescripcion.Rows.Clear()
        ser.Abrir(sqlc)
        ' The three bank and contract columns read as '' when they hold the text 'NULL'. A SQL
        ' NULL, which AgregarParametro writes for a blank, matches no WHEN and stays NULL in the
        ' result.
        sql = ""
        ' Each MOVI column is joined to the table its code belongs to: MOVI9 and MOVI10 to SEXO,
        ' MOVI11 to MOVI14 to CATEGORIA, MOVI20, MOVI21, MOVI22 and MOVI25 to TIPOLIQUIDACION,
        ' MOVI39 to TIPOPAGO, and the rest to TIPOMOVIMIENTOSUELDO. Left joins keep the row when a
        ' code is NULL or unmatched; MOVIn then reads 0 and its NUMTIPOMOVIn and DESTIPOMOVIn read
        ' ''. MOVI25 comes before MOVI23 in the column list, which matters only to readers that
        ' use column positions.
        sql = "SELECT CASE WHEN C.CODEMPRESABANCO  ='NULL' THEN '' ELSE C.CODEMPRESABANCO END AS CODEMPRESABANCO," & vbCrLf & _
        " CASE WHEN  C.CODCONTRATOEMPRESA='NULL' THEN '' ELSE   C.CODCONTRATOEMPRESA  END AS CODCONTRATOEMPRESA," & vbCrLf & _
        " CASE WHEN C.CODEMPRESABANCOOTROS='NULL' THEN '' ELSE  C.CODEMPRESABANCOOTROS END  AS CODEMPRESABANCOOTROS," & vbCrLf & _
        "C.HORASLABORALES AS HORASLABORALES, C.DIASLABORALES AS DIASLABORALES, " & vbCrLf & _
        "ISNULL(C.MOVI1,0) AS MOVI1, ISNULL(RTRIM(T.NUMTIPOMOV),'') AS NUMTIPOMOVI1, ISNULL(RTRIM(T.DESTIPOMOV),'') AS DESTIPOMOVI1, " & vbCrLf & _
        "ISNULL(C.MOVI2,0) AS MOVI2, ISNULL(RTRIM(T1.NUMTIPOMOV),'') AS NUMTIPOMOVI2,ISNULL(RTRIM(T1.DESTIPOMOV),'') AS DESTIPOMOVI2, " & vbCrLf & _
        "ISNULL(C.MOVI3,0) AS MOVI3, ISNULL(RTRIM(T2.NUMTIPOMOV),'') AS NUMTIPOMOVI3,ISNULL(RTRIM(T2.DESTIPOMOV),'') AS DESTIPOMOVI3, " & vbCrLf & _
        "ISNULL(C.MOVI4,0) AS MOVI4, ISNULL(RTRIM(T3.NUMTIPOMOV),'') AS NUMTIPOMOVI4,ISNULL(RTRIM(T3.DESTIPOMOV),'') AS DESTIPOMOVI4, " & vbCrLf & _
        "ISNULL(C.MOVI5,0) AS MOVI5, ISNULL(RTRIM(T4.NUMTIPOMOV),'') AS NUMTIPOMOVI5,ISNULL(RTRIM(T4.DESTIPOMOV),'') AS DESTIPOMOVI5, " & vbCrLf & _
        "ISNULL(C.MOVI6,0) AS MOVI6, ISNULL(RTRIM(T5.NUMTIPOMOV),'') AS NUMTIPOMOVI6,ISNULL(RTRIM(T5.DESTIPOMOV),'') AS DESTIPOMOVI6, " & vbCrLf & _
        "ISNULL(C.MOVI7,0) AS MOVI7, ISNULL(RTRIM(T6.NUMTIPOMOV),'') AS NUMTIPOMOVI7,ISNULL(RTRIM(T6.DESTIPOMOV),'') AS DESTIPOMOVI7, " & vbCrLf & _
        "ISNULL(C.MOVI8,0) AS MOVI8, ISNULL(RTRIM(T7.NUMTIPOMOV),'') AS NUMTIPOMOVI8,ISNULL(RTRIM(T7.DESTIPOMOV),'') AS DESTIPOMOVI8, " & vbCrLf & _
        "ISNULL(C.MOVI9,0) AS MOVI9, ISNULL(RTRIM(T8.NUMSEXO),'') AS NUMTIPOMOVI9,ISNULL(RTRIM(T8.DESSEXO),'') AS DESTIPOMOVI9, " & vbCrLf & _
        "ISNULL(C.MOVI10,0) AS MOVI10, ISNULL(RTRIM(T9.NUMSEXO),'') AS NUMTIPOMOVI10,ISNULL(RTRIM(T9.DESSEXO),'') AS DESTIPOMOVI10, " & vbCrLf & _
        "ISNULL(C.MOVI11,0) AS MOVI11, ISNULL(RTRIM(T10.NUMCATEGORIA),'') AS NUMTIPOMOVI11,ISNULL(RTRIM(T10.DESCATEGORIA),'') AS DESTIPOMOVI11, " & vbCrLf & _
        "ISNULL(C.MOVI12,0) AS MOVI12, ISNULL(RTRIM(T11.NUMCATEGORIA),'') AS NUMTIPOMOVI12,ISNULL(RTRIM(T11.DESCATEGORIA),'') AS DESTIPOMOVI12, " & vbCrLf & _
        "ISNULL(C.MOVI13,0) AS MOVI13, ISNULL(RTRIM(T12.NUMCATEGORIA),'') AS NUMTIPOMOVI13,ISNULL(RTRIM(T12.DESCATEGORIA),'') AS DESTIPOMOVI13, " & vbCrLf & _
        "ISNULL(C.MOVI14,0) AS MOVI14, ISNULL(RTRIM(T13.NUMCATEGORIA),'') AS NUMTIPOMOVI14,ISNULL(RTRIM(T13.DESCATEGORIA),'') AS DESTIPOMOVI14, " & vbCrLf & _
        "ISNULL(C.MOVI15,0) AS MOVI15, ISNULL(RTRIM(T15.NUMTIPOMOV),'') AS NUMTIPOMOVI15,ISNULL(RTRIM(T15.DESTIPOMOV),'') AS DESTIPOMOVI15, " & vbCrLf & _
        "ISNULL(C.MOVI16,0) AS MOVI16, ISNULL(RTRIM(T16.NUMTIPOMOV),'') AS NUMTIPOMOVI16,ISNULL(RTRIM(T16.DESTIPOMOV),'') AS DESTIPOMOVI16, " & vbCrLf & _
        "ISNULL(C.MOVI17,0) AS MOVI17, ISNULL(RTRIM(T17.NUMTIPOMOV),'') AS NUMTIPOMOVI17,ISNULL(RTRIM(T17.DESTIPOMOV),'') AS DESTIPOMOVI17, " & vbCrLf & _
        "ISNULL(C.MOVI18,0) AS MOVI18, ISNULL(RTRIM(T18.NUMTIPOMOV),'') AS NUMTIPOMOVI18,ISNULL(RTRIM(T18.DESTIPOMOV),'') AS DESTIPOMOVI18, " & vbCrLf & _
        "ISNULL(C.MOVI19,0) AS MOVI19, ISNULL(RTRIM(T19.NUMTIPOMOV),'') AS NUMTIPOMOVI19,ISNULL(RTRIM(T19.DESTIPOMOV),'') AS DESTIPOMOVI19, " & vbCrLf & _
        "ISNULL(C.MOVI20,0) AS MOVI20, ISNULL(RTRIM(T20.NUMLIQUIDACION),'') AS NUMTIPOMOVI20,ISNULL(RTRIM(T20.DESLIQUIDACION),'') AS DESTIPOMOVI20, " & vbCrLf & _
        "ISNULL(C.MOVI21,0) AS MOVI21, ISNULL(RTRIM(T21.NUMLIQUIDACION),'') AS NUMTIPOMOVI21,ISNULL(RTRIM(T21.DESLIQUIDACION),'') AS DESTIPOMOVI21, " & vbCrLf & _
        "ISNULL(C.MOVI22,0) AS MOVI22, ISNULL(RTRIM(T22.NUMLIQUIDACION),'') AS NUMTIPOMOVI22,ISNULL(RTRIM(T22.DESLIQUIDACION),'') AS DESTIPOMOVI22, " & vbCrLf & _
        "ISNULL(C.MOVI25,0) AS MOVI25, ISNULL(RTRIM(T25.NUMLIQUIDACION),'') AS NUMTIPOMOVI25,ISNULL(RTRIM(T25.DESLIQUIDACION),'') AS DESTIPOMOVI25, " & vbCrLf & _
        "ISNULL(C.MOVI23,0) AS MOVI23, ISNULL(RTRIM(T23.NUMTIPOMOV),'') AS NUMTIPOMOVI23,ISNULL(RTRIM(T23.DESTIPOMOV),'') AS DESTIPOMOVI23, " & vbCrLf & _
        "ISNULL(C.MOVI24,0) AS MOVI24, ISNULL(RTRIM(T24.NUMTIPOMOV),'') AS NUMTIPOMOVI24,ISNULL(RTRIM(T24.DESTIPOMOV),'') AS DESTIPOMOVI24, " & vbCrLf & _
        "ISNULL(C.MOVI31,0) AS MOVI31, ISNULL(RTRIM(T31.NUMTIPOMOV),'') AS NUMTIPOMOVI31,ISNULL(RTRIM(T31.DESTIPOMOV),'') AS DESTIPOMOVI31 ," & vbCrLf & _
        "ISNULL(C.MOVI32,0) AS MOVI32, ISNULL(RTRIM(T32.NUMTIPOMOV),'') AS NUMTIPOMOVI32,ISNULL(RTRIM(T32.DESTIPOMOV),'') AS DESTIPOMOVI32, " & vbCrLf & _
        "ISNULL(C.MOVI33,0) AS MOVI33, ISNULL(RTRIM(T33.NUMTIPOMOV),'') AS NUMTIPOMOVI33,ISNULL(RTRIM(T33.DESTIPOMOV),'') AS DESTIPOMOVI33, " & vbCrLf & _
        "ISNULL(C.MOVI34,0) AS MOVI34, ISNULL(RTRIM(T34.NUMTIPOMOV),'') AS NUMTIPOMOVI34,ISNULL(RTRIM(T34.DESTIPOMOV),'') AS DESTIPOMOVI34, " & vbCrLf & _
        "ISNULL(C.MOVI35,0) AS MOVI35, ISNULL(RTRIM(T35.NUMTIPOMOV),'') AS NUMTIPOMOVI35,ISNULL(RTRIM(T35.DESTIPOMOV),'') AS DESTIPOMOVI35, " & vbCrLf & _
        "ISNULL(C.MOVI36,0) AS MOVI36, ISNULL(RTRIM(T36.NUMTIPOMOV),'') AS NUMTIPOMOVI36,ISNULL(RTRIM(T36.DESTIPOMOV),'') AS DESTIPOMOVI36, " & vbCrLf & _
        "ISNULL(C.MOVI37,0) AS MOVI37, ISNULL(RTRIM(T37.NUMTIPOMOV),'') AS NUMTIPOMOVI37,ISNULL(RTRIM(T37.DESTIPOMOV),'') AS DESTIPOMOVI37, " & vbCrLf & _
        "ISNULL(C.MOVI38,0) AS MOVI38, ISNULL(RTRIM(T38.NUMTIPOMOV),'') AS NUMTIPOMOVI38,ISNULL(RTRIM(T38.DESTIPOMOV),'') AS DESTIPOMOVI38, " & vbCrLf & _
        "ISNULL(C.MOVI39,0) AS MOVI39, ISNULL(RTRIM(TP.NUMTIPOPAGO),'') AS NUMTIPOMOVI39,ISNULL(RTRIM(TP.DESTIPOPAGO),'') AS DESTIPOMOVI39 ," & vbCrLf & _
        "ISNULL(C.MOVI40,0) AS MOVI40, ISNULL(RTRIM(T40.NUMTIPOMOV),'') AS NUMTIPOMOVI40,ISNULL(RTRIM(T40.DESTIPOMOV),'') AS DESTIPOMOVI40 " & vbCrLf & _
        "FROM SUELDOCONFIG C LEFT OUTER JOIN  TIPOMOVIMIENTOSUELDO T ON T.CODTIPOMOV=C.MOVI1 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T1 ON T1.CODTIPOMOV=C.MOVI2 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T2 ON T2.CODTIPOMOV=C.MOVI3 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T3 ON T3.CODTIPOMOV=C.MOVI4 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T4 ON T4.CODTIPOMOV=C.MOVI5 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T5 ON T5.CODTIPOMOV=C.MOVI6 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T6 ON T6.CODTIPOMOV=C.MOVI7 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T7 ON T7.CODTIPOMOV=C.MOVI8 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T15 ON T15.CODTIPOMOV=C.MOVI15 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T16 ON T16.CODTIPOMOV=C.MOVI16 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T17 ON T17.CODTIPOMOV=C.MOVI17 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T18 ON T18.CODTIPOMOV=C.MOVI18 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T19 ON T19.CODTIPOMOV=C.MOVI19 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOLIQUIDACION T20 ON T20.CODLIQUIDACION=C.MOVI20 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOLIQUIDACION T21 ON T21.CODLIQUIDACION=C.MOVI21 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOLIQUIDACION T22 ON T22.CODLIQUIDACION=C.MOVI22 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOLIQUIDACION T25 ON T25.CODLIQUIDACION =C.MOVI25 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T23 ON T23.CODTIPOMOV=C.MOVI23 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T24 ON T24.CODTIPOMOV=C.MOVI24 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T31 ON T31.CODTIPOMOV=C.MOVI31 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T32 ON T32.CODTIPOMOV=C.MOVI32 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T33 ON T33.CODTIPOMOV=C.MOVI33 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T34 ON T34.CODTIPOMOV=C.MOVI34 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T35 ON T35.CODTIPOMOV=C.MOVI35 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T36 ON T36.CODTIPOMOV=C.MOVI36 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T37 ON T37.CODTIPOMOV=C.MOVI37 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T38 ON T38.CODTIPOMOV=C.MOVI38" & vbCrLf & _
        "LEFT OUTER  JOIN TIPOMOVIMIENTOSUELDO T40 ON T40.CODTIPOMOV=C.MOVI40" & vbCrLf & _
        "LEFT OUTER  JOIN SEXO T8 ON T8.CODSEXO=C.MOVI9 " & vbCrLf & _
        "LEFT OUTER  JOIN SEXO T9 ON T9.CODSEXO=C.MOVI10 " & vbCrLf & _
        "LEFT OUTER  JOIN CATEGORIA T10 ON T10.CODCATEGORIA=C.MOVI11 " & vbCrLf & _
        "LEFT OUTER  JOIN CATEGORIA T11 ON T11.CODCATEGORIA=C.MOVI12 " & vbCrLf & _
        "LEFT OUTER  JOIN CATEGORIA T12 ON T12.CODCATEGORIA=C.MOVI13 " & vbCrLf & _
        "LEFT OUTER  JOIN TIPOPAGO TP ON TP.CODTIPOPAGO=C.MOVI39 " & vbCrLf & _
        "LEFT OUTER  JOIN CATEGORIA T13 ON T13.CODCATEGORIA=C.MOVI14 " & vbCrLf & _
        "WHERE C.CODCONFIG =" + (codigo).ToString() + " "

        Try
            da = New SqlDataAdapter(sql, sqlc)
            ' A code with no row leaves the table empty. An error while filling reaches the caller.
            da.Fill(dtDescripcion)
        Catch ex As Exception
            Throw
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDescripcion
    End Function


End Class
