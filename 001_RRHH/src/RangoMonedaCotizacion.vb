' Filters a currency exchange rate report. Two combos choose an optional range of currency
' numbers, and two date fields choose an optional range of movement dates. On load the combos are
' filled with the company's currencies plus a blank entry whose code 0 means no bound, and both
' dates are set to today. Mostrar runs Validaciones, ArmarCondicion turns the choices into an SQL
' fragment in condicion, and infRangoMonedaCotizacion passes that fragment to the report viewer.
' Window state and gradient colours are read from ElriVo.xml on load and written back to it on
' close.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.ComponentModel
Public Class RangoMonedaCotizacion
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Filter form for the currency exchange rate report. The user sets optional currency and date
    ''' bounds, and window state and gradient colours are saved per form name in ElriVo.xml.
    ''' </summary>
    Dim Moneda As New sentMonedas.Monedas
    ''' <summary>
    ''' ds1 feeds FlatComboBox1 and ds2, a copy of it, feeds FlatComboBox2, so each combo keeps its
    ''' own selection position instead of sharing one binding.
    ''' </summary>
    Dim ds1, ds2 As DataSet
    Dim newRow1 As DataRow
    Dim i As Integer
    ''' <summary>
    ''' SQL fragment made by ArmarCondicion and cleared by Limpiar; it is empty when no bound is
    ''' set.
    ''' </summary>
    Dim condicion As String
    Dim Color1, Color2 As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Repaints the gradient and keeps the colour names of the last change.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        BottomRightColor.ColorChanged, _
        TopLeftColor.ColorChanged
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' The base method is not called, so the gradient alone paints the background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush = Nothing
        Try
            ' The inner Catch ignores drawing failures, such as a gradient brush over an empty
            ' client area when the form is minimized, so painting never raises an error.
            Try
                b = New Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
                e.Graphics.FillRectangle(b, ClientRectangle)
            Catch
            End Try
        Finally
            ' The brush is disposed in Finally whether or not drawing succeeded.
            If b IsNot Nothing Then b.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is computed from ClientRectangle, so a resize must repaint the whole form to
    ''' stretch the gradient again.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

    ''' <summary>
    ''' Only entries that already exist under configuration/Usuario are read. A key equal to the
    ''' form name holds "1" for maximized, and Name &amp; "Color1"/"Color2" hold colour names for
    ''' ColorDesdeNombre.
    ''' </summary>
    Private Sub Configuraciones()
        Dim assem As Assembly = Assembly.GetExecutingAssembly()
        Dim sPath As String = assem.Location
        Dim f As New FileInfo(Path.GetDirectoryName(sPath) & "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(f.FullName)
        Dim usuario As XmlNode
        ' Only "add" nodes are looked at; comments and other child nodes under Usuario are
        ' skipped.
        For Each usuario In doc("configuration")("Usuario")
            If usuario.Name = "add" Then
                If usuario.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than "1", including "0", gives a normal window.
                    If usuario.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If usuario.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(usuario.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If usuario.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(usuario.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rewrites ElriVo.xml next to the assembly on every close. Values are updated only for keys
    ''' already present; no entry is ever added.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Dim assem As Assembly = Assembly.GetExecutingAssembly()
        Dim sPath As String = assem.Location
        Dim f As New FileInfo(Path.GetDirectoryName(sPath) & "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(f.FullName)

        Dim usuario As XmlNode
        ' Entries are matched the same way as in Configuraciones, so what is written here is what
        ' the next load reads back.
        For Each usuario In doc("configuration")("Usuario")
            If usuario.Name = "add" Then
                If usuario.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If WindowState = FormWindowState.Maximized Then
                        usuario.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        usuario.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If usuario.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    usuario.Attributes.GetNamedItem("value").Value = TopLeftColor.Color.Name.ToString
                End If
                If usuario.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    usuario.Attributes.GetNamedItem("value").Value = BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        doc.Save(f.FullName)

    End Sub

    ''' <summary>
    ''' Esc (code 27) closes the form. Texto attaches this handler to the form's KeyPress.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Adds a blank "all" row to the company's currencies and selects it in both combos. For
    ''' example, with 3 currencies i becomes 4 and Rows(3) is the new row, which gets an empty
    ''' number and description and code "0". Because it is the last item, SelectedIndex = Count - 1
    ''' selects it.
    ''' </summary>
    Public Sub CargarMoneda()
        ds1 = Moneda.ComBoMonedas(EmpCodigo)
        i = ds1.Tables("Table").Rows.Count + 1
        newRow1 = ds1.Tables("Table").NewRow()
        ds1.Tables("Table").Rows.Add(newRow1)
        ds1.Tables("Table").Rows(i - 1)("NUMMONEDA") = ""
        ds1.Tables("Table").Rows(i - 1)("DESMONEDA") = ""
        ds1.Tables("Table").Rows(i - 1)("CODMONEDA") = "0"
        FlatComboBox1.DataSource = ds1
        FlatComboBox1.DisplayMember = "Table.NUMMONEDA"
        FlatComboBox1.ValueMember = "Table.CODMONEDA"
        FlatComboBox1.SelectedIndex = FlatComboBox1.Items.Count - 1

        ' A separate copy is bound here so that choosing in one combo does not move the other.
        ds2 = ds1.Copy
        FlatComboBox2.DataSource = ds2
        FlatComboBox2.DisplayMember = "Table.NUMMONEDA"
        FlatComboBox2.ValueMember = "Table.CODMONEDA"
        FlatComboBox2.SelectedIndex = FlatComboBox2.Items.Count - 1

    End Sub

    ''' <summary>
    ''' Resets both dates to today, so by default the report covers a single day. It also reloads
    ''' the currencies, which selects the blank entry in both combos again.
    ''' </summary>
    Private Sub Limpiar()
        condicion = ""
        Label2.Text = ""
        Label4.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha1.Text = Now.ToShortDateString
        Fecha2.Text = Now.ToShortDateString
        CargarMoneda()
    End Sub

    ''' <summary>
    ''' This runs after Limpiar and gives ds1 and ds2 new empty sets. The combos stay bound to the
    ''' sets that Limpiar already assigned to their DataSource.
    ''' </summary>
    Private Sub Texto()
        ds1 = New DataSet("MONEDA")
        ds2 = New DataSet("MONEDA")
        Label1.Text = "Desde Moneda"
        Label3.Text = "Hasta Moneda"
        Label5.Text = "Desde Fecha"
        Label6.Text = "Hasta Fecha"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(Me.cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios del informe")
        AddHandler MyBase.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Limpiar fills the controls before Texto sets captions. Configuraciones comes last so the
    ''' saved window state and colours apply to the finished form.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Principal.AsignarEventos(Me)
        Limpiar()
        Call Texto()
        Configuraciones()
    End Sub

    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        ' The report opens only when both ranges are in order.
        If Validaciones() Then
            ArmarCondicion()
            infRangoMonedaCotizacion()
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Enter (13) moves to the second date. An asterisk (42) shows the control's own Mensaje text.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha2.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            cmdMostrar.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    Private Sub FlatComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlatComboBox1.SelectedValueChanged
        Try
            Label2.Text = funcion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", FlatComboBox1.SelectedValue, EmpCodigo)
            If Label2.Text = "0" Then
                Label2.Text = "TODOS"
            End If
        Catch ex As Exception
            Label2.Text = ""
        End Try
    End Sub

    Private Sub FlatComboBox2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlatComboBox2.SelectedValueChanged
        Try
            Label4.Text = funcion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", FlatComboBox2.SelectedValue, EmpCodigo)
            If Label4.Text = "0" Then
                Label4.Text = "TODOS"
            End If
        Catch ex As Exception
            Label4.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Up and Down both just switch to the other date field. Handled stops the key from being
    ''' processed further by the date control.
    ''' </summary>
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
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
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' After each date is validated, the control's Mensaje text is shown.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub

    Private Sub infRangoMonedaCotizacion()

        Ver = New VerInformes
        reporte = New Reportes.infMonedaCotizacion
        reporte.SetDataSource(informe.InfRangoMonedaCotizacion(Label2.Text, Label4.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, condicion))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    ''' <summary>
    ''' A currency range is checked only when neither combo is on the blank code-0 entry. It
    ''' compares the displayed numbers as strings, the same ordering the NUMMONEDA filter uses.
    ''' Dates are compared as dates when both are filled in. On failure, focus goes to the "to"
    ''' control.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If FlatComboBox1.SelectedValue <> 0 And FlatComboBox2.SelectedValue <> 0 Then
            If FlatComboBox1.Text > FlatComboBox2.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                FlatComboBox2.Focus()
                Return False
            End If
        End If
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha desde debe ser Menor")
                Fecha2.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Every clause starts with "AND", so the fragment can be appended to an existing WHERE. Quotes
    ''' are doubled before the text is embedded. For example, currencies "01" and "05" give "AND
    ''' M.NUMMONEDA &gt;= '01' AND M.NUMMONEDA &lt;= '05' ".
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        If FlatComboBox1.SelectedValue <> 0 And FlatComboBox2.SelectedValue <> 0 Then
            condicion = condicion & "AND M.NUMMONEDA >= '" & FlatComboBox1.Text.Replace("'", "''") & "' AND M.NUMMONEDA <= '" & FlatComboBox2.Text.Replace("'", "''") & "' "
        End If
        ' Only the lower bound is set, because the second combo is on the blank entry.
        If FlatComboBox1.SelectedValue <> 0 And FlatComboBox2.SelectedValue = 0 Then
            condicion = condicion & "AND M.NUMMONEDA >= '" & FlatComboBox1.Text.Replace("'", "''") & "'"
        End If
        If FlatComboBox1.SelectedValue = 0 And FlatComboBox2.SelectedValue <> 0 Then
            condicion = condicion & "AND M.NUMMONEDA <= '" & FlatComboBox2.Text.Replace("'", "''") & "' "
        End If
        ' Date strings are turned into values with CAST AS DATETIME. An empty field adds no bound
        ' on its side.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            condicion = condicion & "AND C.FECHAMOVIMIENTO >= CAST('" & Fecha1.FechaCadena.Replace("'", "''") & "' AS DATETIME) AND C.FECHAMOVIMIENTO <= CAST('" & Fecha2.FechaCadena.Replace("'", "''") & "' AS DATETIME) "
        End If
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena = "" Then
            condicion = condicion & "AND C.FECHAMOVIMIENTO >= CAST('" & Fecha1.FechaCadena.Replace("'", "''") & "' AS DATETIME) "
        End If
        If Fecha1.FechaCadena = "" And Fecha2.FechaCadena <> "" Then
            condicion = condicion & "AND C.FECHAMOVIMIENTO <= CAST('" & Fecha2.FechaCadena.Replace("'", "''") & "' AS DATETIME) "
        End If
    End Sub

End Class
