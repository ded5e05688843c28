''' <summary>
''' Collects a date range, optional branch, department, division and employee ranges and an amount,
''' then passes them to sentGenerar.CUOTASOCIAL to create the CUOTA movement for matching employees
''' who have no FECHASALIDA. _Load fills defaults through Limpiar, Texto and Configuraciones and
''' then reads the CUOTA movement type into TextBox7 and Label15. Validating Fecha1 loads the
''' default currency and its rates for that date. cmdGenerar_Click runs Validaciones, refuses dates
''' in a closed period, requires a nonzero amount and a rate, builds the condicion filter through
''' ArmarCondicion, checks for an existing movement in the range and only then generates. The fields
''' condicion and canDecimales and the tag TextBox8.Tag carry state between these steps, so
''' ArmarCondicion and MonedaPredeterminada must have run before the generation call reads them.
''' </summary>
Public Class CuotaSocial
  ''' <summary>
  ''' Generation object: Texto sets its SUELDO to CUOTA once at load, and cmdGenerar_Click calls its
  ''' CUOTASOCIAL method.
  ''' </summary>
  Dim sentGenerar As New MireVia.Generacion
  ''' <summary>
  ''' SQL fragment built by ArmarCondicion and cleared by Limpiar. Every clause starts with "AND",
  ''' so it can be appended after an existing WHERE condition in the duplicate check and in the
  ''' CUOTASOCIAL call.
  ''' </summary>
  Dim condicion As String
  Dim Color1 As String
  Dim Color2 As String
  ''' <summary>
  ''' Set by DecimalMoneda to 0 or CANDECIMALESIMPORTE from the default currency's DECIMALES column,
  ''' and passed to CUOTASOCIAL.
  ''' </summary>
  Dim canDecimales As Integer
  ''' <summary>
  ''' Filled in cmdGenerar_Click from the movement type's PORCENTAJE, with ISNULL making a missing
  ''' value 0.
  ''' </summary>
  Dim porcentaje As Decimal
  Dim importe As Decimal
  Dim codmoneda As Long
  Dim cotizacion1 As String
  Dim cotizacion2 As String
  Dim cotizacion3 As String
  ''' <summary>
  ''' Color1 and Color2 are filled only here. _Closing writes the names of the colours shown.
  ''' </summary>
  Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
    ' Repaints the whole form so OnPaintBackground redraws the gradient with the newly chosen
    ' colours.
    Me.Refresh()
    Color1 = TopLeftColor.Color.Name.ToString()
    Color2 = BottomRightColor.Color.Name.ToString()
  End Sub
  ''' <summary>
  ''' Paints the whole client area with a diagonal gradient, from TopLeftColor in the upper left
  ''' corner to BottomRightColor in the lower right. The empty Catch stops a drawing failure from
  ''' raising out of the paint path. LinearGradientBrush throws on an empty rectangle, for example
  ''' when the form is minimized.
  ''' </summary>
  Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    Dim brush As System.Drawing.Brush = Nothing
    Try
      brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
      e.Graphics.FillRectangle(brush, Me.ClientRectangle)
    Catch
    Finally
      ' The brush is released in Finally even if FillRectangle fails. The Nothing check covers the
      ' case where the constructor itself threw.
      If brush IsNot Nothing Then brush.Dispose()
    End Try
  End Sub
  Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    ' The gradient is scaled to ClientRectangle, so a resize must repaint everything. Otherwise
    ' only the newly exposed strip would be drawn, and it would not line up with the old gradient.
    Me.Refresh()
  End Sub
  ''' <summary>
  ''' This reads ElriVo.xml next to the executing assembly. The file and its configuration/Usuario
  ''' element must exist, or Load raises out of _Load. The add key equal to the form name sets the
  ''' window state ("1" means maximized), and the keys ending in Color1 and Color2 set the colours.
  ''' </summary>
  Private Sub Configuraciones()
    'Recuperando las ultimas configuraciones'
    Dim ArchivoConfiguracion As IO.FileInfo
    ' Reads the same file that _Closing writes, so the keys read here are exactly the keys that
    ' are saved.
    Dim Documento As New Xml.XmlDocument
    Dim Ensamblado As System.Reflection.Assembly
    Dim Nodo As Xml.XmlNode
    Dim Ruta As String
    ' The configuration folder is the folder of the running assembly, not the current working
    ' directory.
    Ensamblado = System.Reflection.Assembly.GetExecutingAssembly()
    Ruta = Ensamblado.Location
    Dim Directorio As String = IO.Path.GetDirectoryName(Ruta)
    ArchivoConfiguracion = New IO.FileInfo(Directorio & "\ElriVo.xml")
    Documento.Load(ArchivoConfiguracion.FullName)
    ' The default indexer returns the first child element with that name. If configuration or
    ' Usuario is missing it yields Nothing, and the loop raises.
    For Each Nodo In Documento("configuration")("Usuario")
      ' Only add elements are read; comments and other nodes inside Usuario are skipped.
      If Nodo.Name = "add" Then
        ' A form named CuotaSocial matches key "CuotaSocial" for window state, "CuotaSocialColor1"
        ' for the top-left colour and "CuotaSocialColor2" for the bottom-right colour. An add
        ' element without a key attribute makes GetNamedItem return Nothing, and reading Value
        ' then raises.
        If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
          ' Any stored value other than "1", including "0" or an empty string, gives a normal
          ' window.
          If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
            Me.WindowState = FormWindowState.Maximized
          Else
            Me.WindowState = FormWindowState.Normal
          End If
        End If

        If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
          ' ColorDesdeNombre turns back into a colour the name that _Closing stored from
          ' Color.Name.
          Me.TopLeftColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
        End If

        If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
          Me.BottomRightColor.Color = ColorDesdeNombre(Nodo.Attributes.GetNamedItem("value").Value.ToString)
        End If
      End If
    Next
  End Sub
  ''' <summary>
  ''' Mirrors Configuraciones: it reloads the file and overwrites the value of each matching add key
  ''' with the current window state and colours, then saves. Only keys already present are updated
  ''' and no element is added, so a key missing from the file is never persisted.
  ''' </summary>
  Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    Dim ArchivoConfiguracion As IO.FileInfo
    Dim Documento As New Xml.XmlDocument
    Dim Ensamblado As System.Reflection.Assembly
    Dim Nodo As Xml.XmlNode
    Dim Ruta As String
    Ensamblado = System.Reflection.Assembly.GetExecutingAssembly()
    Ruta = Ensamblado.Location
    Dim Directorio As String = IO.Path.GetDirectoryName(Ruta)
    ArchivoConfiguracion = New IO.FileInfo(Directorio & "\ElriVo.xml")
    Documento.Load(ArchivoConfiguracion.FullName)
    For Each Nodo In Documento("configuration")("Usuario")
      If Nodo.Name = "add" Then
        If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
          ' Minimized and Normal are both stored as "0"; only Maximized is stored as "1".
          If Me.WindowState = FormWindowState.Maximized Then
            Nodo.Attributes.GetNamedItem("value").Value = "1"
          Else
            Nodo.Attributes.GetNamedItem("value").Value = "0"
          End If
        End If

        If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
          ' Color.Name gives a known colour name, or a hex ARGB string for custom colours.
          ' ColorDesdeNombre receives this same text on the next load.
          Nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
        End If

        If Nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
          Nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
        End If
      End If
    Next
    ' Writes back over the same path. A load or save failure here raises out of the Closing
    ' handler.
    Documento.Save(ArchivoConfiguracion.FullName)
  End Sub
  ''' <summary>
  ''' Attached to the form's KeyPress by Texto. Character 27 is Escape and closes the form.
  ''' </summary>
  Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Dim Key As Short = Asc(e.KeyChar)
    If Key = 27 Then
      Me.Close()
    End If
  End Sub
  ''' <summary>
  ''' Resets every criterion and label, restores the decimal settings of the amount boxes and
  ''' reloads the default currency. It runs at load, from cmdLimpiar and after each generation.
  ''' </summary>
  Private Sub Limpiar()
    condicion = ""
    Fecha1.ResetText()
    TextBox1.Text = ""
    TextBox2.Text = ""
    TextBox3.Text = ""
    TextBox4.Text = ""
    TextBox5.Text = ""
    TextBox6.Text = ""
    TextBox8.Text = ""
    TextBox9.Text = ""
    TextBox10.Text = ""
    ' The amount box starts at "0". cmdGenerar_Click rejects zero, so the user must always type an
    ' amount.
    TxtMoneda3.Text = "0"
    Label2.Text = ""
    Label4.Text = ""
    Label6.Text = ""
    Label8.Text = ""
    Label11.Text = ""
    Label13.Text = ""
    Label15.Text = ""
    Label19.Text = ""
    Label23.Text = ""
    Label22.Text = ""
    TxtMoneda1.Text = ""
    TxtMoneda2.Text = ""
    ' DecimalPrincipal decides, per company, whether the rate and amount boxes show
    ' CANDECIMALESIMPORTE decimals or whole numbers only.
    If funcion.DecimalPrincipal(EmpCodigo) Then
      TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
      TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
      TxtMoneda3.TxtMonedaDecimales = CANDECIMALESIMPORTE
    Else
      TxtMoneda1.TxtMonedaDecimales = 0
      TxtMoneda2.TxtMonedaDecimales = 0
      TxtMoneda3.TxtMonedaDecimales = 0
    End If
    ' Today's date. At load, Texto then replaces it with the first day of the month, but after a
    ' generation the form keeps today.
    Fecha1.Text = Now.ToShortDateString()
    CheckBox1.Checked = True
    ' Rates are looked up by Fecha1, so the currency is only reloaded once a date is present.
    If Fecha1.FechaCadena <> "" Then
      MonedaPredeterminada()
    End If
  End Sub
  Private Sub Texto()
    'Asignaciones de Tooltips, Titulos de label's, etiqueta de botones
    'asigna el tipo de movimiento a la Sentencia
    sentGenerar.SUELDO = CUOTA
    Label21.Text = "Desde Sucursal"
    Label20.Text = "Hasta Sucursal"
    Label5.Text = "Desde Empleado*"
    Label7.Text = "Hasta Empleado*"
    Label9.Text = "Fecha Movimiento Desde"
    Label14.Text = "Movimiento*"
    Label16.Text = "Moneda"
    Label17.Text = "Cotización 1"
    Label18.Text = "Cotización 2"
    cmdGenerar.Text = "&Generar"
    cmdLimpiar.Text = "&Limpiar"
    'Criterios de Seleccion excepto movimiento.
    Fecha1.Text = CDate("01/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    ' Last day of the current month: in a 30-day month the text begins "30/". Together with Fecha1
    ' this covers the whole month, which also passes Validaciones' same-month rule.
    Fecha3.Text = CDate(Date.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
    Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
    ' Texto runs only from _Load, so Salir is attached once per form instance.
    AddHandler Me.KeyPress, AddressOf Me.Salir
  End Sub
  ''' <summary>
  ''' Carga inicial de la pantalla'
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    'Procedimiento para pasar valores por defecto a todos los objetos del formulario o DLL
    AsignarEventos(Me)
    ' Order matters. Limpiar sets defaults and loads the currency for today, and Texto then moves
    ' the dates to the month bounds without reloading rates. cmdGenerar_Click re-reads the rates
    ' for Fecha1 before use, so this is harmless. Configuraciones runs last so the saved colours
    ' and window state win.
    Limpiar()
    Texto()
    Configuraciones()
    ' Three separate queries read NUMTIPOMOV, CODTIPOMOV and DESTIPOMOV for CUOTA. vbCrLf is
    ' appended to each result, so the duplicate check trims TextBox7.Text and every use of the tag
    ' goes through Val, which reads only the leading number.
    TextBox7.Text = funcion.ExecuteScalar(" SELECT NUMTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & CUOTA & " ") & vbCrLf
    TextBox7.Tag = funcion.ExecuteScalar(" SELECT CODTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & CUOTA & " ") & vbCrLf
    Label15.Text = funcion.ExecuteScalar(" SELECT DESTIPOMOV FROM TIPOMOVIMIENTOSUELDO T WHERE T.CODTIPOMOV = " & CUOTA & " ") & vbCrLf
  End Sub
  ''' <summary>
  ''' Boton para la generacion de Movimientos'
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
    ' Checks run in a fixed order, and the first failure exits: field validation, closed period,
    ' amount, exchange rate, then the duplicate check.
    If Validaciones() Then
      ' Counts PROCESOCIERRE rows of type 1 for this company whose FECHADESDE to FECHAHASTA span
      ' contains Fecha1. Any count above zero means the date lies in a closed settlement, and
      ' nothing is generated.
      If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", _
                               " '" & Fecha1.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", _
                               EmpCodigo, EmpCodigo) > 0 Then
        MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbCrLf & " NO es posible Generar..", MsgBoxStyle.Information)
        Exit Sub
      End If
      ' An empty amount and a zero amount get the same message. CType raises on text that is not a
      ' number.
      If Me.TxtMoneda3.Text = "" Then
        Mensaje("Ingrese el Monto de la Cuota", Nothing)
        Me.TxtMoneda3.Focus()
        Exit Sub
      End If
      If CType(Me.TxtMoneda3.Text, Double) = 0 Then
        Mensaje("Ingrese el Monto de la Cuota", Nothing)
        Me.TxtMoneda3.Focus()
        Exit Sub
      End If
      ' Re-reads the rates for the current Fecha1, because the date may have changed since they
      ' were last loaded.
      MonedaCotizacion()
      ' TxtMoneda1 is empty when MonedaCotizacion found no row or failed, so generation cannot go
      ' on without a rate.
      If TxtMoneda1.Text = "" Then
        Mensaje("No existe una cotización cargada para la fecha " + Me.Fecha1.Text + "", Nothing)
        Exit Sub
      End If
      ' Rebuilds condicion from the range boxes as they are now, because both the duplicate check
      ' and CUOTASOCIAL read it.
      ArmarCondicion()
      ' Reads TIPO from CONCEPTOSFIJOS for the movement code, with ISNULL making a missing value
      ' 0. It is passed to CUOTASOCIAL as TipoFormula.
      Dim TipoFormula As Object = CType(funcion.Descripcion_Tabla("''), ISNULL(tipo, 0", "CONCEPTOSFIJOS", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo), Decimal)
      porcentaje = CType(funcion.Descripcion_Tabla("''), ISNULL(PORCENTAJE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo), Decimal)
      ' Reads the movement type's IMPORTE, also 0 when null. The amount actually sent to
      ' CUOTASOCIAL is the text of TxtMoneda3.
      importe = CType(funcion.Descripcion_Tabla("''), ISNULL(IMPORTE, 0", "TIPOMOVIMIENTOSUELDO", "CODTIPOMOV", Val(TextBox7.Tag), EmpCodigo), Decimal)
      'Validar si existe cargado'
      If CheckBox1.Checked And CheckBox2.Checked Then

      Else
        ' Looks for an existing movement of this type dated between Fecha1 and Fecha3 for the
        ' employees selected by condicion. Department and division are outer joins, so employees
        ' without them still match unless a department or division range is set. The aliases SS,
        ' D, DI and E must stay in line with those used in ArmarCondicion. Single quotes are
        ' doubled before the values are spliced into the text.
        Dim Valor As Object = funcion.ExecuteScalar("select M.CODMOVI from MOVISUELDO m " & _
                              " inner join TIPOMOVIMIENTOSUELDO t on m.CODTIPOMOV=t.CODTIPOMOV " & vbCrLf & _
                              " inner join MOVISUELDODETALLE md on m.CODMOVI=md.CODMOVI " & _
                              " inner join EMPLEADO e on md.CODEMPLEADO=e.CODEMPLEADO " & vbCrLf & _
                              " inner join SUCURSAL SS on e.CODSUCURSAL=SS.CODSUCURSAL " & _
                              " left outer join DEPARTAMENTOEMPRESA d on e.CODDEPARTAMENTO=d.CODDEPARTAMENTO" & _
                              " left outer join DIVISIONEMPRESA DI on e.CODDIVISION=DI.CODDIVISION " & vbCrLf & _
                              " where FECHAMOVI between CAST('" & Me.Fecha1.Text.Replace("'", "''") & "' AS DATETIME) " & _
                              "and CAST('" & Me.Fecha3.Text.Replace("'", "''") & "' AS DATETIME) and t.NUMTIPOMOV= '" & Me.TextBox7.Text.Trim.Replace("'", "''") & "' " & vbCrLf & _
                              " " & condicion & " ")

        ' A found CODMOVI means the same type was already generated in the period for these
        ' employees, so generation stops.
        If Valor > "0" Then
          Mensaje("Ya existe un movimiento generado en el periodo. " & Me.Fecha1.FechaCadena.Substring(3, 7) & "", Nothing)
          Exit Sub
        End If
        ' Sends the movement code, date range, user, company, currency code, both base rates,
        ' condicion, the decimal count, the main progress bar, TipoFormula and the amount text.
        ' The extra FECHASALIDA IS NULL clause limits the run to employees without an exit date.
        ' The string that CUOTASOCIAL returns is shown through Mensaje.
        Mensaje(sentGenerar.CUOTASOCIAL(Val(Me.TextBox7.Tag), Fecha1.FechaCadena, Fecha3.FechaCadena, UsuCodigo, EmpCodigo, Val(Me.TextBox8.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, condicion + " AND E.FECHASALIDA IS NULL  ", canDecimales, MDI.ProgressBar1, TipoFormula, Me.TxtMoneda3.Text), Nothing)
        ' After a generation the form is reset, so the same criteria cannot be submitted twice by
        ' accident.
        Limpiar()

      End If
    End If
  End Sub
  Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
    Limpiar()
  End Sub
  ''' <summary>
  ''' Pattern shared by the range boxes: a character not found in Principal.StringCadena sets Key to
  ''' 0 and is swallowed. Enter (13) moves focus, provided StringCadena contains it. An asterisk
  ''' (42) opens Buscar_Tabla and is always swallowed. Enter runs TextBox7 → Fecha1 → Fecha3 →
  ''' TextBox10 → TextBox9 → TextBox1 → TextBox2 → TextBox5 → TextBox6 → TextBox3 → TextBox4 →
  ''' TxtMoneda3 → cmdGenerar.
  ''' </summary>
  Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      If Key = 13 Then Me.Fecha1.Focus()

      ' The lookup is offered only while TextBox7 is editable.
      If Key = 42 And TextBox7.ReadOnly = False Then
        Buscar_Tabla("TIPOMOVIMIENTOSUELDO", "DESTIPOMOV", "CODTIPOMOV", "NUMTIPOMOV", _
                     "Buscar Tipo de Movimiento", "", "", "", "", "", "", "", "", "", "", "", "")
        ' Buscar_Tabla returns its choice through the shared Campo_* variables. A key of 0 means
        ' nothing was chosen, and the box keeps its previous value.
        If Campo_clave_tablas <> 0 Then
          TextBox7.Tag = (Campo_clave_tablas)
          TextBox7.Text = Campo_numero_tablas
          Label15.Text = Campo_descripcion_tablas
        End If
        Key = 0
      End If
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
    'validacion e impresion de mensaje en traybar si es fecha
    Dim Key As Short = Asc(e.KeyChar)
    If Key = 13 Then Me.Fecha3.Focus()
    If Key = 42 Then
      Dim msg As String = Me.Fecha1.Mensaje
      Mensaje(msg, Nothing)
    End If
  End Sub
  Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      If Key = 13 Then Me.TextBox9.Focus()
      If Key = 42 Then
        ' Branch lookup for the lower bound: ArmarCondicion uses TextBox10 with >= and TextBox9
        ' with <=.
        Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", _
                     "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
          TextBox10.Tag = (Campo_clave_tablas)
          TextBox10.Text = Campo_numero_tablas
          Label23.Text = Campo_descripcion_tablas
        End If
        Key = 0
      End If
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      If Key = 13 Then Me.TextBox1.Focus()
      If Key = 42 Then
        Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", _
                     "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
          TextBox9.Tag = (Campo_clave_tablas)
          TextBox9.Text = Campo_numero_tablas
          Label22.Text = Campo_descripcion_tablas
        End If
        Key = 0
      End If
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      If Key = 13 Then Me.TextBox2.Focus()
      If Key = 42 Then
        ' Searches DEPARTAMENTOEMPRESA. TextBox1 is the lower department bound and TextBox2 the
        ' upper bound in ArmarCondicion.
        Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", _
                     "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
          TextBox1.Tag = (Campo_clave_tablas)
          TextBox1.Text = Campo_numero_tablas
          Label2.Text = Campo_descripcion_tablas
        End If
        Key = 0
      End If
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      If Key = 13 Then Me.TextBox5.Focus()
      If Key = 42 Then
        Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", _
                     "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
          TextBox2.Tag = (Campo_clave_tablas)
          TextBox2.Text = Campo_numero_tablas
          Label4.Text = Campo_descripcion_tablas
        End If
        Key = 0
      End If
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      If Key = 13 Then Me.TextBox6.Focus()
      If Key = 42 Then
        ' Searches DIVISIONEMPRESA. TextBox5 is the lower division bound and TextBox6 the upper
        ' bound in ArmarCondicion.
        Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", _
                     "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
          TextBox5.Tag = (Campo_clave_tablas)
          TextBox5.Text = Campo_numero_tablas
          Label11.Text = Campo_descripcion_tablas
        End If
        Key = 0
      End If
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      If Key = 13 Then Me.TextBox3.Focus()
      If Key = 42 Then
        Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", _
                     "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
          TextBox6.Tag = (Campo_clave_tablas)
          TextBox6.Text = Campo_numero_tablas
          Label13.Text = Campo_descripcion_tablas
        End If
        Key = 0
      End If
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      If Key = 13 Then Me.TextBox4.Focus()
      If Key = 42 Then
        ' Employee search with extra columns NOMBRE, DOCUMENTOIDENTIDAD and NUMEROIPS. The label
        ' gets surname and name from a separate query instead of Campo_descripcion_tablas.
        Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", _
            "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", _
            "NUMEROIPS", "Número IPS", "", "", "")
        If Campo_clave_tablas <> 0 Then
          TextBox3.Tag = (Campo_clave_tablas)
          TextBox3.Text = Campo_numero_tablas
          Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", _
          "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
        End If
        Key = 0
      End If
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      If Key = 13 Then Me.TxtMoneda3.Focus()
      If Key = 42 Then
        Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", _
            "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", _
            "NUMEROIPS", "Número IPS", "", "", "")
        If Campo_clave_tablas <> 0 Then
          TextBox4.Tag = (Campo_clave_tablas)
          TextBox4.Text = Campo_numero_tablas
          Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", _
          "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
        End If
        Key = 0
      End If
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  ''' <summary>
  ''' KeyCode 38 is Up and 40 is Down. They walk the same chain as Enter, and Up from TextBox7 goes
  ''' to TextBox4. Setting Handled keeps the key from also moving the caret.
  ''' </summary>
  Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox4.Focus()
        e.Handled = True
      Case 40
        Me.Fecha1.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox7.Focus()
        e.Handled = True
      Case 40
        Me.Fecha3.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.Fecha3.Focus()
        e.Handled = True
      Case 40
        Me.TextBox9.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox10.Focus()
        e.Handled = True
      Case 40
        Me.TextBox1.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox9.Focus()
        e.Handled = True
      Case 40
        Me.TextBox2.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox1.Focus()
        e.Handled = True
      Case 40
        Me.TextBox5.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox2.Focus()
        e.Handled = True
      Case 40
        Me.TextBox6.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox5.Focus()
        e.Handled = True
      Case 40
        Me.TextBox3.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox6.Focus()
        e.Handled = True
      Case 40
        Me.TextBox4.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox3.Focus()
        e.Handled = True
      Case 40
        Me.TxtMoneda3.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated

  End Sub
  ''' <summary>
  ''' Changing the date reloads the default currency, its decimal count and its rates, so they
  ''' always match Fecha1.
  ''' </summary>
  Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
    Dim msg As String = Me.Fecha1.Mensaje
    Mensaje(msg, Nothing)
    If Fecha1.FechaCadena <> "" Then
      MonedaPredeterminada()
    End If
  End Sub
  Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
    ' descripcion_rango looks up the typed number in the given table and fills the label. Its
    ' returned message is shown.
    Mensaje(funcion.descripcion_rango(TextBox10, _
    Label23, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo), Nothing)
  End Sub
  Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
    Mensaje(funcion.descripcion_rango(TextBox9, _
    Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo), Nothing)
  End Sub
  Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
    Mensaje(funcion.descripcion_rango(TextBox1, _
    Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo), Nothing)
  End Sub
  Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
    Mensaje(funcion.descripcion_rango(TextBox2, _
    Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo), Nothing)
  End Sub
  Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
    Mensaje(funcion.descripcion_rango(TextBox5, _
   Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo), Nothing)
  End Sub
  Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
    Mensaje(funcion.descripcion_rango(TextBox6, _
    Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo), Nothing)
  End Sub
  Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
    ' The description is surname and name joined by a space.
    Mensaje(funcion.descripcion_rango(TextBox3, _
   Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
  End Sub
  Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
    Mensaje(funcion.descripcion_rango(TextBox4, _
   Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo), Nothing)
  End Sub
  ''' <summary>
  ''' Returns False at the first failed rule, after showing a message and focusing the field at
  ''' fault. Range pairs are checked only when both ends are filled.
  ''' </summary>
  Function Validaciones() As Boolean
    Dim ano, anos As Date
    Dim mes, mess As Date
    If TextBox7.Text = "" Then
      Dim Msg As String = "Ingrese un tipo de Movimiento"
      Mensaje(Msg, Nothing)
      Me.TextBox7.Focus()
      Return (False)
    End If
    If Fecha1.FechaCadena = "" Then
      Dim Msg As String = "Ingrese una fecha"
      Mensaje(Msg, Nothing)
      Me.Fecha1.Focus()
      Return (False)
    End If
    ' Month and year are read from both dates; the four variables hold the same two values.
    mes = Fecha1.FechaDate
    mess = Fecha3.FechaDate
    ano = Fecha1.FechaDate
    anos = Fecha3.FechaDate
    ' Both dates must fall in the same month of the same year, so a range from the 28th of one
    ' month to the 2nd of the next fails. Fecha3 is then cleared.
    If mes.Month <> mess.Month Or ano.Year <> anos.Year Then
      Dim Msg As String = "La Fecha desde debe ser del mismo mes y del mismo año que la Fecha hasta"
      Mensaje(Msg, Nothing)
      Fecha3.ResetText()
      Me.Fecha3.Focus()
      Return (False)
    End If
    ' An equal start and end date is allowed; only an end before the start is rejected.
    If Fecha3.FechaDate < Fecha1.FechaDate Then
      Dim Msg As String = "La fecha Hasta debe  ser mayor"
      Mensaje(Msg, Nothing)
      Me.Fecha3.Focus()
      Return (False)
    End If
    If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
      ' The bounds are compared as text, the same way the SQL in ArmarCondicion compares the
      ' quoted numbers.
      If TextBox9.Text < TextBox10.Text Then
        Dim Msg As String = "El Hasta no puede ser menor al desde. Favor Verifique...."
        Mensaje(Msg, Nothing)
        Me.TextBox9.Focus()
        Return (False)
      End If
    End If
    If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
      If TextBox2.Text < TextBox1.Text Then
        Dim Msg As String = "El Hasta no puede ser menor al desde. Favor Verifique...."
        Mensaje(Msg, Nothing)
        Me.TextBox2.Focus()
        Return (False)
      End If
    End If
    If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
      If TextBox6.Text < TextBox5.Text Then
        Dim Msg As String = "El Hasta no puede ser menor al desde. Favor Verifique...."
        Mensaje(Msg, Nothing)
        Me.TextBox6.Focus()
        Return (False)
      End If
    End If
    If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
      If TextBox4.Text < TextBox3.Text Then
        Dim Msg As String = "El Hasta no puede ser menor al desde. Favor Verifique...."
        Mensaje(Msg, Nothing)
        Me.TextBox4.Focus()
        Return (False)
      End If
    End If
    Return (True)
  End Function
  ''' <summary>
  ''' For each of the four ranges it adds both bounds, only the lower one or only the upper one, and
  ''' nothing when both boxes are empty. For example, branch from "2" with no end gives AND
  ''' SS.NUMSUCURSAL &gt;= '2'.
  ''' </summary>
  Private Sub ArmarCondicion()
    'Armando la condicion
    condicion = ""
    If TextBox10.Text.Length <> 0 And TextBox9.Text.Length <> 0 Then
      condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextBox10.Text.Replace("'", "''") & "' AND SS.NUMSUCURSAL <= '" & _
                          Me.TextBox9.Text.Replace("'", "''") & "' "
    End If
    If TextBox10.Text.Length <> 0 And TextBox9.Text.Length = 0 Then
      condicion = condicion & "AND SS.NUMSUCURSAL >= '" & TextBox10.Text.Replace("'", "''") & "'"
    End If
    If TextBox10.Text.Length = 0 And TextBox9.Text.Length <> 0 Then
      condicion = condicion & "AND SS.NUMSUCURSAL <= '" & TextBox9.Text.Replace("'", "''") & "' "
    End If

    If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
      condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & "' AND D.NUMDEPARTAMENTO <= '" & _
                          Me.TextBox2.Text.Replace("'", "''") & "' "
    End If
    If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
      condicion = condicion & "AND D.NUMDEPARTAMENTO >= '" & TextBox1.Text.Replace("'", "''") & "'"
    End If
    If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
      condicion = condicion & "AND D.NUMDEPARTAMENTO <= '" & TextBox2.Text.Replace("'", "''") & "' "
    End If

    If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
      condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text.Replace("'", "''") & "' AND DI.NUMDIVISION <= '" & _
                          Me.TextBox6.Text.Replace("'", "''") & "' "
    End If
    If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
      condicion = condicion & "AND DI.NUMDIVISION >= '" & TextBox5.Text.Replace("'", "''") & "'"
    End If
    If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
      condicion = condicion & "AND DI.NUMDIVISION <= '" & TextBox6.Text.Replace("'", "''") & "' "
    End If

    If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
      condicion = condicion & "AND E.NUMEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "' AND E.NUMEMPLEADO <= '" & _
                          Me.TextBox4.Text.Replace("'", "''") & "' "
    End If
    If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
      condicion = condicion & "AND E.NUMEMPLEADO >= '" & TextBox3.Text.Replace("'", "''") & "'"
    End If
    If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
      condicion = condicion & "AND E.NUMEMPLEADO <= '" & TextBox4.Text.Replace("'", "''") & "' "
    End If

    ' For the IPS movement type, only employees with a FECHAINGRESOIPS are included.
    If Me.TextBox7.Tag = IPS Then
      condicion = condicion & "AND E.FECHAINGRESOIPS IS NOT NULL"
    End If


  End Sub
  'actualiza campo de Moneda del encabezaro con moneda Predeterminada
  Private Sub MonedaPredeterminada()
    ' TextBox8.Tag holds the CODMONEDA used by MonedaCotizacion, DecimalMoneda and
    ' cmdGenerar_Click. An exception is shown, and TextBox8.Tag keeps its previous value.
    Try
      'variable para almacenar datatable 
      Dim dt As New DataTable
      'obteniendo datos de la moneda predeterminada
      dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
      'Si existe una moneda predeterminada
      If dt.Rows.Count <> 0 Then
        'Asignando datos a los objetos
        TextBox8.Tag = dt.Rows(0).Item("CODMONEDA")
        ' Only the first row is used when several currencies come back.
        TextBox8.Text = CType(dt.Rows(0).Item("NUMMONEDA"), String)
        Label19.Text = CType(dt.Rows(0).Item("DESMONEDA"), String)
        ' DecimalMoneda and MonedaCotizacion both read TextBox8.Tag, so it must be set before they
        ' run.
        DecimalMoneda()
        MonedaCotizacion()
      Else
        'Mensaje de moneda predeterminada no existe
        Mensaje("No existe una moneda predeterminada", Nothing)
      End If
    Catch ex As Exception
      ' Any failure in the lookup is only shown, so the form stays usable.
      Mensaje(ex.Message, Nothing)
    Finally
    End Try
  End Sub
  'Devuelve Cotizaciones de Moneda de acuerdo a la fecha iresada
  Private Sub MonedaCotizacion()
    'variable para almacenar datatable
    Dim dt As New DataTable
    ' Rates are read for Fecha1. When no row exists, a message is shown and the boxes are cleared.
    ' cmdGenerar_Click then stops while TxtMoneda1 is empty. Exceptions also clear the boxes.
    Try
      ' Rates are looked up by company, currency code and Fecha1. The first row's sale rates
      ' COTIZACION1VENTA and COTIZACION2VENTA fill the two rate boxes.
      dt = funcion.Moneda_Cotizacion(EmpCodigo, Me.TextBox8.Tag, Me.Fecha1.FechaCadena).Tables("Table")
      'Valida si existe registros
      If dt.Rows.Count <> 0 Then
        'Asigna valores
        TxtMoneda1.TextoSQL(CType(dt.Rows(0).Item("COTIZACION1VENTA"), Decimal))
        TxtMoneda2.TextoSQL(CType(dt.Rows(0).Item("COTIZACION2VENTA"), Decimal))
      Else
        'Muestra Mensaje
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        Mensaje("No existe una cotización cargada para la fecha " + Me.Fecha1.Text + "", Nothing)
      End If
    Catch ex As Exception
      TxtMoneda1.Text = ""
      TxtMoneda2.Text = ""
    Finally
      ' The table is released whether the lookup succeeded or failed.
      dt.Dispose()
    End Try

  End Sub
  Private Sub DecimalMoneda()
    ' A currency whose DECIMALES is 0 gives canDecimales 0. Any other value gives
    ' CANDECIMALESIMPORTE.
    If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(Me.TextBox8.Tag), EmpCodigo) = 0 Then
      canDecimales = 0
    Else
      canDecimales = CANDECIMALESIMPORTE
    End If
  End Sub
  Private Sub Fecha3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.TextChanged

  End Sub
  Private Sub Fecha1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.TextChanged

  End Sub
  ''' <summary>
  ''' Only shows the date message. Rates depend on Fecha1 alone, so nothing is reloaded here.
  ''' </summary>
  Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
    Dim msg As String = Me.Fecha3.Mensaje
    Mensaje(msg, Nothing)
  End Sub
  Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
    'validacion e impresion de mensaje en traybar si es fecha
    Dim Key As Short = Asc(e.KeyChar)
    ' Enter (13) moves to the first branch box; an asterisk (42) repeats the date message.
    If Key = 13 Then Me.TextBox10.Focus()
    If Key = 42 Then
      Dim msg As String = Me.Fecha3.Mensaje
      Mensaje(msg, Nothing)
    End If
  End Sub
  Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.Fecha1.Focus()
        e.Handled = True
      Case 40
        Me.TextBox10.Focus()
        e.Handled = True
    End Select
  End Sub
  Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

  End Sub
  Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

  End Sub

  Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

  End Sub

  Private Sub TxtMoneda3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.TextChanged

  End Sub

  Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
    Dim Key As Short = Asc(e.KeyChar)
    If InStr(Principal.StringCadena, CType(Chr(Key), String)) = 0 Then
      Key = 0
    Else
      ' Enter (13) moves focus to the generate button.
      If Key = 13 Then
        Me.cmdGenerar.Focus()
      End If
      Key = 0
    End If
    If Key = 0 Then
      e.Handled = True
    End If
  End Sub
  ''' <summary>
  ''' Up returns to TextBox4. Down keeps focus on the amount box, which is the last field before the
  ''' button.
  ''' </summary>
  Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
    Select Case e.KeyCode
      Case 38
        Me.TextBox4.Focus()
        e.Handled = True
      Case 40
        Me.TxtMoneda3.Focus()
        e.Handled = True
    End Select
  End Sub

  Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

  End Sub

  Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

  End Sub
End Class
