Imports System.Reflection

''' <summary>Payroll movements, clock imports and corrections, opened from the main menu.</summary>
Public Class MovimientosTests

    ''' <summary>Leaves a control as the user does, so its Validated handler runs.</summary>
    Private Shared Sub Validar(ByVal control As Control)
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    Private Shared Sub Pulsar(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The texts of the message boxes the screens opened, each answered with Yes (or OK).</summary>
    Private Shared ReadOnly Dialogos As New List(Of String)

    Private Shared Sub Responder()
        Dialogos.Clear()
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.Modal Then
                                       Dim campo As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       Dim texto As String = If(campo IsNot Nothing, CStr(campo.GetValue(f)), "")
                                       Dialogos.Add(f.Text & ": " & texto)
                                       Console.WriteLine("DIALOGO " & f.Text & ": " & Left(texto, 1500))
                                       f.DialogResult = DialogResult.Yes
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    Private Shared Sub Linea(ByVal f As Movimiento, ByVal empleado As String, ByVal importe As String)
        f.TextBox4.Text = empleado
        Validar(f.TextBox4)
        f.TxtMoneda5.Text = importe
        Pulsar(f.Volcar2)
    End Sub

    Private Shared Function Importes(ByVal codmovi As Long) As String
        Dim dt As DataTable = New SentMovimiento.Movimiento().DsRecorrerDetalle(codmovi)
        Return String.Join(";", dt.Rows.Cast(Of DataRow).Select(Function(r) r("NUMEMPLEADO").ToString.Trim & "=" & CDec(r("IMPORTE")).ToString("0")))
    End Function

    <Fact>
    Public Sub MovimientoConDosLineasSeGuardaSeLeeSeModificaYSeElimina()
        Empleado(10001, "ANA", #1/1/2020#, 3000000D)
        Empleado(10002, "BETO", #1/1/2020#, 2500000D)
        Responder()
        Dim f As Movimiento = Abrir(Of Movimiento)("Movimientos", "Carga de Movimientos")
        f.cmdNuevo.PerformClick()
        Dim numero As String = f.TextBox1.Text
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un Tipo de Movimiento", MDI.lblMensaje.Text)
        f.TextBox2.Text = "23"
        Validar(f.TextBox2)
        f.TxtMoneda2.Text = "1"
        Linea(f, "10001", "150.000")
        Linea(f, "10002", "200.000")
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", MDI.lblMensaje.Text)
        Dim codmovi As Long = Principal.funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", numero, EmpCodigo)
        Assert.Equal("10001=150000;10002=200000", Importes(codmovi))
        f.Close()

        ' A new screen shows the last movement, and it is changed there: a third line.
        Empleado(10003, "CARLA", #1/1/2020#, 2000000D)
        f = Abrir(Of Movimiento)("Movimientos", "Carga de Movimientos")
        Assert.Equal(numero, f.TextBox1.Text)
        Assert.Equal("23", f.TextBox2.Text)
        f.cmdModificar.PerformClick()
        Linea(f, "10003", "50.000")
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", MDI.lblMensaje.Text)
        Assert.Equal("10001=150000;10002=200000;10003=50000", Importes(codmovi))
        Assert.Empty(Dialogos)

        f.cmdEliminar.PerformClick()
        Assert.Equal("Registro Eliminado", MDI.lblMensaje.Text)
        Assert.Equal(1, Dialogos.Count)
        Assert.Equal("", Importes(codmovi))
        Assert.Equal(0L, Principal.funcion.Validar_Tabla("CODMOVI", "MOVISUELDO", "NUMMOVI", numero, EmpCodigo))
        f.Close()
    End Sub

End Class
