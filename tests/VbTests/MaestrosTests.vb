''' <summary>The master-data screens and simple listings, each opened from the main menu.</summary>
Public Class MaestrosTests

    ''' <summary>Answers the dialog of type T that the next click opens, from a timer started before it.</summary>
    Private Shared Sub AlAbrirse(Of T As Form)(ByVal accion As Action(Of T))
        Dim reloj As New Timer With {.Interval = 100}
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

End Class
