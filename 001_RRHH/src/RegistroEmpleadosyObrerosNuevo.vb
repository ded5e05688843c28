' Windows form that collects a year, a semester, a branch-number range and an employer number,
' then exports the matching staff register to a new Excel workbook saved to a file the user picks.
' On load, Limpiar binds the employer combo through CargarCombo, Texto sets captions and hooks
' Escape, and Configuraciones restores window state and gradient colours from ElriVo.xml. The
' field-by-field handlers add '*' shortcuts, Enter and arrow navigation and branch descriptions.
' Pressing Mostrar runs Validaciones, then ArmarCondicion fills the shared condiciones field,
' which InformeExcel passes to the report query before CreaObjetoExcel writes the rows. On close,
' the current window state and picker colours are written back to the same XML file.
Option Explicit On
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports SentEmpleado.Empleado
Imports System.Reflection.Assembly
Imports System.Security.Permissions
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
''' <summary>
''' Payroll screen that exports the register of employees and workers for a year and branch range to
''' Excel, and keeps its window state and gradient colours in the shared ElriVo.xml.
''' </summary>
Public Class RegistroEmpleadosyObrerosNuevo
    Inherits System.Windows.Forms.Form
    Dim i As Integer
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' SQL fragment built by ArmarCondicion and handed to the report query by InformeExcel. It is
    ''' reset to empty on each build, so with no branch bounds the query gets no extra filter.
    ''' </summary>
    Dim condiciones As String = ""
    ''' <summary>
    ''' Set by a right click on cmdMostrar: 1 when the user answers "2", otherwise 0.
    ''' </summary>
    Dim Tipo As Integer = 0
    Private SentEmpleado As New SentEmpleado.Empleado
    ''' <summary>
    ''' Table bound to FlatComboBox1. CargarCombo replaces it with a fresh result on every reload.
    ''' </summary>
    Private dt As New DataTable("PATRONAL")
    ''' <summary>
    ''' Shared by both colour pickers. Refresh repaints the whole form, so OnPaintBackground redraws
    ''' the gradient with the colour just chosen.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        ' Colour names of the last change are kept, for example "Ivory" or "DarkSeaGreen".
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' The base method is not called, so the gradient is the entire background. ForwardDiagonal
    ''' runs from the top-left picker's colour to the bottom-right picker's colour.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim Pincel As Brush = Nothing
        Try
            ' Any exception from building the brush or filling is swallowed, so a failed paint
            ' leaves the background undrawn instead of stopping the form. An example is an empty
            ' client rectangle, which the gradient brush constructor does not accept.
            Try
                Pincel = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
                e.Graphics.FillRectangle(Pincel, Me.ClientRectangle)
            Catch ex As Exception
            End Try
        Finally
            ' The null check covers the case where the brush constructor threw and nothing was
            ' assigned.
            If Pincel IsNot Nothing Then Pincel.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is sized to the whole client area. Repainting everything on resize keeps it
    ''' continuous, instead of drawing only the newly exposed strip with the new proportions.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml next to the executing assembly. The file must exist and contain
    ''' configuration/Usuario, or Load or the For Each throws. Each add element must carry both key
    ''' and value attributes, since a missing one makes GetNamedItem return Nothing.
    ''' </summary>
    Private Sub Configuraciones()
        ' The folder of the executing assembly is used, not the working directory, so the same
        ' ElriVo.xml is found wherever the program is started from.
        Dim config As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Ruta As String = config.Location
        Dim Directorio As String = System.IO.Path.GetDirectoryName(Ruta)
        Dim ArchivoConfig As System.IO.FileInfo = New System.IO.FileInfo(Directorio & "\ElriVo.xml")
        Dim BaseXml As XmlDocument = New XmlDocument()
        BaseXml.Load(ArchivoConfig.FullName)
        Dim daConfiguracion As XmlNode
        ' Non-element children such as XML comments have names like "#comment", so the "add" test
        ' skips them.
        For Each daConfiguracion In BaseXml("configuration")("Usuario")
            If daConfiguracion.Name = "add" Then
                ' The entry whose key is exactly the form's Name holds the window state: "1"
                ' maximises, and any other value restores Normal.
                If daConfiguracion.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If daConfiguracion.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else : Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' Colour keys are the form's Name with "Color1" or "Color2" appended. The stored
                ' text is a colour name, as written by _Closing from Color.Name.
                If daConfiguracion.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(daConfiguracion.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If daConfiguracion.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(daConfiguracion.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reloads the file from disk rather than reusing what Configuraciones read, then overwrites
    ''' only the values of add elements that already exist. A key missing from the file is never
    ''' created, so that setting is simply not persisted.
    ''' </summary>
    Private Sub _Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim config As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Ruta As String = config.Location
        Dim Directorio As String = System.IO.Path.GetDirectoryName(Ruta)
        Dim ArchivoConfig As System.IO.FileInfo = New System.IO.FileInfo(Directorio & "\ElriVo.xml")
        Dim BaseXml As XmlDocument = New XmlDocument()
        BaseXml.Load(ArchivoConfig.FullName)
        Dim daConfiguracion As XmlNode
        For Each daConfiguracion In BaseXml("configuration")("Usuario")
            If daConfiguracion.Name = "add" Then
                If daConfiguracion.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Normal and Minimized are both stored as "0", so a form closed while
                    ' minimised reopens in Normal state.
                    If Me.WindowState = FormWindowState.Maximized Then
                        daConfiguracion.Attributes.GetNamedItem("value").Value = "1"
                    Else : daConfiguracion.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If daConfiguracion.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    daConfiguracion.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If daConfiguracion.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    daConfiguracion.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' Save rewrites the whole file. A read-only or locked file makes it throw inside the
        ' Closing handler.
        BaseXml.Save(ArchivoConfig.FullName)
    End Sub
    ''' <summary>
    ''' Hooked to the form's KeyPress by Texto. Code 27 is Escape.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Fetches the employer rows for the current company code. The combo shows NUMPATRONAL and
    ''' keeps CODSUCURSAL as its value, but InformeExcel sends the displayed text.
    ''' </summary>
    Private Sub CargarCombo()
        dt.Rows.Clear()
        dt = SentEmpleado.SucursalPatronal(EmpCodigo, 0)
        ' On an empty result the combo stays unbound, since Limpiar already cleared it, and no
        ' employer number is offered.
        If dt.Rows.Count > 0 Then
            FlatComboBox1.DataSource = dt
            FlatComboBox1.DisplayMember = "NUMPATRONAL"
            FlatComboBox1.ValueMember = "CODSUCURSAL"
        End If
    End Sub
    ''' <summary>
    ''' Resets every criterion to its start state, with the signature box checked, and leaves focus
    ''' on the year.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        Label12.Text = ""
        Label13.Text = ""
        CheckBox1.Checked = True
        ' DataSource must be cleared before Items.Clear, because a data-bound ComboBox does not
        ' allow its Items to be changed.
        FlatComboBox1.DataSource = Nothing
        FlatComboBox1.Items.Clear()
        CargarCombo()
        TextBox1.Focus()
    End Sub
    Private Sub Texto()
        Label1.Text = "Año"
        Label16.Text = "Semestre (1) (2)"
        Label8.Text = "Desde Sucursal"
        Label9.Text = "Hasta Sucursal"
        Label45.Text = "Número Patronal"
        CheckBox1.Text = "Con Firma"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters: Limpiar binds the combo before anything reads it. Texto runs only here, so
    ''' the Escape handler is added once. Configuraciones runs last, so the saved window state and
    ''' colours win over designer defaults.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Allowed keys are digits, '*', Enter (13) and Backspace (8). Any other key zeroes
        ' KeyAscii and is swallowed below.
        Dim claves As Object = "0123456789*" & Chr(13) & Chr(8)
        If InStr(claves, e.KeyChar, CompareMethod.Binary) = 0 Then KeyAscii = 0
        If KeyAscii = 13 Then TextBox2.Focus()
        ' '*' (42) writes the current four-digit year and swallows the asterisk itself, so it
        ' never lands in the text.
        If KeyAscii = 42 Then
            TextBox1.Text = Now.Year
            Mensaje("Año Actual")
            e.Handled = True
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Only '1', '2', '*', Enter and Backspace are let through, which keeps the semester to one
        ' of the two values when typed.
        Dim claves As Object = "12" & "*" & Chr(13) & Chr(8)
        If InStr(claves, e.KeyChar, CompareMethod.Binary) = 0 Then KeyAscii = 0
        If KeyAscii = 13 Then TextBox5.Focus()
        If KeyAscii = 42 Then
            ' '*' picks the semester from the current month: month 3 gives 1, and month 9 gives 2.
            If Now.Month <= 6 Then
                TextBox2.Text = 1
            Else : TextBox2.Text = 2
            End If
            e.Handled = True
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' No character filter is applied here, so any branch text can be typed. '*' opens the branch
    ''' lookup instead.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then TextBox6.Focus()
        If KeyAscii = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal")
            ' Val gives 0 for an empty or non-numeric key, so a lookup that yields no key leaves
            ' the box and label unchanged.
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            ' The box receives the branch number, while the description is fetched by the branch
            ' key. A returned "0" is treated as "no description" and blanked.
            TextBox5.Text = Campo_numero_tablas
            Label12.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            If Label12.Text = "0" Then Label12.Text = ""
            e.Handled = True
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then cmdMostrar.Focus()
        ' Same lookup flow as TextBox5, but it fills the upper bound and its label, Label13.
        If KeyAscii = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox6.Text = Campo_numero_tablas
            Label13.Text = funcion.Descripcion_Tabla("RTRIM(DESSUCURSAL)", "SUCURSAL", "CODSUCURSAL", Val(Campo_clave_tablas), EmpCodigo)
            If Label13.Text = "0" Then Label13.Text = ""
            e.Handled = True
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' The four boxes form a ring: Down goes 1→2→5→6→1 and Up goes the reverse way. Marking the key
    ''' handled keeps the arrow from acting inside the box.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Runs after focus leaves the box with its value accepted. descripcion_rango receives the box
    ''' and its label, and whatever text it returns is shown through Mensaje.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label12, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, which shows a message, moves focus to the
    ''' offending box and returns False. Only a True result lets cmdMostrar build the condition and
    ''' export.
    ''' </summary>
    Function Validaciones() As Boolean
        Dim FImprimir As Date
        If TextBox1.Text.Trim.Length = 0 Then
            Mensaje("Especifique el Año...")
            TextBox1.Focus()
            Return False
        ElseIf IsDate("01/01/" & TextBox1.Text) Then
            FImprimir = CDate("01/01/" & TextBox1.Text)
        End If
        If Not IsDate("01/01/" & TextBox1.Text) Then
            Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If
        ' A three-digit entry such as "999" is refused here whatever the date check said. One- and
        ' two-digit years are not refused by this step.
        If TextBox1.Text.Trim.Length = 3 Then
            Mensaje("Año no válido...")
            TextBox1.Focus()
            Return False
        End If
        ' The order of the range is checked only when both bounds are filled. If both are numeric
        ' they are compared as numbers, so "9" to "10" is accepted.
        If TextBox5.Text.Trim.Length <> 0 And TextBox6.Text.Trim.Length <> 0 Then
            If IsNumeric(TextBox5.Text) And IsNumeric(TextBox6.Text) Then
                If Val(TextBox5.Text) > Val(TextBox6.Text) Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox6.Focus()
                    Return False
                End If
            Else
                ' Mixed or non-numeric bounds are compared as text: "B" to "A" is refused with
                ' focus on the lower bound, while the numeric branch above focuses the upper
                ' bound.
                If TextBox5.Text > TextBox6.Text Then
                    Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                    TextBox5.Focus()
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds a filter on SS.NUMSUCURSAL from whichever bounds are filled. Each bound is quoted as
    ''' a literal with apostrophes doubled. For example, 3 and 7 give " AND SS.NUMSUCURSAL &gt;='3'
    ''' AND SS.NUMSUCURSAL &lt;='7'".
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciones = ""
        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length > 0 Then
            condiciones = condiciones + " AND SS.NUMSUCURSAL >='" + TextBox5.Text.Trim.Replace("'", "''") + "' AND SS.NUMSUCURSAL <='" + TextBox6.Text.Trim.Replace("'", "''") + "'"
        End If
        ' Only the upper bound is filled, so only a <= clause is added. The case below adds only a
        ' >= clause, and with both empty the fragment stays "".
        If TextBox5.Text.Trim.Length = 0 And TextBox6.Text.Trim.Length > 0 Then
            condiciones = condiciones + " AND SS.NUMSUCURSAL <='" + TextBox6.Text.Trim.Replace("'", "''") + "'"
        End If
        If TextBox5.Text.Trim.Length > 0 And TextBox6.Text.Trim.Length = 0 Then
            condiciones = condiciones + " AND SS.NUMSUCURSAL >='" + TextBox5.Text.Trim.Replace("'", "''") + "'"
        End If
    End Sub

    ''' <summary>
    ''' Validation must pass before the condition is built, and the condition must be built before
    ''' the export, because the export reads condiciones.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            ArmarCondicion()
            infRegistroEmpleado()
        End If
    End Sub
    ''' <summary>
    ''' Reached only after valid criteria. It ends by calling InformeExcel, which reads the form
    ''' again and does the query and the workbook.
    ''' </summary>
    Private Sub infRegistroEmpleado()
        Ver = New VerInformes
        Dim semestre As Integer = 0
        If TextBox2.Text <> "" Then
            semestre = CInt(TextBox2.Text)
        End If
        Dim firma As Integer
        ' A checked box gives 1 and an unchecked box gives 0.
        If CheckBox1.Checked = True Then firma = 1 Else firma = 0
        InformeExcel()
    End Sub

    Private Sub InformeExcel()
        Dim fileName As String = ""
        ' Cancelling the save dialog leaves fileName empty, which shows a message and skips both
        ' the query and Excel.
        If dlExportar.ShowDialog = Windows.Forms.DialogResult.OK Then
            fileName = dlExportar.FileName
        End If
        If fileName = "" Then
            Mensaje("No ha Seleccionado directorio para exportar")
        Else
            Dim dsEx As New DataSet
            Dim semestre As Integer = 0
            If TextBox2.Text <> "" Then semestre = CInt(TextBox2.Text)
            ' Arguments, in order: the combo's displayed employer number, the year (digits only
            ' after Validaciones), the semester (0 when blank), two zeros, and the branch filter.
            ' The result must hold a table named Detalle.
            dsEx = informe.infRegistroEmpleadosNUEVO(FlatComboBox1.Text.Trim, CInt(TextBox1.Text), semestre, 0, 0, condiciones)
            CreaObjetoExcel(dsEx, fileName)
        End If
    End Sub

    ''' <summary>
    ''' Starts Excel, fills one worksheet from the Detalle view, shows Excel and saves the sheet to
    ''' fileName. Table lookups use both "Detalle" and "detalle", and a DataSet resolves both to the
    ''' same table when no two tables differ only by case.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim dt As New DataTable
        ' CreateObject starts Excel through COM by its ProgID, so it throws when Excel is not
        ' installed or not registered.
        Dim oApp As Excel.Application = CreateObject("Excel.Application")
        Dim oBook As Excel.Workbook = oApp.Workbooks.Add
        Dim oSheet As Excel.Worksheet = oBook.Worksheets(1)
        Dim CantReg As Long = 0
        ' Regis is incremented before each write, so the first record lands on row 2 below the
        ' header and the third record on row 4.
        Dim Regis As Long = 1

        ' Campo27 fills column D (APELLIDO), so the rows come out ordered by that column.
        dsEx.Tables("Detalle").DefaultView.Sort = "Campo27"
        ' Con esto aplicamos el ordenamiento a la presentacion
        For CantReg = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            Regis = Regis + 1

            ' Row 1 is rewritten with the same header on every pass of the loop. With zero records
            ' the loop body never runs, and the saved sheet has no header row at all.
            oSheet.Cells(1, 1) = "NROPATRONAL"
            oSheet.Cells(1, 1).Font.Bold = True
            oSheet.Cells(1, 1).Font.Name = "Arial"
            oSheet.Cells(1, 1).Font.Size = 8
            oSheet.Range("A1", "A1").MergeCells = True
            oSheet.Range("A1", "A1").MergeCells = True
            oSheet.Range("A1", "A1").WrapText = True
            oSheet.Range("A1", "A1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("A1", "A1").VerticalAlignment = Excel.Constants.xlCenter
            ' Setting ColumnWidth through a single cell resizes the whole column.
            oSheet.Cells(1, 1).ColumnWidth = 12

            oSheet.Cells(1, 2) = "DOCUMENTO"
            oSheet.Cells(1, 2).Font.Bold = True
            oSheet.Cells(1, 2).Font.Name = "Arial"
            oSheet.Cells(1, 2).Font.Size = 8
            oSheet.Range("B1", "B1").MergeCells = True
            oSheet.Range("B1", "B1").MergeCells = True
            oSheet.Range("B1", "B1").WrapText = True
            oSheet.Range("B1", "B1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("B1", "B1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 2).ColumnWidth = 10

            oSheet.Cells(1, 3) = "NOMBRE"
            oSheet.Cells(1, 3).Font.Bold = True
            oSheet.Cells(1, 3).Font.Name = "Arial"
            oSheet.Cells(1, 3).Font.Size = 8
            oSheet.Range("C1", "C1").MergeCells = True
            oSheet.Range("C1", "C1").MergeCells = True
            oSheet.Range("C1", "C1").WrapText = True
            oSheet.Range("C1", "C1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("C1", "C1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 3).ColumnWidth = 25

            oSheet.Cells(1, 4) = "APELLIDO"
            oSheet.Cells(1, 4).Font.Bold = True
            oSheet.Cells(1, 4).Font.Name = "Arial"
            oSheet.Cells(1, 4).Font.Size = 8
            oSheet.Range("D1", "D1").MergeCells = True
            oSheet.Range("D1", "D1").MergeCells = True
            oSheet.Range("D1", "D1").WrapText = True
            oSheet.Range("D1", "D1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("D1", "D1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 4).ColumnWidth = 25

            oSheet.Cells(1, 5) = "SEXO"
            oSheet.Cells(1, 5).Font.Bold = True
            oSheet.Cells(1, 5).Font.Name = "Arial"
            oSheet.Cells(1, 5).Font.Size = 8
            oSheet.Range("E1", "E1").MergeCells = True
            oSheet.Range("E1", "E1").MergeCells = True
            oSheet.Range("E1", "E1").WrapText = True
            oSheet.Range("E1", "E1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("E1", "E1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 5).ColumnWidth = 8

            oSheet.Cells(1, 6) = "ESTADOCIVIL"
            oSheet.Cells(1, 6).Font.Bold = True
            oSheet.Cells(1, 6).Font.Name = "Arial"
            oSheet.Cells(1, 6).Font.Size = 8
            oSheet.Range("F1", "F1").MergeCells = True
            oSheet.Range("F1", "F1").MergeCells = True
            oSheet.Range("F1", "F1").WrapText = True
            oSheet.Range("F1", "F1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("F1", "F1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 6).ColumnWidth = 12

            oSheet.Cells(1, 7) = "FECHANAC"
            oSheet.Cells(1, 7).Font.Bold = True
            oSheet.Cells(1, 7).Font.Name = "Arial"
            oSheet.Cells(1, 7).Font.Size = 8
            oSheet.Range("G1", "G1").MergeCells = True
            oSheet.Range("G1", "G1").MergeCells = True
            oSheet.Range("G1", "G1").WrapText = True
            oSheet.Range("G1", "G1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("G1", "G1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 7).ColumnWidth = 12

            oSheet.Cells(1, 8) = "NACIONALIDAD"
            oSheet.Cells(1, 8).Font.Bold = True
            oSheet.Cells(1, 8).Font.Name = "Arial"
            oSheet.Cells(1, 8).Font.Size = 8
            oSheet.Range("H1", "H1").MergeCells = True
            oSheet.Range("H1", "H1").MergeCells = True
            oSheet.Range("H1", "H1").WrapText = True
            oSheet.Range("H1", "H1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("H1", "H1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 8).ColumnWidth = 15

            oSheet.Cells(1, 9) = "DOMICILIO"
            oSheet.Cells(1, 9).Font.Bold = True
            oSheet.Cells(1, 9).Font.Name = "Arial"
            oSheet.Cells(1, 9).Font.Size = 8
            oSheet.Range("I1", "I1").MergeCells = True
            oSheet.Range("I1", "I1").MergeCells = True
            oSheet.Range("I1", "I1").WrapText = True
            oSheet.Range("I1", "I1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("I1", "I1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 9).ColumnWidth = 40

            oSheet.Cells(1, 10) = "FECHANACMENOR"
            oSheet.Cells(1, 10).Font.Bold = True
            oSheet.Cells(1, 10).Font.Name = "Arial"
            oSheet.Cells(1, 10).Font.Size = 8
            oSheet.Range("J1", "J1").MergeCells = True
            oSheet.Range("J1", "J1").MergeCells = True
            oSheet.Range("J1", "J1").WrapText = True
            oSheet.Range("J1", "J1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("J1", "J1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 10).ColumnWidth = 15

            oSheet.Cells(1, 11) = "HIJOSMENORES"
            oSheet.Cells(1, 11).Font.Bold = True
            oSheet.Cells(1, 11).Font.Name = "Arial"
            oSheet.Cells(1, 11).Font.Size = 8
            oSheet.Range("K1", "K1").MergeCells = True
            oSheet.Range("K1", "K1").MergeCells = True
            oSheet.Range("K1", "K1").WrapText = True
            oSheet.Range("K1", "K1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("K1", "K1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 11).ColumnWidth = 15

            oSheet.Cells(1, 12) = "CARGO"
            oSheet.Cells(1, 12).Font.Bold = True
            oSheet.Cells(1, 12).Font.Name = "Arial"
            oSheet.Cells(1, 12).Font.Size = 8
            oSheet.Range("L1", "L1").MergeCells = True
            oSheet.Range("L1", "L1").MergeCells = True
            oSheet.Range("L1", "L1").WrapText = True
            oSheet.Range("L1", "L1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("L1", "L1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 12).ColumnWidth = 20

            oSheet.Cells(1, 13) = "PROFESION"
            oSheet.Cells(1, 13).Font.Bold = True
            oSheet.Cells(1, 13).Font.Name = "Arial"
            oSheet.Cells(1, 13).Font.Size = 8
            oSheet.Range("M1", "M1").MergeCells = True
            oSheet.Range("M1", "M1").MergeCells = True
            oSheet.Range("M1", "M1").WrapText = True
            oSheet.Range("M1", "M1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("M1", "M1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 13).ColumnWidth = 20

            oSheet.Cells(1, 14) = "FECHAENTRADA"
            oSheet.Cells(1, 14).Font.Bold = True
            oSheet.Cells(1, 14).Font.Name = "Arial"
            oSheet.Cells(1, 14).Font.Size = 8
            oSheet.Range("N1", "N1").MergeCells = True
            oSheet.Range("N1", "N1").MergeCells = True
            oSheet.Range("N6", "N1").WrapText = True
            oSheet.Range("N1", "N1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("N1", "N1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 14).ColumnWidth = 14

            oSheet.Cells(1, 15) = "HORARIOTRABAJO"
            oSheet.Cells(1, 15).Font.Bold = True
            oSheet.Cells(1, 15).Font.Name = "Arial"
            oSheet.Cells(1, 15).Font.Size = 8
            oSheet.Range("O1", "O1").MergeCells = True
            oSheet.Range("O1", "O1").MergeCells = True
            oSheet.Range("O6", "O1").WrapText = True
            oSheet.Range("O1", "O1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("O1", "O1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 15).ColumnWidth = 15

            oSheet.Cells(1, 16) = "MENORESCAPA"
            oSheet.Cells(1, 16).Font.Bold = True
            oSheet.Cells(1, 16).Font.Name = "Arial"
            oSheet.Cells(1, 16).Font.Size = 8
            oSheet.Range("P1", "P1").MergeCells = True
            oSheet.Range("P1", "P1").MergeCells = True
            oSheet.Range("P1", "P1").WrapText = True
            oSheet.Range("P1", "P1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("P1", "P1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 16).ColumnWidth = 15

            oSheet.Cells(1, 17) = "MENORESESCOLAR"
            oSheet.Cells(1, 17).Font.Bold = True
            oSheet.Cells(1, 17).Font.Name = "Arial"
            oSheet.Cells(1, 17).Font.Size = 8
            oSheet.Range("Q1", "Q1").MergeCells = True
            oSheet.Range("Q1", "Q1").MergeCells = True
            oSheet.Range("Q1", "Q1").WrapText = True
            oSheet.Range("Q1", "Q1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("Q1", "Q1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 17).ColumnWidth = 15

            oSheet.Cells(1, 18) = "FECHASALIDA"
            oSheet.Cells(1, 18).Font.Bold = True
            oSheet.Cells(1, 18).Font.Name = "Arial"
            oSheet.Cells(1, 18).Font.Size = 8
            oSheet.Range("R1", "R1").MergeCells = True
            oSheet.Range("R1", "R1").MergeCells = True
            oSheet.Range("R1", "R1").WrapText = True
            oSheet.Range("R1", "R1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("R1", "R1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 18).ColumnWidth = 12

            oSheet.Cells(1, 19) = "MOTIVOSALIDA"
            oSheet.Cells(1, 19).Font.Bold = True
            oSheet.Cells(1, 19).Font.Name = "Arial"
            oSheet.Cells(1, 19).Font.Size = 8
            oSheet.Range("S1", "S1").MergeCells = True
            oSheet.Range("S1", "S1").MergeCells = True
            oSheet.Range("S1", "S1").WrapText = True
            oSheet.Range("S1", "S1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("S1", "S1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 19).ColumnWidth = 30

            oSheet.Cells(1, 20) = "ESTADO"
            oSheet.Cells(1, 20).Font.Bold = True
            oSheet.Cells(1, 20).Font.Name = "Arial"
            oSheet.Cells(1, 20).Font.Size = 8
            oSheet.Range("T1", "T1").MergeCells = True
            oSheet.Range("T1", "T1").MergeCells = True
            oSheet.Range("T1", "T1").WrapText = True
            oSheet.Range("T1", "T1").HorizontalAlignment = Excel.Constants.xlCenter
            oSheet.Range("T1", "T1").VerticalAlignment = Excel.Constants.xlCenter
            oSheet.Cells(1, 20).ColumnWidth = 7

            ' Field-to-column mapping for one record. Columns A–C take Campo19, Campo1 and Campo2;
            ' D takes the sort key Campo27; the rest follow the header order down to S, which
            ' takes Campo14.
            oSheet.Cells(Regis, 1) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo19")
            oSheet.Cells(Regis, 1).Font.Name = "Calibri"
            oSheet.Cells(Regis, 1).Font.Size = 8
            oSheet.Cells(Regis, 2) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo1")
            oSheet.Cells(Regis, 2).Font.Name = "Calibri"
            oSheet.Cells(Regis, 2).Font.Size = 8
            oSheet.Cells(Regis, 3) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo2")
            oSheet.Cells(Regis, 3).Font.Name = "Calibri"
            oSheet.Cells(Regis, 3).Font.Size = 8
            oSheet.Cells(Regis, 4) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo27")
            oSheet.Cells(Regis, 4).Font.Name = "Calibri"
            oSheet.Cells(Regis, 4).Font.Size = 8
            oSheet.Cells(Regis, 5) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo10")
            oSheet.Cells(Regis, 5).Font.Name = "Calibri"
            oSheet.Cells(Regis, 5).Font.Size = 8
            oSheet.Cells(Regis, 6) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo5")
            oSheet.Cells(Regis, 6).Font.Name = "Calibri"
            oSheet.Cells(Regis, 6).Font.Size = 8
            oSheet.Cells(Regis, 7) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo23")
            oSheet.Cells(Regis, 7).Font.Name = "Calibri"
            oSheet.Cells(Regis, 7).Font.Size = 8
            ' The date format is applied to both the cell and the whole of column G, so later rows
            ' are formatted before they are written.
            oSheet.Range("G" & Regis, "G" & Regis).NumberFormat = "yyyy-mm-dd"
            CType(oSheet.Cells(Regis, 7), Excel.Range).EntireColumn.NumberFormat = "yyyy-mm-dd"
            oSheet.Cells(Regis, 8) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo4")
            oSheet.Cells(Regis, 8).Font.Name = "Calibri"
            oSheet.Cells(Regis, 8).Font.Size = 8
            oSheet.Cells(Regis, 9) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo3")
            oSheet.Cells(Regis, 9).Font.Name = "Calibri"
            oSheet.Cells(Regis, 9).Font.Size = 8
            ' The range spans from the current row to row 9, so its size depends on the row. Regis
            ' 2 covers I2:I9, and Regis 12 covers I9:I12.
            oSheet.Range("I" & Regis, "I9").WrapText = True
            oSheet.Range("I" & Regis, "I9").HorizontalAlignment = Excel.Constants.xlLeft
            ' "@" is Excel's Text format, applied to the address column so it is not reinterpreted
            ' as a number or date.
            oSheet.Range("I" & Regis, "I" & Regis).NumberFormat = "@"
            CType(oSheet.Cells(Regis, 9), Excel.Range).EntireColumn.NumberFormat = "@"
            oSheet.Cells(Regis, 10) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo6")
            oSheet.Cells(Regis, 10).Font.Name = "Calibri"
            oSheet.Cells(Regis, 10).Font.Size = 8
            ' Column K takes the numeric field Numero3 rather than a Campo field.
            oSheet.Cells(Regis, 11) = dsEx.Tables("detalle").DefaultView(CantReg)("Numero3")
            oSheet.Cells(Regis, 11).Font.Name = "Calibri"
            oSheet.Cells(Regis, 11).Font.Size = 8
            oSheet.Cells(Regis, 12) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo12")
            oSheet.Cells(Regis, 12).Font.Name = "Calibri"
            oSheet.Cells(Regis, 12).Font.Size = 8
            oSheet.Cells(Regis, 13) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo11")
            oSheet.Cells(Regis, 13).Font.Name = "Calibri"
            oSheet.Cells(Regis, 13).Font.Size = 8
            oSheet.Cells(Regis, 14) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo15")
            oSheet.Cells(Regis, 14).Font.Name = "Calibri"
            oSheet.Cells(Regis, 14).Font.Size = 8
            oSheet.Range("N" & Regis, "N" & Regis).NumberFormat = "yyyy-mm-dd"
            CType(oSheet.Cells(Regis, 14), Excel.Range).EntireColumn.NumberFormat = "yyyy-mm-dd"
            oSheet.Cells(Regis, 15) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo9")
            oSheet.Cells(Regis, 15).Font.Name = "Calibri"
            oSheet.Cells(Regis, 15).Font.Size = 8
            oSheet.Cells(Regis, 16) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo8")
            oSheet.Cells(Regis, 16).Font.Name = "Calibri"
            oSheet.Cells(Regis, 16).Font.Size = 8
            oSheet.Cells(Regis, 17) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo7")
            oSheet.Cells(Regis, 17).Font.Name = "Calibri"
            oSheet.Cells(Regis, 17).Font.Size = 8
            oSheet.Cells(Regis, 18) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo13")
            oSheet.Cells(Regis, 18).Font.Name = "Calibri"
            oSheet.Cells(Regis, 18).Font.Size = 8
            oSheet.Range("R" & Regis, "R18").WrapText = True
            oSheet.Range("R" & Regis, "R18").HorizontalAlignment = Excel.Constants.xlLeft
            CType(oSheet.Cells(Regis, 18), Excel.Range).EntireColumn.NumberFormat = "yyyy-mm-dd"
            CType(oSheet.Cells(Regis, 9), Excel.Range).EntireColumn.NumberFormat = "@"
            oSheet.Cells(Regis, 19) = dsEx.Tables("detalle").DefaultView(CantReg)("Campo14")
            oSheet.Cells(Regis, 19).Font.Name = "Calibri"
            oSheet.Cells(Regis, 19).Font.Size = 8

        Next CantReg
        ' Excel is made visible before saving and this method does not close it, so the user is
        ' left looking at the saved workbook. SaveAs writes to the path chosen in InformeExcel.
        oSheet.Application.Visible = True
        oSheet.SaveAs(fileName)
    End Sub


    ''' <summary>
    ''' Only the right button opens the prompt. An answer of "2" sets Tipo to 1, and any other
    ''' answer, including an empty one from Cancel, sets it to 0.
    ''' </summary>
    Private Sub cmdMostrar_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim TipoNom2 As String
            TipoNom2 = InputBox("Ingrese el tipo de reporte" + vbCrLf + "1 Anual" + vbCrLf + "2 Exportar a Excel")
            If TipoNom2 = "2" Then
                Tipo = 1  'EXCEL
            Else : Tipo = 0
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
