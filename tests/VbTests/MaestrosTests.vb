''' <summary>The master-data screens and simple listings, each opened from the main menu.</summary>
Public Class MaestrosTests
    Inherits Prueba

    ''' <summary>Answers the dialog of type T that the next click opens, from a timer started before it.</summary>
    Private Shared Sub AlAbrirse(Of T As Form)(ByVal accion As Action(Of T))
        Dim reloj As Timer = NuevoReloj(100)
        AddHandler reloj.Tick, Sub()
                                   Dim dialogo As T = Application.OpenForms.OfType(Of T).LastOrDefault()
                                   If dialogo Is Nothing OrElse Not dialogo.Visible Then Return
                                   reloj.Stop()
                                   accion(dialogo)
                               End Sub
        reloj.Start()
    End Sub

    ''' <summary>Picks, in the search dialog that the next click opens, the first row holding the text.</summary>
    Private Shared Sub Buscar(ByVal texto As String)
        AlAbrirse(Of BuscadoresGrilla)(Sub(b)
                                           b.txtBuscar.Text = texto
                                           b.cmdAceptar.PerformClick()
                                           If b.Visible Then b.Close()
                                       End Sub)
    End Sub

    ''' <summary>Answers Yes to the confirmation that the next click opens.</summary>
    Private Shared Sub Confirmar()
        AlAbrirse(Of frmMensaje)(Sub(m) m.cmdSi.PerformClick())
    End Sub

    ''' <summary>Clicks a control that has no PerformClick (a picture used as a button).</summary>
    Private Shared Sub Pulsar(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The rows of the last report shown, as exported to a workbook (first row: the column names).</summary>
    Private Shared Function Informe() As List(Of String())
        Dim ver As VerInformes = Application.OpenForms.OfType(Of VerInformes).Last()
        Dim doc As CrystalDecisions.CrystalReports.Engine.ReportDocument = ver.MyCrystalReportViewer1.ReportSource
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), "informe_" & Guid.NewGuid.ToString("N") & ".xls")
        doc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, ruta)
        ver.Close()
        Dim filas As New List(Of String())
        Using fs As New IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Read)
            Dim hoja As NPOI.SS.UserModel.ISheet = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheetAt(0)
            For i As Integer = 0 To hoja.LastRowNum
                Dim fila As NPOI.SS.UserModel.IRow = hoja.GetRow(i)
                filas.Add(If(fila Is Nothing, New String() {}, fila.Cells.Select(Function(c) c.ToString()).ToArray()))
            Next
        End Using
        IO.File.Delete(ruta)
        Return filas
    End Function

    <Fact>
    Public Sub SucursalSeGuardaSeBuscaSeModificaSeInformaYSeElimina()
        Dim f As Sucursal = Abrir(Of Sucursal)("Maestros", "Sucursal")
        f.cmdNuevo.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un código", MDI.lblMensaje.Text)
        f.TextBox1.Text = "S8"
        f.TextBox2.Text = "SUCURSAL OCHO"
        f.TextBox4.Text = "AVDA. 8"
        f.TextBox6.Text = "IPS-8"
        f.RadioButton2.Checked = True
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        f.cmdNuevo.PerformClick()
        f.cmdCancelar.PerformClick()
        Buscar("SUCURSAL OCHO")
        f.cmdBuscar.PerformClick()
        Assert.Equal("S8", f.TextBox1.Text)
        Assert.Equal("IPS-8", f.TextBox6.Text)
        Assert.True(f.RadioButton2.Checked)
        f.cmdModificar.PerformClick()
        f.TextBox2.Text = "SUCURSAL OCHO BIS"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.cmdReporte.PerformClick()
        Assert.Contains(Informe(), Function(r) r.Contains("SUCURSAL OCHO BIS") AndAlso r.Contains("AVDA. 8"))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM SUCURSAL WHERE NUMSUCURSAL = 'S8'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub ZonaConservaSuCiudadAlRecorrerAlBuscarYAlModificar()
        Ejecutar("INSERT INTO CIUDAD(CODCIUDAD, NUMCIUDAD, DESCIUDAD, CODDEPARTAMENTO, CODEMPRESA) VALUES (22, '22', 'LUQUE', 1, 1)")
        Dim f As Zona = Abrir(Of Zona)("Maestros", "Zona")
        f.cmdNuevo.PerformClick()
        f.TextBox1.Text = "Z22"
        f.TextBox2.Text = "ZONA LUQUE"
        f.TextBox3.Tag = 1
        f.FlatComboBox1.SelectedIndex = f.FlatComboBox1.FindStringExact("LUQUE")
        f.cmdGrabar.PerformClick()
        Assert.Equal("LUQUE", f.FlatComboBox1.Text)
        f.FlatComboBox1.SelectedIndex = -1
        Buscar("ZONA LUQUE")
        f.cmdBuscar.PerformClick()
        Assert.Equal("LUQUE", f.FlatComboBox1.Text)
        f.cmdModificar.PerformClick()
        f.TextBox2.Text = "ZONA LUQUE NORTE"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal(22, CInt(Ejecutar("SELECT CODCIUDAD FROM ZONA WHERE NUMZONA = 'Z22'")))
        f.Close()
        Ejecutar("DELETE FROM ZONA WHERE NUMZONA = 'Z22'")
        Ejecutar("DELETE FROM CIUDAD WHERE CODCIUDAD = 22")
    End Sub

    <Fact>
    Public Sub ZonaModificadaYCanceladaNoGuardaLoQueSeEscribio()
        Dim f As Zona = Abrir(Of Zona)("Maestros", "Zona")
        f.cmdNuevo.PerformClick()
        f.TextBox1.Text = "Z24"
        f.TextBox2.Text = "ZONA VEINTICUATRO"
        f.TextBox3.Tag = 1
        f.cmdGrabar.PerformClick()
        Buscar("ZONA VEINTICUATRO")
        f.cmdBuscar.PerformClick()
        f.cmdModificar.PerformClick()
        f.TextBox2.Text = "ZONA SIN GUARDAR"
        f.cmdCancelar.PerformClick()
        Assert.Equal("ZONA VEINTICUATRO", f.TextBox2.Text)
        f.cmdModificar.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal("ZONA VEINTICUATRO", CStr(Ejecutar("SELECT RTRIM(DESZONA) FROM ZONA WHERE NUMZONA = 'Z24'")))
        f.Close()
        Ejecutar("DELETE FROM ZONA WHERE NUMZONA = 'Z24'")
    End Sub

    <Fact>
    Public Sub SucursalEligeLaZonaGuardadaEnZonaYLaMuestraAlVolver()
        Dim z As Zona = Abrir(Of Zona)("Maestros", "Zona")
        z.cmdNuevo.PerformClick()
        z.TextBox1.Text = "Z23"
        z.TextBox2.Text = "ZONA ESTE"
        z.TextBox3.Tag = 1
        z.cmdGrabar.PerformClick()
        z.Close()
        Dim f As Sucursal = Abrir(Of Sucursal)("Maestros", "Sucursal")
        f.cmdNuevo.PerformClick()
        f.TextBox1.Text = "S23"
        f.TextBox2.Text = "SUCURSAL ESTE"
        f.FlatComboBox1.SelectedIndex = f.FlatComboBox1.FindString("ZONA ESTE / PARAGUAY")
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Assert.Equal(Ejecutar("SELECT CODZONA FROM ZONA WHERE NUMZONA = 'Z23'"), Ejecutar("SELECT CODZONA FROM SUCURSAL WHERE NUMSUCURSAL = 'S23'"))
        f.Close()
        f = Abrir(Of Sucursal)("Maestros", "Sucursal")
        Buscar("SUCURSAL ESTE")
        f.cmdBuscar.PerformClick()
        Assert.StartsWith("ZONA ESTE / ", f.FlatComboBox1.Text)
        f.Close()
        Ejecutar("DELETE FROM SUCURSAL WHERE NUMSUCURSAL = 'S23'")
        Ejecutar("DELETE FROM ZONA WHERE NUMZONA = 'Z23'")
    End Sub

    <Fact>
    Public Sub CategoriaSalarialSeGuardaSeBuscaSeModificaSeInformaYSeElimina()
        Dim f As CategoriaSalario = Abrir(Of CategoriaSalario)("Maestros", "Categoria Salarial")
        f.cmdNuevo.PerformClick()
        f.TextBox1.Text = "CS8"
        f.TextBox2.Text = "CATEGORIA OCHO"
        f.TextBox2.Focus()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un Importe", MDI.lblMensaje.Text)
        f.TxtMoneda1.Text = "2500000"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Buscar("CATEGORIA OCHO")
        f.cmdBuscar.PerformClick()
        Assert.Equal("CS8", f.TextBox1.Text)
        Assert.Equal(2500000D, CDec(f.TxtMoneda1.TxtMonedaBase))
        f.cmdModificar.PerformClick()
        f.TxtMoneda1.Text = "2600000"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.cmdReporte.PerformClick()
        Assert.Contains(Informe(), Function(r) r.Contains("CATEGORIA OCHO") AndAlso r.Contains("2600000"))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM CATEGORIASALARIAL WHERE NUMCATEGORIA = 'CS8'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub CategoriaSueldoSeGuardaSeBuscaSeModificaSeInformaYSeElimina()
        Dim f As CategoriaSueldo = Abrir(Of CategoriaSueldo)("Maestros", "Categoria Sueldo")
        f.cmdNuevo.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un código", MDI.lblMensaje.Text)
        f.TextBox1.Text = "CQ8"
        f.TextBox2.Text = "SUELDO OCHO"
        f.TxtMoneda1.Text = "3100000"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Buscar("CQ8")
        f.cmdBuscar.PerformClick()
        Assert.Equal("SUELDO OCHO", f.TextBox2.Text)
        Assert.Equal(3100000D, CDec(f.TxtMoneda1.TxtMonedaBase))
        f.cmdModificar.PerformClick()
        f.TextBox2.Text = "SUELDO OCHO BIS"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.cmdReporte.PerformClick()
        Assert.Contains(Informe(), Function(r) r.Contains("SUELDO OCHO BIS") AndAlso r.Contains("3100000"))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM CATEGORIASALARIO WHERE NUMCATEGORIA = 'CQ8'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub GrupoSanguineoSeGuardaSeBuscaSeModificaSeInformaYSeElimina()
        Dim f As GrupoSanguineo = Abrir(Of GrupoSanguineo)("Maestros", "Grupo Sanguíneo")
        f.cmdNuevo.PerformClick()
        f.TextBox1.Text = "G8"
        f.TextBox2.Focus()
        Assert.Equal("Código Nuevo!!!", MDI.lblMensaje.Text)
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese una Descripción", MDI.lblMensaje.Text)
        f.TextBox2.Text = "AB OCHO"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Buscar("AB OCHO")
        f.cmdBuscarCodigo.PerformClick()
        Assert.Equal("G8", f.TextBox1.Text)
        f.cmdModificar.PerformClick()
        f.TextBox2.Text = "AB OCHO NEG"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Pulsar(f.cmdReporte)
        Assert.Contains(Informe(), Function(r) r.Contains("G8") AndAlso r.Contains("AB OCHO NEG"))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM GRUPOSANGUINEO WHERE NUMGRUPOSAN = 'G8'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub TipoAnalisisSeGuardaSeBuscaSeModificaYSeElimina()
        Dim f As TipoAnalisis = Abrir(Of TipoAnalisis)("Maestros", "Tipo de Analisis")
        f.cmdNuevo.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un código", MDI.lblMensaje.Text)
        f.TextBox1.Text = "TA8"
        f.TextBox2.Text = "HEMOGRAMA OCHO"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Buscar("HEMOGRAMA OCHO")
        f.cmdBuscarCodigo.PerformClick()
        Assert.Equal("TA8", f.TextBox1.Text)
        f.cmdModificar.PerformClick()
        f.TextBox2.Text = "HEMOGRAMA COMPLETO"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal("HEMOGRAMA COMPLETO", CStr(Ejecutar("SELECT DESCRIPCION FROM TIPOANALISIS WHERE NUMTIPOANALISIS = 'TA8'")))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM TIPOANALISIS WHERE NUMTIPOANALISIS = 'TA8'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub AnalisisClinicoSeGuardaParaUnEmpleadoSeInformaSeModificaYSeElimina()
        Empleado(8010, "LUIS ANALISIS", #3/1/2020#, 3000000)
        Ejecutar("INSERT INTO TIPOANALISIS(CODTIPOANALISIS, NUMTIPOANALISIS, DESCRIPCION, CODEMPRESA) VALUES (8010, 'TA80', 'GLUCEMIA', 1)")
        Dim f As AnalisisClinico = Abrir(Of AnalisisClinico)("Maestros", "Analisis Clinico")
        f.cmdNuevo.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un código", MDI.lblMensaje.Text)
        f.TextBox1.Text = "8010"
        f.TextBox2.Text = "TA80"
        f.Fecha1.Text = "05/06/2031"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Buscar("TA80")
        f.cmdBuscarCodigo.PerformClick()
        Assert.Equal("8010", f.TextBox1.Text)
        Assert.Equal("05/06/2031", f.Fecha1.Text)
        f.cmdReporte.PerformClick()
        Assert.Contains(Informe(), Function(r) r.Contains("8010") AndAlso r.Contains("GLUCEMIA") AndAlso r.Contains("05/06/2031"))
        f.cmdModificar.PerformClick()
        f.Fecha1.Text = "06/06/2031"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal(#6/6/2031#, CDate(Ejecutar("SELECT FECHAANALISIS FROM ANALISISCLINICO WHERE CODEMPLEADO = 8010")))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM ANALISISCLINICO WHERE CODEMPLEADO = 8010")))
        f.Close()
    End Sub

    <Fact>
    Public Sub AnalisisClinicoEliminaElRegistroBuscadoYNoElRecorrido()
        Empleado(8011, "ANA RECORRIDA", #3/1/2020#, 3000000)
        Empleado(8012, "ANA BUSCADA", #3/1/2020#, 3000000)
        Ejecutar("INSERT INTO TIPOANALISIS(CODTIPOANALISIS, NUMTIPOANALISIS, DESCRIPCION, CODEMPRESA) VALUES (8011, 'TA81', 'HEMOGRAMA', 1)")
        Ejecutar("INSERT INTO ANALISISCLINICO(CODANALISISCLINICO, CODTIPOANALISIS, CODEMPLEADO, FECHAANALISIS, CODEMPRESA) VALUES (8011, 8011, 8011, '05/06/2031', 1)")
        Ejecutar("INSERT INTO ANALISISCLINICO(CODANALISISCLINICO, CODTIPOANALISIS, CODEMPLEADO, FECHAANALISIS, CODEMPRESA) VALUES (8012, 8011, 8012, '05/06/2031', 1)")
        Dim f As AnalisisClinico = Abrir(Of AnalisisClinico)("Maestros", "Analisis Clinico")
        f.cmdPrimero.PerformClick()
        For n As Integer = 0 To 500
            If f.TextBox1.Text = "8011" Then Exit For
            f.cmdSiguiente.PerformClick()
        Next
        Assert.Equal("8011", f.TextBox1.Text)
        Buscar("ANA BUSCADA")
        f.cmdBuscarCodigo.PerformClick()
        Assert.Equal("8012", f.TextBox1.Text)
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM ANALISISCLINICO WHERE CODEMPLEADO = 8012")))
        Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM ANALISISCLINICO WHERE CODEMPLEADO = 8011")))
        f.Close()
    End Sub

    <Fact>
    Public Sub FeriadoSeGuardaNoSeRepiteSeModificaSeInformaYSeElimina()
        Dim f As Feriados = Abrir(Of Feriados)("Maestros", "Feriados")
        f.cmdNuevo.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese una Fecha...", MDI.lblMensaje.Text)
        f.Fecha1.Text = "15/08/2031"
        f.TextBox2.Text = "FUNDACION OCHO"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        f.cmdNuevo.PerformClick()
        f.Fecha1.Focus()
        f.Fecha1.Text = "15/08/2031"
        f.TextBox2.Focus()
        Assert.Equal("Fecha de Feriado ya existe con el mismo Año...", MDI.lblMensaje.Text)
        f.cmdCancelar.PerformClick()
        Buscar("FUNDACION OCHO")
        f.cmdBuscar.PerformClick()
        Assert.Equal("15/08/2031", f.Fecha1.Text)
        f.cmdModificar.PerformClick()
        f.TextBox2.Text = "FUNDACION OCHO BIS"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.cmdReporte.PerformClick()
        Assert.Contains(Informe(), Function(r) r.Contains("15/08/2031") AndAlso r.Contains("FUNDACION OCHO BIS"))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM FERIADOS WHERE DESFERIADO LIKE 'FUNDACION OCHO%'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub EscalaDeVacacionesSeGuardaSeBuscaSeModificaSeInformaYSeElimina()
        Dim f As EscalaVacaciones = Abrir(Of EscalaVacaciones)("Maestros", "Escala de Vacaciones")
        f.cmdNuevo.PerformClick()
        f.NumericUpDown1.Value = 40
        f.NumericUpDown2.Value = 35
        f.NumericUpDown3.Value = 30
        f.cmdGrabar.PerformClick()
        Assert.Equal("El hasta debe ser mayor al desde", MDI.lblMensaje.Text)
        f.NumericUpDown2.Value = 45
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Buscar("40 a 45")
        f.cmdBuscar.PerformClick()
        Assert.Equal(30D, f.NumericUpDown3.Value)
        f.cmdModificar.PerformClick()
        f.NumericUpDown3.Value = 32
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.cmdReporte.PerformClick()
        Assert.Contains(Informe(), Function(r) r.SequenceEqual({"40", "45", "32"}))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM ESCALAVACACIONES WHERE DESDE = 40")))
        f.Close()
    End Sub

    <Fact>
    Public Sub SalarioMinimoSeGuardaEnSuMonedaSeModificaSeInformaYSeElimina()
        Dim f As SalariosMinimos = Abrir(Of SalariosMinimos)("Maestros", "Salarios Minimos")
        f.cmdNuevo.PerformClick()
        f.Fecha1.Text = "01/01/2031"
        f.Fecha2.Text = "31/12/2031"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese una Moneda", MDI.lblMensaje.Text)
        f.TextBox1.Focus()
        f.TextBox1.Text = "1"
        f.TxtMoneda1.Focus()
        Assert.Equal("GUARANIES", f.Label4.Text)
        f.TxtMoneda1.Text = "2800000"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Buscar("01/01/2031")
        f.cmdBuscar.PerformClick()
        Assert.Equal("31/12/2031", f.Fecha2.Text)
        Assert.Equal(2800000D, CDec(f.TxtMoneda1.TxtMonedaBase))
        f.cmdModificar.PerformClick()
        f.TxtMoneda1.Text = "2900000"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.cmdReporte.PerformClick()
        Assert.Contains(Informe(), Function(r) r.Contains("01/01/2031") AndAlso r.Contains("GUARANIES") AndAlso r.Contains("2900000"))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM SALARIOSMINIMOS WHERE IMPORTE = 2900000")))
        f.Close()
    End Sub

    <Fact>
    Public Sub TipoDePagoSeGuardaConSuCuentaSeModificaSeInformaYSeElimina()
        Ejecutar("INSERT INTO PLANCUENTAS(CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE, CODEMPRESA) VALUES (8001, '1010108', 'BANCO OCHO', 1, 1)")
        Dim f As TipoPago = Abrir(Of TipoPago)("Maestros", "Tipo de Forma de Pago")
        f.cmdNuevo.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("El Código no puede quedar en blanco", f.WinPopup1.WinPopupMensaje)
        f.TextBox2.Text = "TP8"
        f.TextBox3.Text = "TRANSFERENCIA OCHO"
        f.TxtConta1.Cuenta = "1010108"
        f.Si.Checked = True
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", f.WinPopup1.WinPopupMensaje)
        Buscar("TRANSFERENCIA OCHO")
        f.cmdBuscar.PerformClick()
        Assert.Equal("BANCO OCHO", f.Label4.Text)
        Assert.True(f.Si.Checked)
        f.cmdModificar.PerformClick()
        f.TextBox3.Text = "TRANSFERENCIA OCHO BIS"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", f.WinPopup1.WinPopupMensaje)
        f.cmdReporte.PerformClick()
        Assert.Contains(Informe(), Function(r) r.Contains("TRANSFERENCIA OCHO BIS") AndAlso r.Contains("BANCO OCHO") AndAlso r.Contains("SI"))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", f.WinPopup1.WinPopupMensaje)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM TIPOPAGO WHERE NUMTIPOPAGO = 'TP8'")))
        f.Close()
    End Sub

    <Fact>
    Public Sub DiasHabilesSeGuardanUnaVezPorMesSeModificanSeInformanYSeEliminan()
        Dim f As DiasHabilesMes = Abrir(Of DiasHabilesMes)("Maestros", "Dias Hábiles por Mes")
        f.cmdNuevo.PerformClick()
        f.NumericUpDown1.Value = 2008
        f.NumericUpDown2.Value = 8
        f.NumericUpDown3.Value = 0
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese los días hábiles", MDI.lblMensaje.Text)
        f.NumericUpDown3.Value = 21
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        f.cmdNuevo.PerformClick()
        f.NumericUpDown1.Value = 2008
        f.NumericUpDown2.Value = 8
        f.NumericUpDown3.Value = 20
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ya existe un registro para este año y para este mes", MDI.lblMensaje.Text)
        f.cmdCancelar.PerformClick()
        Buscar("8/2008")
        f.cmdBuscar.PerformClick()
        Assert.Equal(21D, f.NumericUpDown3.Value)
        f.cmdModificar.PerformClick()
        f.NumericUpDown3.Value = 22
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        f.cmdReporte.PerformClick()
        Assert.Contains(Informe(), Function(r) r.SequenceEqual({"2008", "8", "22"}))
        Confirmar()
        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM DIASHABILESPORMES WHERE ANUAL = 2008")))
        f.Close()
    End Sub

    <Fact>
    Public Sub DireccionReiwinQuedaEnLaConfiguracion()
        Dim f As DireccionReiwin = Abrir(Of DireccionReiwin)("Maestros", "Madre")
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "reiwin8")
        f.TextBox1.Text = carpeta
        f.cmdAceptar.PerformClick()
        Assert.Equal("Direccion Registrada", MDI.lblMensaje.Text)
        Assert.Equal(carpeta, Principal.REIWIN)
        Dim otra As DireccionReiwin = Abrir(Of DireccionReiwin)("Maestros", "Madre")
        Assert.Equal(carpeta, otra.TextBox1.Text)
        otra.cmdCancelar.PerformClick()
    End Sub

    <Fact>
    Public Sub CotizacionesDeUnRangoDeFechas()
        Ejecutar("INSERT INTO COTIZACION(FECHAMOVIMIENTO, CODMONEDA, FACTORVENTA, FACTORCOBRO, CODEMPRESA) VALUES ('10/03/2031', 2, 7300, 7250, 1)")
        Ejecutar("INSERT INTO COTIZACION(FECHAMOVIMIENTO, CODMONEDA, FACTORVENTA, FACTORCOBRO, CODEMPRESA) VALUES ('10/04/2031', 2, 7400, 7350, 1)")
        Dim f As RangoMonedaCotizacion = Abrir(Of RangoMonedaCotizacion)("Maestros", "Rango de Monedas y Cotizaciones")
        f.Fecha1.Text = "31/03/2031"
        f.Fecha2.Text = "01/03/2031"
        f.cmdMostrar.PerformClick()
        Assert.Equal("La fecha desde debe ser Menor", MDI.lblMensaje.Text)
        f.Fecha1.Text = "01/03/2031"
        f.Fecha2.Text = "31/03/2031"
        f.cmdMostrar.PerformClick()
        Dim filas As List(Of String()) = Informe()
        Assert.Contains(filas, Function(r) r.Contains("10/03/2031") AndAlso r.Contains("7300"))
        Assert.DoesNotContain(filas, Function(r) r.Contains("10/04/2031"))
        f.Close()
    End Sub

    <Fact>
    Public Sub ListadoDeCuentasSoloDeLosQueTienenCuenta()
        Empleado(8001, "ANA CUENTA", #5/5/2019#, 3000000)
        Empleado(8002, "JUAN SINCUENTA", #5/6/2019#, 3100000)
        Ejecutar("UPDATE EMPLEADO SET NROCUENTA = '800100' WHERE CODEMPLEADO = 8001")
        Dim f As RangoListadoCuenta = Abrir(Of RangoListadoCuenta)("Maestros", "Listado de Cuenta Bancaria")
        f.Fecha1.Text = "01/05/2019"
        f.Fecha2.Text = "31/05/2019"
        f.RadioButton2.Checked = True
        f.cmdMostrar.PerformClick()
        Dim filas As List(Of String()) = Informe()
        Assert.Contains(filas, Function(r) r.Contains("8001") AndAlso r.Contains("800100") AndAlso r.Contains("3000000"))
        Assert.DoesNotContain(filas, Function(r) r.Contains("8002"))
        f.Close()
    End Sub

    <Fact>
    Public Sub CumpleanosDelRangoDeFechas()
        Empleado(8003, "EVA JULIO", #1/2/2020#, 3000000)
        Empleado(8004, "PIA AGOSTO", #1/2/2020#, 3000000)
        Ejecutar("UPDATE EMPLEADO SET FECHANACIMIENTO = '14/07/1990' WHERE CODEMPLEADO = 8003")
        Ejecutar("UPDATE EMPLEADO SET FECHANACIMIENTO = '14/08/1990' WHERE CODEMPLEADO = 8004")
        Dim f As RangoEmpleadoCumple = Abrir(Of RangoEmpleadoCumple)("Maestros", "Listado de Empleado por Fecha de Nacimiento")
        f.Fecha1.Text = "10/07/2031"
        f.Fecha2.Text = "20/07/2031"
        f.cmdMostrar.PerformClick()
        Dim filas As List(Of String()) = Informe()
        Assert.Contains(filas, Function(r) r.Contains("8003") AndAlso r.Contains("14/07/1990"))
        Assert.DoesNotContain(filas, Function(r) r.Contains("8004"))
        f.Close()
    End Sub

    <Fact>
    Public Sub GrupoSanguineoSeAuditaComoGrupoSanguineo()
        Dim g As New SentGrupoSanguineo.GrupoSanguineo
        Assert.True(g.Insertar("G9", "O NUEVE", 1, 18))
        Dim codigo As Long = CLng(Ejecutar("SELECT CODGRUPOSAN FROM GRUPOSANGUINEO WHERE NUMGRUPOSAN = 'G9'"))
        Assert.True(g.Modificar(codigo, "G9", "O NUEVE NEG", 1, 18))
        Assert.True(g.Eliminar(codigo, "G9", "O NUEVE NEG", 1, 18))
        Assert.Equal(3, CInt(Ejecutar("SELECT COUNT(*) FROM AUDITORIATABLAS WHERE TABLA = 'GrupoSanguineo' AND NUMCODIGO = 'G9'")))
    End Sub

End Class
