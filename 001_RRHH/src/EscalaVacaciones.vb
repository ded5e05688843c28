' The form maintains vacation scales, where each record gives a range of years (Desde to Hasta)
' and a number of days (Días), with all reads and writes going through sentEscalaVacaciones for
' the company in EmpCodigo. Load sets up the fields, loads window state and gradient colours from
' ElriVo.xml, and fills dtCodigo with the record codes. Browsing moves the BindingContext position
' over dtCodigo, and AsignarDataBinds then copies the current code into NumericUpDown1.Tag and
' loads that record's values into the three numeric fields. Nuevo and Modificar switch the buttons
' into edit mode, and Grabar inserts or updates depending on the caption of cmdGrabar. The
' CargarDatos flag makes the next VerificarDatos reload the code list after any change, and
' Closing writes window state and colours back to the XML file.
Imports System.IO
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports MetroFramework
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.ComponentModel
Imports System.Configuration

Public Class EscalaVacaciones

#Region " Declaraciones Privadas " 'esta es una region
    ''' <summary>
    ''' Every insert, update, delete and lookup of scale records in this form goes through this
    ''' object.
    ''' </summary>
    Private sentEscalaVacaciones As New SentEscalaVacaciones.EscalaVacaciones()
    ''' <summary>
    ''' Starts True so that the first VerificarDatos call fills dtCodigo. Grabar, Cancelar and
    ''' Eliminar set it back to True so the next navigation reloads the list instead of using the
    ''' cached one.
    ''' </summary>
    Private CargarDatos As Boolean = True 'Variable para saber q cargar los datos q se encuentran en la parte de arriba
    ''' <summary>
    ''' Holds the CODVACACION of each record for the company, and its BindingContext position marks
    ''' the current record.
    ''' </summary>
    Private dtCodigo As DataTable 'En el código se quedan los detalles q tengo aqui para busqueda
    ''' <summary>
    ''' Holds the single record fetched for the current code, with columns DESDE, HASTA and
    ''' CANTIDADDIAS. It is replaced on each AsignarDataBinds or AsignarDataBindsBuscar call.
    ''' </summary>
    Private dtDescripcion As DataTable 'Variable para grabar mientras estoy grabando la descripcion
    Private Color1 As String
    Private Color2 As String
#End Region


#Region "Animacion de Cortina"

    Private Sub ColorChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Repaints the background with the new colours. The last colour names are kept.
        Me.Refresh()
        ' Color.Name gives a known colour name such as Red, or an eight-digit hex ARGB string for
        ' a colour without a name.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    'El Formulario llama al evento Paint para pintarse a si mismo.
    'No es posible personalizar la apariencia de un elemento a menos que
    'llamada al controlador de eventos para el evento Paint
    Protected Overrides Sub OnPaintBackground( _
    ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The base background paint is not called, so the gradient alone covers the client area,
        ' running diagonally from the top-left colour to the bottom-right one.
        Dim g As Graphics = e.Graphics
        Dim b As Brush

        ' LinearGradientBrush throws for a zero-width or zero-height rectangle, as when the form
        ' is minimized. The empty Catch leaves the background unpainted in that case instead of
        ' failing the paint.
        Try
            b = New LinearGradientBrush(Me.ClientRectangle, _
            TopLeftColor.Color, _
            BottomRightColor.Color, _
            LinearGradientMode.ForwardDiagonal)

            g.FillRectangle(b, Me.ClientRectangle)

        Catch
        Finally
            ' b stays Nothing when the brush constructor threw, so it is checked before disposing.
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub

    'Me.Refresh() - Conseuencia principal del método de OnPaintBackground

    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Without a full repaint, only the newly exposed area would be painted, and the gradient
        ' would no longer stretch across the whole new size.
        Me.Refresh()
    End Sub

#End Region

#Region "ConfiguracionesGenerales"


    ''' <summary>
    ''' Reads ElriVo.xml from the executable's folder. Under configuration/Usuario, the add entry
    ''' keyed by the form name holds "1" for maximized, and any other value gives Normal. The
    ''' entries keyed by form name plus Color1 or Color2 hold colour names. A missing file or node
    ''' throws here and stops the Load.
    ''' </summary>
    Private Sub Configuraciones()
        ''Carga configuraciones de los Usuarios
        Dim assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim path = assembly.Location
        Dim foldername = System.IO.Path.GetDirectoryName(path)
        Dim file As System.IO.FileInfo = New System.IO.FileInfo(foldername & "\ElriVo.xml")
        Dim xml As System.Xml.XmlDocument = New System.Xml.XmlDocument
        xml.Load(file.FullName)
        Dim element As System.Xml.XmlNode
        ' Child nodes other than add are skipped, but an add without a key or value attribute
        ' gives Nothing from GetNamedItem and throws on .Value.
        For Each element In xml.Item("configuration").Item("Usuario")
            If element.Name = "add" Then
                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If element.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Setting the picker colour raises ColorChanged, which is what fills Color1
                    ' and Color2.
                    Me.TopLeftColor.Color = ColorDesdeNombre(element.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(element.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only entries already in the file are updated, and keys missing from it are not added, so
    ''' nothing is saved for a form until its entries exist. Load or Save throws here if the file is
    ''' missing or cannot be written.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ''Guardamos las configuraciones de los usuarios
        Dim assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim path = assembly.Location
        Dim foldername = System.IO.Path.GetDirectoryName(path)
        Dim file As System.IO.FileInfo = New System.IO.FileInfo(foldername & "\ElriVo.xml")
        Dim xml As System.Xml.XmlDocument = New System.Xml.XmlDocument
        xml.Load(file.FullName)
        Dim element As System.Xml.XmlNode
        For Each element In xml.Item("configuration").Item("Usuario")
            If element.Name = "add" Then
                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Minimized is written as "0", so the form reopens Normal after closing while
                    ' minimized.
                    If Me.WindowState = FormWindowState.Maximized Then
                        element.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        element.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    element.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If element.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    element.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        xml.Save(file.FullName)
    End Sub

#End Region

#Region " Declaraciones Generales "

    ''' <summary>
    ''' Wired to the form's KeyPress in Texto. Asc of the Escape character is 27, which equals
    ''' Keys.Escape, so that key closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        If KeyAscii = Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Browse state: navigation, new, modify, delete, search and report are on, while save and
    ''' cancel are off. DeshabilitarBotones sets the exact opposite, so while editing the user can
    ''' only save or cancel.
    ''' </summary>
    Private Sub HabilitarBotones()

        cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
        cmdReporte.Enabled = True

    End Sub

    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
        cmdReporte.Enabled = False
    End Sub

    Private Sub VerificarDatos()

        ''Si cargar datos es verdadero me carga los datos de la siguiente forma, se fija si tiene algo en el datable
        If CargarDatos = True Then
            ' Texto must have created dtCodigo before this runs, since clearing a table that is
            ' Nothing would throw, and _Load calls Texto first for that reason.
            dtCodigo.Rows.Clear()
            dtCodigo = sentEscalaVacaciones.DsRecorrerCodigo(EmpCodigo)
            Call AsignarDataBinds()
            ' Later navigation reuses this list until something sets CargarDatos to True again.
            CargarDatos = False
        End If
    End Sub
    Private Sub Limpiar()
        ' Setting Text also raises ValueChanged for the first two fields, which empties their year
        ' labels.
        NumericUpDown1.Text = 0
        NumericUpDown2.Text = 0
        NumericUpDown3.Text = 0
        Label4.Text = ""
    End Sub

    Private Sub Texto()
        ' Both tables start empty so the Rows.Clear calls in VerificarDatos and AsignarDataBinds
        ' have an object to act on before the first fetch replaces them.
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")

        Label1.Text = "Desde"
        Label2.Text = "Hasta"
        Label3.Text = "Días"
        Label4.Text = ""
        Label5.Text = ""

        ' ReadOnly blocks typing in the text part, while the spin buttons still change Value.
        NumericUpDown1.ReadOnly = True
        NumericUpDown2.ReadOnly = True
        NumericUpDown3.ReadOnly = True

        cmdNuevo.Text = "&Nuevo"
        cmdModificar.Text = "&Modificar"
        cmdGrabar.Text = "&Grabar"
        cmdCancelar.Text = "&Cancelar"
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"

        Tool1.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Tool1.SetToolTip(cmdModificar, "Modifica un registro")
        Tool1.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Tool1.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")

        ' Texto is called once from _Load, so the handler is attached only once.
        AddHandler KeyPress, AddressOf Salir

    End Sub

#End Region


#Region " Acciones de los Botones "
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Ranges are set before any value is loaded, because binding a value outside Minimum and
        ' Maximum throws.
        NumericUpDown1.Minimum = 0
        NumericUpDown1.Maximum = 9998
        NumericUpDown2.Minimum = 0
        NumericUpDown2.Maximum = 9998
        NumericUpDown3.Minimum = 0
        NumericUpDown3.Maximum = 9998

        ' Order matters here: Texto creates the tables that VerificarDatos needs, and
        ' Configuraciones can throw, which would stop the remaining steps and leave the buttons
        ' and list unset.
        Call Limpiar()

        Call AsignarEventos(Me)
        Call Texto()
        Call Configuraciones()
        Call HabilitarBotones() 'Habilito los botones del Formulario
        Call VerificarDatos()

    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Call Nuevo()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Call Modificar()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Call Grabar()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Call Cancelar()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Call Eliminar()
    End Sub

    Private Sub cmdPrimero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Call Primero()
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Call Anterior()
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Call Siguiente()
    End Sub

    Private Sub cmdUltimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Call Ultimo()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Call Buscar()
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        Call infEscalaVacaciones()
    End Sub
#End Region

#Region " Procedimientos "

    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        NumericUpDown1.Focus()
    End Sub

    Private Sub Modificar()
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        NumericUpDown1.Focus()
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure. Desde and Hasta must be nonzero,
    ''' Desde may equal but not exceed Hasta (Desde 6 with Hasta 3 is rejected, while 5 to 5
    ''' passes), and Días must be nonzero.
    ''' </summary>
    Private Sub Grabar()

        If NumericUpDown1.Value = 0 Then
            Mensaje("Ingrese una Escala")
        Else
            If NumericUpDown2.Value = 0 Then
                Mensaje("Ingrese una Escala")
            Else
                If NumericUpDown1.Value > NumericUpDown2.Value Then
                    Mensaje("El hasta debe ser mayor al desde")
                Else
                    If NumericUpDown3.Value = 0 Then
                        Mensaje("Ingrese un día")
                    Else
                        ' The mode comes from the caption: "&Grabar" inserts, and "&Grabar Mod.",
                        ' set by Modificar, updates.
                        If cmdGrabar.Text = "&Grabar" Then
                            If sentEscalaVacaciones.Insertar(NumericUpDown1.Value, NumericUpDown2.Value, NumericUpDown3.Value, UsuCodigo, EmpCodigo) = True Then
                                Mensaje("Registro guardado correctamente")
                            Else
                                Mensaje("El registro no se ha guardado")
                                ' On failure the form stays in edit mode with the input kept, so
                                ' the user can correct it and save again.
                                Exit Sub
                            End If
                        Else
                            ' The record updated is the code held in NumericUpDown1.Tag, which was
                            ' set by AsignarDataBinds or Buscar.
                            If sentEscalaVacaciones.Modificar(Val(NumericUpDown1.Tag), NumericUpDown1.Value, NumericUpDown2.Value, NumericUpDown3.Value, UsuCodigo, EmpCodigo) = True Then
                                Mensaje("Registro Modificado")
                            Else
                                Mensaje("Registro No se Modifico")
                                Exit Sub
                            End If
                        End If
                        Call HabilitarBotones()
                        cmdNuevo.Focus()
                        CargarDatos = True 'Esto hay q hacerlo para que muestre todo bien cuando se da en el boton grabar
                        ' After an update the typed values stay on screen and only the caption is
                        ' reset. After an insert the fields are cleared, the list is reloaded, and
                        ' the last row is shown.
                        If cmdGrabar.Text = "&Grabar Mod." Then
                            cmdGrabar.Text = "&Grabar"
                        Else
                            Call Limpiar()
                            Call VerificarDatos()
                            ' VerificarDatos has already shown the row at the old position, so the
                            ' position is moved to the last row and that row is loaded again.
                            Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
                            Call AsignarDataBinds() 'Llamo porque le di digo id a verificar datos
                            'Digo id porque a parte la primera vez el load no me esta mostrando sino despues del primer grabar
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub Cancelar()
        Call HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True 'Esto hay q hacerlo para que muestre todo bien cuando se da en el boton grabar
        ' In edit mode the stored record is shown again. In new mode the fields are cleared and
        ' the list is reloaded.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            ' Tag is zero when no record was ever loaded, and then the edited values are left on
            ' screen.
            If Val(NumericUpDown1.Tag) <> 0 Then Call AsignarDataBindsBuscar(Val(NumericUpDown1.Tag))
        Else
            Call Limpiar()
            Call VerificarDatos()
        End If
    End Sub

    Private Sub Eliminar()
        ' Nothing is deleted while Desde is zero, as after Limpiar, which is taken to mean no
        ' record is shown.
        If NumericUpDown1.Value <> 0 Then
            Dim frm As New frmMensaje
            frm.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            frm.ShowDialog()
            If frm.DialogResult = Windows.Forms.DialogResult.Yes Then
                ' The code comes from Tag, and the three values shown are passed along with it.
                If sentEscalaVacaciones.Eliminar(Val(NumericUpDown1.Tag), NumericUpDown1.Value, NumericUpDown2.Value, NumericUpDown3.Value, UsuCodigo, EmpCodigo) = True Then ''Le paso el valor como parametro para borrar del datatable
                    Call Limpiar()
                    CargarDatos = True
                    Call VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            frm.Dispose()
        End If
        cmdNuevo.Focus()
    End Sub

    Private Sub Primero()
        ' VerificarDatos runs first so the position is applied to a current list whenever
        ' CargarDatos was set.
        Call VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        Call AsignarDataBinds() 'Le asigno las descripciones que tienen relacion con ese Tag
    End Sub
    Private Sub Anterior()
        Call VerificarDatos()
        ' CurrencyManager keeps Position within 0 and Count minus 1, so Anterior on the first row
        ' and Siguiente on the last row stay where they are.
        Me.BindingContext(dtCodigo).Position -= 1
        Call AsignarDataBinds() 'Le asigno las descripciones que tienen relacion con ese Tag
    End Sub

    Private Sub Siguiente()
        Call VerificarDatos()
        Me.BindingContext(dtCodigo).Position += 1
        Call AsignarDataBinds() 'Le asigno las descripciones que tienen relacion con ese Tag
    End Sub

    Private Sub Ultimo()
        Call VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        Call AsignarDataBinds() 'Le asigno las descripciones que tienen relacion con ese Tag
    End Sub

    Private Sub Buscar()
        ' The display expression builds text from each row, so a record with 15 days from 1 to 5
        ' years reads "15 Dias - 1 a 5 Años".
        Call Buscar_Tabla("ESCALAVACACIONES", "CAST(CANTIDADDIAS AS VARCHAR) +' Dias - ' + CAST(DESDE AS VARCHAR) +' a '+ CAST(HASTA AS VARCHAR) + ' Años'", "CODVACACION", "CANTIDADDIAS", "Buscar Escala de Vacación", "", "", "", "", "", "", "", "", "", "", "", "")
        ' A zero key leaves the current display unchanged.
        If Campo_clave_tablas <> 0 Then
            ' The found code goes into Tag so that Modificar and Eliminar act on it, but the
            ' position in dtCodigo is not moved.
            NumericUpDown1.Tag = Campo_clave_tablas
            Call AsignarDataBindsBuscar(Campo_clave_tablas)
        End If
    End Sub

#End Region
#Region " DataBinds "
    Private Sub LimpiarDatabinds()
        NumericUpDown1.DataBindings.Clear()
        NumericUpDown2.DataBindings.Clear()
        NumericUpDown3.DataBindings.Clear()

    End Sub
    ''' <summary>
    ''' Binding Tag to dtCodigo copies the CODVACACION of the current position into Tag, and that
    ''' code then fetches the record whose values are bound into the three fields. All bindings are
    ''' removed at the end, so the fields keep plain values and editing them never writes back to
    ''' either table.
    ''' </summary>
    Private Sub AsignarDataBinds()
        Call LimpiarDatabinds()
        NumericUpDown1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODVACACION"))

        ' The old table is cleared before being replaced, which needs dtDescripcion to exist, as
        ' Texto ensures.
        dtDescripcion.Rows.Clear()
        dtDescripcion = sentEscalaVacaciones.DsRecorrerDescripcion(Val(NumericUpDown1.Tag))
        NumericUpDown1.DataBindings.Add(New Binding("Value", dtDescripcion, "DESDE"))
        NumericUpDown2.DataBindings.Add(New Binding("Value", dtDescripcion, "HASTA"))
        NumericUpDown3.DataBindings.Add(New Binding("Value", dtDescripcion, "CANTIDADDIAS"))
        Call LimpiarDatabinds()
    End Sub
    ''' <summary>
    ''' Works like AsignarDataBinds but takes the code from the caller and does not touch Tag, so
    ''' Buscar and Cancelar set or keep Tag themselves.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        Call LimpiarDatabinds()

        dtDescripcion.Rows.Clear()
        dtDescripcion = sentEscalaVacaciones.DsRecorrerDescripcion(parametro)
        NumericUpDown1.DataBindings.Add(New Binding("Value", dtDescripcion, "DESDE"))
        NumericUpDown2.DataBindings.Add(New Binding("Value", dtDescripcion, "HASTA"))
        NumericUpDown3.DataBindings.Add(New Binding("Value", dtDescripcion, "CANTIDADDIAS"))
        Call LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Both labels are refreshed on either change, using the singular for 1 and the plural above
    ''' it: Desde 1 shows "Año", and Hasta 3 shows "Años".
    ''' </summary>
    Private Sub NumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged, NumericUpDown2.ValueChanged
        Dim numero = NumericUpDown1.Value
        Select Case numero
            Case Is = 0
                Label4.Text = ""
            Case Is = 1
                Label4.Text = "Año"
            Case Is > 1
                Label4.Text = "Años"
        End Select
        Dim numero2 = NumericUpDown2.Value
        Select Case numero2
            Case Is = 0
                Label5.Text = ""
            Case Is = 1
                Label5.Text = "Año"
            Case Is > 1
                Label5.Text = "Años"
        End Select

    End Sub

    Private Sub NumericUpDown1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumericUpDown1.KeyPress
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        ' Characters not found in StringCadena are marked handled and discarded. Enter (13) moves
        ' focus to Hasta only when StringCadena contains it, because otherwise it is discarded
        ' first.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                NumericUpDown2.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub NumericUpDown2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumericUpDown2.KeyPress
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        ' Same filter as the Desde field, with Enter moving on to Días.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                NumericUpDown3.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub NumericUpDown3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumericUpDown3.KeyPress
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                ' From the last field, Enter goes to Save while editing and to New in browse mode.
                If cmdGrabar.Enabled = True Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region
#Region "Reportes"
    ''' <summary>
    ''' Creates a new viewer and report on each call, feeds the report from
    ''' informe.infEscalaVacaciones(), hides the group tree, and shows the viewer maximized without
    ''' blocking this form.
    ''' </summary>
    Private Sub infEscalaVacaciones()
        Ver = New VerInformes()
        reporte = New Reportes.infEscalaVacaciones()
        reporte.SetDataSource(informe.infEscalaVacaciones())
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
#End Region

End Class
