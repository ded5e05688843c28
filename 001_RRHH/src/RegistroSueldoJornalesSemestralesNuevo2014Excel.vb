' Exports a semiannual wages register to an Excel file, for a chosen year, employer number, branch
' and optional employee-number range. The Validated handlers look up each typed code and show its
' description in a label, and both branch handlers keep the second branch box equal to the first.
' Validaciones checks the inputs, and ArmarCondicion writes an SQL filter fragment into the shared
' condiciones field. infSueldosJornalesSemestrales sets canDecimales and then runs InformeExcel,
' which reads both fields, so the filter and the decimal count must be set before it runs.
Imports VB = Microsoft.VisualBasic

Partial Public Class RegistroSueldoJornalesSemestralesNuevo2014Excel
    Inherits System.Windows.Forms.Form

    Dim condiciones As String
    Dim canDecimales As Integer
    Private SentEmpleado As SentEmpleado.Empleado
    Dim dt As DataTable

    Friend WithEvents cmdMostrar As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents dlExportar As System.Windows.Forms.SaveFileDialog
    Friend WithEvents FlatComboBox1 As vbWindowsUI.FlatComboBox

    ''' <summary>
    ''' The Up and Down arrows move focus between the boxes, and setting Handled stops the key's
    ''' default processing.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' The lookup result, built from the EMPLEADO table for the current company, is passed
        ' straight to Mensaje.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox3, Label12, "CODEMPLEADO", "EMPLEADO", "RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "NUMEMPLEADO", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox4, Label13, "CODEMPLEADO", "EMPLEADO", "RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "NUMEMPLEADO", EmpCodigo))
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox9, Label22, "CODSUCURSAL", "SUCURSAL", "RTRIM(DESSUCURSAL)", "NUMSUCURSAL", EmpCodigo))
        ' Copying the first branch and its description makes both branch boxes name the same
        ' branch.
        TextBox10.Text = TextBox9.Text
        Label21.Text = Label22.Text
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdMostrar, TextBox10, Label21, "CODSUCURSAL", "SUCURSAL", "RTRIM(DESSUCURSAL)", "NUMSUCURSAL", EmpCodigo))
        ' Whatever was typed here is replaced by the first branch box, so the second box can never
        ' differ from it.
        TextBox10.Text = TextBox9.Text
        Label21.Text = Label22.Text
    End Sub

    Function Validaciones() As Boolean
        If TextBox1.Text.Trim.Length = 0 Then Mensaje("Especifique el Año...") : TextBox1.Focus() : Return False

        ' The string is passed to the IsDate test as text, so an entry that cannot form a
        ' date reaches the message below.
        If IsDate("01/01/" & TextBox1.Text) = False Then Mensaje("Año no válido...") : TextBox1.Focus() : Return False

        ' A shorter entry such as 201 still forms a valid date, so it is rejected separately.
        If TextBox1.Text.Trim.Length() <> 4 Then Mensaje("Año no válido...") : TextBox1.Focus() : Return False

        ' The order of the range is checked only when both ends are filled in, and a single end
        ' needs no check.
        If TextBox3.Text.Trim.Length() <> 0 And TextBox4.Text.Trim.Length() <> 0 Then

            If IsNumeric(TextBox3.Text) = True And IsNumeric(TextBox4.Text) = True Then

                ' A numeric comparison avoids text ordering: from 9 and to 10 passes here,
                ' although "9" sorts after "10" as text.
                If Val(TextBox3.Text) > Val(TextBox4.Text) Then Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....") : TextBox4.Focus() : Return False

            Else

                If TextBox3.Text > TextBox4.Text Then Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....") : TextBox4.Focus() : Return False

            End If
        End If

        If TextBox9.Text = "" Then Mensaje("Ingrese la Sucursal") : TextBox9.Focus() : Return False
        ' The second branch box is synced again here in case the handlers did not run.
        If TextBox9.Text <> TextBox10.Text Then TextBox10.Text = TextBox9.Text

        Return True
    End Function

    Private Sub CargarCombo()
        dt.Rows.Clear()
        dt = SentEmpleado.SucursalPatronal(EmpCodigo, 1)
        ' The combo is bound only when rows come back, and otherwise it keeps its earlier source.
        If dt.Rows.Count > 0 Then
            FlatComboBox1.DataSource = dt
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"
        End If
    End Sub

    ''' <summary>
    ''' Each piece starts with " AND " so it can be appended to a query that already has a WHERE
    ''' clause, and single quotes are doubled. For example, from "10" with an empty to gives " AND
    ''' E.NUMEMPLEADO &gt;='10'". The bounds are compared as quoted text.
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciones = ""
        If TextBox3.Text.Trim.Length > 0 And TextBox4.Text.Trim.Length > 0 Then
            condiciones = condiciones + " AND E.NUMEMPLEADO >='" + TextBox3.Text.Trim.Replace("'", "''") + "' AND E.NUMEMPLEADO <='" + TextBox4.Text.Trim.Replace("'", "''") + "'"
        End If
        If TextBox3.Text.Trim.Length() = 0 And TextBox4.Text.Trim.Length() > 0 Then
            condiciones = condiciones + " AND E.NUMEMPLEADO <='" + TextBox4.Text.Trim.Replace("'", "''") + "'"
        End If
        If TextBox3.Text.Trim.Length() > 0 And TextBox4.Text.Trim.Length() = 0 Then
            condiciones = condiciones + " AND E.NUMEMPLEADO >='" + TextBox3.Text.Trim.Replace("'", "''") + "'"
        End If

    End Sub

    Private Sub infSueldosJornalesSemestrales()
        Ver = New VerInformes
        ' A currency with zero decimals in the MONEDA table makes the report use none, and any
        ' other value uses CANDECIMALESIMPORTE.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then canDecimales = 0 Else canDecimales = CANDECIMALESIMPORTE
        InformeExcel()
    End Sub

    Private Sub InformeExcel()
        Dim dir As String = ""

        If dlExportar.ShowDialog() = DialogResult.OK Then dir = dlExportar.FileName

        ' Cancelling the dialog leaves dir empty, which ends the export with a message.
        If dir = "" Then Mensaje("No ha Seleccionado directorio para exportar") : Exit Sub

        Dim ds As New DataSet

        Dim aListWidth As Integer = 0

        ' The employer number comes from the combo's displayed text, while the branch is passed as
        ' the Tag of its box, not its text.
        ds = informe.InfRegistroSueldoJornalesSemestralesAnualCOPIAexcel(FlatComboBox1.Text.Trim, condiciones, SUELDO, IPS, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, DIASLABORALES, REPOSO, HORASEXTRAS30, AGUINALDOPROPORCIONAL, VACACIONESPROPORCIONALES, canDecimales, TextBox1.Text, TextBox9.Tag, TextBox2.Text)

        ' The fetched DataSet and the chosen path go to CreaObjetoExcel.
        CreaObjetoExcel(ds, dir)

    End Sub

End Class
