' Turns payroll payment data into bank payment output: a header-plus-detail text file
' (Aplipago.txt), a quoted comma-separated file (Webpago.txt), Crystal report previews and Excel
' exports. Each export calls a shared report method on informe that takes the form's date fields,
' payroll concept codes and the form-level condicion, canDecimales, codmoneda and cotizacion
' values. ArmarCondicion must run before a query so that condicion holds the current
' liquidation-number range. MonedaPredeterminada must run before a query so that the currency,
' decimals and exchange rates are current. The two bank-file handlers first refuse dates that fall
' in a closed liquidation period.
Imports Reportes.clases
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports System.Drawing.Text
Imports WinPopup
Imports Reportes

Partial Public Class RangoPagoComplementoBancoFamiliar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Save dialog that InformeExcel uses to pick the target file; its FileName becomes the path
    ''' handed to CreaObjetoExcel.
    ''' </summary>
    Friend WithEvents dlExportar As System.Windows.Forms.SaveFileDialog

    Private Sub cmdbanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbanco.Click
        ' A count above zero means Fecha2 falls between FECHADESDE and FECHAHASTA of a closing
        ' with TIPOCIERRE = 1 for this company, so no file is generated. The filter text ends in
        ' CODEMPRESA and is paired with EmpCodigo.
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbNewLine & " NO es posible Generar el archivo..", MsgBoxStyle.Information, vbNullString)
        Else
            If Validaciones() Then
                ' condicion is rebuilt here because InfPagoSalario below reads it; skipping this
                ' would reuse a range left by an earlier run.
                ArmarCondicion()
                Dim mes As Date = CDate(Fecha2.FechaCadena)

                Dim obs As String
                Dim Carpeta As FolderBrowserDialog
                Dim ruta As String

                Carpeta = New FolderBrowserDialog
                Carpeta.Description = "Seleccione una carpeta para exportar el Archivo"
                Carpeta.RootFolder = Environment.SpecialFolder.Desktop
                If Carpeta.ShowDialog() = DialogResult.OK Then
                    ruta = Carpeta.SelectedPath
                    Carpeta.Dispose()
                    ' archivo is a shared text buffer that is saved as a whole, so it is emptied
                    ' to keep a previous export out of this file.
                    archivo.Clear()
                    'Traer la moneda definida como orincipal
                    MonedaPredeterminada()
                    ' MonedaPredeterminada has just set codmoneda, canDecimales and both
                    ' cotizacion values passed here. If it found no default currency or rate it
                    ' only shows a message, and the values from before are used.
                    dtBanco = informe.InfPagoSalario(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, CDec(obs), canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 3)

                    ' The last row of dtBanco supplies the debit-side header fields, including
                    ' CANTREGISTROS, and is written first as a single header line. The bounds make
                    ' this loop run exactly once, or not at all when there are no rows.
                    For i = Math.Max(dtBanco.Rows.Count - 1, 0) To dtBanco.Rows.Count - 1
                        archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("FECHA") & dtBanco.Rows(i).Item("CANTREGISTROS") & dtBanco.Rows(i).Item("ESPACIO") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & dtBanco.Rows(i).Item("INDICADOR") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("CEROS") & vbNewLine)
                    Next

                    ' Detail lines cover every row except the last, which already went out as the
                    ' header. With 5 rows, rows 0 to 3 are written; with 1 row, the bounds 0 To -1
                    ' write none. Each line puts the credit account fields first and the debit
                    ' account fields after. Fields are joined with no separator, so any fixed
                    ' width comes from the values as returned.
                    For i = 0 To dtBanco.Rows.Count - 2
                        archivo.AppendText(dtBanco.Rows(i).Item("SUCURSALCRED") & dtBanco.Rows(i).Item("MONCUENTACRED") & dtBanco.Rows(i).Item("NROCUENTACRED") & dtBanco.Rows(i).Item("SUBCUENTACRED") & dtBanco.Rows(i).Item("RUC") & dtBanco.Rows(i).Item("DOCUMENTO") & dtBanco.Rows(i).Item("MONTO") & dtBanco.Rows(i).Item("NROREGISTRO") & dtBanco.Rows(i).Item("TIPOCUENTACRED") & dtBanco.Rows(i).Item("INDICADORCRED") & dtBanco.Rows(i).Item("CONCEPTO") & dtBanco.Rows(i).Item("SUCURSALDEBE") & dtBanco.Rows(i).Item("MONCUENTADEBE") & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & dtBanco.Rows(i).Item("TIPOCUENTADEBE") & dtBanco.Rows(i).Item("INDICADOR") & vbNewLine)
                    Next

                    ' The file name is joined with exactly one backslash whether or not the chosen
                    ' path already ends in one, as for a drive root.
                    If ruta.EndsWith("\") Then
                        archivo.SaveFile(ruta & "Aplipago.txt", RichTextBoxStreamType.PlainText)
                    Else
                        archivo.SaveFile(ruta & "\Aplipago.txt", RichTextBoxStreamType.PlainText)
                    End If
                    Mensaje("Exportación finalizada")
                Else
                    Mensaje("Seleccione una carpeta para exportar el Archivo")
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the InfControlPagoSueldoTorvelix report from InfControlPagoSueldo and shows it in a
    ''' maximized VerInformes viewer. It reads condicion as last built and does not call
    ''' ArmarCondicion itself.
    ''' </summary>
    Private Sub infControlPagoSueldo()
        Dim obs As String
        Dim mes As Date = CDate(Fecha2.FechaCadena)

        Ver = New VerInformes
        reporte = New InfControlPagoSueldoTorvelix

        ' Refreshes canDecimales before it is passed to the query below.
        DecimalMoneda()

        reporte.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(obs), canDecimales, condicion, 3, TextBox1.Tag))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Same preview flow as infControlPagoSueldo, using infSolicitudBancoFamiliar and
    ''' InfSolicitudBancoFamiliar. It also passes the text of TextBox3, TextBox4 and TextBox6
    ''' through TextBox9 to the query.
    ''' </summary>
    Private Sub InfSolicitud()
        Dim obs As String
        Dim mes As Date = CDate(Fecha2.FechaCadena)
        Ver = New VerInformes
        reporte = New infSolicitudBancoFamiliar
        DecimalMoneda()

        reporte.SetDataSource(informe.InfSolicitudBancoFamiliar(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox3.Text, TextBox4.Text, CDec(obs), canDecimales, condicion, 3, TextBox9.Text,
                                                                     TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox1.Tag))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Builds an SQL fragment that starts with AND and limits TL.NUMLIQUIDACION to the range in
    ''' TextBox2 (lower) and TextBox5 (upper). At most one branch matches. For example, TextBox2 =
    ''' 10 with TextBox5 empty gives "AND TL.NUMLIQUIDACION &gt;= '10'", and both empty leave
    ''' condicion as "". Single quotes in the input are doubled so they stay inside the string
    ''' literal.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & TextBox2.Text.Replace("'", "''") & "' AND TL.NUMLIQUIDACION <= '" & TextBox5.Text.Replace("'", "''") & "' "
        End If
        If TextBox2.Text.Length <> 0 And TextBox5.Text.Length = 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION >= '" & TextBox2.Text.Replace("'", "''") & "'"
        End If
        If TextBox2.Text.Length = 0 And TextBox5.Text.Length <> 0 Then
            condicion = condicion & "AND TL.NUMLIQUIDACION <= '" & TextBox5.Text.Replace("'", "''") & "' "
        End If
    End Sub

    Private Sub cmdlimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Exports the InfControlPagoSueldo report as .xls. It first looks up the business days for the
    ''' month and year of Fecha2 in DIASHABILESPORMES and stops with a message when none are stored
    ''' or the value is "0". Otherwise the day count is passed to the query as a decimal.
    ''' </summary>
    Private Sub ExportarExcelDetalle()
        Dim mes As Date = CDate(Fecha2.FechaCadena)
        Dim dias As String = funcion.Descripcion_Tabla("CODDIAS", "DIASHABILESPORMES", "MES = MONTH('" & Fecha2.FechaCadena & "') AND ANUAL", CStr(mes.Year), EmpCodigo)
        If dias = "" Or dias = "0" Then
            Mensaje("Debe ingresar la cantidad de días habiles para este periodo de fecha")
            Exit Sub
        End If
        Dim crystalReport As New InfControlPagoSueldo
        crystalReport.SetDataSource(informe.InfControlPagoSueldo(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, CDec(dias), canDecimales, condicion, 3, TextBox1.Tag))
        Dim Carpeta As FolderBrowserDialog
        Dim ruta As String

        Carpeta = New FolderBrowserDialog
        Carpeta.ShowNewFolderButton = True
        Carpeta.RootFolder = Environment.SpecialFolder.Desktop

        If Carpeta.ShowDialog() = DialogResult.OK Then
            ruta = Carpeta.SelectedPath
            If Not ruta.EndsWith("\") Then
                ruta = ruta & "\"
            End If
            Dim nombre As String
            nombre = InputBox("Ingrese Nombre del Archivo", "Exportar a Excel")
            If nombre = "" Then
                ' A blank name falls back to a name built from today's date and month text with
                ' slashes removed, so its form depends on the system date format.
                nombre = (Date.Today & DateAndTime.Now.Month & Date.Today).Replace("/", "")
            End If
            crystalReport.ExportToDisk(ExportFormatType.Excel, ruta & nombre & ".xls")


            Dim p As New System.Diagnostics.Process
            Dim d() As String
            ' The working directory is the drive part of the path; for example, D:\Exports\ splits
            ' at ":" into "D", which gives "D:".
            d = ruta.Split(":")
            p.StartInfo.WorkingDirectory = d(0) & ":"
            p.StartInfo.FileName = ruta & nombre & ".xls"
            ' The .xls file is opened through its shell association. When a new process is
            ' started, WaitForExit keeps this form blocked until that program closes.
            If p.Start() Then
                p.WaitForExit()
            End If
            p.Close()
        End If
        ' The report object is closed and disposed on both paths, including when the folder dialog
        ' is cancelled.
        crystalReport.Close()
        crystalReport.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the default currency from MONEDA ordered by PRIORIDAD and takes the first row's
    ''' CODMONEDA. It then refreshes decimals and exchange rates in that order. When no row exists,
    ''' codmoneda and the rates keep their earlier values. Exceptions are rethrown unchanged to the
    ''' caller.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New DataTable
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            If dt.Rows.Count <> 0 Then
                codmoneda = CLng(dt.Rows(0).Item("CODMONEDA"))
                DecimalMoneda()
                MonedaCotizacion()
            Else
                Mensaje("No existe una moneda predeterminada")
            End If
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Sets canDecimales to 0 when the DECIMALES setting of currency MONEDA1 is 0, and to
    ''' CANDECIMALESIMPORTE otherwise. Note that it looks up MONEDA1, not codmoneda.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Loads the sale rates COTIZACION1VENTA and COTIZACION2VENTA for codmoneda on Fecha2 from the
    ''' first returned row. With no rows, only a message is shown and the previous rates remain. The
    ''' table is disposed in Finally whether or not the lookup fails.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Dim dt As New DataTable
        Try
            dt = funcion.Moneda_Cotizacion(EmpCodigo, codmoneda, Fecha2.FechaCadena).Tables("Table")
            If dt.Rows.Count <> 0 Then
                cotizacion1 = CDec(dt.Rows(0).Item("COTIZACION1VENTA"))
                cotizacion2 = CDec(dt.Rows(0).Item("COTIZACION2VENTA"))
            Else
                Mensaje("No existe una cotización cargada para la fecha " + Fecha1.Text)
            End If

        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same checks, currency setup and folder choice as cmdbanco_Click, but queries
    ''' InfPagoSalarioWeb and writes Webpago.txt.
    ''' </summary>
    Private Sub cmdWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWeb.Click
        If funcion.Validar_Tabla("CODCIERRE", "PROCESOCIERRE", " '" & Fecha2.FechaCadena & "' BETWEEN FECHADESDE AND FECHAHASTA AND TIPOCIERRE = 1 AND CODEMPRESA", EmpCodigo, EmpCodigo) > 0 Then
            MsgBox("Verifique la Fecha Ingresada, Pertenece a un Liquidacion cerrada." & vbNewLine & " NO es posible Generar el archivo..", MsgBoxStyle.Information, vbNullString)
        Else
            If Validaciones() Then
                ArmarCondicion()
                Dim mes As Date = CDate(Fecha2.FechaCadena)

                Dim obs As String
                Dim Carpeta As FolderBrowserDialog
                Dim ruta As String

                Carpeta = New FolderBrowserDialog
                Carpeta.Description = "Seleccione una carpeta para exportar el Archivo"
                Carpeta.RootFolder = Environment.SpecialFolder.Desktop
                If Carpeta.ShowDialog() = DialogResult.OK Then
                    ruta = Carpeta.SelectedPath
                    Carpeta.Dispose()
                    archivo.Clear()
                    'Traer la moneda definida como orincipal
                    MonedaPredeterminada()
                    dtBanco = informe.InfPagoSalarioWeb(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, CDec(obs), canDecimales, codmoneda, cotizacion1, cotizacion2, UsuCodigo, condicion, 3)

                    ' Every row, including the last, becomes one line of five double-quoted,
                    ' comma-separated fields: CI, the debit account, CONCEPTO, MONTO and the
                    ' literal NO.
                    For i = 0 To dtBanco.Rows.Count - 1
                        ' The account field joins SUCURSALDEBE, a fixed "23", NROCUENTADEBE and
                        ' SUBCUENTADEBE. MONTO gets ".00" appended, so 150000 is written as
                        ' "150000.00".
                        archivo.AppendText(Chr(34) & dtBanco.Rows(i).Item("CI") & Chr(34) & Chr(44) & Chr(34) & dtBanco.Rows(i).Item("SUCURSALDEBE") & "23" & dtBanco.Rows(i).Item("NROCUENTADEBE") & dtBanco.Rows(i).Item("SUBCUENTADEBE") & Chr(34) & Chr(44) & Chr(34) & dtBanco.Rows(i).Item("CONCEPTO") & Chr(34) & Chr(44) & Chr(34) & dtBanco.Rows(i).Item("MONTO") & ".00" & Chr(34) & Chr(44) & Chr(34) & "NO" & Chr(34) & vbNewLine)
                    Next

                    If ruta.EndsWith("\") Then
                        archivo.SaveFile(ruta & "Webpago.txt", RichTextBoxStreamType.PlainText)
                    Else
                        archivo.SaveFile(ruta & "\Webpago.txt", RichTextBoxStreamType.PlainText)
                    End If
                    Mensaje("Exportación finalizada")
                Else
                    Mensaje("Seleccione una carpeta para exportar el Archivo")
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a target file through dlExportar, then builds a DataSet with
    ''' InfControlPagoSueldoBcoFamiliar and hands it to CreaObjetoExcel. A cancelled dialog leaves
    ''' ruta empty, so the method shows a message and returns before querying.
    ''' </summary>
    Private Sub InformeExcel()
        Dim mes As Date = CDate(Fecha2.FechaCadena)
        Dim obs As String

        Dim ruta As String = ""
        If dlExportar.ShowDialog = DialogResult.OK Then
            ruta = dlExportar.FileName
        End If
        If String.IsNullOrEmpty(ruta) Then
            Mensaje("No ha Seleccionado directorio para exportar")
            Exit Sub
        End If

        Dim dsExcel As New DataSet

        ' condicion, codmoneda and both cotizacion values are used as last set; this method does
        ' not refresh them.
        dsExcel = informe.InfControlPagoSueldoBcoFamiliar(Fecha1.FechaCadena, Fecha2.FechaCadena, Fecha3.FechaCadena, Fecha4.FechaCadena, AUSENCIAS, HORASEXTRASNORMALES, HORASEXTRASNOCTURNAS, HORASEXTRAS30, BONIFICACIONFAMILIAR, VACACIONES, VACACIONESCAUSADAS, VACACIONESVENCIDAS, AGUINALDO, HORASLABORALES, HORASLABORALES, DIASLABORALES, INDEMNIZACION, PREAVISO, REPOSO, LLEGADASTARDIAS, MENSUAL, DESTAJO, JORNAL, IPS, ANTICIPO, SUELDO, TextBox1.Text, TextBox10.Text, TextBox1.Tag, CDec(obs), canDecimales, condicion, 3, codmoneda, cotizacion1, cotizacion2, UsuCodigo)

        CreaObjetoExcel(dsExcel, ruta)
    End Sub

End Class
