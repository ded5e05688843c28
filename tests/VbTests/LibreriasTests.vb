' Library jobs that no screen calls, called as their callers would, through the SQL Server
' stand-in. Company 18 and the codes 18000 to 18999 are this file's.

''' <summary>SentSueldoConfig.SueldoConfiguracion: the payroll configuration (SUELDOCONFIG).</summary>
Public Class SueldoConfiguracionTests
    Inherits Prueba

    <Fact>
    Public Sub ConfiguracionSeGuardaSeLeeSeModificaYSeElimina()
        Dim config As New SentSueldoConfig.SueldoConfiguracion
        ' Absences 2, salary 1, male 1, employee category 2, monthly pay 1, cheque 2; a "0"
        ' concept and an empty contract code are kept as NULL.
        Assert.True(config.Insertar("8", "30", "2", "0", "0", "0", "0", "0", "1", "0", "1", "0", "0", "2", "0", "0", "0", "0", "0", "0", "0", "1", "0", "0", "0", "0", "0",
                                    1, 18, "B-18", "", "", "0", "0", "0", "0", "0", "0", "0", "0", "2", "0"))
        Dim codigo As Long = config.DtRecorrerCodigo(18).Rows.Cast(Of DataRow).Single()("CODIGO")

        Dim fila As DataRow = config.DtRecorrerDescripcion(codigo).Rows(0)
        Assert.Equal(8D, CDec(fila("HORASLABORALES")))
        Assert.Equal({"AUSENCIAS", "SUELDO", "MASCULINO", "EMPLEADO", "MENSUAL", "CHEQUE"},
                     {fila("DESTIPOMOVI1"), fila("DESTIPOMOVI7"), fila("DESTIPOMOVI9"), fila("DESTIPOMOVI12"), fila("DESTIPOMOVI20"), fila("DESTIPOMOVI39")})
        Assert.Equal(0D, CDec(fila("MOVI2")))
        Assert.Equal("", fila("DESTIPOMOVI2"))
        Assert.Equal("B-18", fila("CODEMPRESABANCO"))
        Assert.True(IsDBNull(fila("CODCONTRATOEMPRESA")))
        ' The clock's folder, which the text import reads, is kept in the company's configuration.
        Assert.True(New SentMovimiento.ImportarMovi().ModificarDireccion("/reloj/18/", "18"))
        Assert.Equal("/reloj/18/", Ejecutar("SELECT DIRECCIONRELOJ FROM SUELDOCONFIG WHERE CODCONFIG = @p0", codigo))

        Assert.True(config.Modificar("9", "26", "0", "3", "0", "0", "0", "0", "1", "0", "1", "0", "0", "2", "0", "0", "0", "0", "0", "0", "0", "1", "0", "0", "0", "0", "0",
                                     1, codigo, "B-18", "C-18", "", "0", "0", "0", "0", "0", "0", "0", "0", "1", "0"))
        fila = config.DtRecorrerDescripcion(codigo).Rows(0)
        Assert.Equal(9D, CDec(fila("HORASLABORALES")))
        Assert.Equal(0D, CDec(fila("MOVI1")))
        Assert.Equal("HORAS EXTRAS NORMALES", fila("DESTIPOMOVI2"))
        Assert.Equal("EFECTIVO", fila("DESTIPOMOVI39"))
        Assert.Equal("C-18", fila("CODCONTRATOEMPRESA"))

        Assert.True(config.Eliminar(codigo))
        Assert.Equal(0, config.DtRecorrerCodigo(18).Rows.Count)
    End Sub

End Class

''' <summary>VelneLin.Auditoria: the audit queries and purges beside the writes of the other parts.</summary>
Public Class AuditoriaTests
    Inherits Prueba

    Private Shared Function Hoy() As String
        Return Today.ToString("dd/MM/yyyy")
    End Function

    ''' <summary>Writes the audit rows as the libraries do: on their own open command.</summary>
    Private Shared Sub Auditar(ByVal accion As Action(Of VelneLin.Auditoria, SqlClient.SqlCommand))
        Using cn As SqlClient.SqlConnection = New BD.ABD().Abrir()
            Using cmd As New SqlClient.SqlCommand With {.Connection = cn}
                accion(New VelneLin.Auditoria, cmd)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AltasYMovimientosAuditadosSeConsultanPorFecha()
        Auditar(Sub(a, cmd)
                    a.InsertarTabla("AUDITORIA 18", "18-1", "ZONA NORTE", 1, 0, 0, 1, 1, cmd)
                    a.InsertarMovimiento("COMPRA 18", "1", "FACTURA", "18-9", "GUARANIES", "1", "1", "05/03/2018", "05/03/2018", "", "70000", "1 LINEA", 0, 0, 1, "", "", 1, 1, cmd)
                End Sub)
        Dim auditoria As New VelneLin.Auditoria
        Assert.Contains(auditoria.Tablas().Tables(0).Rows.Cast(Of DataRow), Function(r) r("ARCHIVO") = "AUDITORIA 18")
        Assert.Contains(auditoria.Movimientos().Tables(0).Rows.Cast(Of DataRow), Function(r) r("ARCHIVO") = "COMPRA 18")

        Assert.Contains(auditoria.DsRecorrerCodigoTablas(1).Rows.Cast(Of DataRow), Function(r) r("FECHA") = Hoy())
        Dim tabla As DataRow = auditoria.DsRecorrerDescripcionTablas(Hoy(), 1).Rows.Cast(Of DataRow).Single(Function(r) r("ARCHIVO") = "AUDITORIA 18")
        Assert.Equal({"18-1", "ZONA NORTE", "ADMIN", "Administrador", "Registro creado", Hoy()},
                     {tabla("CODIGO"), tabla("DESCRIPCION"), tabla("USUARIO"), tabla("NIVEL"), tabla("ABM"), tabla("FECHAABM")})

        Assert.Contains(auditoria.DsRecorrerCodigoMovimientos(1).Rows.Cast(Of DataRow), Function(r) r("FECHA") = Hoy())
        Dim movimiento As DataRow = auditoria.DsRecorrerDescripcionMovimientos(Hoy(), 1).Rows.Cast(Of DataRow).Single(Function(r) r("MOVIMIENTO") = "COMPRA 18")
        Assert.Equal({"FACTURA", "18-9", "Registro eliminado"}, {movimiento("COMPROBANTE"), movimiento("NUMERO"), movimiento("ABM")})
        Assert.Equal(70000D, CDec(movimiento("IMPORTE")))

        Using cn As New SqlClient.SqlConnection
            Dim monitoreo As List(Of String) = auditoria.Monitoreo(1, Hoy(), cn).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("MOVIMIENTO") & " " & r("ABM"))).ToList()
            Assert.Contains("AUDITORIA 18 Registro creado", monitoreo)
            Assert.Contains("COMPRA 18 Registro eliminado", monitoreo)
        End Using

        auditoria.InsertarLogin(18, "RRHH", Hoy(), "1", "", "127.0.0.1", "", "RRHH")
        Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM AUDITORIALOGIN WHERE EMPRESA = 18 AND SISTEMA = 'RRHH' AND RRHH = 1")))
    End Sub

    <Fact>
    Public Sub LaPurgaBorraSoloElHistorialQueSeLePide()
        Auditar(Sub(a, cmd)
                    a.InsertarTabla("PURGA 18", "18-2", "", 0, 1, 0, 1, 1, cmd)
                    a.InsertarTabla("GUARDADA 18", "18-3", "", 0, 1, 0, 1, 1, cmd)
                    a.InsertarMovimiento("PURGA 18", "1", "", "", "", "1", "1", "", "", "", "0", "", 1, 0, 0, "", "", 1, 1, cmd)
                    a.InsertarMovimiento("GUARDADO 18", "1", "", "", "", "1", "1", "", "", "", "0", "", 1, 0, 0, "", "", 1, 1, cmd)
                End Sub)
        Dim auditoria As New VelneLin.Auditoria
        Assert.True(auditoria.EliminarHistorialTablas(" AND TABLA = 'PURGA 18'", 1))
        Assert.True(auditoria.EliminarHistorialMovimientos(" AND MOVIMIENTO = 'PURGA 18'", 1))
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM AUDITORIATABLAS WHERE TABLA = 'PURGA 18'")))
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM AUDITORIAMOVIMIENTOS WHERE MOVIMIENTO = 'PURGA 18'")))
        Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM AUDITORIATABLAS WHERE TABLA = 'GUARDADA 18'")))
        Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM AUDITORIAMOVIMIENTOS WHERE MOVIMIENTO = 'GUARDADO 18'")))

        ' Eliminar removes a position (CARGO) on the caller's command.
        Ejecutar("INSERT INTO CARGO(CODCARGO, NUMCARGO, DESCARGO, CODEMPRESA) VALUES (18001, '18', 'CADETE', 18)")
        Auditar(Sub(a, cmd) a.Eliminar(18001, cmd))
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM CARGO WHERE CODCARGO = 18001")))
    End Sub

    <Fact>
    Public Sub SistemasModulosYPermisosDelUsuario()
        Ejecutar("INSERT INTO SISTEMAS(CODSISTEMAS, NUMSISTEMAS, DESSISTEMAS, CODEMPRESA) VALUES (18, '18', 'PERSONAL', 18)")
        Ejecutar("INSERT INTO MODULOS(CODMODULO, CODSISTEMAS, DESMODULO, CODEMPRESA) VALUES (18001, 18, 'LEGAJOS', 18)")
        Ejecutar("INSERT INTO MODULOUSUARIO(CODMODULO, CODUSUARIO, CODEMPRESA, [SELECT], [INSERT], [UPDATE], [DELETE], [PRINT], LIMITECREDITO, [DESC], VENCIDAS, ANULAR) " &
                 "VALUES (18001, 1, 18, 1, 1, 0, 0, 1, 0, 0, 0, 0)")
        Dim auditoria As New VelneLin.Auditoria
        Dim sistema As DataRow = auditoria.DsSistemas(18).Rows.Cast(Of DataRow).Single()
        Assert.Equal("PERSONAL", sistema("DESCRIPCION"))
        Assert.Equal("LEGAJOS", auditoria.DsModulos(18, 18).Rows.Cast(Of DataRow).Single()("DESCRIPCION"))
        Dim permisos As DataRow = auditoria.DsRecorrerModuloUsuario(1, 18, 18).Rows.Cast(Of DataRow).Single()
        Assert.Equal({"Si", "Si", "No", "No", "Si"}, {permisos("SELECTS"), permisos("INSERTS"), permisos("UPDATES"), permisos("DELETES"), permisos("PRINTS")})
    End Sub

    <Fact>
    Public Sub EliminarQueNoPuedeBorrarLoDiceAlQueLlama()
        ' The caller's command has no open connection: the delete fails and the caller must know.
        Using cmd As New SqlClient.SqlCommand With {.Connection = New SqlClient.SqlConnection}
            Dim auditoria As New VelneLin.Auditoria
            Assert.ThrowsAny(Of InvalidOperationException)(Sub() auditoria.Eliminar(18002, cmd))
        End Using
    End Sub

End Class

''' <summary>SentNotificaciónVacaciones.calvetra.NotificacionVacaciones: the vacation requests.</summary>
Public Class SolicitudVacacionesTests
    Inherits Prueba

    Private Shared Sub EmpleadoConNotificacion(ByVal codigo As Long)
        Ejecutar("INSERT INTO EMPLEADO(CODEMPLEADO, NUMEMPLEADO, NOMBRE, APELLIDO, CODEMPRESA) VALUES (@p0, @p1, 'MARTA', 'VERA', 18)", codigo, CStr(codigo))
        ' The notice of 20 days seeds the days left to use.
        Assert.True(New SentNotificaciónVacaciones.calvetra.NotificacionVacaciones().Insertar("1", CStr(codigo), "", "20", "2017/2018", "01/03/2018", "18",
                                                                                          "05/03/2018", "25/03/2018", "26/03/2018") > 0)
    End Sub

    Private Shared Function DiasPendientes(ByVal codigo As Long) As String
        Return Ejecutar("SELECT DIASPENDIENTES FROM NOTIFICACIONVACACIONESDETALLE WHERE CODEMPLEADO = @p0", codigo)
    End Function

    <Fact>
    Public Sub SolicitudDescuentaLosDiasSeModificaYAlEliminarseLosDevuelve()
        EmpleadoConNotificacion(18300)
        Dim vacaciones As New SentNotificaciónVacaciones.calvetra.NotificacionVacaciones
        ' 5 to 14 March: 10 days, of which 9 are charged (7 to 13 days take one off).
        Dim codigo As Long = vacaciones.InsertarSolicitud("1", "18300", "", "20", "2017/2018", "05/03/2018", "14/03/2018", "15/03/2018", "18", "", "0")
        Assert.True(codigo > 0)
        Assert.Equal("11", DiasPendientes(18300))
        Assert.Equal(9D, CDec(Ejecutar("SELECT CANTIDADUSUFRU FROM SOLICITUDVACACION WHERE CODSOLICITUD = @p0", codigo)))

        Assert.Equal(codigo, CLng(vacaciones.DsRecorrerCodigoSolicitud(CStr(codigo)).Tables(0).Rows(0)("CODNOTIFICACION")))
        Dim solicitud As DataRow = vacaciones.DsRecorrerMovimientoSolicitud(codigo).Rows(0)
        Assert.Equal({"2017/2018", "VERAMARTA"}, {solicitud("PERIODO"), solicitud("EMPLEADO")})
        Assert.Equal(New Date(2018, 3, 14), solicitud("HASTAFECHAUSO"))

        Assert.True(vacaciones.ModificarSolicitud("05/03/2018", "09/03/2018", "10/03/2018", CStr(codigo), "15", "18300"))
        Assert.Equal(New Date(2018, 3, 9), vacaciones.DsRecorrerMovimientoSolicitud(codigo).Rows(0)("HASTAFECHAUSO"))
        Assert.Equal("15", DiasPendientes(18300))

        Assert.True(vacaciones.EliminarSolicitud(codigo, 5, 18300))
        Assert.Equal("20", DiasPendientes(18300))
        Assert.Equal(0, vacaciones.DsRecorrerMovimientoSolicitud(codigo).Rows.Count)
    End Sub

    <Fact>
    Public Sub SinNotificacionLaSolicitudNoSeGuarda()
        Ejecutar("INSERT INTO EMPLEADO(CODEMPLEADO, NUMEMPLEADO, NOMBRE, APELLIDO, CODEMPRESA) VALUES (18301, '18301', 'RITA', 'PAEZ', 18)")
        ' With no days left to use the request is rolled back after its error message.
        Responder(DialogResult.OK)
        Assert.Equal(0L, New SentNotificaciónVacaciones.calvetra.NotificacionVacaciones().InsertarSolicitud("1", "18301", "", "20", "2017/2018", "05/03/2018", "14/03/2018", "15/03/2018", "18", "", "0"))
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM SOLICITUDVACACION WHERE CODEMPLEADO = 18301")))
    End Sub

End Class

''' <summary>SentMovimiento.ImportarMovi: the clock's text and the order imports, their reversal, prices and stock.</summary>
Public Class ImportarMoviTests
    Inherits Prueba

    Private Shared Sub Empleado18(ByVal codigo As Long)
        Ejecutar("INSERT INTO EMPLEADO(CODEMPLEADO, NUMEMPLEADO, NOMBRE, APELLIDO, CODEMPRESA, CODSUCURSAL) VALUES (@p0, @p1, 'OSCAR', 'RUIZ', 18, 1)", codigo, CStr(codigo))
    End Sub

    Private Shared Sub Tipo1850()
        If CInt(Ejecutar("SELECT COUNT(*) FROM TIPOMOVIMIENTOSUELDO WHERE CODTIPOMOV = 18050")) > 0 Then Return
        Ejecutar("INSERT INTO TIPOMOVIMIENTOSUELDO(CODTIPOMOV, NUMTIPOMOV, DESTIPOMOV, SUMARESTA, CODEMPRESA) VALUES (18050, '1850', 'HORAS DE PEDIDOS', 1, 18)")
    End Sub

    <Fact>
    Public Sub MarcacionesDelRelojSeImportanDeSuTextoYSeBorran()
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "reloj18") & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(carpeta)
        IO.File.WriteAllText(carpeta & "marcas.txt", "18400" & vbTab & "05/03/2018 07:58:00" & vbTab & "0" & vbCrLf &
                                                     "18400" & vbTab & "05/03/2018 17:02:00" & vbTab & "0" & vbCrLf)
        Empleado18(18400)
        Dim importar As New SentMovimiento.ImportarMovi
        Assert.Contains(importar.DsRecorrerCodigo(18).Rows.Cast(Of DataRow), Function(r) CLng(r("CODIGO")) = 18400)
        Assert.Equal(2, importar.importarTxt("marcas.txt", carpeta))
        ' A marking the clock missed is added by hand and then corrected.
        Assert.True(importar.Insertar("18400", "12:00:00", "05/03/2018", "SALIDA", 1, 18))
        Assert.True(importar.Modificar("18400", "05/03/2018", "12:00:00", "12:30:00", "SALIDA CORREGIDA", 1, 18))
        Assert.Equal({"07:58:00", "12:30:00", "17:02:00"}, importar.DsRecorrerMarcaciones("18400", "05/03/2018").Rows.Cast(Of DataRow).Select(Function(r) r("HORA").ToString()).OrderBy(Function(h) h))

        Assert.True(importar.Eliminar("18400", "", "0", "05/03/2018", 1, 18))
        Assert.Equal(0, importar.DsRecorrerMarcaciones("18400", "05/03/2018").Rows.Count)
    End Sub

    <Fact>
    Public Sub HorasDePedidosSeImportanPorPeriodoSalvoConCierreYSeRevierten()
        Empleado18(18401)
        Tipo1850()
        ' The order file's lines, loaded as they come: employee, movement number at 6, minutes from 18.
        Ejecutar("INSERT INTO MARCACIONTXTRESUMEN(CODEMPLEADO, CANTIDADMINUTOS) VALUES ('18401', '18401 1850       120')")
        Const condicion As String = " AND SUB.CODEMPLEADO = 18401"
        Dim importar As New SentMovimiento.ImportarMovi
        Dim minutos As Func(Of Object) = Function() Ejecutar("SELECT CANTIDADMINUTOS FROM HORAIMPORTACION WHERE CODEMPLEADO = 18401 AND CODMOVI = 18050 AND CODEMPRESA = 18")

        importar.ImportarPedidos("", "", "", "01/03/2018", "31/03/2018", 18, 1, condicion)
        Assert.Equal(120D, CDec(minutos()))
        ' Imported again, the period's rows are replaced...
        Ejecutar("UPDATE MARCACIONTXTRESUMEN SET CANTIDADMINUTOS = '18401 1850       150' WHERE CODEMPLEADO = '18401'")
        importar.ImportarPedidos("", "", "", "01/03/2018", "31/03/2018", 18, 1, condicion)
        Assert.Equal(150D, CDec(minutos()))
        ' ...but not once the period is closed for the employee.
        Ejecutar("INSERT INTO PROCESOCIERRE(CODCIERRE, CODEMPLEADO, FECHADESDE, FECHAHASTA, CODSUCURSAL, CODEMPRESA) VALUES (18401, 18401, '01/03/2018', '31/03/2018', 1, 18)")
        Assert.Equal("31/03/2018", importar.verificarMovimientosGenerados("01/03/2018", "", "18401").Rows.Cast(Of DataRow).Single()("FECHAHASTA"))
        Ejecutar("UPDATE MARCACIONTXTRESUMEN SET CANTIDADMINUTOS = '18401 1850       999' WHERE CODEMPLEADO = '18401'")
        importar.ImportarPedidos("", "", "", "01/03/2018", "31/03/2018", 18, 1, condicion)
        Assert.Equal(150D, CDec(minutos()))

        Assert.Equal(1L, importar.revertir("01/03/2018", "31/03/2018", 18, 1, " AND CODEMPLEADO = 18401"))
        Assert.Null(minutos())
        Ejecutar("DELETE FROM MARCACIONTXTRESUMEN WHERE CODEMPLEADO = '18401'")
    End Sub

    <Fact>
    Public Sub HorasDiariasDePedidosSeImportanYSeRevierten()
        Empleado18(18402)
        Tipo1850()
        Ejecutar("INSERT INTO MARCACIONTXT(CODEMPLEADO, FECHA, CODMOVI, HORAS, FECHAHASTA, CODEMPRESA) VALUES (18402, '05/03/2018', 1850, '2,5', '31/03/2018', 18)")
        Dim importar As New SentMovimiento.ImportarMovi
        importar.ImportarPedidosHorasDiarias("", "", "", "05/03/2018", "31/03/2018", 18, 1, " AND SUB.CODEMPLEADO = 18402")
        Assert.Equal(2.5D, CDec(Ejecutar("SELECT CANTIDADMINUTOS FROM HORAIMPORTACIONDIARIO WHERE CODEMPLEADO = 18402 AND CODMOVI = 18050 AND FECHA = '05/03/2018' AND CODEMPRESA = 18")))
        Dim autorizados As New DataTable
        autorizados.Columns.Add("CODEMPLEADO")
        autorizados.Columns.Add("FECHA")
        autorizados.Columns.Add("CODMOVIMIENTO")
        autorizados.Rows.Add("18402", "05/03/2018", "18050")
        Assert.True(importar.AutorizarMarcaciones(autorizados))
        Assert.Equal(1, CInt(Ejecutar("SELECT AUTORIZADO FROM HORAIMPORTACIONDIARIO WHERE CODEMPLEADO = 18402")))
        ' The month's hours of one employee go; imported again, they are reverted with the markings.
        Assert.Equal(1, importar.EliminarHoraImportacionDiaria("05/03/2018", "31/03/2018", "18402", 18, 0, 1))
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM HORAIMPORTACIONDIARIO WHERE CODEMPLEADO = 18402")))
        importar.ImportarPedidosHorasDiarias("", "", "", "05/03/2018", "31/03/2018", 18, 1, " AND SUB.CODEMPLEADO = 18402")

        Assert.True(importar.revertirMovimientosImportados("05/03/2018", "", 18, 1, " AND CODEMPLEADO = 18402") > 0)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM HORAIMPORTACIONDIARIO WHERE CODEMPLEADO = 18402")))
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM MARCACIONTXT WHERE CODEMPLEADO = 18402")))
    End Sub

    <Fact>
    Public Sub PreciosYExistenciasDeUnProducto()
        Ejecutar("INSERT INTO PRODUCTOS(CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODIVA, CODMONEDA, CODEMPRESA) VALUES (18501, '7850', 'AZUCAR 1 KG', 2, 1, 18)")
        Ejecutar("INSERT INTO TIPOLISTA(CODLISTA, NUMLISTA, DESLISTA, CODEMPRESA) VALUES (18001, '18', 'MAYORISTA', 18)")
        Ejecutar("INSERT INTO PRECIOPRIORIDAD(CODPRIORIDAD, NUMPRIORIDAD, DESPRIORIDAD, CODEMPRESA) VALUES (18001, '1', 'NORMAL', 18)")
        Ejecutar("INSERT INTO PRECIO(CODPRODUCTO, CODLISTA, CODMONEDA, CODPRIORIDAD, CODSUCURSAL, PRECIOVENTA, CODEMPRESA) VALUES (18501, 18001, 1, 18001, 1, 6000, 18)")
        Ejecutar("INSERT INTO PRODUCTOSUCURSAL(CODPRODUCTO, CODSUCURSAL, CANTIDAD, CODEMPRESA) VALUES (18501, 1, 40, 18)")
        Dim importar As New SentMovimiento.ImportarMovi

        Dim precio As DataRow = importar.CargarPrecio(18501, 0, 18).Rows.Cast(Of DataRow).Single()
        Assert.Equal({"MAYORISTA", "1-CASA MATRIZ", "GUARANIES", "AZUCAR 1 KG"}, {precio("LISTAPRECIO"), precio("NUMSUCURSAL"), precio("MONEDA"), precio("DESPRODUCTO")})
        ' The gross price carries the product's IVA coefficient (11 for IVA 10%).
        Assert.Equal(66000D, CDec(precio("PRECIOBRUTO")))
        Assert.Equal("18 - MAYORISTA", importar.CargarPrecio(18501, 0, 18, 1).Rows(0)("LISTA"))

        Dim existencia As DataRow = importar.CargarExistencia(18501, 0, 18).Rows.Cast(Of DataRow).Single()
        Assert.Equal("1-CASA MATRIZ", existencia("SUCURSAL"))
        Assert.Equal(40D, CDec(existencia("CANTIDAD")))
    End Sub

    <Fact>
    Public Sub MarcacionesDelRelojSeImportanDeUnaCarpetaConApostrofo()
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "reloj O'Higgins " & Guid.NewGuid.ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(carpeta)
        IO.File.WriteAllText(carpeta & "marcas.txt", "18404" & vbTab & "06/03/2018 07:58:00" & vbTab & "0" & vbCrLf)
        Dim importar As New SentMovimiento.ImportarMovi
        Assert.Equal(1, importar.importarTxt("marcas.txt", carpeta))
        Assert.True(importar.Eliminar("18404", "", "0", "06/03/2018", 1, 18))
    End Sub

End Class
