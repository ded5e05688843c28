' A Windows form whose caption reads "Generación de Conceptos Fijos" collects a date range, a
' period type (Quincena or Fin de Mes), an optional employee-number range and an exchange rate,
' then checks them before a generation step. On load it clears the fields, which also fetches the
' default currency and rate through Fecha2_Validated. It then sets captions, applies the window
' state and gradient colours stored in ElriVo.xml, and loads the default currency again; closing
' writes those settings back. Currency lookups fill codmoneda, canDecimales and the cotizacion
' fields, which cmdGenerar_Click reformats before calling validaciones.
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports vb = Microsoft.VisualBasic
Imports Funcion
Imports System.Drawing.Drawing2D

Public Class GeneracionMovimientosFijos1
   Dim sentGenerar As New MireVia.Generacion
   ''' <summary>
   ''' Cleared by Limpiar. cmdGenerar_Click declares its own local condicion, so the employee filter
   ''' it builds is not stored in this field.
   ''' </summary>
   Private condicion As String
   'Color para Configuracion
   Private Color1 As String
   Private Color2 As String
   ''' <summary>
   ''' Set by DecimalMoneda to either 0 or CANDECIMALESIMPORTE, and passed on to TxtMoneda5 as its
   ''' decimal count.
   ''' </summary>
   Private canDecimales As Integer
   Private codmoneda As Long
   ''' <summary>
   ''' Kept as strings. The first two come from the rate query and the third from TxtMoneda5's text.
   ''' A failed query sets the first two to Nothing, and cmdGenerar_Click tests for that before
   ''' doing anything else.
   ''' </summary>
   Private cotizacion1, cotizacion2, cotizacion3 As String
   'Porcentaje de la moneda
   Private Porcentaje As Decimal
#Region "Pintado Pantalla"
   ''' <summary>
   ''' Color1 and Color2 are set only here.
   ''' </summary>
   Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
      ' Refresh repaints the form at once, because OnPaintBackground reads the two colour pickers
      ' directly rather than Color1 and Color2.
      Me.Refresh()
      Color1 = TopLeftColor.Color.Name.ToString
      Color2 = BottomRightColor.Color.Name.ToString
   End Sub

   ''' <summary>
   ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
   ''' Any drawing error is swallowed so painting never raises, and the brush is disposed in Finally
   ''' on every path.
   ''' </summary>
   Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
      Dim cepillo As Brush = Nothing
      Try
         'Creamos el cepillo
         cepillo = New LinearGradientBrush(Me.ClientRectangle, _
         Me.TopLeftColor.Color, Me.BottomRightColor.Color, _
         LinearGradientMode.ForwardDiagonal)
         'Pintamos el control
         e.Graphics.FillRectangle(cepillo, Me.ClientRectangle)
      Catch
      Finally
         'Liberamos el cepillo
         If cepillo IsNot Nothing Then cepillo.Dispose()
      End Try

   End Sub


#End Region

#Region "Configuracion y Cierre"
   ''' <summary>
   ''' The gradient depends on ClientRectangle, so a resize has to repaint everything; otherwise the
   ''' newly exposed areas keep stale paint.
   ''' </summary>
   Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
      Refresh()
   End Sub

   ''' <summary>
   ''' Runs after Limpiar and Texto in _Load. doc.Load raises if the file is missing, and nothing
   ''' here catches it. Every add node must carry a key attribute, and a matching node a value
   ''' attribute, or reading .Value fails on Nothing.
   ''' </summary>
   Private Sub Configuraciones()
      Dim Ensamblado As Assembly
      Ensamblado = _
       System.Reflection.Assembly.GetExecutingAssembly()
      Dim rutaEnsamblado As String = Ensamblado.Location
      Dim directorio As String = Path.GetDirectoryName(rutaEnsamblado)
      ' Settings live in ElriVo.xml beside the executing assembly, as add key/value nodes under
      ' configuration/Usuario. The key equal to the form name holds "1" for maximized; the keys
      ' with "Color1" and "Color2" appended hold colour names.
      Dim fileConfig As FileInfo = New FileInfo(directorio & "\ElriVo.xml")
      Dim doc As System.Xml.XmlDocument = New XmlDocument
      doc.Load(fileConfig.FullName)

      ' Recorremos todos los nodos
      For Each nodo As XmlNode In doc("configuration")("Usuario")
         If nodo.Name = "add" Then
            If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
               If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                  ' Any stored value other than "1" restores the window to Normal.
                  Me.WindowState = FormWindowState.Maximized
               Else
                  Me.WindowState = FormWindowState.Normal
               End If
            End If
            If (nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1") Then
               TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
            End If
            If (nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2") Then
               BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
            End If
         End If
      Next
   End Sub

   ''' <summary>
   ''' Mirrors Configuraciones. It only overwrites value attributes on add nodes that already exist
   ''' and never adds a node, so a form with no keys in the file saves nothing new. The whole
   ''' document is saved even when nothing changed.
   ''' </summary>
   Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
      Dim Ensamblado As Assembly
      Ensamblado = _
       System.Reflection.Assembly.GetExecutingAssembly()
      Dim rutaEnsamblado As String = Ensamblado.Location
      Dim directorio As String = Path.GetDirectoryName(rutaEnsamblado)
      Dim fileConfig As FileInfo = New FileInfo(directorio & "\ElriVo.xml")
      Dim doc As System.Xml.XmlDocument = New XmlDocument
      doc.Load(fileConfig.FullName)

      ' Recorremos todos los nodos
      For Each nodo As XmlNode In doc("configuration")("Usuario")
         If nodo.Name = "add" Then
            If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
               ' Reemplazamos su valor
               If Me.WindowState = FormWindowState.Maximized Then
                  ' Writes the same "1"/"0" encoding that Configuraciones reads on the next load.
                  nodo.Attributes.GetNamedItem("value").Value = "1"
               Else
                  nodo.Attributes.GetNamedItem("value").Value = "0"
               End If
            End If
            If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
               ' Reemplazamos su valor
               nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
            End If
            If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
               ' Reemplazamos su valor
               nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
            End If
         End If
      Next
      doc.Save(fileConfig.FullName) ' Guardamos el documento
   End Sub

   Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
      Dim numero As Short
      numero = Asc(e.KeyChar)
      ' Character code 27 is Escape. This handler is attached to the form's KeyPress in Texto.
      If numero = 27 Then Me.Close()
   End Sub

   Private Sub Limpiar()
      condicion = ""
      Fecha1.ResetText()
      Fecha2.ResetText()

      ' The date is built day-first as "01/M/yyyy" and parsed by CDate with the current culture,
      ' so the result is the first of the month only when the culture reads dd/mm. For month 4,
      ' Fecha2 becomes "30/4/yyyy" because DaysInMonth returns 30.
      Fecha1.Text = CDate("01/" + Now.Month.ToString + "/" + Now.Year.ToString).ToShortDateString
      Fecha2.Text = CDate(DateTime.DaysInMonth(Now.Year, Now.Month).ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString).ToShortDateString
      ' The list is rebuilt on each clear so its items never duplicate, and index 0 makes Quincena
      ' the default period.
      FlatComboBox3.Items.Clear()
      FlatComboBox3.Items.Add("Quincena")
      FlatComboBox3.Items.Add("Fin de Mes")
      FlatComboBox3.SelectedIndex = 0
      TextBox3.Text = ""
      TextBox4.Text = ""
      Label6.Text = ""
      Label8.Text = ""
      TxtMoneda5.Text = ""
      ' Called directly to reload the currency and put the rate for the new dates into TxtMoneda5.
      ' The handler does not use sender or e, so passing Nothing is harmless.
      Fecha2_Validated(Nothing, Nothing)
      Fecha1.Focus()
   End Sub

   Private Sub Texto()
      Label9.Text = "Desde Fecha"
      Label20.Text = "Hasta Fecha"
      Label45.Text = "Periodo"
      Label5.Text = "Desde Empleado*"
      Label7.Text = "Hasta Empleado*"
      'Texto Principal
      Label2.Text = "Generación de Conceptos Fijos "
      'Establezco Formato y Color de la Fuente del Texto Principal
      Label2.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold)
      Label2.ForeColor = Color.Black

      'Botones
      cmdGenerar.Text = "&Generar"
      cmdLimpiar.Text = "&Limpiar"
      Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
      Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
      ' Texto runs once per load. A second call would attach Salir twice.
      AddHandler Me.KeyPress, AddressOf Salir
   End Sub

   ''' <summary>
   ''' Order matters: fields are reset before the saved window state and colours are applied, and
   ''' the currency is loaded last so canDecimales and the rate reflect the final state.
   ''' </summary>
   Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      AsignarEventos(Me)
      Limpiar()
      Texto()
      Configuraciones()
      MonedaPredeterminada()
   End Sub
#End Region

#Region "Boton Generar"
   ''' <summary>
   ''' The rate is fetched again each time so it matches the dates currently entered. If the query
   ''' found no rows, the values from the previous fetch are kept.
   ''' </summary>
   Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
      Dim condicion As String
      condicion = ""
      'Obtengo la cotizacion de venta de la moneda seleccionada
      MonedaCotizacion()
      If cotizacion1 Is Nothing OrElse cotizacion2 Is Nothing Then Exit Sub
      ' Converts a comma-decimal display string to dot-decimal text. For example "1.234,56"
      ' becomes "1234,56" and then "1234.56". Dots must be removed first, or the dot that replaced
      ' the comma would be stripped as well.
      cotizacion1 = cotizacion1.Replace(".", "")
      cotizacion1 = cotizacion1.Replace(",", ".")
      cotizacion2 = cotizacion2.Replace(".", "")
      cotizacion2 = cotizacion2.Replace(",", ".")
      cotizacion3 = TxtMoneda5.Text
      cotizacion3 = cotizacion3.Replace(".", "")
      cotizacion3 = cotizacion3.Replace(",", ".")

      ' Builds an SQL fragment from whichever bounds are filled. With TextBox3 "10" and TextBox4
      ' empty it yields "AND E.NUMEMPLEADO >= '10'". With both filled, both comparisons are added.
      ' With neither filled, condicion stays empty. Employee numbers are compared as quoted
      ' literals.
      If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
         condicion = condicion + "AND E.NUMEMPLEADO >= '" + TextBox3.Text + "' AND E.NUMEMPLEADO <= '" + TextBox4.Text + "' "
      End If
      If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
         condicion = condicion + "AND E.NUMEMPLEADO >= '" + TextBox3.Text + "'"
      End If
      If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
         condicion = condicion + "AND E.NUMEMPLEADO <= '" + TextBox4.Text + "' "
      End If
      ' Fquin is 0 for Quincena and 1 for Fin de Mes.
      Dim Fquin As Integer
      Fquin = 1
      If FlatComboBox3.SelectedItem = "Quincena" Then
         Fquin = 0
      End If

      If validaciones() = True Then
         If Fquin = 1 Then

         Else

         End If
      End If
   End Sub
   Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
      Limpiar()
   End Sub

#End Region


#Region "Validaciones"
   ''' <summary>
   ''' Enter (13) moves to the next field, and the asterisk (42) passes the date control's own
   ''' Mensaje to mensaje.
   ''' </summary>
   Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
      Dim Numero As Short
      Numero = Asc(e.KeyChar)
      If Numero = 13 Then Fecha2.Focus()
      If Numero = 42 Then mensaje(Fecha1.Mensaje)
   End Sub
   Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
      Dim Numero As Short
      Numero = Asc(e.KeyChar)
      If Numero = 13 Then FlatComboBox3.Focus()
      If Numero = 42 Then mensaje(Fecha2.Mensaje)
   End Sub
   Private Sub Flatcombobox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox3.KeyPress
      Dim Numero As Short
      Numero = Asc(e.KeyChar)
      If Numero = 13 Then TextBox3.Focus()
   End Sub
   Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
      Dim Numero As Short
      Numero = Asc(e.KeyChar)

      ' Any key not found in StringCadena is turned into 0 and swallowed at the end, so Enter and
      ' the asterisk only act if StringCadena contains them.
      If InStr(StringCadena, Chr(Numero)) = 0 Then Numero = 0
      If Numero = 13 Then TextBox4.Focus()
      If Numero = 42 Then
         'Buscador
         Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
         If Campo_clave_tablas <> 0 Then
            TextBox3.Tag = Campo_clave_tablas 'CODEMPLEADO = TEXTBOX3.TAG
            TextBox3.Text = Campo_numero_tablas
            'Buscar la Descripcion del Empleado
            Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
         End If
         ' Zeroing the code stops the asterisk from being typed into the box after the lookup.
         Numero = 0
      End If
      If Numero = 0 Then e.Handled = True
   End Sub
   Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
      Dim Numero As Short
      Numero = Asc(e.KeyChar)

      ' Same filtering as TextBox3, except that Enter moves on to the rate field.
      If InStr(StringCadena, Chr(Numero)) = 0 Then Numero = 0
      If Numero = 13 Then TxtMoneda5.Focus()
      If Numero = 42 Then
         'Buscador
         Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
         If Campo_clave_tablas <> 0 Then
            TextBox4.Tag = Campo_clave_tablas 'CODEMPLEADO = TEXTBOX4.TAG
            TextBox4.Text = Campo_numero_tablas
            'Buscar la Descripcion del Empleado
            Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
         End If
         Numero = 0
      End If
      If Numero = 0 Then e.Handled = True
   End Sub

   Private Sub Txtmoneda5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda5.KeyPress
      Dim Numero As Short
      Numero = Asc(e.KeyChar)
      ' TxtMoneda5 has no lookup key. Filtered characters are dropped, and Enter moves to the
      ' Generar button.
      If InStr(StringCadena, Chr(Numero)) = 0 Then Numero = 0
      If Numero = 13 Then cmdGenerar.Focus()
      If Numero = 0 Then e.Handled = True
   End Sub
#End Region

#Region "mis teclas"
   ''' <summary>
   ''' Up and Down cycle focus through Fecha1, Fecha2, period, TextBox3, TextBox4 and TxtMoneda5,
   ''' with Down from TxtMoneda5 wrapping to Fecha1. Setting Handled stops the control's own arrow
   ''' behaviour, such as the combo changing its selection.
   ''' </summary>
   Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
      Select Case e.KeyCode
         Case Keys.Up
            Fecha1.Focus()
            e.Handled = True
         Case Keys.Down
            Fecha2.Focus()
            e.Handled = True
      End Select
   End Sub
   Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
      Select Case e.KeyCode
         Case Keys.Up
            Fecha1.Focus()
            e.Handled = True
         Case Keys.Down
            FlatComboBox3.Focus()
            e.Handled = True
      End Select
   End Sub
   Private Sub FlatCombobox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox3.KeyDown
      Select Case e.KeyCode
         Case Keys.Up
            Fecha2.Focus()
            e.Handled = True
         Case Keys.Down
            TextBox3.Focus()
            e.Handled = True
      End Select
   End Sub
   Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
      Select Case e.KeyCode
         Case Keys.Up
            FlatComboBox3.Focus()
            e.Handled = True
         Case Keys.Down
            TextBox4.Focus()
            e.Handled = True
      End Select
   End Sub
   Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
      Select Case e.KeyCode
         Case Keys.Up
            TextBox3.Focus()
            e.Handled = True
         Case Keys.Down
            TxtMoneda5.Focus()
            e.Handled = True
      End Select
   End Sub
   Private Sub Txtmoneda5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda5.KeyDown
      Select Case e.KeyCode
         Case Keys.Up
            TextBox4.Focus()
            e.Handled = True
         Case Keys.Down
            Fecha1.Focus()
            e.Handled = True
      End Select
   End Sub

#End Region

#Region "Mensaje"
   Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
      mensaje(Fecha1.Mensaje)
   End Sub
   ''' <summary>
   ''' When Fecha2 holds a date, the currency is reloaded and cotizacion2 is shown in TxtMoneda5.
   ''' MonedaCotizacion queries by Fecha1's date, not Fecha2's.
   ''' </summary>
   Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
      mensaje(Fecha2.Mensaje)
      If Fecha2.FechaCadena <> "" Then
         MonedaPredeterminada()
         TxtMoneda5.Text = cotizacion2
         TxtMoneda5.TextoSQL(TxtMoneda5.Text)
      End If

   End Sub
   Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
      ' The text returned by descripcion_rango is passed straight to mensaje, with Label6 as the
      ' description label.
      mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
   End Sub
   Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
      mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
   End Sub
#End Region

#Region "DevoverMoneda_Cotizacion"
   ''' <summary>
   ''' Takes the first row as the default currency. An exception is shown and the form still
   ''' loads.
   ''' </summary>
   Private Sub MonedaPredeterminada()
      Dim DatosMonedas As DataTable
      Dim frases As String
      DatosMonedas = New Data.DataTable
      Try
         DatosMonedas = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
         If DatosMonedas.Rows.Count <> 0 Then
            ' DecimalMoneda runs before MonedaCotizacion, so TxtMoneda5's decimal count is set
            ' before a rate is placed in it.
            codmoneda = DatosMonedas.Rows(0).Item("CODMONEDA")
            DecimalMoneda()
            MonedaCotizacion()
         Else
            frases = "No existe una moneda predeterminada"
            mensaje(frases)
         End If
      Catch ex As Exception
         ' Exceptions are shown rather than rethrown, so a failed lookup leaves codmoneda with its
         ' previous value.
         mensaje(ex.Message)
      Finally
      End Try
   End Sub
   ''' <summary>
   ''' Reads the two sale rates from the first returned row for codmoneda on Fecha1's date. CDec
   ''' then assigns to a string, so the stored text follows the current culture's number format,
   ''' which cmdGenerar_Click later normalizes.
   ''' </summary>
   Private Sub MonedaCotizacion()
      Dim DatosCotizacion As New DataTable
      Dim frases As String

      Try
         DatosCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
         If DatosCotizacion.Rows.Count <> 0 Then
            cotizacion1 = CDec(DatosCotizacion.Rows(0).Item("COTIZACION1VENTA"))
            cotizacion2 = CDec(DatosCotizacion.Rows(0).Item("COTIZACION2VENTA"))
         Else
            frases = "No existe una cotización cargada para la fecha " + Fecha2.Text + ""
            mensaje(frases)

         End If
      Catch ex As Exception
         ' Clearing both rates is the signal that makes cmdGenerar_Click stop.
         cotizacion1 = Nothing
         cotizacion2 = Nothing
         mensaje(ex.Message)
      Finally
         DatosCotizacion.Dispose()
      End Try
   End Sub
   Private Sub DecimalMoneda()
      ' If the DECIMALES column looked up through MONEDA1 is 0, amounts are shown as whole
      ' numbers. A non-numeric result makes CDbl raise, which MonedaPredeterminada's Try catches.
      If CDbl(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)) = 0 Then
         canDecimales = 0
      Else
         canDecimales = CANDECIMALESIMPORTE
      End If
      TxtMoneda5.TxtMonedaDecimales = canDecimales
   End Sub
#End Region

   ''' <summary>
   ''' The checks run in order. The first failure shows a message, moves focus to the offending
   ''' field and returns False. True is returned only when every check passes.
   ''' </summary>
   Public Function validaciones() As Boolean
      If Fecha1.FechaCadena = "" Then
         mensaje("Debe Ingresar la Fecha de Inicio del periodo")
         Fecha1.Focus()
         Return False
      ElseIf Fecha2.FechaCadena = "" Then
         mensaje("Debe Ingresar la Fecha Fin del periodo")
         Fecha2.Focus()
         Return False
      ElseIf Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
         ' Both dates must fall in the same year and month. For example, a start in one month and
         ' an end in the next is rejected at the month test.
         If Fecha2.FechaDate < Fecha1.FechaDate Then
            mensaje("La fecha desde debe ser Menor")
            Fecha2.Focus()
            Return False
         ElseIf Fecha2.FechaDate.Year <> Fecha1.FechaDate.Year Then
            mensaje("Las fechas deber ser del mismo Año...")
            Fecha1.Focus()
            Return False
         ElseIf Fecha2.FechaDate.Month <> Fecha1.FechaDate.Month Then
            mensaje("Las fechas deben ser del mismo Mes... ")
            Fecha1.Focus()
            Return False
         End If
      Else
         mensaje("Ingrese las Fechas...")
         Fecha1.Focus()
         Return False
      End If
      ' Builds the 20th of Fecha2's month by prefixing "20" to characters 2–9 of its text, which
      ' assumes a ten-character dd/MM/yyyy form. For example "25/04/yyyy" gives "20/04/yyyy", and
      ' since 25 is past 20 the user must confirm; answering No cancels.
      If FlatComboBox3.SelectedItem = "Quincena" And Fecha2.FechaDate > CDate("20" & Fecha2.Text.Substring(2, 8)) Then
         If (MsgBox("Selecciono el periodo Quincena, la Fecha hasta es mayor al 20 del Mes " & vbNewLine & " ¿Esta Seguro que desea Continuar con el Proceso?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Generación Movimientos") = vbNo) Then
            FlatComboBox3.Focus()
            Return False
         End If
      ElseIf Not FlatComboBox3.SelectedItem = "Quincena" Then
         ' For Fin de Mes, Fecha2 must be the last day of its month: 31, 30, or 29 or 28 for
         ' February depending on DateTime.IsLeapYear.
         Select Case Fecha2.FechaDate.Month
            Case 1, 3, 5, 7, 8, 10, 12
               If Fecha2.FechaDate.Day <> 31 Then
                  mensaje("La fecha Hasta debe terminar el 31 del Mes ingresado")
                  Fecha2.Focus()
                  Return False
               End If
            Case 4, 6, 9, 11
               If Fecha2.FechaDate.Day <> 30 Then
                  mensaje("La fecha Hasta debe terminar el 30 del Mes ingresado")
                  Fecha2.Focus()
                  Return False
               End If
            Case 2
               If DateTime.IsLeapYear(Fecha2.FechaDate.Year) Then
                  If Fecha2.FechaDate.Day <> 29 Then
                     mensaje("La fecha Hasta debe terminar el 29 del Mes ingresado")
                     Fecha2.Focus()
                     Return False
                  End If
               Else
                  If Fecha2.FechaDate.Day <> 28 Then
                     mensaje("La fecha Hasta debe terminar el 28 del Mes ingresado")
                     Fecha2.Focus()
                     Return False
                  End If
               End If
         End Select
      End If
      ' An exchange rate is required in every case. This is the only path that returns True.
      If TxtMoneda5.Text = "" Then
         mensaje("Indique la Cotizacion del Día, para los préstamos en Dolares..")
         TxtMoneda5.Focus()
         Return False
      Else
         Return True
      End If

   End Function

End Class
