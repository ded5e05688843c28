' Collects the inputs for a bank payment run and, once they pass validation, produces either a
' request report or an Excel output. The inputs are a liquidation period (Desde/Hasta dates), a
' range of liquidation types, a bank and its account, processing and crediting dates, and
' free-text payment details. KeyPress and KeyDown handlers move focus through the fields in a
' fixed order, and an asterisk in a coded field opens a table lookup. Validated handlers show
' descriptions and restrict the bank to one code and the account to that bank. Validaciones must
' return True before ArmarCondicion and the output routines run.
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient
Imports RRHH.Reportes
Imports RRHH.Conexion
Imports RRHH.Funcion
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Partial Public Class RangoPagoComplementoBancoFamiliar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so the Handles clauses on the TextBox5 through
    ''' TextBox9 key and validation handlers below can bind to them.
    ''' </summary>
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Sets every caption and button text in code, adds tooltips to the two main buttons, and wires
    ''' the form's KeyPress to Salir. The wiring uses AddHandler rather than Handles, so each call
    ''' to Texto attaches Salir once more.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Desde Fecha"
        Label9.Text = "Hasta Fecha"
        Label10.Text = "Desde Tipo Liquidación"
        Label12.Text = "Hasta Tipo Liquidación"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco"
        Label3.Text = "Cuenta Bancaria"
        Label8.Text = "Atención de "
        Label4.Text = "Concepto de Pago"
        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "Generar &Excel"
        cmdbanco.Text = "&Generar Banco Txt"

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")

        AddHandler KeyPress, AddressOf Salir  ' LES ASIGNO UN KEYPRESS PARA SALIR SI APRIETA  ESC
    End Sub

    ''' <summary>
    ''' Runs AsignarEventos, then Limpiar, then Texto, then Configuraciones, so captions and
    ''' handlers are in place after the fields are cleared.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Me.Limpiar()
        Me.Texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' ArmarCondicion and InfSolicitud run only when Validaciones returns True, and ArmarCondicion
    ''' always runs before the report call.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            ArmarCondicion()
            InfSolicitud()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same validation gate as cmdGenerar, but calls MonedaPredeterminada between
    ''' ArmarCondicion and InformeExcel.
    ''' </summary>
    Private Sub cmdcontrol_Click(sender As Object, e As EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then
            Call ArmarCondicion()
            Call MonedaPredeterminada()
            Call InformeExcel()
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus to Fecha2, and an asterisk (code 42) shows the date control's own Mensaje
    ''' text. The key is not marked handled, so it still reaches the control.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            Fecha2.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            TextBox2.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        ' Any character not found in StringCadena makes InStr return 0, so tecla becomes 0 and the
        ' key is swallowed at the end. Enter and asterisk reach the inner branches only if
        ' StringCadena contains them.
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            'si el usuario presiono la tecla enter
            If tecla = Keys.Enter Then
                TextBox5.Focus()
            End If
            'si el usuario presiono la tecla [*] asterisco 
            If tecla = 42 Then
                ' Opens the lookup over TIPOLIQUIDACION, and the choice comes back through
                ' Campo_clave_tablas, Campo_numero_tablas and Campo_descripcion_tablas. The Tag
                ' keeps the key, the Text shows the number and Label7 shows the description.
                MdBuscador.Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A key of 0 is treated as no selection, so the field keeps its previous values.
                If Not Campo_clave_tablas = 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If
                ' Zeroing tecla marks the asterisk as handled, so it is never typed into the box.
                tecla = 0
            End If
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Repeats the Desde type lookup for the Hasta type, filling TextBox5, its Tag and Label11.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            'si el usuario presiono la tecla enter
            If tecla = Keys.Enter Then
                TextBox1.Focus()
            End If
            'si el usuario presiono la tecla [*] asterisco 
            If tecla = 42 Then
                MdBuscador.Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Bank lookup. The key stored in TextBox1.Tag is what the account lookup and the account check
    ''' in TextBox10 later filter on.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            'si el usuario presiono la tecla enter
            If tecla = Keys.Enter Then
                TextBox10.Focus()
            End If
            'si el usuario presiono la tecla [*] asterisco 
            If tecla = 42 Then
                MdBuscador.Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            'si el usuario presiono la tecla enter
            If tecla = Keys.Enter Then
                Fecha4.Focus()
            End If
            'si el usuario presiono la tecla [*] asterisco 
            If tecla = 42 Then
                ' Limits the account lookup to rows whose CODBANCO equals Val of TextBox1.Tag, so
                ' a bank should be chosen first.
                MdBuscador.Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus from the processing date on to the crediting date, and an asterisk shows
    ''' the control's Mensaje.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            Fecha3.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha4.Mensaje)
        End If
    End Sub

    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            TextBox3.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' TextBox3 through TextBox8 accept any character, and Enter only moves focus along TextBox3,
    ''' TextBox4, TextBox9, TextBox6, TextBox7, TextBox8 and then cmdGenerar.
    ''' </summary>
    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            TextBox4.Focus()
        End If
    End Sub
    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            TextBox9.Focus()
        End If
    End Sub

    Private Sub Textbox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            TextBox6.Focus()
        End If
    End Sub
    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            TextBox7.Focus()
        End If
    End Sub
    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            TextBox8.Focus()
        End If
    End Sub
    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then
            cmdGenerar.Focus()
        End If
    End Sub


    ''' <summary>
    ''' The arrow keys walk the same order as Enter, but in both directions. Up from Fecha1 wraps to
    ''' TextBox8 and Down from TextBox8 wraps back to Fecha1, and e.Handled stops the control from
    ''' acting on the arrow itself.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Texbox5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox10_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox9_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox6_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox7_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox8_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Validated fires after focus leaves the control, so the date's Mensaje text is shown each
    ''' time the user moves off it.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' descripcion_rango receives the box, its label, the number and description columns, the table
    ''' and EmpCodigo, and its return value is passed to Mensaje.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label7, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Typing a bank number by hand, instead of using the lookup, still passes through this
    ''' handler.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))
        ' Overwrites the Tag with the CODBANCO that Validar_Tabla finds for the typed number, so
        ' the account filters use the code resolved here.
        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        Dim codbanco As String
        ' Reads NUMBANCO back for the typed number and accepts only the value "FAMI". Any other
        ' result shows the message and sends focus back to the bank box.
        codbanco = funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        If codbanco <> "FAMI" Then
            Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Grupo Ventisca")
            TextBox1.Focus()
        End If
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Dim cuentaBanc As String
        ' Builds a "CODBANCO = <tag> AND NUMCUENTA" fragment and passes it as the column argument,
        ' so the account number in TextBox10 is checked only within the bank held in TextBox1.Tag.
        cuentaBanc = "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA"
        ' A result of 0 means no matching account, and focus then returns to the bank field rather
        ' than the account field.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", cuentaBanc, TextBox10.Text, EmpCodigo) = 0 Then
            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
            Exit Sub
        End If

    End Sub
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub

    ''' <summary>
    ''' Checks the inputs in screen order and stops at the first failure, showing a message,
    ''' focusing the offending field and returning False. Later checks can therefore assume that
    ''' every earlier date is present.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim Bihasta As String
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False
        End If

        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha2.Focus()
            Return False
        End If

        Bihasta = CDate(System.DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month) & "/" & CDate(Fecha2.FechaCadena).Month.ToString & "/" & CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString

        ' Rebuilds the last day of the Hasta month as a day/month/year string and parses it with
        ' CDate, which reads it in the current culture's date order. For example, a Hasta on day
        ' 15 of a 30-day month becomes day 30, the two dates differ and the Hasta is rejected.
        If CDate(Fecha2.Text) <> CDate(CDate(System.DateTime.DaysInMonth(CDate(Fecha2.FechaCadena).Year, CDate(Fecha2.FechaCadena).Month) & "/" & CDate(Fecha2.FechaCadena).Month.ToString & "/" & CDate(Fecha2.FechaCadena).Year.ToString).ToShortDateString) Then
            Mensaje("La fecha Hasta debe ser el ultimo dia del mes del Periodo de Liquidación")
            Fecha2.Focus()
            Return False
        End If

        ' Desde and Hasta must share the same month and year, and on a mismatch the Hasta is
        ' cleared before focus moves to it.
        If Fecha1.FechaCadena <> "" Then
            If Fecha1.FechaDate.Month <> Fecha2.FechaDate.Month Or Fecha1.FechaDate.Year <> Fecha2.FechaDate.Year Then
                Mensaje("La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta")
                Fecha2.ResetText()
                Fecha2.Focus()
                Return False
            End If
        End If

        ' Within that single month, this still rejects a Desde day that falls after the Hasta (the
        ' month's last day).
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        End If

        If Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        End If

        ' The processing date is compared with the Desde date, so it may fall anywhere from the
        ' start of the period onward.
        If CDate(Fecha4.FechaCadena) < CDate(Fecha1.FechaCadena) Then
            Mensaje("La fecha de Proceso debe ser mayor o igual a fecha de Liquidación")
            Fecha4.Focus()
            Return False
        End If

        If Fecha3.FechaCadena = "" Then
            Mensaje("Ingresela fecha de Acreditación")
            Fecha3.Focus()
            Return False
        End If

        ' The crediting date may equal the processing date but may not be earlier.
        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If

        ' The liquidation type range is checked only when both ends are filled, and the two ends
        ' are compared as text, not as numbers.
        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length <> 0 Then
            If TextBox5.Text < TextBox2.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox5.Focus()
                Return False
            End If
        End If

        ' Only the payment concept is required among the free-text fields, and the other text
        ' boxes are not checked.
        If TextBox4.Text = "" Then
            Mensaje("Por favor ingrese el Concepto de Pago")
            TextBox4.Focus()
            Return False
        End If

        ' Reached only when every check above has passed.
        Return True
    End Function

End Class
