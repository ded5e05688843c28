Imports System.Reflection
''' <summary>
''' The program's global module: the logged-in company and user, the shared Funcion, Informes and
''' report objects, the search-dialog fields, the settings of ElriVo.xml and the payroll concept
''' codes of the company's configuration (SUELDOCONFIG), loaded when the user logs in.
''' </summary>
Public Module Principal

    Public EmpCodigo As Long
    Public UsuCodigo As Long
    Public SucCodigo As Long
    Public funcion As New Funcion.Funcion
    Public informe As New SentInformesSueldos.Informes
    Public reporte As CrystalDecisions.CrystalReports.Engine.ReportDocument
    Public Ver As VerInformes
    Public MDI As MDIPrincipal
    ''' <summary>The characters a key press may give: backspace, Enter and the printable ones.</summary>
    Public StringCadena As String = Chr(8) & Chr(13) & CaracteresImprimibles()

    Public CodigoBus As String, DescripcionBus As String, NumCodigoBus As String, NombretablaBus As String

    ' Settings of ElriVo.xml (configuration/Usuario/add with the same key).
    Public MONEDA1 As Long = 1, MONEDA2 As Long = 2
    Public CANDECIMALESIMPORTE As Integer, CANDECIMALESCANTIDAD As Integer = 2
    Public TAMANO1 As Single = 8, TAMANO2 As Single = 8, TAMANO3 As Single = 8, TAMANO4 As Single = 8
    Public CONCOLOR1 As String = "0,0,0", CONCOLOR2 As String = "0,0,0", CONCOLOR3 As String = "0,0,0", CONCOLOR4 As String = "0,0,0"
    Public IpMaquina As String = "127.0.0.1"
    Public REIWIN As String = ""

    ' Payroll concept codes: the columns of Funcion.SueldO with the same names.
    Public SUELDO, ANTICIPO, AGUINALDO, IPS, VACACIONES, AUSENCIAS, AUSENCIACONAVISO As Long
    Public HORASLABORALES, DIASLABORALES As Decimal
    Public HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, LLEGADASTARDIAS As Long
    Public MENSUAL, SEMANAL, DESTAJO, JORNAL, REPOSO, INDEMNIZACION, PREAVISO As Long
    Public VACACIONESCAUSADAS, VACACIONESVENCIDAS, VACACIONESPROPORCIONALES, AGUINALDOPROPORCIONAL, SALARIOPROPORCIONAL, PAGOVACACIONES As Long
    Public AGUINALDOHORASEXTRAS, AGUINALDOPREMIOS, AGUINALDOCOMISIONES, ADELANTOAGUINALDO As Long
    Public PRESTAMOS, FAENA, MUTUAL, TIGO, UNIFORME, ALTERNATIVA, FACU, MEDICO, PREMIO, PAGARE, CTACTE, CUOTA As Long
    Public SUPERVISOR, OBRERO, EMPLEADOS, MENOR, MASCULINO, FEMENINO, CONFIGMEN, TIPOPAGASTO, PARACALCULO As Long
    Public PERMISOS, SANCIONES, SUSPENCIONTEMPORAL, AISLAMIENTO, DESCUENTOFIJO, COBROPREAVISO, TIPOPAGO, ANTICIPOCOMISIONISTA, TIPOMOVIMIENTO As Long
    Public CODEMPRESABANCO, CODEMPRESABANCOOTROS, CODCONTRATOEMPRESA As String
    Public COMISION, CTACTECLIENTES As Long
    ' The concept of advance vacations (GenerarVacacionesAnticipadas sets it).
    Public VACACIONESANTICIPADAS As Long
    Public ADICIONALNOCTUNO, CLIENTES, MUESTRARIO, COMISIONVENTA, COMISIONADMINISTRACION, OTROS, CONTABILIDAD, NEGRO50, NEGRO100 As Long
    ' Suspension concepts that the wages register workbook hands to its data set; no SUELDOCONFIG column sets them.
    Public SUSPENCION, AUSENCIASUSPENCION As Long
    ' 1 when the payments are integrated into the accounts: the payment-forms dialog (LiquidacionFormaPago) then only shows its lines.
    Public Integrado As Integer
    ' The date format of the screens' Fecha controls; its third character is the date separator.
    Public FORMATOFECHA As String = "dd/MM/yyyy"
    ' Concepts of the bank payment sheets and files (IXBEVO salary sheet, ITAU complement); no SUELDOCONFIG column sets them.
    Public SERVICIOSPERSONALES, OTROSBENEFICIOS, RECARGONOCTURNO As Long
    ' The name the user logged in with.
    Public UsuDescripcion As String = ""

    Private Function CaracteresImprimibles() As String
        Dim s As New System.Text.StringBuilder
        For i As Integer = 32 To 255
            s.Append(Chr(i))
        Next
        Return s.ToString
    End Function

    ''' <summary>
    ''' Shows a message on the main window's status line, and in the screen's popup when one is
    ''' given, as TipoPago's own Mensaje does. "0", what the validations give when all is well,
    ''' shows nothing.
    ''' </summary>
    Public Sub Mensaje(ByVal texto As String, Optional ByVal popup As WinPopup.WinPopup = Nothing)
        If String.IsNullOrEmpty(texto) OrElse texto = "0" Then Return
        If MDI IsNot Nothing Then MDI.lblMensaje.Text = texto
        If popup IsNot Nothing Then
            popup.WinPopupTitulo = "ElriVo"
            popup.WinPopupMensaje = texto
            popup.WinPopupAutoHide = True
            popup.WinPopupGosthSpeed = 25
            popup.WinPopupAutoShow = True
            popup.WinPopupGosth = True
        End If
    End Sub

    ''' <summary>Gives the screen's controls the fonts and colours of the settings.</summary>
    Public Sub AsignarEventos(ByVal elControl As Control)
        Dim tam1 As Single = TAMANO1 + 0.25, tam2 As Single = TAMANO2 + 0.25, tam3 As Single = TAMANO3 + 0.25
        For Each ctrl As Control In elControl.Controls
            Select Case ctrl.GetType.Name
                Case "TextBox", "Fecha", "TxtConta", "TxtMoneda", "ComboBox", "FlatComboBox"
                    Estilo(ctrl, tam1, CONCOLOR1)
                Case "Label", "GroupBox", "RadioButton", "Panel", "DataGrid", "FlatCheckBox"
                    Estilo(ctrl, tam2, CONCOLOR2)
                Case "CheckBox"
                    Estilo(ctrl, tam1, CONCOLOR4)
                Case "Button"
                    Estilo(ctrl, tam3, CONCOLOR3)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' A colour saved in ElriVo.xml by its Color.Name: a known colour's name, or the hexadecimal
    ''' ARGB value that Color.Name gives a custom colour.
    ''' </summary>
    Public Function ColorDesdeNombre(ByVal nombre As String) As System.Drawing.Color
        Dim c As System.Drawing.Color = System.Drawing.Color.FromName(nombre)
        Dim argb As Integer
        If Not c.IsKnownColor AndAlso Integer.TryParse(nombre, Globalization.NumberStyles.HexNumber, Nothing, argb) Then
            c = System.Drawing.Color.FromArgb(argb)
        End If
        Return c
    End Function

    Private Sub Estilo(ByVal ctrl As Control, ByVal tamano As Single, ByVal color As String)
        ctrl.Font = New Font("Microsoft Sans Serif", tamano, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        ctrl.ForeColor = System.Drawing.Color.FromArgb(funcion.ColorRed(color), funcion.ColorGreen(color), funcion.ColorBlue(color))
    End Sub

    ''' <summary>Reads the settings of ElriVo.xml beside the program into the fields of the same name.</summary>
    Public Sub CargarConfiguracion()
        ' The screens compare FechaCadena (dd/MM/yyyy) with ToShortDateString, which is the
        ' es-PY short date on Windows; Mono's es-PY data has d/M/yyyy.
        If Threading.Thread.CurrentThread.CurrentCulture.Name = "es-PY" Then
            Dim cultura As Globalization.CultureInfo = CType(Threading.Thread.CurrentThread.CurrentCulture.Clone(), Globalization.CultureInfo)
            cultura.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"
            Threading.Thread.CurrentThread.CurrentCulture = cultura
            Globalization.CultureInfo.DefaultThreadCurrentCulture = cultura
        End If
        Dim archivo As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ElriVo.xml")
        If Not IO.File.Exists(archivo) Then Return
        Dim doc As New Xml.XmlDocument
        doc.Load(archivo)
        For Each nodo As Xml.XmlNode In doc.SelectNodes("configuration/Usuario/add")
            Asignar(nodo.Attributes("key").Value, nodo.Attributes("value").Value)
        Next
    End Sub

    ''' <summary>After the login: the company's concept codes and the decimals of its currency.</summary>
    Public Sub CargarEmpresa(ByVal empresa As Long, ByVal usuario As Long)
        EmpCodigo = empresa
        UsuCodigo = usuario
        Dim dt As DataTable = funcion.SueldO(EmpCodigo)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each c As DataColumn In dt.Columns
                Asignar(c.ColumnName, dt.Rows(0)(c))
            Next
        End If
        CANDECIMALESIMPORTE = Val(funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo))
    End Sub

    Private Sub Asignar(ByVal nombre As String, ByVal valor As Object)
        Dim campo As FieldInfo = GetType(Principal).GetField(nombre, BindingFlags.Public Or BindingFlags.Static)
        If campo IsNot Nothing AndAlso Not IsDBNull(valor) Then
            campo.SetValue(Nothing, Convert.ChangeType(valor, campo.FieldType, Globalization.CultureInfo.InvariantCulture))
        End If
    End Sub

End Module
