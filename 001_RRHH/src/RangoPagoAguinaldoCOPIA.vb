' Windows form that collects dates, a bank, a bank account, a liquidation type and payment texts,
' then produces a payment request. The output can be a Crystal report, an Excel sheet built
' through Excel automation, or two text files for the bank. Every output button first runs
' Validaciones. The Excel and text exports then call MonedaPredeterminada, which fills codmoneda,
' canDecimales and the two rate strings before the informe query that receives them. The '*' key
' opens field lookups, Enter and the arrow keys move between inputs in a fixed order, and the
' gradient colours and maximised state are read from ElriVo.xml on Load and written back on
' Closing.
Imports Reportes
Imports Excel = Microsoft.Office.Interop.Excel
Public Class RangoPagoAguinaldoCOPIA
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Only ever reset to an empty string by Limpiar in this form.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Colour names from the last picker change; _Closing saves the pickers' own Color values, not
    ''' these fields.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Decimal places handed to the informe queries; DecimalMoneda sets it to 0 or to
    ''' CANDECIMALESIMPORTE.
    ''' </summary>
    Dim canDecimales As Integer
    Dim porcentaje, importe As Decimal
    Dim tipo As Integer
    ''' <summary>
    ''' Rows of the last bank or web export query, replaced on every export click, so each file
    ''' reflects only its own query.
    ''' </summary>
    Dim dtBanco As DataTable

    ''' <summary>
    ''' RichTextBox used purely as a text buffer: each export clears it, appends one line per record
    ''' and saves it as plain text.
    ''' </summary>
    Dim archivo As New RichTextBox()
    ''' <summary>
    ''' Class-level index shared by the two export loops; InformeExcel declares its own local i
    ''' instead.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Key of the default currency, filled by MonedaPredeterminada and passed to the export
    ''' queries; the two report methods declare a local Integer of the same name that hides this
    ''' field.
    ''' </summary>
    Dim codmoneda As Long
    ''' <summary>
    ''' Selling rates kept as text: MonedaCotizacion converts them with CDec and the assignment
    ''' turns them back into String in the current culture.
    ''' </summary>
    Dim cotizacion1 As String
    Dim cotizacion2 As String

    ''' <summary>
    ''' Refresh repaints with the new colour, and the names of the last change are kept.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString()
        Color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the plain background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As System.Drawing.Brush = Nothing
        Try
            ' A zero-width or zero-height client rectangle, as when the form is minimised, makes
            ' this brush constructor throw; the empty Catch then skips the fill for that paint.
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            ' b stays Nothing when the constructor threw, and this check keeps Dispose from being
            ' called on Nothing.
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient is sized to the client rectangle at paint time, so any resize forces a full
        ' repaint to stretch it over the new area.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Entries under
    ''' configuration/Usuario keyed by the form name hold "1" for maximised. Keys with the suffixes
    ''' Color1 and Color2 hold colour names for the two gradient pickers. The file and both elements
    ''' must exist, or this throws during Load.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As System.Reflection.Assembly
        Dim ruta As String

        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        ruta = ensamblado.Location

        Dim p As String
        p = System.IO.Path.GetDirectoryName(ruta)
        ' The path is built with a literal backslash, so the settings file must sit in the same
        ' folder as the running assembly.
        Dim fi As New System.IO.FileInfo(p + "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument()
        ' With no resolver, Load does not fetch external DTDs or entities referenced by the file.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(fi.FullName)

        Dim node As System.Xml.XmlNode
        ' The indexer returns Nothing when either element is missing, and For Each over Nothing
        ' then throws during Load.
        For Each node In xmlDoc("configuration")("Usuario")
            ' Only "add" elements are read. Each one needs both key and value attributes, because
            ' GetNamedItem returns Nothing for a missing attribute and reading .Value would then
            ' throw.
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Exact string match: any value other than "1", such as "0" or an empty value,
                    ' restores the Normal window state.
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' Keys are the form's Name plus a suffix; for example, a form whose Name is X
                ' reads its first colour from the key XColor1.
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reopens ElriVo.xml instead of reusing anything from Load, so edits made to other keys while
    ''' the form was open are kept when the file is rewritten.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As System.Reflection.Assembly
        Dim ruta As String
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly
        ruta = ensamblado.Location

        Dim p As String
        p = System.IO.Path.GetDirectoryName(ruta)
        Dim fi As New System.IO.FileInfo(p + "\ElriVo.xml")
        Dim xmlDoc As New System.Xml.XmlDocument()
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(fi.FullName)

        Dim node As System.Xml.XmlNode
        ' Only existing entries are updated: if a key for this form is absent, nothing is added
        ' and that setting is not saved.
        For Each node In xmlDoc("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimised form is stored as "0", the same as Normal.
                    If WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    node.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    node.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Save overwrites the file in the assembly folder; if that folder cannot be written, the
        ' exception leaves the Closing handler.
        xmlDoc.Save(fi.FullName)

    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto, and ASCII 27 is Escape. The form only sees key
    ''' presses that reach it, which for keys typed into child controls needs KeyPreview to be on.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))
        If keyascii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Resets inputs and the lookup description labels. The Tag values are left untouched, so
    ''' TextBox1.Tag and TextBox2.Tag keep their last keys until they are looked up or validated
    ''' again, and both tags reach the Excel query.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox10.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        Label1.Text = ""
        TextBox5.Text = ""

        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        Label22.Text = ""
        Label4.Text = ""
        TextBox2.Text = ""
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips at run time. It must run only once, because each call attaches
    ''' another Escape handler with AddHandler.
    ''' </summary>
    Private Sub Texto()
        Label14.Text = "Fecha Movimiento"
        Label5.Text = "Fecha de Proceso"
        Label6.Text = "Fecha de Acreditación"
        Label2.Text = "Banco*"
        Label3.Text = "Cuenta Bancaria*"
        Label7.Text = "Tipo Liquidación"
        Label8.Text = "Atención de "
        Label9.Text = "Concepto de Pago"

        ' The ampersand marks the following letter as the button's Alt access key.
        cmdGenerar.Text = "&Generar Solicitud"
        cmdlimpiar.Text = "&Limpiar"
        cmdcontrol.Text = "&Generar Excel"
        cmdbanco.Text = "&Generar Banco Txt"

        Tool1.SetToolTip(cmdGenerar, "Inicia la Generación del Movimiento")
        Tool1.SetToolTip(cmdlimpiar, "Limpia los criterios del informe")

        AddHandler Me.KeyPress, AddressOf Salir

    End Sub

    ''' <summary>
    ''' Event wiring comes first, then clearing and captions, and the XML settings come last;
    ''' Configuraciones throws if ElriVo.xml or its configuration/Usuario elements are missing.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()

        Configuraciones()


    End Sub


    ''' <summary>
    ''' Shows the request report; unlike the Excel and text exports, this path does not call
    ''' MonedaPredeterminada.
    ''' </summary>
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerar.Click
        If Validaciones() Then
            InfSolicitud()
        End If
    End Sub

    ''' <summary>
    ''' MonedaPredeterminada must run before InformeExcel, because the Excel query takes the
    ''' codmoneda and the two rates that it fills.
    ''' </summary>
    Private Sub cmdcontrol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcontrol.Click
        If Validaciones() Then
            MonedaPredeterminada()
            InformeExcel()
        End If
    End Sub

    ''' <summary>
    ''' Asks for a target file, runs the Excel-variant query with every form input and hands the
    ''' resulting DataSet to CreaObjetoExcel.
    ''' </summary>
    Private Sub InformeExcel()
        ' Converts Fecha1.FechaCadena to Date, which throws if the text is not a date the current
        ' culture can parse.
        Dim fechaproceso As Date = Fecha1.FechaCadena
        Dim fileName As String = ""
        ' A cancelled dialog leaves fileName empty, and that is reported instead of exporting.
        If dlExportar.ShowDialog() = DialogResult.OK Then
            fileName = dlExportar.FileName
        End If
        If fileName = "" Then
            Mensaje("No ha Seleccionado directorio para exportar")
        Else
            Dim dsEx As New DataSet()
            Dim i As Integer = 0

            ' i here is the local 0, not the class field; TextBox1.Tag and TextBox2.Tag carry the
            ' bank and liquidation keys set by lookup or validation.
            dsEx = informe.InfSolicitudAguinaldoFamiliarEXCEL(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, canDecimales, i, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox1.Tag, codmoneda, cotizacion1, cotizacion2, UsuCodigo, TextBox2.Text, Label4.Text, TextBox2.Tag)
            CreaObjetoExcel(dsEx, fileName)
        End If
    End Sub
    ''' <summary>
    ''' Builds a new workbook in a fresh Excel instance, with headings in rows 1 to 13, one row per
    ''' detail record from row 14, and the final amount repeated near the top. The Detalle table
    ''' must hold campo3, Campo10, Campo8, Campo5 and Numero3. DataTableCollection lookup ignores
    ''' case when only one table matches, so "Detalle" and "detalle" reach the same table.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable()
        Dim app As New Excel.Application()
        Dim wb As Excel.Workbook = app.Workbooks.Add()
        Dim hoja As Excel.Worksheet = CType(wb.Worksheets(1), Excel.Worksheet)

        Dim contF As Long = 0
        Dim contC As Long = 13

        ' Sorting by campo3 fixes the row order, and the amount in the record that sorts last is
        ' the one copied to the total cells.
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"

        ' With no detail rows the loop never runs, and a blank workbook is still shown and saved.
        For contF = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1

            ' contC starts at 13 and rises before use, so record contF lands on sheet row contF +
            ' 14; for example, three records fill rows 14, 15 and 16.
            contC = contC + 1

            ' The heading cells get the same values on every pass; only E12 varies with contF, and
            ' it is overwritten in the same pass.
            hoja.Cells(1, 2) = "PLANILLA DE PAGOS DE SALARIO"
            hoja.Cells(1, 2).font.bold = True
            hoja.Cells(1, 2).font.Size = 18
            hoja.Cells(1, 2).font.name = "ARIAL"
            hoja.Range("A1", "E1").MergeCells = True
            hoja.Range("A1", "A2").MergeCells = True
            hoja.Range("A1", "E1").HorizontalAlignment = -4108
            hoja.Range("A1", "A2").VerticalAlignment = -4108

            ' Company name from EMPRESA for EmpCodigo, fetched again on each pass of the loop.
            hoja.Cells(3, 2) = "EMPRESA: " & funcion.Descripcion_Tabla("NOMFANTASIA", "EMPRESA", "CODEMPRESA", EmpCodigo, EmpCodigo)
            hoja.Cells(3, 2).font.bold = True
            hoja.Cells(3, 2).font.Size = 14
            hoja.Cells(3, 2).font.name = "ARIAL"
            hoja.Range("A3", "E3").MergeCells = True
            hoja.Range("A3", "A4").MergeCells = True
            hoja.Range("A3", "E3").HorizontalAlignment = -4108
            hoja.Range("A3", "A4").VerticalAlignment = -4108

            hoja.Cells(11, 1) = "Numero: "
            hoja.Cells(11, 1).font.Size = 10
            hoja.Cells(11, 1).font.name = "Arial Rounded MT Bold"
            hoja.Range("A11", "A11").MergeCells = True
            hoja.Range("A11", "A11").HorizontalAlignment = -4108


            ' A12 and B12 both show the accreditation date from Fecha3.
            hoja.Cells(12, 1) = Fecha3.FechaCadena
            hoja.Cells(12, 1).font.Size = 10
            hoja.Cells(12, 1).font.name = "Arial"
            hoja.Range("A12", "A12").MergeCells = True
            hoja.Range("A12", "A12").HorizontalAlignment = -4108

            hoja.Cells(11, 2) = "Fecha de acreditación"
            hoja.Cells(11, 2).font.Size = 10
            hoja.Cells(11, 2).font.name = "ARIAL ROUNDED MT BOLD"

            hoja.Cells(12, 2) = Fecha3.FechaCadena
            hoja.Cells(12, 2).font.Size = 10
            hoja.Cells(12, 2).font.name = "ARIAL"


            hoja.Cells(11, 3) = "Tipo de Liquidación"
            hoja.Cells(11, 3).font.Size = 10
            hoja.Cells(11, 3).font.name = "ARIAL ROUNDED MT BOLD"

            hoja.Cells(12, 3) = "Aguinaldo"
            hoja.Cells(12, 3).font.Size = 10
            hoja.Cells(12, 3).font.name = "ARIAL"



            hoja.Cells(11, 4) = "Nota:"
            hoja.Cells(11, 4).font.Size = 10
            hoja.Cells(11, 4).font.name = "ARIAL ROUNDED MT BOLD"

            hoja.Cells(12, 4) = ""
            hoja.Cells(12, 4).font.Size = 10
            hoja.Cells(12, 4).font.name = "ARIAL ROUNDED MT BOLD"


            hoja.Cells(11, 5) = "Total:"
            hoja.Cells(11, 5).font.Size = 10
            hoja.Cells(11, 5).font.name = "ARIAL ROUNDED MT BOLD"

            ' E11 and E12 are each set twice per pass, and the later Moneda and PYG values are
            ' what remain on the sheet.
            hoja.Cells(12, 5) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Numero3")
            hoja.Cells(12, 5).font.Size = 10
            hoja.Cells(12, 5).font.name = "ARIAL"
            hoja.Cells(11, 5) = "Moneda"
            hoja.Cells(11, 5).font.Size = 10
            hoja.Cells(11, 5).font.name = "ARIAL ROUNDED MT BOLD"
            hoja.Cells(12, 5) = "PYG"
            hoja.Cells(12, 5).font.Size = 10
            hoja.Cells(12, 5).font.name = "ARIAL"


            ' Setting ColumnWidth through one cell widens its whole column, so A to E become 15,
            ' 22, 50, 20 and 20 wide.
            hoja.Cells(12, 1).ColumnWidth = 15
            hoja.Cells(12, 2).ColumnWidth = 22
            hoja.Cells(12, 3).ColumnWidth = 50
            hoja.Cells(12, 4).ColumnWidth = 20
            hoja.Cells(12, 5).ColumnWidth = 20


            hoja.Cells(13, 1) = "Tipo Documento"
            hoja.Cells(13, 1).font.bold = True
            hoja.Cells(13, 1).font.Size = 10
            hoja.Cells(13, 1).font.name = "ARIAL"
            hoja.Range("A13", "A13").MergeCells = True
            hoja.Range("A13", "A13").HorizontalAlignment = -4108
            ' Each heading cell gets its own continuous border, so row 13 reads as a boxed header
            ' line.
            hoja.Range("A13:A13").BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            hoja.Cells(13, 2) = "Nro. Documento"
            hoja.Cells(13, 2).font.bold = True
            hoja.Cells(13, 2).font.Size = 10
            hoja.Cells(13, 2).font.name = "ARIAL"
            hoja.Range("B13", "B13").MergeCells = True
            hoja.Range("B13", "B13").HorizontalAlignment = -4108
            hoja.Range("B13:B13").BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            hoja.Cells(13, 3) = "Nombre"
            hoja.Cells(13, 3).font.bold = True
            hoja.Cells(13, 3).font.Size = 10
            hoja.Cells(13, 3).font.name = "ARIAL"
            hoja.Range("C13", "C13").HorizontalAlignment = -4108
            hoja.Range("C13:C13").BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            hoja.Cells(13, 4) = "Monto"
            hoja.Cells(13, 4).font.bold = True
            hoja.Cells(13, 4).font.Size = 10
            hoja.Cells(13, 4).font.name = "ARIAL"
            hoja.Range("D13", "D13").HorizontalAlignment = -4108
            hoja.Range("D13:D13").BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            hoja.Cells(13, 5) = "Notas"
            hoja.Cells(13, 5).font.bold = True
            hoja.Cells(13, 5).font.Size = 10
            hoja.Cells(13, 5).font.name = "ARIAL"
            hoja.Range("E13", "E13").HorizontalAlignment = -4108
            hoja.Range("E13:E13").BorderAround(Excel.XlLineStyle.xlContinuous, 2)


            ' Column A always holds the literal CI as the document type, and the document number
            ' itself comes from Campo10.
            hoja.Cells(contC, 1) = "CI"
            hoja.Cells(contC, 1).font.Size = 10
            hoja.Cells(contC, 1).font.name = "ARIAL"

            hoja.Cells(contC, 2) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Campo10")
            hoja.Cells(contC, 2).font.Size = 10
            hoja.Cells(contC, 2).font.name = "ARIAL"
            hoja.Range("B" & contC, "B" & contC).MergeCells = True
            hoja.Range("B" & contC, "B" & contC).HorizontalAlignment = -4131


            hoja.Cells(contC, 3) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Campo8")
            hoja.Cells(contC, 3).font.Size = 10
            hoja.Cells(contC, 3).font.name = "ARIAL"


            hoja.Cells(contC, 4) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Campo5")
            hoja.Cells(contC, 4).font.Size = 10
            hoja.Cells(contC, 4).font.name = "ARIAL"

            ' The record that sorts last is written in bold, its Numero3 is also placed in B9, and
            ' its Campo3 text goes in brackets in C9.
            If contF = dsEx.Tables("Detalle").DefaultView.Count - 1 Then

                hoja.Cells(contC, 5) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Numero3")
                hoja.Cells(contC, 5).font.bold = True
                hoja.Cells(contC, 5).font.Size = 10
                hoja.Cells(contC, 5).font.name = "ARIAL"
                hoja.Range("E" & contC, "E" & contC).NumberFormat = "#,##0"

                hoja.Cells(9, 2) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Numero3")
                ' B is narrowed to 10 here, overriding the width of 22 set earlier in the same
                ' pass.
                hoja.Cells(9, 2).ColumnWidth = 10
                hoja.Cells(9, 2).font.bold = True
                hoja.Cells(9, 2).font.Size = 10
                hoja.Cells(9, 2).font.name = "ARIAL"
                hoja.Range("B9", "B9").NumberFormat = "#,##0"

                hoja.Cells(9, 3) = "  (Son Guaranies " & dsEx.Tables("detalle").DefaultView.Item(contF).Item("Campo3") & ")"
                hoja.Cells(9, 3).font.bold = True
                hoja.Cells(9, 3).font.Size = 10
                hoja.Cells(9, 3).font.name = "ARIAL"


            Else
                ' Other records use normal weight with the same grouped format; for example,
                ' 1500000 shows as 1,500,000 with the locale's group separator.
                hoja.Cells(contC, 5) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Numero3")
                hoja.Cells(contC, 5).font.Size = 10
                hoja.Cells(contC, 5).font.name = "ARIAL"
                hoja.Range("E" & contC, "E" & contC).NumberFormat = "#,##0"
            End If


        Next

        ' Excel is made visible before saving, and the workbook stays open in that instance
        ' afterwards for the user to close.
        app.Visible = True
        hoja.SaveAs(fileName)
    End Sub


    ''' <summary>
    ''' Enter (13) moves on to the liquidation type field, and '*' (42) shows the date control's own
    ''' message instead of opening a lookup.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))
        If keyascii = 13 Then
            TextBox2.Focus()
        End If
        If keyascii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Characters missing from StringCadena are swallowed, so Enter and '*' reach their branches
    ''' only if StringCadena contains them.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                TextBox10.Focus()
            End If

            If keyascii = 42 Then
                ' After the bank lookup, a non-zero Campo_clave_tablas is taken as a chosen
                ' record, and its key, number and description fill Tag, the text and Label1.
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Cuenta Bancaria")

                If Not Campo_clave_tablas = 0 Then

                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label1.Text = Campo_descripcion_tablas
                End If
                ' Clearing keyascii stops the '*' from being typed into the box after the lookup.
                keyascii = 0

            End If
        End If
        ' Handled drops the character, whether the filter rejected it or the lookup consumed it.
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else

            If keyascii = 13 Then
                Fecha4.Focus()
            End If

            If keyascii = 42 Then

                ' The account lookup filter uses the bank key read with Val from TextBox1.Tag, so
                ' a bank should be chosen first; the filter text ends with "AND CODEMPRESA = " and
                ' is passed on without a value here.
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "CODBANCO", "NUMCUENTA", "Buscar Cuenta Bancaria", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ")
                If Not Campo_clave_tablas = 0 Then
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                keyascii = 0

            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves from the process date to the accreditation date.
    ''' </summary>
    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))
        If keyascii = 13 Then
            Fecha3.Focus()
        End If
        If keyascii = 42 Then
            Mensaje(Fecha4.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Enter moves from the accreditation date to the first free-text field.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))
        If keyascii = 13 Then
            TextBox3.Focus()
        End If
        If keyascii = 42 Then
            Mensaje(Fecha3.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' The plain text fields handle only Enter, forming the chain TextBox3, TextBox4, TextBox5,
    ''' TextBox6, TextBox7, TextBox8 and then the Generar button; other keys are typed normally.
    ''' </summary>
    Private Sub Textbox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))

        If keyascii = 13 Then
            TextBox4.Focus()
        End If
    End Sub
    Private Sub Textbox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))

        If keyascii = 13 Then
            TextBox5.Focus()
        End If
    End Sub
    Private Sub Textbox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))

        If keyascii = 13 Then
            TextBox6.Focus()
        End If
    End Sub
    Private Sub Textbox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))

        If keyascii = 13 Then
            TextBox7.Focus()
        End If
    End Sub
    Private Sub Textbox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))

        If keyascii = 13 Then
            TextBox8.Focus()
        End If
    End Sub
    Private Sub Textbox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))

        If keyascii = 13 Then
            cmdGenerar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The arrow keys walk the same order as Enter: Fecha1, TextBox2, TextBox1, TextBox10, Fecha4,
    ''' Fecha3 and TextBox3 to TextBox8. Up from Fecha1 goes to Fecha3, while Down from TextBox8
    ''' wraps back to Fecha1.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Texbox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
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
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Textbox5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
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
                TextBox5.Focus()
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
    ''' Shows the control's own message first, then pulls focus back to the movement date while it
    ''' is still empty.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
        If Fecha1.FechaCadena = "" Then
            Mensaje("Por favor ingrese la Fecha del Movimento para continuar")
            Fecha1.Focus()
        Else

        End If
    End Sub

    ''' <summary>
    ''' Shows the bank description result, stores the bank key found in Tag, then compares the
    ''' NUMBANCO value looked up for the typed number with the literal FAMI. On a mismatch, focus
    ''' returns to the bank field, but Tag keeps the key already found.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Label1, "NUMBANCO", "BANCO", "DESBANCO", EmpCodigo))

        TextBox1.Tag = funcion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        If funcion.Descripcion_Tabla("NUMBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo) <> "FAMI" Then
            Mensaje("El tipo de Banco elegido no corresponde a esta pantalla. Favor verificar, Continental")
            TextBox1.Focus()
        End If
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' The typed account must exist under the bank key in TextBox1.Tag, which is concatenated
        ' into the condition text. A result of 0 sends focus back to the bank field, not to the
        ' account field.
        If funcion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "CODBANCO = " & TextBox1.Tag & " AND NUMCUENTA", TextBox10.Text, EmpCodigo) = 0 Then

            Mensaje("Este Banco no tiene una cuenta Asignada. Verifique.....")
            TextBox1.Focus()
        Else

        End If
    End Sub

    ''' <summary>
    ''' Only relays the date control's message; emptiness and order are checked later in
    ''' Validaciones.
    ''' </summary>
    Private Sub Fecha4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha4.Validated
        Mensaje(Fecha4.Mensaje)
    End Sub

    Private Sub Fecha3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha3.Validated
        Mensaje(Fecha3.Mensaje)
    End Sub

    ''' <summary>
    ''' Checks the fields in screen order, stops at the first failure and focuses that field. The
    ''' dates must run movement ≤ process ≤ accreditation; for example, a movement date of 10/12
    ''' with a process date of 09/12 fails on the process date. Among the text fields, only TextBox4
    ''' is required, and bank and account are checked only in their Validated handlers.
    ''' </summary>
    Function Validaciones() As Boolean

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha")
            Fecha1.Focus()
            Return False

        End If
        If Fecha4.FechaCadena = "" Then
            Mensaje("Ingrese la Fecha de Proceso")
            Fecha4.Focus()
            Return False
        End If
        ' CDate parses FechaCadena with the current culture; equal dates pass, because only a
        ' strictly earlier date is rejected.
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
        If CDate(Fecha3.FechaCadena) < CDate(Fecha4.FechaCadena) Then
            Mensaje("La fecha de Acreditación debe ser mayor o igual a la Fecha de Proceso")
            Fecha3.Focus()
            Return False
        End If

        If TextBox4.Text = "" Then
            Mensaje("Por favor ingrese el Concepto de Pago")
            TextBox4.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Chooses 0 decimals when the DECIMALES value looked up for MONEDA1 equals 0, and
    ''' CANDECIMALESIMPORTE otherwise.
    ''' </summary>
    Private Sub DecimalMoneda()

        ' The lookup is keyed by MONEDA1 and EmpCodigo, not by the codmoneda field.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then

            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE

        End If
    End Sub

    ''' <summary>
    ''' Writes Aplipago.txt into a chosen folder: one debit line built from the last row of the bank
    ''' query, then one credit line for each remaining row. MonedaPredeterminada runs before the
    ''' query, so codmoneda, canDecimales and the rates are current when it is called.
    ''' </summary>
    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        If Validaciones() Then
            Dim fila As Integer = 0

            Dim folderDlg As New FolderBrowserDialog()
            folderDlg.Description = "Seleccione una carpeta para exportar el Archivo"
            folderDlg.RootFolder = Environment.SpecialFolder.Desktop
            ' Cancelling the folder dialog only shows a message, and no file is touched.
            If (folderDlg.ShowDialog() = DialogResult.OK) Then
                ' stringUrl = Url de la carpeta (archivo) seleccionado 
                Dim stringUrl As String = folderDlg.SelectedPath
                folderDlg.Dispose()
                'Exportar los Datos
                archivo.Clear()
                MonedaPredeterminada()
                ' Fecha1 is passed for both of the first two date arguments, and fila goes in
                ' last, starting at 0.
                dtBanco = informe.InfPagoAguinaldoTorvelix(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, fila)
                ' The loop runs once when there are rows, over the last row of dtBanco, which supplies the
                ' debit line written first in the file. The next loop writes every other row as a
                ' credit line. With 5 rows, row 4 becomes the first line and rows 0 to 3 follow
                ' it.
                For i = Math.Max(dtBanco.Rows.Count - 1, 0) To dtBanco.Rows.Count - 1
                    archivo.AppendText(dtBanco.Rows(i)("SUCURSALDEBE") & dtBanco.Rows(i)("MONCUENTADEBE") & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & dtBanco.Rows(i)("RUC") & dtBanco.Rows(i)("MONTO") & dtBanco.Rows(i)("FECHA") & dtBanco.Rows(i)("CANTREGISTROS") & dtBanco.Rows(i)("ESPACIO") & dtBanco.Rows(i)("TIPOCUENTADEBE") & dtBanco.Rows(i)("INDICADOR") & dtBanco.Rows(i)("CONCEPTO") & dtBanco.Rows(i)("CEROS") & vbNewLine)
                Next

                ' Stops one short of the last row, which already supplied the debit line. An empty
                ' table gives no passes in either loop, yet an empty Aplipago.txt is still saved.
                ' Fields are joined with no separator, so any fixed widths come from the column
                ' values themselves.
                For i = 0 To dtBanco.Rows.Count - 2
                    archivo.AppendText(dtBanco.Rows(i)("SUCURSALCRED") & dtBanco.Rows(i)("MONCUENTACRED") & dtBanco.Rows(i)("NROCUENTACRED") & dtBanco.Rows(i)("SUBCUENTACRED") & dtBanco.Rows(i)("RUC") & dtBanco.Rows(i)("DOCUMENTO") & dtBanco.Rows(i)("MONTO") & dtBanco.Rows(i)("NROREGISTRO") & dtBanco.Rows(i)("TIPOCUENTACRED") & dtBanco.Rows(i)("INDICADORCRED") & dtBanco.Rows(i)("CONCEPTO") & dtBanco.Rows(i)("SUCURSALDEBE") & dtBanco.Rows(i)("MONCUENTADEBE") & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & dtBanco.Rows(i)("TIPOCUENTADEBE") & dtBanco.Rows(i)("INDICADOR") & vbNewLine)
                Next
                ' Avoids a doubled backslash when the selected path is a drive root such as C:\.
                If stringUrl.EndsWith("\") Then
                    archivo.SaveFile(stringUrl & "Aplipago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(stringUrl & "\Aplipago.txt", RichTextBoxStreamType.PlainText)
                End If
                Mensaje("Exportación finalizada")
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Opens the control report in a maximised viewer. origen is the text "0", and the local
    ''' codmoneda hides the field, so the query receives 0 as the currency key.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim origen As String = "0"
        Dim fechaproceso As Date = Fecha1.FechaCadena
        Ver = New VerInformes
        reporte = New infControlPagoAguinaldoTorvelix()

        ' Sets canDecimales before the query below reads it.
        DecimalMoneda()
        Dim codmoneda As Integer = 0

        reporte.SetDataSource(informe.InfControlPagoAguinaldoTorvelix(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, origen, canDecimales, codmoneda))

        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    ''' <summary>
    ''' Builds the bank request report. DecimalMoneda sets canDecimales first, and, as in the
    ''' control report, the local codmoneda hides the field, so 0 is passed.
    ''' </summary>
    Private Sub InfSolicitud()
        Ver = New VerInformes
        reporte = New infSolicitudBancoFamiliar()
        DecimalMoneda()
        Dim codmoneda As Integer = 0

        reporte.SetDataSource(informe.InfSolicitudAguinaldoFamiliar(Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, canDecimales, codmoneda, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox2.Text, Label4.Text))


        ' Hiding the group tree gives the report the full width of the viewer.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    ''' <summary>
    ''' Clears the inputs only; dtBanco and the text buffer keep the last export until the next one
    ''' replaces them.
    ''' </summary>
    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Takes the first row returned as the default currency, then loads its decimals and rates in
    ''' that order, because both later steps read codmoneda. Any exception is passed on to the caller. When no row
    ''' is found, codmoneda keeps its earlier value, which is 0 on first use.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtmon As New DataTable
            dtmon = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")

            If dtmon.Rows.Count <> 0 Then
                ' Only the first returned row is used, and any further rows are ignored.
                codmoneda = dtmon.Rows(0).Item("CODMONEDA")
                DecimalMoneda()
                MonedaCotizacion()
            Else
                ' The caller carries on after this message, so the export still runs with the
                ' previous codmoneda and rates.
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch
            Throw
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Reads the selling rates for codmoneda on the movement date in Fecha1 and stores them as
    ''' strings. With no row for that date, cotizacion1 and cotizacion2 keep whatever they held
    ''' before, which is Nothing on first use. Exceptions are passed on to the caller.
    ''' </summary>
    Private Sub MonedaCotizacion()

        Dim dtcotizacion As New DataTable
        Try
            dtcotizacion = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha1.FechaCadena).Tables("Table")
            If dtcotizacion.Rows.Count <> 0 Then
                ' CDec followed by assignment to a String field stores the rate as text in the
                ' current culture; for example, 7350.5 becomes "7350,5" under a culture that uses
                ' a decimal comma.
                cotizacion1 = CDec(dtcotizacion.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dtcotizacion.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.Text)
            End If
        Catch ex As Exception
            Throw
        Finally
            ' Runs even when the query throws; in that case the empty table created above is the
            ' one disposed.
            dtcotizacion.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes Webpago.txt with one comma-separated line per row, each field in double quotes. The
    ''' fields are the CI, an account made of SUCURSALDEBE, the literal 23, NROCUENTADEBE and
    ''' SUBCUENTADEBE, then the concept, the amount and the literal SI. Unlike the bank file, every
    ''' row, including the last, becomes a detail line.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click
        If Validaciones() Then
            Dim fila As Integer = 0
            'generando el txt
            Dim folderDlg As New FolderBrowserDialog()
            folderDlg.Description = "Seleccione una carpeta para exportar el Archivo"
            folderDlg.RootFolder = Environment.SpecialFolder.Desktop
            If (folderDlg.ShowDialog() = DialogResult.OK) Then
                ' stringUrl = Url de la carpeta (archivo) seleccionado 
                Dim stringUrl As String = folderDlg.SelectedPath
                folderDlg.Dispose()

                archivo.Clear()
                MonedaPredeterminada()
                dtBanco = informe.InfPagoAguinaldoTorvelixWeb(Fecha1.FechaCadena, Fecha1.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, canDecimales, UsuCodigo, codmoneda, cotizacion1, cotizacion2, fila)
                For i = 0 To dtBanco.Rows.Count - 1
                    ' ".00" is appended to MONTO as text, so an amount of 150000 is written as
                    ' "150000.00".
                    archivo.AppendText("""" & dtBanco.Rows(i)("CI") & """" & "," & """" & dtBanco.Rows(i)("SUCURSALDEBE") & "23" & dtBanco.Rows(i)("NROCUENTADEBE") & dtBanco.Rows(i)("SUBCUENTADEBE") & """" & "," & """" & dtBanco.Rows(i)("CONCEPTO") & """" & "," & """" & dtBanco.Rows(i)("MONTO") & ".00" & """" & "," & """" & "SI" & """" & vbNewLine)
                Next

                ' Same root-path handling as Aplipago.txt, so a drive root gets no doubled
                ' backslash.
                If stringUrl.EndsWith("\") Then
                    archivo.SaveFile(stringUrl & "Webpago.txt", RichTextBoxStreamType.PlainText)
                Else
                    archivo.SaveFile(stringUrl & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                End If
                Mensaje("Exportación finalizada")
            Else
                Mensaje("Seleccione una carpeta para exportar el Archivo")
            End If
        End If

    End Sub
 
    ''' <summary>
    ''' Builds a workbook in the same way as CreaObjetoExcel, but with a different layout: an
    ''' authorisation text in rows 5 to 10 naming the debit account from TextBox10, a CI column
    ''' merged over A and B, and name, account and amount in C to E.
    ''' </summary>
    Public Sub CreaObjetoExcelAGUINALDOANTESDELCAMBIO30052014(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable()
        Dim app As New Excel.Application()
        Dim wb As Excel.Workbook = app.Workbooks.Add()
        Dim hoja As Excel.Worksheet = CType(wb.Worksheets(1), Excel.Worksheet)

        Dim contF As Long = 0
        Dim contC As Long = 13

        ' As in CreaObjetoExcel, sorting by campo3 decides which record's Numero3 becomes the
        ' total in B9.
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"

        For contF = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1

            contC = contC + 1

            hoja.Cells(1, 2) = "PLANILLA DE PAGOS DE AGUINALDO"
            hoja.Cells(1, 2).font.bold = True
            hoja.Cells(1, 2).font.Size = 18
            hoja.Cells(1, 2).font.name = "ARIAL"
            hoja.Range("A1", "E1").MergeCells = True
            hoja.Range("A1", "A2").MergeCells = True
            hoja.Range("A1", "E1").HorizontalAlignment = -4108
            hoja.Range("A1", "A2").VerticalAlignment = -4108

            hoja.Cells(3, 2) = "EMPRESA: " & funcion.Descripcion_Tabla("NOMFANTASIA", "EMPRESA", "CODEMPRESA", EmpCodigo, EmpCodigo)
            hoja.Cells(3, 2).font.bold = True
            hoja.Cells(3, 2).font.Size = 14
            hoja.Cells(3, 2).font.name = "ARIAL"
            hoja.Range("A3", "E3").MergeCells = True
            hoja.Range("A3", "A4").MergeCells = True
            hoja.Range("A3", "E3").HorizontalAlignment = -4108
            hoja.Range("A3", "A4").VerticalAlignment = -4108


            hoja.Cells(5, 2) = "La fecha de acreditación es: " & Fecha3.FechaCadena
            hoja.Cells(5, 2).font.Size = 12
            hoja.Cells(5, 2).font.name = "Arial Rounded MT Bold"
            hoja.Range("A5", "C5").MergeCells = True
            hoja.Range("A5", "C5").HorizontalAlignment = -4108

            hoja.Cells(6, 1) = "Concepto de: Pagos de Aguinaldo"
            hoja.Cells(6, 1).font.Size = 12
            hoja.Cells(6, 1).font.name = "ARIAL ROUNDED MT BOLD"


            ' Only the account number text from TextBox10 is inserted here; the amount goes in B9
            ' once the last record is reached.
            hoja.Cells(8, 1) = "Autorizamos a Banco Familiar S.A.E.C.A a debitar de nuestra cuenta Nro. " & TextBox10.Text
            hoja.Cells(8, 1).font.Size = 10
            hoja.Cells(8, 1).font.name = "ARIAL ROUNDED MT BOLD"

            hoja.Cells(9, 1) = "la suma de Gs. "
            hoja.Cells(9, 1).font.Size = 10
            hoja.Cells(9, 1).font.name = "ARIAL ROUNDED MT BOLD"

            hoja.Cells(10, 1) = "y acreditar a las cuentas según detalle"
            hoja.Cells(10, 1).font.Size = 10
            hoja.Cells(10, 1).font.name = "ARIAL ROUNDED MT BOLD"


            ' Column B gets no width here, so it keeps Excel's default until the last record
            ' narrows it to 10.
            hoja.Cells(12, 1).ColumnWidth = 15
            hoja.Cells(12, 3).ColumnWidth = 50
            hoja.Cells(12, 4).ColumnWidth = 20
            hoja.Cells(12, 5).ColumnWidth = 20


            hoja.Cells(13, 1) = "CI"
            hoja.Cells(13, 1).font.bold = True
            hoja.Cells(13, 1).font.Size = 10
            hoja.Cells(13, 1).font.name = "ARIAL"
            hoja.Range("A13", "B13").MergeCells = True
            hoja.Range("A13", "B13").HorizontalAlignment = -4108
            hoja.Range("A13:B13").BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            hoja.Cells(13, 3) = "NOMBRE"
            hoja.Cells(13, 3).font.bold = True
            hoja.Cells(13, 3).font.Size = 10
            hoja.Cells(13, 3).font.name = "ARIAL"
            hoja.Range("C13", "C13").HorizontalAlignment = -4108
            hoja.Range("C13:C13").BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            hoja.Cells(13, 4) = "NROCUENTA"
            hoja.Cells(13, 4).font.bold = True
            hoja.Cells(13, 4).font.Size = 10
            hoja.Cells(13, 4).font.name = "ARIAL"
            hoja.Range("D13", "D13").HorizontalAlignment = -4108
            hoja.Range("D13:D13").BorderAround(Excel.XlLineStyle.xlContinuous, 2)

            hoja.Cells(13, 5) = "GUARANIES"
            hoja.Cells(13, 5).font.bold = True
            hoja.Cells(13, 5).font.Size = 10
            hoja.Cells(13, 5).font.name = "ARIAL"
            hoja.Range("E13", "E13").HorizontalAlignment = -4108
            hoja.Range("E13:E13").BorderAround(Excel.XlLineStyle.xlContinuous, 2)


            ' Each record's document number fills A and B, merged, on the same row offset as
            ' before: record contF goes on row contF + 14.
            hoja.Cells(contC, 1) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Campo10")
            hoja.Cells(contC, 1).font.Size = 10
            hoja.Cells(contC, 1).font.name = "ARIAL"
            hoja.Range("A" & contC, "B" & contC).MergeCells = True
            hoja.Range("A" & contC, "B" & contC).HorizontalAlignment = -4131

            hoja.Cells(contC, 3) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Campo8")
            hoja.Cells(contC, 3).font.Size = 10
            hoja.Cells(contC, 3).font.name = "ARIAL"

            hoja.Cells(contC, 4) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Campo5")
            hoja.Cells(contC, 4).font.Size = 10
            hoja.Cells(contC, 4).font.name = "ARIAL"

            If contF = dsEx.Tables("Detalle").DefaultView.Count - 1 Then

                hoja.Cells(contC, 5) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Numero3")
                hoja.Cells(contC, 5).font.bold = True
                hoja.Cells(contC, 5).font.Size = 10
                hoja.Cells(contC, 5).font.name = "ARIAL"
                hoja.Range("E" & contC, "E" & contC).NumberFormat = "#,##0"
                ' B9 follows the fixed text "la suma de Gs." in A9, so the sentence reads across
                ' A9 to C9 once the total is placed.
                hoja.Cells(9, 2) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Numero3")
                hoja.Cells(9, 2).ColumnWidth = 10
                hoja.Cells(9, 2).font.bold = True
                hoja.Cells(9, 2).font.Size = 10
                hoja.Cells(9, 2).font.name = "ARIAL"
                hoja.Range("B9", "B9").NumberFormat = "#,##0"
                hoja.Cells(9, 3) = "  (Son Guaranies " & dsEx.Tables("detalle").DefaultView.Item(contF).Item("Campo3") & ")"
                hoja.Cells(9, 3).font.bold = True
                hoja.Cells(9, 3).font.Size = 10
                hoja.Cells(9, 3).font.name = "ARIAL"
              
            Else
                hoja.Cells(contC, 5) = dsEx.Tables("detalle").DefaultView.Item(contF).Item("Numero3")
                hoja.Cells(contC, 5).font.Size = 10
                hoja.Cells(contC, 5).font.name = "ARIAL"
                hoja.Range("E" & contC, "E" & contC).NumberFormat = "#,##0"
            End If

        Next
        app.Visible = True
        hoja.SaveAs(fileName)
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same filter and lookup pattern as the bank field, over TIPOLIQUIDACION, filling
    ''' Tag, the text and Label4; Enter moves on to the bank field.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim keyascii As Short
        keyascii = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                TextBox1.Focus()
            End If

            If keyascii = 42 Then
                Buscar_Tabla("TIPOLIQUIDACION", "DESLIQUIDACION", "CODLIQUIDACION", "NUMLIQUIDACION", "Buscar Tipo de Liquidación")

                If Not Campo_clave_tablas = 0 Then

                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                keyascii = 0

            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only shows the description lookup result; unlike TextBox1_Validated, no Tag is assigned
    ''' here.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMLIQUIDACION", "TIPOLIQUIDACION", "DESLIQUIDACION", EmpCodigo))
    End Sub
End Class
