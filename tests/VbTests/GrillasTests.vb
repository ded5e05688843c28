''' <summary>
''' The screens' line grids under Mono, entered and left as Tab does: a grid with no lines threw when
''' the focus left it, and the focus stayed in it.
''' </summary>
Public Class GrillasTests
    Inherits Prueba

    ''' <summary>
    ''' Enters the grid and presses Tab: no error, and the focus goes on. With lines, Mono's grid keeps
    ''' Tab for its cells (the focus is in its edit box): a click on the next field leaves it.
    ''' </summary>
    Private Sub EntrarYSalir(ByVal f As Form, ByVal grilla As DataGrid)
        grilla.Focus()
        f.SelectNextControl(grilla, True, True, True, True)
        If grilla.ContainsFocus Then
            Dim campo As Control = grilla
            Do
                campo = If(f.GetNextControl(campo, True), f.GetNextControl(Nothing, True))
            Loop While campo Is grilla OrElse grilla.Contains(campo) OrElse Not campo.CanSelect
            campo.Focus()
        End If
        Assert.False(grilla.ContainsFocus, grilla.Name & " kept the focus")
    End Sub

    <Theory>
    <InlineData("Legajos", "Legajo", "dgLegajo", False)>
    <InlineData("Legajos", "DivisiónEmpleado", "dgSalarios", False)>
    <InlineData("Legajos", "SucursalEmpleado", "dgSalarios", False)>
    <InlineData("Legajos", "Salarios", "dgSalarios", False)>
    <InlineData("Legajos", "Horario de Entrada/Salida", "dgHorario", False)>
    <InlineData("Legajos", "Dias Libres", "dgHorario", False)>
    <InlineData("Legajos", "Documentos", "dgDocumento", False)>
    <InlineData("Movimientos", "Carga de Movimientos", "dgDetalle", False)>
    <InlineData("Movimientos", "Carga de Movimientos", "dgDetalle", True)>
    <InlineData("Movimientos", "Obtener Marcación de Horario", "dgMarcacion", False)>
    <InlineData("Movimientos", "CorreccionRewin", "dgDetalle", False)>
    <InlineData("Movimientos", "CorreccionRewinDetalle", "dgDetalle", False)>
    <InlineData("Vacaciones", "CARGA DE VACACIONES DE EMPLEADOS", "dgCargaVacaciones", False)>
    <InlineData("Préstamos y liquidación final", "Cuotas", "dgDetalle", False)>
    <InlineData("Préstamos y liquidación final", "Cuotas", "dgDetalle", True)>
    <InlineData("Préstamos y liquidación final", "Cambio de Vencimiento", "dgDetalle", False)>
    <InlineData("Préstamos y liquidación final", "Liquidación Final", "dgDetalle", False)>
    Public Sub TabEntraYSaleDeLaGrillaVacia(ByVal grupo As String, ByVal titulo As String, ByVal grilla As String, ByVal nuevo As Boolean)
        ' An employee with no lines anywhere (not even a salary), for the screens that open on the first one.
        If CInt(Ejecutar("SELECT COUNT(*) FROM EMPLEADO WHERE CODEMPLEADO = 29001")) = 0 Then
            Empleado(29001, "GRILLAS", #3/1/2024#, 3000000)
            Ejecutar("DELETE FROM SALARIO WHERE CODEMPLEADO = 29001")
        End If
        Dim f As Form = Abrir(Of Form)(grupo, titulo)
        Try
            If nuevo Then CType(f.Controls.Find("cmdNuevo", True).Single(), Button).PerformClick()
            EntrarYSalir(f, CType(f.Controls.Find(grilla, True).Single(), DataGrid))
        Finally
            f.Close()
        End Try
    End Sub

End Class
