' Exports a yearly wage and salary register to an Excel file from a form where the user sets a
' year, optional employee and branch number ranges, and employer-number filters. Arrow keys move
' focus around the filter boxes in a fixed cycle, Enter advances, and typing an asterisk in the
' employee-to box opens an employee search. Validaciones checks the year and that each from value
' does not exceed its to value, while ArmarCondicion turns the filters into an SQL fragment kept
' in condiciones. infSueldosJornalesSemestrales picks the decimal count, then InformeExcel asks
' for a file, runs the report query with condiciones and writes the dataset through
' CreaObjetoExcel.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Data


Partial Public Class RegistroSueldoJornalesExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SQL filter fragment rebuilt by ArmarCondicion and read by InformeExcel, so it has to be
    ''' rebuilt after the filters change and before the export runs, or the query gets the previous
    ''' filter.
    ''' </summary>
    Dim condiciones As String
    ''' <summary>
    ''' Decimal places for amounts in the export: 0 when the currency MONEDA1 has DECIMALES of 0,
    ''' otherwise CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer

    ''' <summary>
    ''' TextBox1 holds the year, TextBox3 and TextBox4 the employee number from/to range with names
    ''' in Label12 and Label13, and TextBox9 and TextBox10 the branch from/to range with
    ''' descriptions in Label22 and Label21.
    ''' </summary>
    Friend WithEvents cmdMostrar As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress

        Select Case Asc(e.KeyChar)
            ' Enter (13) moves on to TextBox5.
            Case 13
                TextBox5.Focus()
            ' An asterisk (42) opens the employee search instead of being typed, and the chosen
            ' record comes back in the shared Campo_clave_tablas and Campo_numero_tablas values.
            Case 42
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                ' A key of 0 means nothing was picked, so the box and label keep their values and
                ' the asterisk is swallowed.
                If (Val(Campo_clave_tablas) = 0) Then
                    e.Handled = True
                    Exit Sub
                End If
                TextBox4.Text = Campo_numero_tablas
                ' Shows surname and first name for the picked key; the lookup returns "0" when no
                ' row matches, which is why the next line blanks the label.
                Me.Label13.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                If Me.Label13.Text = "0" Then Me.Label13.Text = ""
                ' Marks the asterisk handled so it does not land in the box after the number is
                ' filled in.
                e.Handled = True
        End Select

        ' A null character is swallowed whatever branch ran above.
        If Asc(e.KeyChar) = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress

        Select Case Asc(e.KeyChar)
            Case 13
                cmdMostrar.Focus()
        End Select

        If Asc(e.KeyChar) = 0 Then
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' The arrow handlers form one cycle: Down goes TextBox1, 9, 10, 3, 4, 5 and back to 1, and Up
    ''' walks the same cycle in reverse.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' TextBox2 sends Up to TextBox1 and Down to TextBox9.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox10_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select

    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Each Validated handler hands its box and paired label to descripcion_rango for a lookup by
    ''' number, and passes the returned text to Mensaje.
    ''' </summary>
    Private Sub TextBox3_Validated(sender As Object, e As EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label12, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox4_Validated(sender As Object, e As EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label13, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub

    Private Sub TextBox9_Validated(sender As Object, e As EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    Private Sub TextBox10_Validated(sender As Object, e As EventArgs) Handles TextBox10.Validated
        ' TextBox10 pairs with Label21 and TextBox9 with Label22, the reverse of their numbering.
        Mensaje(funcion.descripcion_rango(TextBox10, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Returns False at the first failed check, after showing a message and focusing the box to
    ''' correct; the year is required, while each range is only checked when both of its ends are
    ''' filled.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim fecha As Date

        If TextBox1.Text.Trim().Length = 0 Then
            Mensaje("Especifique el Año...")
            TextBox1.Focus()
            Return False
        Else
            ' Prefixing 01/01/ lets IsDate decide whether the text works as a year, so "2023"
            ' passes while "20x3" fails.
            If IsDate("01/01/" & TextBox1.Text) = False Then
                Mensaje("Año no válido...")
                TextBox1.Focus()
                Return False
            End If
            fecha = "01/01/" & TextBox1.Text
            ' A year of one to three digits such as "999" can still form a date, so it is
            ' rejected separately; only four-digit years pass.
            If TextBox1.Text.Trim().Length <> 4 Then
                Mensaje("Año no válido...")
                TextBox1.Focus()
                Return False
            End If
        End If

        If TextBox3.Text.Trim().Length <> 0 And TextBox4.Text.Trim().Length <> 0 Then
            ' Numeric pairs are compared by value so that from 9 to 10 passes; as text, "9" would
            ' sort after "10" and be rejected.
            If IsNumeric(TextBox3.Text) And IsNumeric(TextBox4.Text) Then
                If Val(TextBox3.Text) > Val(TextBox4.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox4.Focus()
                    Return False
                End If
            Else
                ' When either end is not numeric the pair is compared as strings, so from "B" to
                ' "A" is rejected.
                If TextBox3.Text > TextBox4.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox4.Focus()
                    Return False
                End If
            End If
        End If

        If TextBox9.Text.Trim().Length <> 0 And TextBox10.Text.Trim().Length <> 0 Then
            If IsNumeric(TextBox9.Text) And IsNumeric(TextBox10.Text) Then
                If Val(TextBox9.Text) > Val(TextBox10.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox10.Focus()
                    Return False
                End If
            Else
                If TextBox9.Text > TextBox10.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox9.Focus()
                    Return False
                End If
            End If
        End If

        Return True

    End Function
    ''' <summary>
    ''' Rebuilds condiciones from empty on each call, so filters cleared on the form drop out of the
    ''' next export.
    ''' </summary>
    Private Sub ArmarCondicion()

        condiciones = ""
        ' Each clause starts with AND, so the fragment only works appended after an existing
        ' condition. Values are trimmed and single quotes doubled, so a'b becomes a''b inside the
        ' literal. With from 5 and to 20 this adds E.NUMEMPLEADO >='5' AND E.NUMEMPLEADO <='20';
        ' with both empty nothing is added.
        If TextBox3.Text.Trim().Length > 0 And TextBox4.Text.Trim().Length > 0 Then
            condiciones = condiciones + " AND E.NUMEMPLEADO >='" & Replace(TextBox3.Text.Trim, "'", "''") & "' AND E.NUMEMPLEADO <='" & Replace(TextBox4.Text.Trim, "'", "''") & "'"
        End If
        If TextBox3.Text.Trim().Length = 0 And TextBox4.Text.Trim().Length > 0 Then
            condiciones = condiciones + " AND E.NUMEMPLEADO <='" & Replace(TextBox4.Text.Trim, "'", "''") & "'"
        End If
        If TextBox3.Text.Trim().Length > 0 And TextBox4.Text.Trim().Length = 0 Then
            condiciones = condiciones + " AND E.NUMEMPLEADO >='" & Replace(TextBox3.Text.Trim, "'", "''") & "'"
        End If

        ' A SelectedValue of 0 leaves the employer number unfiltered; otherwise the combo's
        ' displayed text, not its value, is matched against SS.NUMPATRONAL.
        If ComboBox1.SelectedValue <> 0 Then
            condiciones = condiciones + "AND SS.NUMPATRONAL = '" + Replace(ComboBox1.Text.Trim(), "'", "''") + "' "
        End If

        ' Same rule for SS.NROPATRONALIPS, using the displayed text of ComboBox2.
        If ComboBox2.SelectedValue <> 0 Then
            condiciones = condiciones + "AND SS.NROPATRONALIPS = '" + Replace(ComboBox2.Text.Trim(), "'", "''") + "'"
        End If

        ' Branch bounds follow the employee pattern: both ends, only to, or only from, each as a
        ' quoted text literal on SS.NUMSUCURSAL.
        If TextBox9.Text.Trim().Length > 0 And TextBox10.Text.Trim().Length > 0 Then
            condiciones = condiciones + " AND SS.NUMSUCURSAL >='" & Replace(TextBox9.Text.Trim, "'", "''") & "' AND SS.NUMSUCURSAL <='" & Replace(TextBox10.Text.Trim, "'", "''") & "'"
        End If
        If TextBox9.Text.Trim().Length = 0 And TextBox10.Text.Trim().Length > 0 Then
            condiciones = condiciones + " AND SS.NUMSUCURSAL <='" & Replace(TextBox10.Text.Trim, "'", "''") & "'"
        End If
        If TextBox9.Text.Trim().Length > 0 And TextBox10.Text.Trim().Length = 0 Then
            condiciones = condiciones + " AND SS.NUMSUCURSAL >='" & Replace(TextBox9.Text.Trim, "'", "''") & "'"
        End If

    End Sub

    Private Sub infSueldosJornalesSemestrales()
        Ver = New VerInformes()
        ' Reads the DECIMALES column of the currency MONEDA1; a currency with no decimals forces
        ' whole amounts whatever CANDECIMALESIMPORTE holds.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then canDecimales = 0 Else canDecimales = CANDECIMALESIMPORTE
        ' canDecimales has to be set before this call because InformeExcel passes it to the report
        ' query.
        InformeExcel()

    End Sub
    Private Sub InformeExcel()
        Dim Localizacion_Archivo = ""
        ' Cancelling the dialog leaves the path empty, which stops the export below before any
        ' query runs.
        Dim resultadoDialogo As DialogResult = SaveFileDialog1.ShowDialog
        If (resultadoDialogo = DialogResult.OK) Then
            Localizacion_Archivo = SaveFileDialog1.FileName
        End If
        If String.IsNullOrEmpty(Localizacion_Archivo) Then
            Mensaje("No ha Seleccionado directorio para exportar")
            Return
        End If

        Dim datos As New DataSet
        Dim i As Integer = 0

        ' Passes condiciones as the row filter, the shared values from SUELDO through
        ' AUSENCIASUSPENCION unchanged, and the decimal count; CInt on TextBox1 throws on text
        ' that is not a whole number, so the year must have passed Validaciones first.
        datos = informe.InfRegistroSueldoJornalesSemestralesAnualExcel(condiciones, SUELDO, IPS, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, DIASLABORALES, REPOSO, HORASEXTRAS30, AGUINALDOPROPORCIONAL, VACACIONESPROPORCIONALES, canDecimales, CInt(TextBox1.Text), Val(TextBox9.Tag), TextBox5.Text.Trim, SUSPENCION, AUSENCIASUSPENCION)

        ' Writes the returned dataset to the file chosen in the dialog.
        CreaObjetoExcel(datos, Localizacion_Archivo)

    End Sub
End Class
