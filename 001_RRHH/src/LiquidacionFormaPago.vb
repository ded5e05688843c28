' Windows form that collects the payment lines for a settlement and saves them once they match its
' total. Each line has a payment type, an optional bank, account and debit, a currency with two
' rates, and an amount. On load, the caller's detFormaPagoDatos rows are copied into the in-memory
' detFormaPago table shown in dgFormaPago. After that, Agregar, grid picks and Eliminar append,
' overwrite or remove rows through MakeDataSetFormaPago. Every change keeps importeIngresado and
' ImporteControl, the totals converted into the NumMoneda currency, in step, and CalcularVuelto
' turns them into the on-screen difference. Aceptar requires the entered total to match, then
' FormaPago checks for an existing closure, inserts through SentFormaPago, and Cierre runs the
' closing procedure chosen by tipo.
Option Strict Off
Option Explicit On
Public Class LiquidacionFormaPago
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Never assigned in this form. When it is 0, dgFormaPago_MouseUp ignores grid clicks, so the
    ''' loaded lines can be seen but not picked for editing or deletion.
    ''' </summary>
    Public modificar As Integer
    Public SentFuncion As New Funcion.Funcion
    Public SentFormaPago As New SentLiquidacionFormaPago.LiquidacionFormaPago
    Public MireVia As New MireVia.Generacion
    ''' <summary>
    ''' Decimal places for the entered-total and excess boxes, applied in _Load, and also passed on
    ''' to the closing procedures in Cierre.
    ''' </summary>
    Public canDecimales As Integer
    Public TotalImporte As Decimal
    ''' <summary>
    ''' Read only by MostrarDataGridFormaPago. A value of 0 sends focus back to the date box after
    ''' each grid refresh, and any other value sends it to cmdAceptar.
    ''' </summary>
    Public CodigoCompra As Long
    Public Origen As Long

    ''' <summary>
    ''' Source rows copied into detFormaPago on load. Every column CargarFormaPago reads must exist
    ''' and hold a non-null value. A missing column, a DBNull or a Nothing table stops the copy with
    ''' a message box, and the rows copied so far stay in the grid.
    ''' </summary>
    Public detFormaPagoDatos As DataTable

    Public detChequeDatos As DataTable
    Public detTarjetaDatos As DataTable
    Public detNotaCreditoDatos As DataTable

    Public Fecha1 As New Fecha

    Public Moneda As String
    ''' <summary>
    ''' Currency code of the settlement. Lines whose Moneda equals it count at face value toward
    ''' importeIngresado. Any other line is converted with its first rate, and the MONEDA DECIMALES
    ''' of this code sets the rounding.
    ''' </summary>
    Public NumMoneda As String

    Public CodProveedor As Long
    Public DesProveedor As String

    ''' <summary>
    ''' Working table behind dgFormaPago. _Load replaces this instance with the one
    ''' MakeTableFormaPago builds, and FormaPago hands it to SentFormaPago.Insertar.
    ''' </summary>
    Public detFormaPago As New DataTable
    Dim codmoneda As Long
    Dim aux As Decimal
    Dim importeAuxiliar As Decimal
    ''' <summary>
    ''' Decimals of the current line's currency, set by DecimalMonedaPago. TextBox24_Validated uses
    ''' it to round the amount it prefills.
    ''' </summary>
    Dim canDecimalesFormaPago As Integer
    Dim aceptar As Boolean = True

    Dim codBanco As Long

    Dim Banco As String
    Dim Cheque As String
    Dim Cuenta As String

    Dim CodTipoDebito As String
    Dim NumTipoDebito As String
    Dim DesTipoDebito As String

    Dim CodTipoCheque As String
    Dim NumTipoCheque As String
    Dim DesTipoCheque As String

    Dim Beneficiario As String
    Dim Fecha As String

    Dim CodTipoPago As Long
    Dim TipoPago As String

    Dim NumCaja As Long
    Dim NumeroCaja As String
    Dim CodConcepto As Long
    Dim NumConcepto As String
    Dim DesConcepto As String
    Dim NumeroEgreso As String = ""
    Dim Desbanco As String = ""

    ''' <summary>
    ''' Off-screen TxtMoneda boxes that hold the first rate, second rate and amount of the line
    ''' being stored. MakeDataSetFormaPago writes their Text into the row, so they must be loaded
    ''' before it is called.
    ''' </summary>
    Dim cotizacion1 As New TxtMoneda.TxtMoneda
    Dim cotizacion2 As New TxtMoneda.TxtMoneda
    Dim TxtImporteFormaPago As New TxtMoneda.TxtMoneda
    ''' <summary>
    ''' Divisor in the conversion used by EliminarDetalleFormaPago and dgFormaPago_MouseUp. A grid
    ''' pick sets it to 1.
    ''' </summary>
    Public TxtMonedaC1 As New TxtMoneda.TxtMoneda
    Public TxtTotalFormaPago As New TxtMoneda.TxtMoneda
    Dim TxtMonedaVuelto As New TxtMoneda.TxtMoneda
    Dim TxtImporteIngresado As New TxtMoneda.TxtMoneda

    ''' <summary>
    ''' Amount the payment lines have to cover. It is never assigned here, and CalcularVuelto
    ''' compares importeIngresado against it.
    ''' </summary>
    Public importeTotal As Decimal
    ''' <summary>
    ''' Sum of the lines converted to NumMoneda, as shown on screen. While a row is picked for
    ''' editing, that row is left out of it, so storing the line adds its new amount back.
    ''' </summary>
    Dim importeIngresado As Decimal
    Dim importePago As Decimal
    ''' <summary>
    ''' Converted sum of every row in detFormaPago, including a picked one. dgFormaPago_MouseUp
    ''' subtracts the picked row from this value, and answering No in Eliminar restores
    ''' importeIngresado from it.
    ''' </summary>
    Dim ImporteControl As Decimal = 0
    Dim canDecimalesRedondeo As Integer
    Dim canDecimalesRedondeoFormaPago As Integer
    ''' <summary>
    ''' Zero-based row index in detFormaPago of the line being edited; -1 until a line is picked.
    ''' </summary>
    Dim lineaPago As Integer = -1
    ''' <summary>
    ''' Both are set only by CalcularVuelto. vuelto is the entered total minus the target, and
    ''' diferencia is what is still owed, forced to 0 once the target is reached.
    ''' TextBox24_Validated prefills the amount from diferencia.
    ''' </summary>
    Dim diferencia As Decimal
    Dim vuelto As Decimal
    ''' <summary>
    ''' True from a grid pick until the next store or delete. While true, MakeDataSetFormaPago
    ''' overwrites row lineaPago instead of appending.
    ''' </summary>
    Dim modificarFormaPago As Boolean = False
    Dim modificarCheque As Boolean = False

    Dim actualizarStock As Integer
    'Variables DEBITOS
    Dim CodDebito As Long
    Dim CodigoDebito As Long
    Dim linea_6 As Long
    Dim linea As Long
    Dim newRow1 As DataRow

    Dim Color1 As String
    Dim Color2 As String

    ''' <summary>
    ''' Period bounds and settlement type for the save. tipo is a String compared with numbers under
    ''' Option Strict Off, and it chooses both the closure check in FormaPago and the procedure in
    ''' Cierre.
    ''' </summary>
    Public desde As String
    Public Hasta As String
    Public tipo As String
    ''' <summary>
    ''' Passed through Val before it goes into SQL text, so a non-numeric value becomes 0. The tipo
    ''' 7 check and the type 7 close filter on it.
    ''' </summary>
    Public CodEmpleado As String = ""
    ''' <summary>
    ''' Payment key. It is passed into SentFormaPago.Insertar and replaced by its result, where 0
    ''' means the save was refused.
    ''' </summary>
    Public CodPago As Long
    Public FechaPago As String = Now.ToShortDateString

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        AsignarEventos(Me)
        ' AsignarEventos and Texto need the controls that InitializeComponent creates, and Texto
        ' also wires the Escape handler. Limpiar then clears modificarFormaPago, so the rows
        ' CargarFormaPago copies at load are appended rather than overwritten.
        Me.Texto()
        Me.Limpiar()

    End Sub

#Region "Pozo generador de colores"

    ''' <summary>
    ''' Color1 and Color2 follow every picker change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints so OnPaintBackground redraws the gradient with the new pair of colors. _Closing
        ' writes the picker colors back to the file.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Drawing.Drawing2D.LinearGradientBrush
        Try
            ' Fills the whole client area with a diagonal gradient from the top-left color to the
            ' bottom-right color. A zero-sized client area, as when the form is minimized, makes
            ' the brush constructor throw. The empty Catch skips painting then, and brush stays
            ' Nothing, which Finally checks before disposing.
            brush = New Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch
        Finally
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' By default a resize only paints the newly exposed strips, so the whole form is repainted
        ' to stretch the gradient over the new size.
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads the colors from ElriVo.xml beside the executing assembly. It looks for add elements
    ''' under configuration/Usuario whose key is the form name plus Color1 or Color2. A missing file
    ''' or element throws, and neither this method nor _Load catches it.
    ''' </summary>
    Private Sub Configuraciones()

        Dim currAsm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim strPath As String = currAsm.Location
        Dim strDirectorio As String = System.IO.Path.GetDirectoryName(strPath)
        ' The file is looked for in the folder of the executing assembly rather than the working
        ' directory, so the same file is found however the program was started.
        Dim DocumentoDeConfiguracion As New System.IO.FileInfo(strDirectorio & "\ElriVo.xml")
        'Leer el documento 
        Dim m_xmld As System.Xml.XmlDocument
        Dim nodo As System.Xml.XmlNode
        'Cargando el documento 
        m_xmld = New System.Xml.XmlDocument()
        m_xmld.Load(DocumentoDeConfiguracion.FullName)
        ' Item returns Nothing when configuration or Usuario is absent, and the For Each then
        ' throws. An add element without a key attribute also throws on the GetNamedItem lookup.
        For Each nodo In m_xmld.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString Then
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' On every close, writes the current picker colors into the existing Color1 and Color2 entries
    ''' of ElriVo.xml and saves the file. Keys that are not already present are not added, and a
    ''' missing or unreadable file throws out of this Closing handler.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim currAsm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim strPath As String = currAsm.Location
        Dim strDirectorio As String = System.IO.Path.GetDirectoryName(strPath)
        Dim DocumentoDeConfiguracion As New System.IO.FileInfo(strDirectorio & "\ElriVo.xml")
        'Leer el documento 
        Dim m_xmld As System.Xml.XmlDocument
        Dim nodo As System.Xml.XmlNode
        'Cargando el documento 
        m_xmld = New System.Xml.XmlDocument()
        m_xmld.Load(DocumentoDeConfiguracion.FullName)
        For Each nodo In m_xmld.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString Then
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString + "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name.ToString + "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        m_xmld.Save(DocumentoDeConfiguracion.FullName)
    End Sub
#End Region

    ''' <summary>
    ''' Closes the form on Escape (character code 27). Texto attaches this handler to the form's own
    ''' KeyPress event.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim nAsc As Short
        nAsc = Asc(e.KeyChar)
        If nAsc = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets the line inputs, the total boxes and the edit flag, and returns to the first tab. It
    ''' does not touch detFormaPago, importeIngresado or ImporteControl.
    ''' </summary>
    Private Sub Limpiar()
        limpiarFormaDePago()
        modificarFormaPago = False
        TxtImporteIngresado.Text = 0
        TxtImporteFormaPago.Text = 0
        TxtTotalFormaPago.Text = 0
        TxtMonedaVuelto.Text = 0
        TabControl1.SelectedIndex = 0
        Fecha2.Focus()
    End Sub

    ''' <summary>
    ''' Sets the captions and styles. Label78, Label77 and Label76 caption the values in Label75,
    ''' Label74 and Label73, and each pair shares the same 20-point font. Label76 and Label73 share
    ''' the red used for the difference.
    ''' </summary>
    Private Sub Texto()
        Label2.Text = "FechaPago*"
        Label59.Text = "Tipo*"
        Label56.Text = "Moneda*"
        Label53.Text = "Cotización"
        Label52.Text = "Importe"
        Label78.Text = "Total Liquidación"
        Label76.Text = "Diferencia"
        Label77.Text = "Total Ingresado"
        Label8.Text = "Banco"
        Label9.Text = "Nº Cuenta"
        Label1.Text = "Nº Cheque"
        cmdAceptar.Text = "&Aceptar"

        Dim fon As System.Drawing.FontStyle = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline
        Label78.Font = New Font("Microsoft Sans Serif", 20, FontStyle.Bold)
        Label77.Font = New Font("Microsoft Sans Serif", 20, fon)
        Label76.Font = New Font("Microsoft Sans Serif", 20, FontStyle.Bold)

        Label76.ForeColor = Color.IndianRed

        Label75.Font = New Font("Microsoft Sans Serif", 20, FontStyle.Bold)
        Label74.Font = New Font("Microsoft Sans Serif", 20, fon)
        Label73.Font = New Font("Microsoft Sans Serif", 20, FontStyle.Bold)
        Label73.ForeColor = Color.IndianRed
        Fecha2.ForeColor = Color.IndianRed

        Tool1.SetToolTip(cmdAceptar, "Acepta un registro")
        AddHandler Me.KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf Salir)

    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Configuraciones()
        ' MakeTableFormaPago builds a new detFormaPago on every load. The Clear keeps it empty
        ' before CargarFormaPago copies the caller's lines.
        MakeTableFormaPago()
        detFormaPago.Rows.Clear()
        TxtImporteIngresado.TxtMonedaDecimales = canDecimales
        TxtMonedaVuelto.TxtMonedaDecimales = canDecimales
        CargarFormaPago(detFormaPagoDatos)
        CalcularVuelto()
        ' CargarFormaPago leaves Fecha2 at the last copied line's date, so it is reset to today
        ' for the next new line.
        Fecha2.Text = Now.ToShortDateString
        Fecha2.Focus()

        ' With Integrado = 1, adding and deleting lines is blocked. The handlers that re-enable
        ' cmdAceptaFormaPago check the same flag.
        If Integrado = 1 Then
            cmdAceptaFormaPago.Enabled = False
            cmdEliminaFormaPago.Enabled = False
        Else
            cmdAceptaFormaPago.Enabled = True
            cmdEliminaFormaPago.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds detFormaPago from the given table and recomputes both running totals from zero.
    ''' Each source row is loaded into the same fields and controls a typed entry fills. It is then
    ''' appended by MakeDataSetFormaPago and cleared again, so a loaded row has the same format as
    ''' one added by hand.
    ''' </summary>
    Private Sub CargarFormaPago(ByVal detFormaPagoDatos As DataTable)

        Dim detFormaPagoD As DataTable
        Dim i As Integer
        detFormaPagoD = detFormaPagoDatos
        detFormaPago.Rows.Clear()

        limpiarFormaDePago()

        Try

            importeIngresado = 0
            ImporteControl = 0

            For i = 0 To detFormaPagoD.Rows.Count - 1

                CodTipoPago = detFormaPagoD.Rows(i).Item("CODTIPOPAGO")
                TipoPago = detFormaPagoD.Rows(i).Item("NUMTIPOPAGO")
                NumCaja = detFormaPagoD.Rows(i).Item("NUMCAJA")
                NumeroCaja = detFormaPagoD.Rows(i).Item("NUMEROCAJA")
                CodConcepto = detFormaPagoD.Rows(i).Item("CODCONCEPTO")
                NumConcepto = detFormaPagoD.Rows(i).Item("NUMCONCEPTO")
                DesConcepto = detFormaPagoD.Rows(i).Item("DESCONCEPTO")
                NumeroEgreso = detFormaPagoD.Rows(i).Item("NUMEROEGRESO")
                TextBox6.Tag = detFormaPagoD.Rows(i).Item("CODBANCO")
                TextBox6.Text = detFormaPagoD.Rows(i).Item("NUMBANCO")
                Desbanco = detFormaPagoD.Rows(i).Item("DESBANCO")
                TextBox7.Text = detFormaPagoD.Rows(i).Item("CUENTABANCARIA")
                TextBox1.Tag = detFormaPagoD.Rows(i).Item("CODDEBITO")
                Fecha2.Text = detFormaPagoD.Rows(i).Item("FECHAPAGO")
                codmoneda = detFormaPagoD.Rows(i).Item("CODMONEDA")
                Moneda = detFormaPagoD.Rows(i).Item("NUMMONEDA")

                ' Sets the line currency's decimal setting on TxtImporteFormaPago before TextoSQL
                ' loads the amount into it.
                DecimalMonedaPago()

                cotizacion1.TextoSQL(CDec(detFormaPagoD.Rows(i).Item("COTIZACION1")))
                cotizacion2.TextoSQL(CDec(detFormaPagoD.Rows(i).Item("COTIZACION2")))
                TxtImporteFormaPago.TextoSQL(CDec(detFormaPagoD.Rows(i).Item("IMPORTE")))

                importePago = TxtImporteFormaPago.Text

                ' A line already in NumMoneda adds its amount unchanged. For any other currency,
                ' for example 150.50 at a first rate of 7,300, the line adds 1,098,650 (150.50 ×
                ' 7,300, divided by aux = 1) to both totals, rounded to 0 decimals when the
                ' settlement currency's DECIMALES is 0.
                If Moneda = NumMoneda Then

                    importeIngresado = importeIngresado + importePago
                    ImporteControl = ImporteControl + importePago

                Else
                    aux = cotizacion1.Text

                    importeAuxiliar = importePago * aux
                    aux = 1

                    ' The rounding follows the settlement currency, not the line's, because the
                    ' converted amount is expressed in NumMoneda.
                    If SentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", NumMoneda, EmpCodigo) = 0 Then

                        canDecimalesRedondeoFormaPago = 0
                    Else

                        canDecimalesRedondeoFormaPago = CANDECIMALESIMPORTE
                    End If

                    importeIngresado = importeIngresado + Math.Round(importeAuxiliar / aux, canDecimalesRedondeoFormaPago)
                    ImporteControl = ImporteControl + Math.Round(importeAuxiliar / aux, canDecimalesRedondeoFormaPago)

                End If

                MakeDataSetFormaPago()
                limpiarFormaDePago()
            Next

            ' Only the total box is loaded here. _Load calls CalcularVuelto right afterwards to
            ' update the difference and the visible labels.
            TxtTotalFormaPago.TextoSQL(importeIngresado)

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' Finally restyles and rebinds the grid even after a failed copy, so whatever rows
            ' were added are shown.
            MakeDataStyleFormaPago()
            MostrarDataGridFormaPago()
        End Try

    End Sub

    ''' <summary>
    ''' LIN is the primary key, so each row needs a unique LIN. MakeDataSetFormaPago numbers new
    ''' rows Count + 1, and EliminarDetalleFormaPago renumbers after a delete so that LIN stays
    ''' equal to position + 1. Rates and amounts are stored as the TxtMoneda boxes' text, and
    ''' readers convert them back with CDec.
    ''' </summary>
    Private Sub MakeTableFormaPago()


        ' The table name must equal the MappingName set in MakeDataStyleFormaPago, or the grid
        ' does not apply the style.
        detFormaPago = New DataTable("detFormaPago")

        Dim PK(1) As DataColumn


        Dim LIN As New DataColumn("LIN", GetType(System.Int64))
        Dim CODTIPOPAGO As New DataColumn("CODTIPOPAGO", GetType(System.Int64))
        Dim NUMTIPOPAGO As New DataColumn("NUMTIPOPAGO", GetType(System.String))
        Dim CODMONEDA As New DataColumn("CODMONEDA", GetType(System.Int64))
        Dim NUMMONEDA As New DataColumn("NUMMONEDA", GetType(System.String))
        Dim COTIZACION1 As New DataColumn("COTIZACION1", GetType(System.String))
        Dim COTIZACION2 As New DataColumn("COTIZACION2", GetType(System.String))
        Dim IMPORTE As New DataColumn("IMPORTE", GetType(System.String))
        Dim NUMCAJA As New DataColumn("NUMCAJA", GetType(System.String))
        Dim NUMEROCAJA As New DataColumn("NUMEROCAJA", GetType(System.String))
        Dim CODCONCEPTO As New DataColumn("CODCONCEPTO", GetType(System.String))
        Dim NUMCONCEPTO As New DataColumn("NUMCONCEPTO", GetType(System.String))
        Dim DESCONCEPTO As New DataColumn("DESCONCEPTO", GetType(System.String))
        Dim NUMEROEGRESO As New DataColumn("NUMEROEGRESO", GetType(System.String))
        Dim CODBANCO As New DataColumn("CODBANCO", GetType(System.String))
        Dim NUMBANCO As New DataColumn("NUMBANCO", GetType(System.String))
        Dim DESBANCO As New DataColumn("DESBANCO", GetType(System.String))
        Dim CUENTABANCARIA As New DataColumn("CUENTABANCARIA", GetType(System.String))
        Dim CODDEBITO As New DataColumn("CODDEBITO", GetType(System.String))
        Dim FECHAPAGO As New DataColumn("FECHAPAGO", GetType(System.String))


        detFormaPago.Columns.Add(LIN)
        PK(0) = LIN
        detFormaPago.PrimaryKey = PK
        detFormaPago.Columns.Add(CODTIPOPAGO)
        detFormaPago.Columns.Add(NUMTIPOPAGO)
        detFormaPago.Columns.Add(CODMONEDA)
        detFormaPago.Columns.Add(NUMMONEDA)
        detFormaPago.Columns.Add(COTIZACION1)
        detFormaPago.Columns.Add(COTIZACION2)
        detFormaPago.Columns.Add(IMPORTE)
        detFormaPago.Columns.Add(NUMCAJA)
        detFormaPago.Columns.Add(NUMEROCAJA)
        detFormaPago.Columns.Add(CODCONCEPTO)
        detFormaPago.Columns.Add(NUMCONCEPTO)
        detFormaPago.Columns.Add(DESCONCEPTO)
        detFormaPago.Columns.Add(NUMEROEGRESO)
        detFormaPago.Columns.Add(CODBANCO)
        detFormaPago.Columns.Add(NUMBANCO)
        detFormaPago.Columns.Add(DESBANCO)
        detFormaPago.Columns.Add(CUENTABANCARIA)
        detFormaPago.Columns.Add(CODDEBITO)
        detFormaPago.Columns.Add(FECHAPAGO)

    End Sub
    ''' <summary>
    ''' Only the columns added here appear in the grid, and the others stay in the table for saving.
    ''' LIN has width 0, so it is hidden.
    ''' </summary>
    Private Sub MakeDataStyleFormaPago()

        Dim TableStyle As New DataGridTableStyle
        TableStyle.MappingName = "detFormaPago"
        TableStyle.AlternatingBackColor = Color.LightGray
        ' Sorting stays off so that a grid row index is also the detFormaPago row index, which
        ' dgFormaPago_MouseUp uses directly.
        TableStyle.AllowSorting = False

        Dim ColumStyleCodigoLinea As New DataGridTextBoxColumn
        ColumStyleCodigoLinea.MappingName = "LIN"
        ColumStyleCodigoLinea.HeaderText = "N°"
        ColumStyleCodigoLinea.Width = 0
        TableStyle.GridColumnStyles.Add(ColumStyleCodigoLinea)

        ColumStyleCodigoLinea = New DataGridTextBoxColumn
        ColumStyleCodigoLinea.MappingName = "FECHAPAGO"
        ColumStyleCodigoLinea.HeaderText = "Fecha Pago"
        ColumStyleCodigoLinea.Width = 80
        TableStyle.GridColumnStyles.Add(ColumStyleCodigoLinea)


        ColumStyleCodigoLinea = New DataGridTextBoxColumn
        ColumStyleCodigoLinea.MappingName = "NUMTIPOPAGO"
        ColumStyleCodigoLinea.HeaderText = "Forma de Pago"
        ColumStyleCodigoLinea.Width = 100
        TableStyle.GridColumnStyles.Add(ColumStyleCodigoLinea)

        ColumStyleCodigoLinea = New DataGridTextBoxColumn
        ColumStyleCodigoLinea.MappingName = "NUMMONEDA"
        ColumStyleCodigoLinea.HeaderText = "Moneda"
        ColumStyleCodigoLinea.Width = 80
        TableStyle.GridColumnStyles.Add(ColumStyleCodigoLinea)

        ColumStyleCodigoLinea = New DataGridTextBoxColumn
        ColumStyleCodigoLinea.MappingName = "IMPORTE"
        ColumStyleCodigoLinea.HeaderText = "Importe "
        ColumStyleCodigoLinea.Width = 120
        ColumStyleCodigoLinea.Alignment = HorizontalAlignment.Right
        TableStyle.GridColumnStyles.Add(ColumStyleCodigoLinea)

        ColumStyleCodigoLinea = New DataGridTextBoxColumn
        ColumStyleCodigoLinea.MappingName = "NUMEROCAJA"
        ColumStyleCodigoLinea.HeaderText = "Nº Caja"
        ColumStyleCodigoLinea.Width = 80
        ColumStyleCodigoLinea.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(ColumStyleCodigoLinea)

        ColumStyleCodigoLinea = New DataGridTextBoxColumn
        ColumStyleCodigoLinea.MappingName = "DESCONCEPTO"
        ColumStyleCodigoLinea.HeaderText = "Concepto"
        ColumStyleCodigoLinea.Width = 180
        TableStyle.GridColumnStyles.Add(ColumStyleCodigoLinea)

        ColumStyleCodigoLinea = New DataGridTextBoxColumn
        ColumStyleCodigoLinea.MappingName = "DESBANCO"
        ColumStyleCodigoLinea.HeaderText = "Banco"
        ColumStyleCodigoLinea.Width = 100
        TableStyle.GridColumnStyles.Add(ColumStyleCodigoLinea)

        ColumStyleCodigoLinea = New DataGridTextBoxColumn
        ColumStyleCodigoLinea.MappingName = "CUENTABANCARIA"
        ColumStyleCodigoLinea.HeaderText = "Nº Cta."
        ColumStyleCodigoLinea.Width = 100
        TableStyle.GridColumnStyles.Add(ColumStyleCodigoLinea)

        TableStyle.SelectionBackColor = Color.SkyBlue
        dgFormaPago.ReadOnly = True
        ' Clearing first avoids adding a second style with the same MappingName, which the styles
        ' collection rejects.
        dgFormaPago.TableStyles.Clear()
        dgFormaPago.TableStyles.Add(TableStyle)

    End Sub

    ''' <summary>
    ''' Copies the current line state into detFormaPago: the fields, TextBox6, TextBox7,
    ''' TextBox1.Tag, Fecha2 and the three off-screen TxtMoneda boxes. Callers must load all of them
    ''' first, because this method neither validates nor updates the totals.
    ''' </summary>
    Private Sub MakeDataSetFormaPago()
        Dim newRow As DataRow
        Dim registros As Integer
        If modificarFormaPago Then


            ' Edit path: overwrites the row at lineaPago set by dgFormaPago_MouseUp, then clears
            ' both edit flags so the next store appends again.
            detFormaPago.Rows(lineaPago).Item("CODTIPOPAGO") = CodTipoPago
            detFormaPago.Rows(lineaPago).Item("NUMTIPOPAGO") = TipoPago
            detFormaPago.Rows(lineaPago).Item("CODMONEDA") = codmoneda
            detFormaPago.Rows(lineaPago).Item("NUMMONEDA") = Moneda
            detFormaPago.Rows(lineaPago).Item("COTIZACION1") = cotizacion1.Text
            detFormaPago.Rows(lineaPago).Item("COTIZACION2") = cotizacion2.Text
            detFormaPago.Rows(lineaPago).Item("IMPORTE") = TxtImporteFormaPago.Text
            detFormaPago.Rows(lineaPago).Item("NUMCAJA") = NumCaja
            detFormaPago.Rows(lineaPago).Item("NUMEROCAJA") = NumeroCaja
            detFormaPago.Rows(lineaPago).Item("CODCONCEPTO") = CodConcepto
            detFormaPago.Rows(lineaPago).Item("NUMCONCEPTO") = NumConcepto
            detFormaPago.Rows(lineaPago).Item("DESCONCEPTO") = DesConcepto
            detFormaPago.Rows(lineaPago).Item("NUMEROEGRESO") = NumeroEgreso
            detFormaPago.Rows(lineaPago).Item("CODBANCO") = TextBox6.Tag
            detFormaPago.Rows(lineaPago).Item("NUMBANCO") = TextBox6.Text
            detFormaPago.Rows(lineaPago).Item("DESBANCO") = Desbanco
            detFormaPago.Rows(lineaPago).Item("CUENTABANCARIA") = TextBox7.Text
            ' Val turns an empty debit tag into 0, so a line without a debit stores CODDEBITO 0.
            detFormaPago.Rows(lineaPago).Item("CODDEBITO") = Val(TextBox1.Tag)
            detFormaPago.Rows(lineaPago).Item("FECHAPAGO") = Fecha2.Text

            modificarFormaPago = False
            modificarCheque = False

            Exit Sub
        End If


        ' Append path: LIN becomes Count + 1, for example 4 when three rows exist. The row is
        ' added first and then filled through index registros - 1, which works because Rows.Add
        ' puts it last.
        registros = detFormaPago.Rows.Count + 1
        newRow = detFormaPago.NewRow
        newRow("Lin") = registros
        detFormaPago.Rows.Add(newRow)

        detFormaPago.Rows(registros - 1).Item("CODTIPOPAGO") = CodTipoPago
        detFormaPago.Rows(registros - 1).Item("NUMTIPOPAGO") = TipoPago
        detFormaPago.Rows(registros - 1).Item("CODMONEDA") = codmoneda
        detFormaPago.Rows(registros - 1).Item("NUMMONEDA") = Moneda
        detFormaPago.Rows(registros - 1).Item("COTIZACION1") = cotizacion1.Text
        detFormaPago.Rows(registros - 1).Item("COTIZACION2") = cotizacion2.Text
        detFormaPago.Rows(registros - 1).Item("IMPORTE") = TxtImporteFormaPago.Text
        detFormaPago.Rows(registros - 1).Item("NUMCAJA") = NumCaja
        detFormaPago.Rows(registros - 1).Item("NUMEROCAJA") = NumeroCaja
        detFormaPago.Rows(registros - 1).Item("CODCONCEPTO") = CodConcepto
        detFormaPago.Rows(registros - 1).Item("NUMCONCEPTO") = NumConcepto
        detFormaPago.Rows(registros - 1).Item("DESCONCEPTO") = DesConcepto
        detFormaPago.Rows(registros - 1).Item("NUMEROEGRESO") = NumeroEgreso
        detFormaPago.Rows(registros - 1).Item("CODBANCO") = TextBox6.Tag
        detFormaPago.Rows(registros - 1).Item("NUMBANCO") = TextBox6.Text
        detFormaPago.Rows(registros - 1).Item("DESBANCO") = Desbanco
        detFormaPago.Rows(registros - 1).Item("CUENTABANCARIA") = TextBox7.Text
        detFormaPago.Rows(registros - 1).Item("CODDEBITO") = Val(TextBox1.Tag)
        detFormaPago.Rows(registros - 1).Item("FECHAPAGO") = Fecha2.Text
    End Sub

    ''' <summary>
    ''' Deletes the picked row after a confirmation, then renumbers LIN and recomputes both totals
    ''' over the remaining rows. With no row picked (lineaPago below 0), it only refreshes the grid
    ''' and disables the button.
    ''' </summary>
    Private Sub EliminarDetalleFormaPago()
        Dim i As Integer

        Dim registros As Integer
        Dim numero_linea As Integer

        If lineaPago >= 0 Then

            If MsgBox("¿Está seguro de eliminar esta Forma de Pago?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Compra") = MsgBoxResult.Yes Then
                ' These rows are never accepted, so Delete removes the row from Rows at once and
                ' the later rows shift down one index.
                detFormaPago.Rows(lineaPago).Delete()
                registros = detFormaPago.Rows.Count
                ' Renumbering keeps the primary key free for the next append. Without it, rows 1,
                ' 2, 3 with row 2 deleted would leave 1 and 3, and the next append would get LIN 3
                ' again.
                For numero_linea = 1 To registros
                    detFormaPago.Rows(numero_linea - 1).Item("LIN") = numero_linea
                Next
                importeIngresado = 0

                ImporteControl = 0
                ' Every remaining line, in any currency, counts as IMPORTE × COTIZACION1 /
                ' TxtMonedaC1, rounded to the settlement currency's decimals. For example, 80 at a
                ' rate of 7,300 with TxtMonedaC1 at 1 adds 584,000.
                For i = 0 To detFormaPago.Rows.Count - 1
                    cotizacion1.Text = detFormaPago.Rows(i).Item("Cotizacion1")
                    TxtImporteFormaPago.Text = detFormaPago.Rows(i).Item("IMPORTE")
                    If SentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", NumMoneda, EmpCodigo) = 0 Then

                        canDecimalesRedondeoFormaPago = 0
                    Else

                        canDecimalesRedondeoFormaPago = CANDECIMALESIMPORTE
                    End If
                    importeIngresado = importeIngresado + Math.Round(CDbl(TxtImporteFormaPago.Text) * CDbl(cotizacion1.Text) / CDbl(TxtMonedaC1.Text), _
                    canDecimalesRedondeoFormaPago)
                    ImporteControl = ImporteControl + Math.Round(CDbl(TxtImporteFormaPago.Text) * CDbl(cotizacion1.Text) / CDbl(TxtMonedaC1.Text), _
                    canDecimalesRedondeoFormaPago)

                Next
                ' TxtTotalFormaPago is given the raw sum, then TextoSQL reloads the box from its
                ' own text.
                TxtTotalFormaPago.Text = importeIngresado
                TxtTotalFormaPago.TextoSQL(TxtTotalFormaPago.Text)
                Call CalcularVuelto()
            Else
                ' Answering No keeps the row, and its amount goes back into the totals that the
                ' pick took it off. modificarFormaPago is still cleared below, so the next Agregar
                ' appends instead of overwriting.
                dgFormaPago.UnSelect(lineaPago)
                importeIngresado = ImporteControl
                Call CalcularVuelto()
            End If

            modificarFormaPago = False

            limpiarFormaDePago()

        End If
        MostrarDataGridFormaPago()
        Fecha2.Focus()
        ' Delete stays disabled until dgFormaPago_MouseUp picks another row.
        cmdEliminaFormaPago.Enabled = False
    End Sub

    ''' <summary>
    ''' Clears the line inputs and their description labels and resets the code Tags to 0. It leaves
    ''' Fecha2, the edit flags, the stored rows and the totals alone.
    ''' </summary>
    Private Sub limpiarFormaDePago()

        TextBox5.Tag = 0
        TextBox5.Text = ""
        TextBox24.Tag = 0
        TextBox24.Text = ""
        Label55.Text = ""
        Label60.Text = ""
        TextBox6.Tag = 0
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox1.Text = ""
        TextBox1.Tag = 0
        Label10.Text = ""
        Label4.Text = ""
        TxtMoneda36.Text = ""
        TxtMoneda34.Text = ""
        TxtMoneda32.Text = ""

    End Sub

    ''' <summary>
    ''' Public entry that clears the line inputs for a new entry and returns focus to the date.
    ''' modificarFormaPago is left as it is.
    ''' </summary>
    Public Sub agregarNuevaFormaPago()
        Me.limpiarFormaDePago()
        Fecha2.Focus()
    End Sub
    ''' <summary>
    ''' Adds the IMPORTE text of all rows as stored, with no rate conversion, and loads the sum into
    ''' TxtTotalFormaPago. For example, rows of 100 and 250.50 give 350.50.
    ''' </summary>
    Private Sub MakeTotalesFormaPago()
        Dim registros As Integer, importe As Decimal, i As Integer

        registros = detFormaPago.Rows.Count
        For i = 1 To registros
            importe = importe + detFormaPago.Rows(i - 1).Item("IMPORTE")
        Next
        TxtTotalFormaPago.TextoSQL(importe)
    End Sub

    ''' <summary>
    ''' Clears part of the line inputs and also empties detFormaPago and unbinds the grid, which
    ''' discards every line. The running totals are not reset.
    ''' </summary>
    Private Sub limpiarDetalleFormaPago()
        TextBox5.Tag = 0
        TextBox5.Text = ""
        Label60.Text = ""
        TxtMoneda32.Text = ""
        TextBox6.Tag = 0
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox1.Text = ""
        Label10.Text = ""
        Label4.Text = ""
        detFormaPago.Rows.Clear()
        dgFormaPago.TableStyles.Clear()
        dgFormaPago.DataSource = Nothing

    End Sub

    ''' <summary>
    ''' Enter moves on to the payment type, and '*' (code 42) fills in today's date. A key code of 0
    ''' is swallowed. The other KeyPress handlers follow the same pattern of Enter to advance and
    ''' '*' to look up.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim nAsc As Short

        nAsc = Asc(e.KeyChar)

        If nAsc = 13 Then

            TextBox5.Focus()

        End If
        If nAsc = 42 Then
            Fecha2.Text = Now.ToShortDateString
        End If
        If nAsc = 0 Then
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Enter on an empty payment type jumps to cmdAceptar to finish, and otherwise moves to the
    ''' bank. '*' opens the TIPOPAGO lookup. When the lookup returns a key other than 0, its key,
    ''' code and description are copied from Campo_clave_tablas, Campo_numero_tablas and
    ''' Campo_descripcion_tablas into Tag, Text and Label60.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim nAsc As Short
        nAsc = Asc(e.KeyChar)

        If nAsc = 13 Then
            If TextBox5.Text.Trim = "" Then
                cmdAceptar.Focus()
            Else
                TextBox6.Focus()
            End If

        End If

        If nAsc = 42 Then

            Buscar_Tabla("TIPOPAGO", "DESTIPOPAGO", "CODTIPOPAGO", "NUMTIPOPAGO", "Buscar Forma de Pago", "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas <> 0 Then
                TextBox5.Tag = Campo_clave_tablas.Trim
                TextBox5.Text = Campo_numero_tablas.Trim
                Label60.Text = Campo_descripcion_tablas
            End If
            e.Handled = True
        End If

        If nAsc = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Enter goes to the debit box only for the CHE payment type, and otherwise straight to the
    ''' amount. '*' looks up MONEDA the same way as the type lookup.
    ''' </summary>
    Private Sub TextBox24_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox24.KeyPress
        Dim nAsc As Short
        nAsc = Asc(e.KeyChar)

        If nAsc = 13 Then
            If TextBox5.Text = "CHE" Then
                TextBox1.Focus()
            Else
                TxtMoneda32.Focus()
            End If
        End If
        If nAsc = 42 Then

            Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas <> 0 Then
                TextBox24.Tag = Campo_clave_tablas.Trim
                TextBox24.Text = Campo_numero_tablas.Trim
                Label55.Text = Campo_descripcion_tablas
            End If
            e.Handled = True
        End If

        If nAsc = 0 Then
            e.Handled = True
        End If


    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim nAsc As Short
        nAsc = Asc(e.KeyChar)

        If nAsc = 13 Then
            TxtMoneda32.Focus()
        End If

        If nAsc = 42 Then

            ' Lists DEBITOS rows that are not ANULADO, joined to their bank and debit type and
            ' limited to the bank in TextBox6.Tag and the account in TextBox7. Quotes in the
            ' account are doubled so it stays inside the SQL string literal.
            Buscar_Tabla("DEBITOS D INNER JOIN BANCO B ON D.CODBANCO = B.CODBANCO " & _
            "INNER JOIN TIPODEBITO TD ON D.CODTIPODEBITO = TD.CODTIPODEBITO ", "RTRIM(D.NUMCUENTA) + ' ' + RTRIM(B.DESBANCO)", "D.CODDEBITO", "RTRIM(D.NUMBOLETA)", "Buscar Debitos", _
            "D.CODBANCO = " & Val(TextBox6.Tag) & " AND D.NUMCUENTA = '" & _
            Replace(TextBox7.Text, "'", "''") & "' AND D.ANULADO = 0 AND D.CODEMPRESA = ", "", "", "RTRIM(D.IMPORTE)", "Importe", "RTRIM(TD.DESTIPODEBITO)", "Tipo Débito", "", "", "", "", "")


            If Campo_clave_tablas <> 0 Then
                TextBox1.Tag = Campo_clave_tablas.Trim
                TextBox1.Text = Campo_numero_tablas.Trim
            End If
            e.Handled = True
        End If

        If nAsc = 0 Then
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Enter enables cmdAceptaFormaPago again, unless Integrado is 1, and moves focus to it.
    ''' </summary>
    Private Sub TxtMoneda32_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda32.KeyPress
        Dim nAsc As Short
        nAsc = Asc(e.KeyChar)

        If nAsc = 13 Then
            If Integrado <> 1 Then cmdAceptaFormaPago.Enabled = True
            cmdAceptaFormaPago.Focus()
        End If

        If nAsc = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim nAsc As Short
        nAsc = Asc(e.KeyChar)
        ' Characters that are not in StringCadena become code 0 and are swallowed at the end, so
        ' only listed characters reach the box. Enter and '*' are handled only when StringCadena
        ' contains them.
        If InStr(StringCadena, Chr(nAsc)) = 0 Then
            nAsc = 0
        Else
            If nAsc = 13 Then

                TextBox7.Focus()

            End If

            If nAsc = 42 Then

                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")

                ' The key is compared with the string "0" here, the Tag keeps Val of that key, and
                ' Desbanco is filled because DESBANCO is stored from it.
                If Campo_clave_tablas <> "0" Then

                    TextBox6.Tag = Val(Campo_clave_tablas)
                    TextBox6.Text = Campo_numero_tablas
                    Desbanco = Campo_descripcion_tablas
                    Label4.Text = Campo_descripcion_tablas

                End If
                e.Handled = True

            End If
        End If

        If nAsc = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim nAsc As Short
        nAsc = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(nAsc)) = 0 Then
            nAsc = 0
        Else
            If nAsc = 13 Then

                TextBox24.Focus()

            End If

            If nAsc = 42 Then

                ' Accounts are listed only for the bank in TextBox6.Tag, so the bank has to be
                ' chosen first. With no bank, the filter becomes CODBANCO = 0.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox6.Tag) & _
                " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas <> "0" Then

                    TextBox7.Tag = Val(Campo_clave_tablas)
                    TextBox7.Text = Campo_numero_tablas
                    Label10.Text = Campo_descripcion_tablas

                End If

                e.Handled = True
            End If
        End If

        If nAsc = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown

        Select Case e.KeyCode

            Case Keys.Up

                Fecha2.Focus()

            Case Keys.Down

                TextBox5.Focus()

        End Select

    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode

            Case Keys.Up

                Fecha2.Focus()


            Case Keys.Down

                TextBox6.Focus()

        End Select
    End Sub

    Private Sub TextBox24_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox24.KeyDown
        Select Case e.KeyCode

            Case Keys.Up

                TextBox5.Focus()

            Case Keys.Down

                TxtMoneda32.Focus()

        End Select
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode

            Case Keys.Up

                TextBox24.Focus()

            Case Keys.Down

                TxtMoneda32.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Down from the amount wraps to the payment type to begin the next line. Up skips the debit
    ''' box and returns to the currency.
    ''' </summary>
    Private Sub TxtMoneda32_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda32.KeyDown
        If e.KeyCode = Keys.Up Then

            TextBox24.Focus()

        ElseIf e.KeyCode = Keys.Down Then

            TextBox5.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Shows the message that Fecha2 produces itself, through Principal.Mensaje with no popup
    ''' control.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated

        Dim Mensaje As String

        'Ingresar una Fecha

        Mensaje = Fecha2.Mensaje

        Call Principal.Mensaje(Mensaje, Nothing)

    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated

        Dim Mensaje As String

        Mensaje = SentFuncion.validacion_codigo_tabla_dependiente(cmdAceptaFormaPago, TextBox5, Label60, "CODTIPOPAGO", "TIPOPAGO", "DESTIPOPAGO", "NUMTIPOPAGO", EmpCodigo, 0)

        Call Principal.Mensaje(Mensaje, WinPopup1)

        ' The type code and text are copied after validation, whatever its result.
        ' MakeDataSetFormaPago stores these fields, not TextBox5 itself.
        CodTipoPago = TextBox5.Tag
        TipoPago = TextBox5.Text.Trim

    End Sub

    Private Sub TextBox24_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox24.Validated

        Dim Mensaje As String

        ' Nothing is checked or prefilled until a payment type has been entered.
        If TextBox5.Text.Trim = "" Then
            Exit Sub
        End If
        Mensaje = SentFuncion.validacion_codigo_tabla_dependiente(cmdAceptaFormaPago, TextBox24, Label55, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo, 0)

        Call Principal.Mensaje(Mensaje, WinPopup1)


        ' The currency is taken only while cmdAceptaFormaPago, the button the validation call
        ' receives, is still enabled. An empty currency falls back to the default. A typed
        ' currency loads its rates, and DecimalMonedaPago runs after MonedaCotizacionPago, so its
        ' decimal setting for TxtMoneda32 is the one that remains.
        If cmdAceptaFormaPago.Enabled = True Then

            If TextBox24.Text.Trim = "" Then
                Call MonedaPredeterminadaPago()
                TxtMoneda32.Focus()
            Else
                Call MonedaCotizacionPago()
                codmoneda = TextBox24.Tag
                Moneda = TextBox24.Text
                DecimalMonedaPago()
            End If
        End If


        'Validaciones 

        If TextBox6.Text.Trim <> "" And TextBox7.Text.Trim <> "" Then

            ' Reads CODMONEDA of the CUENTABANCARIA row for the chosen bank and account. When it
            ' differs from TextBox24.Tag, a warning is shown and focus returns to the account.
            If Val(SentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "CODBANCO = " & Val(TextBox6.Tag) & " AND NUMCUENTA", TextBox7.Text, EmpCodigo)) <> Val(TextBox24.Tag) Then

                Call Principal.Mensaje("La moneda de la cuenta es distinta a la ingresada", WinPopup1)
                TextBox7.Focus()
            End If

        End If

        ' Prefills the amount with what is still owed, in the line's currency. For the settlement
        ' currency this is diferencia as is. Otherwise it is diferencia divided by the rate in
        ' TxtMoneda36, rounded to the line currency's decimals. Example: 1,460,000 owed at a rate
        ' of 7,300 gives 200. With no rate loaded (0 or an empty box) the amount is left for the user
        ' to type.
        If Moneda = NumMoneda Then

            TxtMoneda32.Text = Math.Round(diferencia, canDecimalesFormaPago)

        Else

            aux = 1
            importeAuxiliar = diferencia * aux
            aux = TxtMoneda36.TxtMonedaBase

            If aux <> 0 Then TxtMoneda32.Text = Math.Round(importeAuxiliar / aux, canDecimalesFormaPago)

        End If

        TxtMoneda32.TextoSQL(TxtMoneda32.Text)

    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated

        Dim Mensaje As String

        Mensaje = SentFuncion.validacion_codigo_tabla_dependiente(cmdAceptaFormaPago, TextBox6, Label4, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo, 0)

        Call Principal.Mensaje(Mensaje, WinPopup1)

        ' DESBANCO is stored from Desbanco, so it is refreshed from the label this validation has
        ' just filled.
        Desbanco = Label4.Text

        ' The payment types CHE and CHRH require a bank, while any other type accepts an empty
        ' one.
        If TextBox5.Text = "CHE" Or TextBox5.Text = "CHRH" Then

            If TextBox6.Text.Trim = "" Then

                Call Principal.Mensaje("Ingrese un Banco", WinPopup1)
                TextBox6.Focus()

            End If

        Else

        End If

    End Sub

    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated

        Dim Mensaje As String

        ' Checks the account number only against CUENTABANCARIA rows of the bank in TextBox6.Tag,
        ' and fills Label10 with the account description.
        Mensaje = SentFuncion.validacion_codigo_tabla_dependiente(cmdAceptaFormaPago, TextBox7, Label10, "CODBANCO", "CUENTABANCARIA", "DESCRIPCION", "CODBANCO = " & Val(TextBox6.Tag) & _
                    " AND NUMCUENTA", EmpCodigo, 0)

        Call Principal.Mensaje(Mensaje, WinPopup1)


    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Dim Mensaje As String


        ' For CHE, a missing bank sends focus back and stops. A missing account is only reported,
        ' and the debit check below still runs.
        If TextBox5.Text = "CHE" Then

            If TextBox6.Text = "" Then
                Call Principal.Mensaje("Ingrese un Banco", WinPopup1)
                TextBox6.Focus()
                Exit Sub
            End If
            If TextBox7.Text = "" Then
                Call Principal.Mensaje("Ingrese una Cuenta para el Banco elegido", WinPopup1)
            End If

        End If

        If TextBox1.Text <> "" And TextBox5.Text = "CHE" Then

            ' The debit number is checked against the company's DEBITOS for this bank and account
            ' that are not ANULADO, and the bank description goes into Label4.
            Mensaje = SentFuncion.validacion_codigo_tabla_dependiente(cmdAceptaFormaPago, TextBox1, Label4, "D.CODDEBITO", "DEBITOS D INNER JOIN BANCO B ON D.CODBANCO = B.CODBANCO", "B.DESBANCO", _
            "D.CODEMPRESA = " & EmpCodigo & " AND D.ANULADO = 0 AND D.CODBANCO = " & Val(TextBox6.Tag) & " AND D.NUMCUENTA = '" & Replace(TextBox7.Text, "'", "''") & "' AND D.NUMBOLETA", EmpCodigo, 1)

            Call Principal.Mensaje(Mensaje, WinPopup1)
        End If

        ' A picked debit fixes the amount: IMPORTE of that DEBITOS row replaces whatever was typed
        ' in TxtMoneda32.
        If TextBox1.Tag > 0 Then
            TxtMoneda32.Text = Principal.funcion.Descripcion_Decimal("IMPORTE", "DEBITOS", "CODDEBITO", Val(TextBox1.Tag), EmpCodigo)
            TxtMoneda32.TextoSQL(TxtMoneda32.Text)
        End If
        If Integrado <> 1 Then cmdAceptaFormaPago.Enabled = True

    End Sub


    ''' <summary>
    ''' Entering an empty currency box loads the default currency and its rates at once.
    ''' </summary>
    Private Sub TextBox24_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox24.GotFocus
        If TextBox24.Text = "" Then
            Call MonedaPredeterminadaPago()
        End If
    End Sub

    ''' <summary>
    ''' Fills TextBox24 and Label55 from the DataSet SentFuncion.Predeterminado returns. Adding a
    ''' binding copies the current row's values into the control, and clearing the binding leaves
    ''' them in place. Then codmoneda, Moneda, the decimals and the rates follow. Any error is
    ''' swallowed, and an empty TextBox24 afterwards is reported as a missing default currency.
    ''' </summary>
    Private Sub MonedaPredeterminadaPago()

        Dim MonedaDatos As New DataSet

        Try

            MonedaDatos = SentFuncion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD")
            TextBox24.DataBindings.Clear()
            Label55.DataBindings.Clear()
            Label55.DataBindings.Add(New Binding("Text", MonedaDatos, "Table.DESMONEDA"))
            TextBox24.DataBindings.Add(New Binding("Text", MonedaDatos, "Table.NUMMONEDA"))
            TextBox24.DataBindings.Add(New Binding("Tag", MonedaDatos, "Table.CODMONEDA"))
            ' Clearing right away stops later typing from being pushed into the DataSet, and lets
            ' the next call bind again.
            TextBox24.DataBindings.Clear()
            Label55.DataBindings.Clear()

            codmoneda = TextBox24.Tag
            Moneda = TextBox24.Text
            DecimalMonedaPago()
            MonedaCotizacionPago()

        Catch

        Finally

            If TextBox24.Text = "" Then

                Call Principal.Mensaje("No existe una moneda predeterminada, por favor ingrese una", WinPopup1)

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Loads the two rates for the currency in TextBox24.Tag on the date in Fecha1 (not the payment
    ''' date in Fecha2), using the same bind-then-clear copy: Cotizacion1Compra goes into
    ''' TxtMoneda36 and Cotizacion2Compra into TxtMoneda34. Inside this method, the local DataSet
    ''' named Moneda hides the Moneda field. An empty first rate afterwards is reported to the user.
    ''' </summary>
    Private Sub MonedaCotizacionPago()

        Dim Moneda As New DataSet

        Try

            Moneda = SentFuncion.Moneda_Cotizacion(EmpCodigo, TextBox24.Tag, Fecha1.FechaCadena)

            TxtMoneda36.DataBindings.Clear()
            TxtMoneda34.DataBindings.Clear()

            TxtMoneda36.DataBindings.Add(New Binding("Text", Moneda, "Table.Cotizacion1Compra"))
            TxtMoneda34.DataBindings.Add(New Binding("Text", Moneda, "Table.Cotizacion2Compra"))

            TxtMoneda36.DataBindings.Clear()
            TxtMoneda34.DataBindings.Clear()

            ' DecimalCotizacion resets the decimals of TxtMoneda32 from the company setting. This
            ' overrides DecimalMonedaPago when that ran earlier, as it does in
            ' MonedaPredeterminadaPago.
            DecimalCotizacion()

            TxtMoneda36.TextoSQL(TxtMoneda36.Text)
            TxtMoneda34.TextoSQL(TxtMoneda34.Text)

        Catch

        Finally

            If TxtMoneda36.Text.Length = 0 Then
                Call Principal.Mensaje("No existe una cotización cargada para la fecha " & Fecha1.FechaCadena & " , por favor ingrese una", WinPopup1)

            End If

        End Try
    End Sub


    ''' <summary>
    ''' Decimals for the line currency in Moneda are 0 when its MONEDA.DECIMALES is 0, and
    ''' CANDECIMALESIMPORTE otherwise. Both the stored amount box and the visible amount box receive
    ''' the value.
    ''' </summary>
    Private Sub DecimalMonedaPago()
        If SentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", Moneda, EmpCodigo) = 0 Then

            canDecimalesFormaPago = 0
        Else

            canDecimalesFormaPago = CANDECIMALESIMPORTE

        End If
        TxtImporteFormaPago.TxtMonedaDecimales = canDecimalesFormaPago
        TxtMoneda32.TxtMonedaDecimales = canDecimalesFormaPago
    End Sub

    ''' <summary>
    ''' Sets the decimals of TxtMoneda32 from SentFuncion.DecimalPrincipal for the company:
    ''' CANDECIMALESIMPORTE when it returns true, and 0 otherwise.
    ''' </summary>
    Public Sub DecimalCotizacion()

        If SentFuncion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda32.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda32.TxtMonedaDecimales = 0
        End If

    End Sub


    Private Sub cmdAceptaFormaPago_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptaFormaPago.Click
        AgregarDetalleFormaPago()
    End Sub


    Private Sub cmdEliminaFormaPago_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminaFormaPago.Click
        EliminarDetalleFormaPago()
    End Sub

    ''' <summary>
    ''' Checks the line inputs in order and stops at the first failure with a message and focus on
    ''' that field. The checks are type, date, bank and account for CHE or CHRH, currency, both
    ''' rates non-zero, and amount non-zero. A valid line updates the totals and is stored by
    ''' MakeDataSetFormaPago, overwriting the picked row in edit mode, and then the inputs are
    ''' cleared.
    ''' </summary>
    Private Sub AgregarDetalleFormaPago()

        If TextBox5.Text = "" Then
            Call Principal.Mensaje("Ingrese una Forma de Pago", WinPopup1)
            TextBox5.Focus()
            Exit Sub
        End If
        ' This form does not enter cash-box, concept or egreso data. Blanking them keeps values
        ' left by CargarFormaPago out of the new row.
        NumCaja = 0
        NumeroCaja = ""
        CodConcepto = 0
        NumConcepto = ""
        DesConcepto = ""
        NumeroEgreso = ""

        If Not IsDate(Fecha2.Text) Then

            Call Principal.Mensaje("Ingrese la Fecha de Pago", WinPopup1)
            Fecha2.Focus()
            Exit Sub

        End If

        If TextBox5.Text = "CHE" Or TextBox5.Text = "CHRH" Then
            If TextBox6.Text.Trim = "" Then
                Call Principal.Mensaje("Ingrese un Banco", WinPopup1)
                TextBox6.Focus()
                Exit Sub


            ElseIf TextBox7.Text.Trim = "" Then
                Call Principal.Mensaje("Ingrese una Cta. Bancaria", WinPopup1)
                TextBox7.Focus()
                Exit Sub
            End If

        End If

        If TextBox24.Text = "" Then
            Call Principal.Mensaje("Ingrese una Moneda", WinPopup1)
            TextBox24.Focus()
            Exit Sub
        End If

        ' Both rates must be non-zero, including for lines in the settlement currency.
        If CDec(TxtMoneda36.TxtMonedaBase) = 0 Then
            Call Principal.Mensaje("Ingrese una cotizacion", WinPopup1)
            TxtMoneda36.Focus()
            Exit Sub
        End If

        If CDec(TxtMoneda34.TxtMonedaBase) = 0 Then
            Call Principal.Mensaje("Ingrese una cotizacion", WinPopup1)
            TxtMoneda34.Focus()
            Exit Sub
        End If

        ' An empty amount is first turned into 0, so that CDbl does not throw, and is then
        ' rejected as missing.
        If (TxtMoneda32.Text) = "" Then
            TxtMoneda32.Text = 0
        End If
        If CDbl(TxtMoneda32.Text) = 0 Then

            Call Principal.Mensaje("Ingrese el Importe", WinPopup1)
            TxtMoneda32.Focus()
            Exit Sub

        End If
        ' The append path in MakeDataSetFormaPago does not read lineaPago. In edit mode, lineaPago
        ' keeps the row set by the grid pick.
        If modificarFormaPago = False Then
            lineaPago = detFormaPago.Rows.Count + 1
        End If

        ' Copies the rates and amount into the off-screen boxes that MakeDataSetFormaPago writes
        ' to the row.
        cotizacion1.TextoSQL(CDec(TxtMoneda36.Text))
        cotizacion2.TextoSQL(CDec(TxtMoneda34.Text))
        TxtImporteFormaPago.TextoSQL(CDec(TxtMoneda32.Text))
        aceptar = True

        If aceptar = False Then
            Exit Sub
        Else


            importePago = TxtImporteFormaPago.Text

            ' In edit mode importeIngresado already lacks the row's old amount (see
            ' dgFormaPago_MouseUp), so adding the new amount brings the total back up to date, and
            ' ImporteControl takes that total rather than keeping the old amount too.
            If Moneda = NumMoneda Then

                importeIngresado = importeIngresado + importePago
                ImporteControl = importeIngresado

            Else
                ' Same conversion as in CargarFormaPago: amount × first rate, divided by aux = 1,
                ' rounded to the settlement currency's decimals. For example, 120 at a rate of
                ' 7,350 adds 882,000.
                aux = cotizacion1.Text
                importeAuxiliar = importePago * aux
                aux = 1
                If SentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", NumMoneda, EmpCodigo) = 0 Then

                    canDecimalesRedondeoFormaPago = 0
                Else
                    canDecimalesRedondeoFormaPago = CANDECIMALESIMPORTE
                End If
                importeIngresado = importeIngresado + Math.Round(importeAuxiliar / aux, canDecimalesRedondeoFormaPago)

                ImporteControl = importeIngresado
            End If

            TxtImporteIngresado.TextoSQL(importeIngresado)

            ' Delete is disabled because no stored row is picked any longer.
            cmdEliminaFormaPago.Enabled = False

            MakeDataSetFormaPago()
            limpiarFormaDePago()
            ' The style is rebuilt because MostrarDataGridFormaPago clears it whenever the table
            ' is empty, as happens after deleting the last line.
            MakeDataStyleFormaPago()
            MostrarDataGridFormaPago()
            CalcularVuelto()
            Fecha2.Focus()
            Exit Sub

        End If

    End Sub
    ''' <summary>
    ''' Rebinds dgFormaPago to detFormaPago only while the first tab is selected, and moves the
    ''' current cell to the last row so the newest line is in view. An empty table clears both the
    ''' style and the source. Errors during the rebind are swallowed.
    ''' </summary>
    Private Sub MostrarDataGridFormaPago()

        Try
            dgFormaPago.DataSource = Nothing
            Select Case TabControl1.SelectedIndex
                Case Is = 0
                    If detFormaPago.Rows.Count <> 0 Then
                        Dim Linea As Integer

                        dgFormaPago.DataSource = detFormaPago
                        Linea = detFormaPago.Rows.Count - 1
                        Dim DataGridCell As System.Windows.Forms.DataGridCell = New DataGridCell(Linea, 0)
                        dgFormaPago.CurrentCell = DataGridCell

                    Else
                        dgFormaPago.TableStyles.Clear()
                        dgFormaPago.DataSource = Nothing
                    End If

            End Select
            ' Focus goes to the date box for the next line when CodigoCompra is 0, and to
            ' cmdAceptar otherwise.
            If CodigoCompra = 0 Then
                Fecha2.Focus()
            Else
                cmdAceptar.Focus()
            End If
        Catch ex As Exception

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' For example, a target of 1,000,000 with 600,000 entered gives vuelto -400,000 and diferencia
    ''' 400,000. With 1,200,000 entered, vuelto is 200,000 and diferencia is set to 0. Label74 and
    ''' Label73 then mirror the formatted boxes, and cmdAceptar compares Label74.
    ''' </summary>
    Private Sub CalcularVuelto()

        vuelto = importeIngresado - importeTotal
        diferencia = importeTotal - importeIngresado
        TxtImporteIngresado.TextoSQL(importeIngresado)
        TxtMonedaVuelto.TextoSQL(vuelto)
        If vuelto < 0 Then
        Else
            diferencia = 0
        End If
        Label74.Text = TxtImporteIngresado.Text
        Label73.Text = TxtMonedaVuelto.Text

    End Sub


    ''' <summary>
    ''' Loads the clicked row back into the inputs for editing and takes its converted amount out of
    ''' the entered total: importeIngresado = ImporteControl − round(IMPORTE × COTIZACION1 / 1). For
    ''' example, ImporteControl 2,000,000 with a picked line of 100 at 7,300 leaves 1,270,000 until
    ''' the line is stored again.
    ''' </summary>
    Private Sub dgFormaPago_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgFormaPago.MouseUp
        Dim DG As System.Windows.Forms.DataGrid
        Dim DGHTI As System.Windows.Forms.DataGrid.HitTestInfo
        Dim auxFormaPago As Integer

        ' With modificar = 0, a click only moves focus to cmdAceptar, and no row is picked.
        If modificar = 0 Then
            cmdAceptar.Focus()
            Exit Sub
        End If

        Try
            DG = CType(sender, DataGrid)
            DGHTI = DG.HitTest(e.X, e.Y)
            ' The old lineaPago is kept so that the Catch can restore it when the click hits no
            ' data row (Row -1) and the row lookups throw.
            auxFormaPago = lineaPago
            lineaPago = DGHTI.Row
            dgFormaPago.Select(DGHTI.Row)
            modificarFormaPago = True
            Fecha2.Text = detFormaPago.Rows(lineaPago).Item("FECHAPAGO")

            TextBox5.Tag = detFormaPago.Rows(lineaPago).Item("CODTIPOPAGO")
            TextBox5.Text = detFormaPago.Rows(lineaPago).Item("NUMTIPOPAGO")
            Label60.Text = SentFuncion.Descripcion_Tabla("DESTIPOPAGO", "TIPOPAGO", "CODTIPOPAGO", TextBox5.Tag, EmpCodigo)
            TextBox24.Tag = detFormaPago.Rows(lineaPago).Item("CODMONEDA")
            TextBox24.Text = detFormaPago.Rows(lineaPago).Item("NUMMONEDA")
            Label55.Text = SentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox24.Tag, EmpCodigo)
            ' The row's stored rates go into the visible rate boxes and from there into
            ' cotizacion1 and cotizacion2. Storing the line again then keeps those rates unless
            ' the user changes them.
            TxtMoneda36.TextoSQL(CDec(detFormaPago.Rows(lineaPago).Item("COTIZACION1")))
            TxtMoneda34.TextoSQL(CDec(detFormaPago.Rows(lineaPago).Item("COTIZACION2")))

            NumeroEgreso = detFormaPago.Rows(lineaPago).Item("NUMEROEGRESO")
            TextBox6.Tag = detFormaPago.Rows(lineaPago).Item("CODBANCO")
            TextBox6.Text = detFormaPago.Rows(lineaPago).Item("NUMBANCO")
            Label4.Text = detFormaPago.Rows(lineaPago).Item("DESBANCO")
            Desbanco = detFormaPago.Rows(lineaPago).Item("DESBANCO")
            TextBox7.Text = detFormaPago.Rows(lineaPago).Item("CUENTABANCARIA")
            TextBox1.Tag = detFormaPago.Rows(lineaPago).Item("CODDEBITO")

            CodTipoPago = TextBox5.Tag
            TipoPago = TextBox5.Text.Trim
            NumCaja = 0
            ' NumeroCaja is a String, so this stores "0". The cash-box and concept fields are
            ' blanked the same way as in AgregarDetalleFormaPago.
            NumeroCaja = 0
            CodConcepto = 0
            NumConcepto = ""
            DesConcepto = ""
            codmoneda = TextBox24.Tag
            Moneda = TextBox24.Text.Trim
            cotizacion1.TextoSQL(CDec(TxtMoneda36.Text))
            cotizacion2.TextoSQL(CDec(TxtMoneda34.Text))

            ' Runs before the amount is loaded, so TxtMoneda32 carries the decimals of the row's
            ' currency.
            DecimalMonedaPago()

            TxtMoneda32.TextoSQL(CDec(detFormaPago.Rows(lineaPago).Item("IMPORTE")))
            TxtImporteFormaPago.TextoSQL(CDec(TxtMoneda32.Text))
            If SentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", NumMoneda, EmpCodigo) = 0 Then

                canDecimalesRedondeoFormaPago = 0
            Else

                canDecimalesRedondeoFormaPago = CANDECIMALESIMPORTE
            End If
            TxtMonedaC1.Text = 1
            importeIngresado = ImporteControl - Math.Round(CDec(TxtImporteFormaPago.Text) * CDec(cotizacion1.Text) / CDec(TxtMonedaC1.Text), canDecimalesRedondeoFormaPago)

            Call CalcularVuelto()
            TxtImporteIngresado.TextoSQL(importeIngresado)
            cmdEliminaFormaPago.Enabled = True

        Catch ex As Exception
            lineaPago = auxFormaPago

        Finally
            Fecha2.Focus()
        End Try

    End Sub
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Call MostrarDataGridFormaPago()
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click

        ' Both labels are compared after CDec, so they must match exactly, and a difference of a
        ' single rounding unit blocks the save.
        If CDec(Label74.Text) <> CDec(Label75.Text) Then
            Call Principal.Mensaje("El Total de Forma de Pago debe ser igual al Total de Liquidación", WinPopup1)
            Fecha2.Focus()
            Exit Sub
        End If
        ' FormaPago sets DialogResult to OK only once the payment is saved. After an early exit
        ' the form still closes, and the caller gets Cancel.
        FormaPago()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Checks that the period is not already closed, saves the lines and starts the close. Types 2,
    ''' 3, 4, 5 and 7 first look for an existing PROCESOCIERRE of that type, for tipo 7 restricted
    ''' to the employee, and stop with a message naming the closure and the earlier payment date.
    ''' Type 6 and any other value go straight to the insert.
    ''' </summary>
    Private Sub FormaPago()
        ' Quotes are doubled because desde and Hasta are placed inside SQL string literals.
        ' CodEmpleado goes through Val so that only a number reaches the query.
        Dim desdeSQL As String = Replace(desde, "'", "''")
        Dim hastaSQL As String = Replace(Hasta, "'", "''")
        Dim empleadoSQL As String = CStr(Val(CodEmpleado))

        If tipo = 7 Then

            ' Only this branch filters by employee. The other branches match any
            ' LIQUIDACIONFORMAPAGO row of their type whose period lies within desde and Hasta.
            Dim fecha As Object = Principal.funcion.ExecuteScalar("SELECT isnull(FECHAPAGO,'')  FROM LIQUIDACIONFORMAPAGO LF  WHERE  CODEMPLEADO= " & empleadoSQL & " AND TIPOLIQUIDACION=7 AND FECHADESDE>='" & desdeSQL & "' AND FECHAHASTA<='" & hastaSQL & "'")
            Dim valor As Long = Principal.funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL", " TIPOCIERRE =" & tipo & " AND P.CODEMPLEADO= " & empleadoSQL & "---", Fecha1.Text, EmpCodigo)
            ' A positive CODCIERRE stops the save. The date in the message is FECHAPAGO of the
            ' matching payment, or empty when there is none.
            If valor > 0 Then
                MsgBox("La Liquidación ya se Encuentra en  Cierre N° : " & valor & "- en Fecha: " & fecha & "", MsgBoxStyle.Information, "Recursos Humanos")
                TextBox1.Focus()
                Exit Sub
            End If

        ElseIf tipo = 5 Then

            Dim fecha As Object = Principal.funcion.ExecuteScalar("SELECT isnull(FECHAPAGO,'')  FROM LIQUIDACIONFORMAPAGO LF  WHERE   TIPOLIQUIDACION=5 AND FECHADESDE>='" & desdeSQL & "' AND FECHAHASTA<='" & hastaSQL & "' ")
            Dim valor As Long = Principal.funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL", " TIPOCIERRE =" & tipo & " AND  FECHADESDE>='" & desdeSQL & "' AND FECHAHASTA<='" & hastaSQL & "'---", Fecha1.Text, EmpCodigo)
            If valor > 0 Then
                MsgBox("La Liquidación ya se Encuentra en  Cierre N° : " & valor & "- en Fecha: " & fecha & "", MsgBoxStyle.Information, "Recursos Humanos")
                TextBox1.Focus()
                Exit Sub
            End If
        ElseIf tipo = 4 Then

            Dim fecha As Object = Principal.funcion.ExecuteScalar("SELECT isnull(FECHAPAGO,'')  FROM LIQUIDACIONFORMAPAGO LF  WHERE   TIPOLIQUIDACION=4 AND FECHADESDE>='" & desdeSQL & "' AND FECHAHASTA<='" & hastaSQL & "' ")
            Dim valor As Long = Principal.funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL", " TIPOCIERRE =" & tipo & " AND  FECHADESDE>='" & desdeSQL & "' AND FECHAHASTA<='" & hastaSQL & "'---", Fecha1.Text, EmpCodigo)
            If valor > 0 Then
                MsgBox("La Liquidación ya se Encuentra en  Cierre N° : " & valor & "- en Fecha: " & fecha & "", MsgBoxStyle.Information, "Recursos Humanos")
                TextBox1.Focus()
                Exit Sub
            End If

        ElseIf tipo = 3 Then

            Dim fecha As Object = Principal.funcion.ExecuteScalar("SELECT isnull(FECHAPAGO,'')  FROM LIQUIDACIONFORMAPAGO LF  WHERE   TIPOLIQUIDACION=3 AND FECHADESDE>='" & desdeSQL & "' AND FECHAHASTA<='" & hastaSQL & "' ")
            Dim valor As Long = Principal.funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL", " TIPOCIERRE =" & tipo & " AND  FECHADESDE>='" & desdeSQL & "' AND FECHAHASTA<='" & hastaSQL & "'---", Fecha1.Text, EmpCodigo)
            If valor > 0 Then
                MsgBox("La Liquidación ya se Encuentra en  Cierre N° : " & valor & "- en Fecha: " & fecha & "", MsgBoxStyle.Information, "Recursos Humanos")
                TextBox1.Focus()
                Exit Sub
            End If
        ElseIf tipo = 2 Then

            Dim fecha As Object = Principal.funcion.ExecuteScalar("SELECT isnull(FECHAPAGO,'')  FROM LIQUIDACIONFORMAPAGO LF  WHERE   TIPOLIQUIDACION=2 AND FECHADESDE>='" & desdeSQL & "' AND FECHAHASTA<='" & hastaSQL & "' ")
            Dim valor As Long = Principal.funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE P INNER JOIN SUCURSAL SS ON P.CODSUCURSAL = SS.CODSUCURSAL", " TIPOCIERRE =" & tipo & " AND  FECHADESDE>='" & desdeSQL & "' AND FECHAHASTA<='" & hastaSQL & "'---", Fecha1.Text, EmpCodigo)
            If valor > 0 Then
                MsgBox("La Liquidación ya se Encuentra en  Cierre N° : " & valor & "- en Fecha: " & fecha & "", MsgBoxStyle.Information, "Recursos Humanos")
                TextBox1.Focus()
                Exit Sub
            End If

        End If

        ' Stores detFormaPago with the period, type, user, company, employee and Fecha2. CodPago
        ' goes in as the current key and comes back as the saved one, where 0 means the date falls
        ' in a closed accounting period.
        CodPago = SentFormaPago.Insertar(desde, Hasta, tipo, detFormaPago, CodPago, UsuCodigo, EmpCodigo, CodEmpleado, Fecha2.Text)
        If CodPago = 0 Then
            Call Principal.Mensaje(" La Fecha de la Liquidacion, esta incluida en un periodo cerrado en Contabilidad ", WinPopup1)
            Exit Sub
        Else
            ' DialogResult is set as soon as the insert succeeds, before Cierre runs its
            ' procedure.
            Me.DialogResult = DialogResult.OK
            Call Cierre()
        End If

    End Sub

    Private Sub TxtMoneda32_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda32.TextChanged

    End Sub
    ''' <summary>
    ''' Runs the close procedure matching tipo with the CodPago just saved and shows the message it
    ''' returns. Types 3, 4, 6 and 7 pass codmoneda, TxtMoneda36 and TxtMoneda34 along, which each
    ''' added line has cleared, so the default currency and its rates are reloaded first.
    ''' </summary>
    Private Sub Cierre()
        Select Case tipo

            ' Types 2 and 5 pass no currency or rates, so they skip the default-currency reload.
            Case 2
                Dim mensaje As String = MireVia.InsertarprocesocierreAnticipo(desde, Hasta, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, UsuCodigo, EmpCodigo, "", Val(CodPago), MDI.ProgressBar1)
                Call Principal.Mensaje(mensaje, Nothing)

            Case 3
                Call MonedaPredeterminadaPago()

                Dim mensaje As String = MireVia.InsertarprocesocierreMensualOtro(desde, Hasta, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, 0, IPS, canDecimales, codmoneda, TxtMoneda36.Text, TxtMoneda34.Text, UsuCodigo, EmpCodigo, "", Val(CodPago), tipo, MDI.ProgressBar1)
                Call Principal.Mensaje(mensaje, Nothing)

            Case 4
                Call MonedaPredeterminadaPago()

                ' Type 4 needs the key of the type 3 closure with exactly the same desde and
                ' Hasta. Validar_Tabla's result goes to InsertarprocesocierreComplemento as
                ' CodCierre.
                Dim CodCierre As Long = Principal.funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", "FECHADESDE = CAST('" + Replace(desde, "'", "''") + "' AS DATETIME)  AND FECHAHASTA = CAST('" + Replace(Hasta, "'", "''") + "' AS DATETIME) AND TIPOCIERRE ", 3, EmpCodigo)


                Dim mensaje As String = MireVia.InsertarprocesocierreComplemento(desde, Hasta, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, 0, IPS, canDecimales, codmoneda, TxtMoneda36.Text, TxtMoneda34.Text, Principal.UsuCodigo, Principal.EmpCodigo, "", Val(CodPago), tipo, CodCierre, MDI.ProgressBar1)
                Call Principal.Mensaje(mensaje, Nothing)

            Case 5
                Dim mensaje As String = MireVia.InsertarprocesocierreAguinaldo(desde, Hasta, DIASLABORALES, HORASLABORALES, HORASLABORALES, ANTICIPO, UsuCodigo, EmpCodigo, "", Val(CodPago), MDI.ProgressBar1)
                Call Principal.Mensaje(mensaje, Nothing)

            Case 6
                Call MonedaPredeterminadaPago()

                Dim mensaje As String = MireVia.InsertarprocesocierreExtraordinario(desde, Hasta, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, 0, IPS, canDecimales, codmoneda, TxtMoneda36.Text, TxtMoneda34.Text, UsuCodigo, EmpCodigo, "", Val(CodPago), tipo, MDI.ProgressBar1)
                Call Principal.Mensaje(mensaje, Nothing)


            Case 7
                Call MonedaPredeterminadaPago()
                ' For type 7, the key passed on is read again from LIQUIDACIONFORMAPAGO for this
                ' employee and replaces the one Insertar returned. The extra filter text limits
                ' the close to that employee.
                CodPago = Principal.funcion.ExecuteScalar("SELECT isnull(CODPAGO,0)  FROM LIQUIDACIONFORMAPAGO WHERE CODEMPLEADO = " & Val(CodEmpleado) & "")

                Dim mensaje As String = MireVia.InsertarprocesocierreLiquidacionFinal(desde, Hasta, SUELDO, DIASLABORALES, HORASLABORALES, HORASLABORALES, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, AGUINALDO, VACACIONES, MENSUAL, DESTAJO, JORNAL, 0, 0, IPS, canDecimales, codmoneda, TxtMoneda36.Text, TxtMoneda34.Text, UsuCodigo, EmpCodigo, " AND E.CODEMPLEADO = " & Val(CodEmpleado), CodPago, tipo, MDI.ProgressBar1, CodEmpleado)
                Call Principal.Mensaje(mensaje, Nothing)

        End Select

    End Sub

    Private Sub Label78_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label78.Click

    End Sub

    Private Sub Label75_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label75.Click

    End Sub


End Class
