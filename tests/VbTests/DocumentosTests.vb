Imports System.Reflection
Imports System.Drawing
''' <summary>
''' The employee documents and salary detail screens (menu "Legajos"), opened from the menu and
''' driven as a user does, on employees 9500-9999 and dates in 2009.
''' </summary>
Public Class DocumentosTests
    Inherits Prueba

    <Fact>
    Public Sub DocumentoSeGuardaConImagenYTextoYVuelveAUnArchivo()
        Empleado(9500, "DOCUMENTO", #1/5/2009#, 2000000)
        Dim foto As String = IO.Path.Combine(IO.Path.GetTempPath(), "foto9500_" & Guid.NewGuid.ToString("N") & ".png")
        Using bmp As New Bitmap(4, 3)
            bmp.SetPixel(1, 1, Color.Red)
            bmp.Save(foto, Imaging.ImageFormat.Png)
        End Using
        Dim rtf As String = IO.Path.Combine(IO.Path.GetTempPath(), "doc9500_" & Guid.NewGuid.ToString("N") & ".rtf")
        Dim f As Documentos = Abrir(Of Documentos)("Legajos", "Documentos")
        f.TextBox1.Text = "9500"
        f.TextBox1.Tag = 9500
        LegajosTests.Clic(f.Volcar2)
        Assert.Equal("Ingrese una observación", MDI.lblMensaje.Text)
        f.TextBox2.Text = "CONTRATO 2009"
        ' The picture, chosen in the viewer that a click on the picture opens.
        AlAbrirseDialogo(Sub(d)
                             RegistrosTests.GuardarComo(foto)
                             CType(d, frmImagen).cmdCargar.PerformClick()
                             d.Close()
                         End Sub)
        LegajosTests.Clic(f.PictureBox1)
        ' The text, written in the editor and saved where the save dialog is told.
        AlAbrirseDialogo(Sub(d)
                             Dim editor As Texto = CType(d, Texto)
                             editor.RichTextBox1.Text = "Contrato de trabajo firmado"
                             RegistrosTests.GuardarComo(rtf)
                             editor.MenuItem2.PerformClick()
                             editor.Close()
                         End Sub)
        LegajosTests.Clic(f.TextBox3)
        Assert.Equal(rtf, f.TextBox3.Text)
        LegajosTests.Clic(f.Volcar2)
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)

        Dim fila As DataRow = New SentDocumento.Documento().DsRecorrerDocumento(9500).Rows.Cast(Of DataRow).Single()
        Assert.Equal("CONTRATO 2009", fila("DESCRIPCION"))
        Assert.Equal(IO.File.ReadAllBytes(foto), CType(fila("IMAGEN"), Byte()))
        Assert.Contains("Contrato de trabajo firmado", System.Text.Encoding.ASCII.GetString(CType(fila("ARCHIVO"), Byte())))

        ' A click on the grid's row writes the stored picture and text back to files.
        Dim celda As Rectangle = f.dgDocumento.GetCellBounds(0, 0)
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.dgDocumento,
            {New MouseEventArgs(MouseButtons.Left, 1, celda.X + 2, celda.Y + 2, 0)})
        Assert.Equal("CONTRATO 2009", f.TextBox2.Text)
        Dim vuelta As String = IO.Path.GetTempPath() & "9500-" & CStr(fila("CODIGO")) & ".rtf"
        Assert.Equal(vuelta, f.TextBox3.Text)
        Assert.Equal(CType(fila("ARCHIVO"), Byte()), IO.File.ReadAllBytes(vuelta))
        Assert.True(IO.File.Exists(IO.Path.GetTempPath() & "9500.jpg"))
        Assert.NotNull(f.PictureBox1.Image)

        f.cmdReporte.PerformClick()
        Dim linea As Dictionary(Of String, String) = LegajosTests.Informe().Single(Function(r) r("NUMEMPLEADO") = "9500")
        Assert.Equal("CONTRATO 2009", linea("DESCRIPCION"))
        Assert.Equal("RTF", linea("CARCHIVO"))
        f.Close()
    End Sub

    <Fact>
    Public Sub ExtractoDelMesConSaldoDelEmpleado()
        Empleado(9501, "EXTRACTO", #1/5/2009#, 2000000)
        Empleado(9502, "OTRO", #1/5/2009#, 2500000)
        GeneracionDatos.Movimiento(1, #3/31/2009#, 9501, 2000000)
        GeneracionDatos.Movimiento(2, #3/10/2009#, 9501, 150000)
        GeneracionDatos.Movimiento(1, #3/31/2009#, 9502, 2500000)
        GeneracionDatos.Movimiento(1, #4/30/2009#, 9501, 2000000)
        Dim f As detalleSalario = Abrir(Of detalleSalario)("Legajos", "Salario - Detalle")
        f.Fecha1.ResetText()
        f.cmdGenerar.PerformClick()
        Assert.Equal("Ingrese una fecha", MDI.lblMensaje.Text)
        f.Fecha1.Text = "01/03/2009"
        f.Fecha2.Text = "31/03/2009"
        f.TextBox3.Text = "9501"
        f.TextBox4.Text = "9501"
        f.cmdGenerar.PerformClick()
        Dim filas As List(Of Dictionary(Of String, String)) = LegajosTests.Informe()
        Assert.Equal({"10/03/2009", "31/03/2009"}, filas.Select(Function(r) r("FECHA")).ToArray())
        Assert.All(filas, Sub(r) Assert.Equal("9501", r("NUMEMPLEADO")))
        Assert.Equal(150000D, CDec(filas(0)("DESCUENTO")))
        Assert.Equal(-150000D, CDec(filas(0)("SALDO")))
        Assert.Equal(2000000D, CDec(filas(1)("INGRESO")))
        Assert.Equal(1850000D, CDec(filas(1)("SALDO")))
        f.Close()
    End Sub

End Class
