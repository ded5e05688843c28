''' <summary>
''' Builds a report of pending vacation days, filtered by an employee-number range and an IPS
''' entry-date range. The two employee boxes accept only characters found in StringCadena, and '*'
''' in either box opens an employee search that fills the number, key and name. Clicking cmdMostrar
''' first rebuilds the shared condiciones string with ArmarCondicion and then runs
''' infDíaspendientesvacaciones, which passes that string to the data query and shows the result in
''' a maximized viewer. Enter moves focus along Fecha1, Fecha2, TextBox1, TextBox2 and then
''' cmdMostrar.
''' </summary>
Public Class DíasPendientesVacaciones

    ''' <summary>
    ''' Holds a chain of AND clauses, or "" when no filter is entered. ArmarCondicion overwrites it
    ''' on every click, so values from an earlier run never carry over.
    ''' </summary>
    Dim condiciones As String = ""
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Codigo As Short = Asc(e.KeyChar)
        ' A key missing from StringCadena sets Codigo to 0, which marks the key handled at the end
        ' so it never reaches the box.
        If InStr(StringCadena, Chr(Codigo)) = 0 Then
            Codigo = 0
        Else
            If Codigo = 13 Then
                TextBox2.Focus()
            End If
            ' On '*' (code 42), a nonzero Campo_clave_tablas after the search means a row was
            ' chosen. The key goes into Tag, the employee number into Text, and the surname and
            ' name into Label2.
            If Codigo = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If

                ' The '*' itself is always suppressed, whether or not a row was picked.
                Codigo = 0
            End If
        End If
        If Codigo = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub DíasPendientesVacaciones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Limpiar runs before Texto, so the caption labels are set after the fields are cleared.
        Limpiar()
        Texto()
        Me.Fecha1.Focus()
    End Sub
    Private Sub Texto()
        Label1.Text = "Desde Empleado"
        Label5.Text = "Desde Fecha Ingreso IPS"
        Label6.Text = "Hasta Fecha Ingreso IPS"

        Label3.Text = "Hasta Empleado"
        Fecha1.Focus()
    End Sub
    Private Sub Limpiar()
        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""
        Me.Label4.Text = ""
        Me.Label2.Text = ""
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Fecha1.Focus()
    End Sub

    Private Sub infDíaspendientesvacaciones()

        Ver = New VerInformes
        reporte = New Reportes.InfDiaspendientesvacaciones
        ' The two caption arguments join number and name with two spaces, for example "100  SMITH
        ' JOHN". An empty range end still sends the two spaces.
        reporte.SetDataSource(informe.infRegistroDíaspendientesvacaciones(TextBox1.Tag, condiciones, EmpCodigo, Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox1.Text + "  " + Label2.Text, TextBox2.Text + "  " + Label4.Text))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte

        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Function TextoSql(ByVal valor As String) As String
        ' Doubles each apostrophe so the value stays inside a quoted literal, for example O'Neil
        ' becomes O''Neil.
        Return Replace(valor, "'", "''")
    End Function

    Private Sub ArmarCondicion()
        ' The employee numbers are compared as quoted text, not as numbers. Entering "100" and
        ' "250" yields >= '100' AND <= '250'. Either end may be blank, which gives a one-sided
        ' bound, and two blanks add no employee clause.
        condiciones = ""
        If TextBox1.Text.Trim.Length > 0 And TextBox2.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO >='" & TextoSql(TextBox1.Text.Trim) & "'" & " AND E.NUMEMPLEADO <='" & TextoSql(TextBox2.Text.Trim) & "'"
        ElseIf TextBox1.Text.Trim.Length = 0 And TextBox2.Text.Trim.Length > 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO <='" & TextoSql(TextBox2.Text.Trim) & "'"
        ElseIf TextBox1.Text.Trim.Length > 0 And TextBox2.Text.Trim.Length = 0 Then
            condiciones = condiciones & " AND E.NUMEMPLEADO >='" & TextoSql(TextBox1.Text.Trim) & "'"
        End If

        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' Each date is widened to cover the whole day: the start at 00:00:00 and the end at
            ' 23:59:59.
            condiciones = condiciones & "AND E.FECHAINGRESOIPS  >= CAST('" & TextoSql(Fecha1.FechaCadena) & " 00:00:00 ' AS DATETIME)" & " AND E.FECHAINGRESOIPS <= CAST('" & TextoSql(Fecha2.FechaCadena) & " 23:59:59 ' AS DATETIME) "
        ElseIf Fecha1.FechaCadena <> "" And Fecha2.FechaCadena = "" Then
            condiciones = condiciones & "AND E.FECHAINGRESOIPS >= CAST('" & TextoSql(Fecha1.FechaCadena) & " 00:00:00 ' AS DATETIME) "
        ElseIf Fecha1.FechaCadena = "" And Fecha2.FechaCadena <> "" Then
            condiciones = condiciones & "AND E.FECHAINGRESOIPS <= CAST('" & TextoSql(Fecha2.FechaCadena) & " 23:59:59 ' AS DATETIME) "
        End If
    End Sub

    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        ' condiciones must be rebuilt before the report reads it. Otherwise the report would use
        ' the filter from the previous click.
        ArmarCondicion()
        infDíaspendientesvacaciones()
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Codigo As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Codigo)) = 0 Then
            Codigo = 0
        Else
            If Codigo = 13 Then
                ' Enter in the upper bound moves focus to the show button, which ends the focus
                ' chain.
                cmdMostrar.Focus()
            End If
            If Codigo = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                Codigo = 0
            End If
        End If
        If Codigo = 0 Then e.Handled = True

    End Sub

    Private Sub Fecha1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        ' Unlike the employee boxes, the date boxes filter no keys, so a '*' here is not marked
        ' handled.
        Dim Codigo As Short = Asc(e.KeyChar)
        If Codigo = 13 Then
            Fecha2.Focus()
        End If
        If Codigo = 42 Then
            ' '*' displays the control's own Mensaje text through Mensaje.
            Mensaje(Fecha1.Mensaje, Nothing)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim Codigo As Short = Asc(e.KeyChar)
        If Codigo = 13 Then
            ' Enter in the end date sends focus back to the first employee box.
            TextBox1.Focus()
        End If
        If Codigo = 42 Then
            Mensaje(Fecha2.Mensaje, Nothing)
        End If
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
