' Maintains payment-type records for the current company: a code, a description, a ledger account
' and a default flag, with browse, search, insert, modify, delete and report actions. On Load the
' form styles its direct child controls, clears the inputs, sets captions, reads window state and
' gradient colours from ElriVo.xml, and fetches the list of record codes. On closing it writes the
' window state and colours back to that file. Navigation moves a position over the code list in
' ds, then fetches the full row into DsMover and copies its values into the inputs. The
' CargarDatos flag decides when the list is fetched again, and the caption of cmdGrabar decides
' whether a save inserts or modifies.
Imports System.Xml
Imports System.ComponentModel
Imports System.Reflection
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.IO

Public Class TipoPago
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every read and write on this form goes through this object: DsRecorrerCodigo,
    ''' DsRecorrerDescripcion, Insertar, Modificar and Eliminar.
    ''' </summary>
    Dim sentFormaPago As New SentTipoPago.TipoPagoProveedor
    Dim estado As Integer = 0
    ''' <summary>
    ''' True means VerificarDatos must fetch ds again before its next use. It starts True so Load
    ''' fetches the list. Grabar, Cancelar and Eliminar set it back to True so the list reflects
    ''' their changes.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Holds the company's list of codes in a table named "Table". The form's BindingContext
    ''' position over this list is the current record.
    ''' </summary>
    Dim ds As New DataSet
    ''' <summary>
    ''' Holds the single full row fetched for the current code. It is bound only long enough to copy
    ''' its values into the inputs.
    ''' </summary>
    Dim DsMover As New DataSet
    Dim codplancuenta As String
    ''' <summary>
    ''' ColorChanged updates color1 and color2 with the current colour names.
    ''' </summary>
    Dim color1 As String
    Dim color2 As String

    Dim codigo_contable As String
    Dim temp_Cuenta As String


    ''' <summary>
    ''' Also runs on Resize. Color.Name is kept.
    ''' </summary>
    Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize, BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Refresh repaints through OnPaintBackground, so the gradient follows the new colours or
        ' the new client size.
        Me.Refresh()
        color1 = Me.TopLeftColor.Color.Name.ToString
        color2 = Me.BottomRightColor.Color.Name.ToString

    End Sub
    ''' <summary>
    ''' Fills the client area with a gradient instead of a solid background. Any exception raised
    ''' while painting is swallowed, so a failed paint does not stop the form, and the brush is
    ''' disposed in Finally.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As System.Drawing.Brush
        Try
            ' ForwardDiagonal runs from the top-left corner to the bottom-right corner, which
            ' matches the two colour pickers.
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(brush, Me.ClientRectangle)

        Catch
        Finally

            If Not brush Is Nothing Then
                brush.Dispose()

            End If
        End Try
    End Sub

    ''' <summary>
    ''' A second handler on Resize, next to ColorChanged. Both call Refresh, so the gradient is
    ''' redrawn to fit the new rectangle.
    ''' </summary>
    Private Sub TipoPago_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml beside the executing assembly. The file must exist and contain
    ''' configuration/Usuario, or Load throws. A TipoPago value of "1" maximizes the form;
    ''' TipoPagoColor1 and TipoPagoColor2 are colour names for ColorDesdeNombre.
    ''' </summary>
    Sub Configuraciones()
        'Coloca el Status del form maximizado o Normal dependiendo del último estado antes del Cierre
        Dim assembly As Assembly
        ' The settings file is found next to the executing assembly, not in the working directory,
        ' so it does not matter where the program was launched from.
        assembly = assembly.GetExecutingAssembly
        Dim ruta As String = assembly.Location
        Dim RutaNueva As String = Path.GetDirectoryName(ruta)

        Dim fi As IO.FileInfo = New IO.FileInfo(RutaNueva + "\ElriVo.xml")
        Dim myXML As XmlDocument = New XmlDocument()
        myXML.Load(fi.FullName)

        ' Each child of Usuario is tested against all three keys on its own. Nodes not named "add"
        ' are skipped. Each "add" node must carry both a key attribute and a value attribute,
        ' because GetNamedItem returns Nothing for a missing one and reading .Value from it would
        ' throw.
        For Each nodo As XmlNode In myXML("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "TipoPago" Then
                    ' Any value other than "1", including "0" or an empty string, gives the normal
                    ' window state.
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
            End If
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "TipoPagoColor1" Then
                    ' TipoPago_Closing writes Color.Name into this entry, so that name is the
                    ' string passed to ColorDesdeNombre here.
                    Me.TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "TipoPagoColor2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If


        Next
    End Sub

    ''' <summary>
    ''' Only add entries that already exist are updated; missing keys are not created. The pickers'
    ''' current colours are written.
    ''' </summary>
    Private Sub TipoPago_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Al cerra el Form coloca en el Archivo ElriVo.Xml el status de la Ventana Maximizada o Normal 
        'y el color de fondo
        Dim assembly As Assembly
        ' The path is resolved the same way as in Configuraciones, so the read and the write use
        ' the same file.
        assembly = assembly.GetExecutingAssembly
        Dim ruta As String = assembly.Location
        Dim RutaNueva As String = Path.GetDirectoryName(ruta)

        Dim fi As IO.FileInfo = New IO.FileInfo(RutaNueva + "\ElriVo.xml")
        Dim myXML As XmlDocument = New XmlDocument()
        myXML.Load(fi.FullName)

        For Each nodo As XmlNode In myXML("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "TipoPago" Then
                    ' A minimized window is not Maximized, so it is stored as "0" and reopens in
                    ' the normal state.
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
            End If
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "TipoPagoColor1" Then
                    ' For a named colour, Color.Name is the colour's name. For a custom ARGB
                    ' colour it is the hex ARGB value.
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
            End If
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "TipoPagoColor2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If

        Next
        ' The whole document is rewritten. If loading or saving fails, the exception leaves this
        ' handler.
        myXML.Save(fi.FullName)
    End Sub
    ''' <summary>
    ''' Styles and hooks only the direct children of the control passed in. Controls nested inside
    ''' containers keep their fonts and do not get the Escape handler. Matching uses the exact
    ''' runtime type name, so a subclass with a different name matches none of the blocks.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        Dim funcion As New Funcion.Funcion
        Dim tam1 As Single
        Dim tam2 As Single
        Dim tam3 As Single
        Dim tam4 As Single
        ' Each size is the shared TAMANO value plus a quarter point. For example, a TAMANO1 of 8
        ' gives 8.25 pt.
        tam1 = TAMANO1 + 0.25
        tam2 = TAMANO2 + 0.25
        tam3 = TAMANO3 + 0.25
        tam4 = TAMANO4 + 0.25


        Dim c As Control
        For Each c In elControl.Controls

            ' TxtConta is matched here and again further down. The later block runs last, so
            ' TxtConta ends up with tam3 and CONCOLOR3.
            If c.GetType.Name = "TextBox" Or c.GetType.Name = "RadioButton" Or c.GetType.Name = "TxtConta" Or c.GetType.Name = "ComboBox" Then
                c.Font = New Font("Microsoft Sans Serif", tam1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(funcion.ColorRed(CONCOLOR1), funcion.ColorGreen(CONCOLOR1), funcion.ColorBlue(CONCOLOR1))
            End If
            If c.GetType.Name = "Label" Or c.GetType.Name = "GroupBox" Then
                c.Font = New Font("Microsoft Sans Serif", tam2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(funcion.ColorRed(CONCOLOR2), funcion.ColorGreen(CONCOLOR2), funcion.ColorBlue(CONCOLOR2))
            End If
            If c.GetType.Name = "CheckBox" Then
                c.Font = New Font("Microsoft Sans Serif", tam1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(funcion.ColorRed(CONCOLOR4), funcion.ColorGreen(CONCOLOR4), funcion.ColorBlue(CONCOLOR4))
            End If
            If c.GetType.Name = "Button" Then
                c.Font = New Font("Microsoft Sans Serif", tam3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(funcion.ColorRed(CONCOLOR3), funcion.ColorGreen(CONCOLOR3), funcion.ColorBlue(CONCOLOR3))
            End If
            If c.GetType.Name = "TxtConta" Then
                c.Font = New Font("Microsoft Sans Serif", tam3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(funcion.ColorRed(CONCOLOR3), funcion.ColorGreen(CONCOLOR3), funcion.ColorBlue(CONCOLOR3))
            End If
            ' Every direct child gets Salir, whether or not its type matched above, so Escape
            ' closes the form from any of them.
            AddHandler c.KeyPress, AddressOf Salir
        Next

    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim ch As Short
        ch = Asc(e.KeyChar)
        ' Character code 27 is Escape.
        If ch = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Browse mode. Saving and cancelling are off and navigation is on. Other methods read
    ''' cmdGrabar.Enabled as the test for edit mode.
    ''' </summary>
    Sub HabilitarBotones()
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
    ''' <summary>
    ''' Edit mode, the exact opposite of HabilitarBotones. Only save and cancel stay enabled.
    ''' </summary>
    Sub DeshabilitarBotones()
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
    Sub Mensaje(ByVal mensaje_desplegar As String)
        ' "0" means there is nothing to show. TextBox2_Validated passes its lookup result straight
        ' in, so a "0" result raises no popup.
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25

            WinPopup1.WinPopupAutoShow = True ' Muestre Ventana
            WinPopup1.WinPopupGosth = True ' muestre efecto
        End If
    End Sub
    ''' <summary>
    ''' The list is fetched only when CargarDatos is set, and the flag is then cleared, so repeated
    ''' navigation reuses the cached list. Assigning a new DataSet to ds also gives it a fresh
    ''' binding position of 0, so the record shown afterwards is the first one.
    ''' </summary>
    Sub VerificarDatos()
        If CargarDatos = True Then
            ds.Clear()
            ds = sentFormaPago.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If


    End Sub
    ''' <summary>
    ''' Clears the inputs for a new record. TextBox1 holds the internal code and TextBox4 the
    ''' default flag; both are hidden. A Tag of 0 on TxtConta1 means no ledger account is chosen.
    ''' Reset followed by reassigning Mask is the same sequence used wherever TxtConta1 is cleared.
    ''' </summary>
    Sub Limpiar()
        TxtConta1.Reset = True
        TxtConta1.Mask = Me.TxtConta1.Mask
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        Label4.Text = ""
        TxtConta1.Text = ""
        TxtConta1.Tag = 0
        TextBox4.Text = ""
        TextBox1.Visible = False
        TextBox4.Visible = False
        ' Sets the tab order to code, then description, then account.
        TextBox2.TabIndex = 1
        TextBox3.TabIndex = 2
        TxtConta1.TabIndex = 3
        estado = 1
    End Sub
    ''' <summary>
    ''' Grabar and Cancelar compare cmdGrabar's text with "&amp;Grabar" and "&amp;Grabar Mod.", so
    ''' changing these captions means changing those comparisons as well.
    ''' </summary>
    Sub texto()
        Label1.Text = "Código"
        Label2.Text = "Descripcion"
        Label3.Text = "Cuenta Contable"
        Label4.Text = ""
        Label5.Text = "Predeterminado"
        'Controles boton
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
        'Tool Tip
        Tool.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Tool.SetToolTip(cmdModificar, "Modifica un registro")
        Tool.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Tool.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool.SetToolTip(cmdBuscar, "Busca registros")
    End Sub
    ''' <summary>
    ''' The order matters. Styling and clearing come first, the saved window state and colours are
    ''' applied, the buttons enter browse mode, and VerificarDatos runs last so the first record
    ''' fills the cleared inputs.
    ''' </summary>
    Private Sub TipoPago_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub

    ''' <summary>
    ''' Focuses the active control, moves focus to the next sibling in its parent's Controls
    ''' collection (stepping past one invisible sibling), then returns focus to the original
    ''' control. Any failure is swallowed, for example when there is no active control or when the
    ''' control is the last sibling and the index runs past the end of the collection.
    ''' </summary>
    Private Sub TipoPago_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim Control As Control = Me.ActiveControl
        Try
            Control.Focus()
            'Asigna Manualmente el Foco
            Dim controlsel As Control
            Dim Nombre As String
            Dim num As Integer
            Dim Padre As Control

            Nombre = Control.Name
            Padre = Control.Parent
            Nombre = Padre.Name
            num = Padre.Controls.IndexOf(Control) + 1
            controlsel = Padre.Controls(num)
            If controlsel.Visible = False Then
                num = Padre.Controls.IndexOf(controlsel) + 1
                controlsel = Padre.Controls(num)
            End If
            Nombre = controlsel.Name
            controlsel.Focus()
            Control.Focus()
            'Fin del Asignado Manual
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TipoPago_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        Try
            ' When focus has ended on a button, it is sent back to the code box. If ActiveControl
            ' is Nothing, the exception is swallowed.
            If Me.ActiveControl.GetType.Name = "Button" Then
                TextBox2.Select()
            End If
        Catch
        End Try
    End Sub
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()

    End Sub
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        ' The save runs only when the code and the description are both filled in.
        If VALIDACIONES() = True Then
            Grabar()
        End If
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
    ''' <summary>
    ''' Opens the account search dialog with a filter fragment limiting it to accounts where
    ''' asentable is 1. On OK, Tag receives the numeric account code through Val, so a non-numeric
    ''' code becomes 0, and the box shows the account number. The dialog is disposed whether or not
    ''' OK was chosen.
    ''' </summary>
    Overloads Sub Buscar_cuenta()


        Dim frmBuscarCuenta As New BuscarCuenta

        Dim funcion As New Funcion.Funcion

        frmBuscarCuenta.Text = "Buscar Cuenta Contable"
        frmBuscarCuenta.CargarConoSinAsentables("  and asentable = 1")
        frmBuscarCuenta.Cargar_Datos(funcion.BuscarCuenta(EmpCodigo, 1, "CODPLANCUENTA", "NUMPLANCUENTA", "DESPLANCUENTA", "SUBCUENTA", "PLANCUENTAS", "CODEMPRESA"))
        frmBuscarCuenta.ShowDialog()
        Dim resultado As parametros
        If frmBuscarCuenta.DialogResult = Windows.Forms.DialogResult.OK Then
            resultado = frmBuscarCuenta.ResultadoBusqueda
            TxtConta1.Tag = Val(resultado.CodBuscarCuenta)
            Me.TxtConta1.Cuenta = resultado.NumBuscarCuenta
            Me.TxtConta1.SetText(resultado.NumBuscarCuenta)
        End If
        frmBuscarCuenta.Dispose()

    End Sub

    ''' <summary>
    ''' Enters edit mode with empty inputs. cmdGrabar keeps the "&amp;Grabar" caption, so Grabar
    ''' will insert.
    ''' </summary>
    Sub Nuevo()
        Try
            DeshabilitarBotones()
            Limpiar()
            TextBox2.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the displayed record and locks its code. The "&amp;Grabar Mod." caption set below is
    ''' the marker that Grabar and Cancelar read to choose the modify path.
    ''' </summary>
    Sub Modificar()

        Try

            TextBox2.ReadOnly = True
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            TextBox3.Focus() 'Envia el foco al control designado

        Catch ex As Exception

            Mensaje("Ha ocurrido un error grave!!")

        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Checks only that the code and the description are not empty. The ledger account is checked
    ''' when focus leaves TxtConta1 instead.
    ''' </summary>
    Function VALIDACIONES() As Boolean
        If TextBox2.Text.Length = 0 Then
            Mensaje("El Código no puede quedar en blanco")
            TextBox2.Focus()
            Return False
        End If
        If TextBox3.Text.Length = 0 Then
            Mensaje("La Descripción no puede quedar en blanco")
            TextBox3.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' First copies the Si.Checked state into TextBox4 as 1 or 0, then takes the insert path or the
    ''' modify path according to the caption. The insert sends TxtConta1.Text, while the modify
    ''' sends TxtConta1.Tag.
    ''' </summary>
    Sub Grabar()
        If Si.Checked = True Then
            TextBox4.Text = 1
        Else
            TextBox4.Text = 0
        End If
        If cmdGrabar.Text = "&Grabar" Then

            ' A nonzero result counts as success. A zero result also clears the inputs.
            If sentFormaPago.Insertar(TextBox2.Text, TextBox3.Text, TxtConta1.Text, TextBox4.Text, UsuCodigo, EmpCodigo) <> 0 Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("Registro no se guardado correctamente")
                Limpiar()
            End If
        End If
        If cmdGrabar.Text = "&Grabar Mod." Then

            If sentFormaPago.Modificar(TextBox2.Text, TextBox3.Text, TxtConta1.Tag, TextBox4.Text, UsuCodigo, EmpCodigo) <> 0 Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
            End If
        End If


        TextBox2.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        ' Set so that the next VerificarDatos fetches a list that includes this save.
        CargarDatos = True

        ' After a modify, the caption is restored and the edited values stay on screen. After an
        ' insert, the list is fetched again (which shows position 0), then moved to its last
        ' entry, and that row is loaded.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()

            VerificarDatos()
            BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
            AsignarDataBinds(ds)
        End If
    End Sub
    ''' <summary>
    ''' Leaves edit mode without saving, mirroring the end of Grabar. Cancelling a modify fetches
    ''' the record again by the code in TextBox1, which discards the edits; a code of 0 means there
    ''' is no record to fetch. Cancelling a new record reloads the list and shows its last entry.
    ''' </summary>
    Private Sub Cancelar()

        TextBox2.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True

        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            If Val(TextBox1.Text) <> 0 Then AsignarDataBindsBuscar(Val(TextBox1.Text))
        Else
            Limpiar()

            VerificarDatos()
            BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
            AsignarDataBinds(ds)
        End If
    End Sub
    ''' <summary>
    ''' Works only when a record is loaded (TextBox1 is not 0), and only after the confirmation
    ''' dialog returns Yes. The result of Eliminar is used as a Boolean. On success the list is
    ''' fetched again, and because ds is replaced, the first record is then displayed.
    ''' </summary>
    Sub Eliminar()
        If Val(TextBox1.Text) <> 0 Then
            Dim frmConfirmar As New frmMensaje
            frmConfirmar.lblMensaje.Text = "Esta seguro de eliminar " + TextBox3.Text + " ?"
            frmConfirmar.ShowDialog()
            If frmConfirmar.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentFormaPago.Eliminar(TextBox1.Text) Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()

                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If

            End If
            frmConfirmar.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Each navigation step makes sure the list is loaded, moves the binding position, then loads
    ''' the full row for the code at that position.
    ''' </summary>
    Sub Primero()
        VerificarDatos()
        BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub
    Sub Siguiente()
        VerificarDatos()
        ' The binding manager clamps Position to the valid range. For example, at position 4 of 5
        ' rows, +1 asks for 5, which is clamped back to 4, so the last record stays shown.
        ' Anterior clamps at 0 in the same way.
        BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Position + 1
        AsignarDataBinds(ds)
    End Sub
    Sub Anterior()
        VerificarDatos()
        BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Position - 1
        AsignarDataBinds(ds)
    End Sub
    Sub Ultimo()
        VerificarDatos()
        BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
    End Sub

    ''' <summary>
    ''' The shared search returns the chosen key in Campo_clave_tablas, where 0 means nothing was
    ''' chosen. TextBox1 is set so Modificar, Cancelar and Eliminar act on the found code. The
    ''' position in ds is not moved.
    ''' </summary>
    Sub Buscar()
        MdBuscador.Buscar_Tabla("TIPOPAGO", "DESTIPOPAGO", "CODTIPOPAGO", "NUMTIPOPAGO", "Buscar Tipo de Pago", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            TextBox1.Text = Campo_clave_tablas
            AsignarDataBindsBuscar(Campo_clave_tablas)
        End If
    End Sub
    ''' <summary>
    ''' Binds TextBox1 to the current row of ds only to read its code, then fetches that one record
    ''' into DsMover. The other inputs are bound to read its values. Finally all bindings are
    ''' cleared, so the controls keep plain values and edits never write back into either DataSet.
    ''' Setting TextBox4's text raises TextBox4_TextChanged, which updates the default flag's
    ''' checkboxes.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        Me.TxtConta1.Reset = True
        Me.TxtConta1.Mask = Me.TxtConta1.Mask
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TxtConta1.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Label4.DataBindings.Clear()
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODTIPOPAGO"))
        DsMover.Dispose()
        DsMover.Clear()
        ' The TextBox1 binding must already be in place, because its text supplies the code here.
        ' With an empty list, Val("") gives 0.
        DsMover = sentFormaPago.DsRecorrerDescripcion(Val(TextBox1.Text), EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOPAGO"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOPAGO"))
        TxtConta1.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMPLANCUENTA"))
        TxtConta1.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODPLANCUENTA"))
        Label4.DataBindings.Add(New Binding("Text", DsMover, "Table.DESPLANCUENTA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.PRIORIDAD"))

        Dim temp As String

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        ' The bound text is passed through SetText before TxtConta1's binding is removed, so the
        ' value remains after the unbinding.
        temp = TxtConta1.Text
        TxtConta1.SetText(temp)
        TxtConta1.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Label4.DataBindings.Clear()

    End Sub
    ''' <summary>
    ''' Does the same as AsignarDataBinds, except the code comes from the argument. Neither the
    ''' position in ds nor TextBox1 is touched.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TxtConta1.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Label4.DataBindings.Clear()

        DsMover.Dispose()
        DsMover.Clear()
        DsMover = sentFormaPago.DsRecorrerDescripcion(Val(parametro_busqueda), EmpCodigo)

        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOPAGO"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOPAGO"))
        TxtConta1.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMPLANCUENTA"))
        TxtConta1.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODPLANCUENTA"))
        Label4.DataBindings.Add(New Binding("Text", DsMover, "Table.DESPLANCUENTA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.PRIORIDAD"))

        Dim temp As String

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        temp = TxtConta1.Text
        TxtConta1.SetText(temp)
        TxtConta1.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Label4.DataBindings.Clear()

    End Sub
    ''' <summary>
    ''' Works as a whitelist. Letters (including Spanish accented letters and ñ), digits, / &amp; #
    ''' @, space, Backspace and Enter are allowed. Any other character sets ch to 0 and is dropped;
    ''' for example, "-" is not in the list, so InStr returns 0 and the key is discarded. Enter (13)
    ''' moves to the description.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim ch As Short
        Dim car As Object

        ch = Asc(e.KeyChar)
        car = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(car, Chr(ch)) = 0 Then
            ch = 0
        Else
            If ch = 13 Then
                TextBox3.Focus()
            End If
        End If
        If ch = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Uses the same whitelist as the code box. Enter moves to the account box.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim ch As Short
        Dim car As Object

        ch = Asc(e.KeyChar)
        car = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(car, Chr(ch)) = 0 Then
            ch = 0
        Else
            If ch = 13 Then
                TxtConta1.Focus()
            End If
        End If
        If ch = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TxtConta1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtConta1.KeyPress
        Dim ch As Short
        Dim car As Object

        ch = Asc(e.KeyChar)

        ' Adds "*" to the whitelist. "*" (42) opens the account search, but only in edit mode,
        ' when cmdGrabar is enabled. It is never typed into the field, because Handled is set in
        ' both modes.
        car = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(car, Chr(ch)) = 0 Then
            ch = 0
        Else
            If ch = 13 Then
                Si.Focus()
            End If
            If ch = 42 Then
                If cmdGrabar.Enabled = True Then
                    Dim ds As New DataSet
                    Buscar_cuenta()
                End If
                e.Handled = True
            End If
        End If
        If ch = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter goes to the save button in edit mode and to cmdNuevo otherwise.
    ''' </summary>
    Private Sub Si_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Si.KeyPress
        Dim ch As Short
        Dim car As Object

        ch = Asc(e.KeyChar)
        car = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(car, Chr(ch)) = 0 Then
            ch = 0
        Else
            If ch = 13 Then
                If Me.cmdGrabar.Enabled Then
                    Me.cmdGrabar.Focus()
                Else
                    Me.cmdNuevo.Focus()
                End If
            End If

        End If
        If ch = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Behaves the same as Si_KeyPress for the No control.
    ''' </summary>
    Private Sub no_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles No.KeyPress
        Dim ch As Short
        Dim car As Object

        ch = Asc(e.KeyChar)
        car = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(car, Chr(ch)) = 0 Then
            ch = 0
        Else
            If ch = 13 Then
                If Me.cmdGrabar.Enabled Then
                    Me.cmdGrabar.Focus()
                Else
                    Me.cmdNuevo.Focus()
                End If
            End If

        End If
        If ch = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Up and Down cycle through code, description and account, wrapping at both ends.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TxtConta1.Focus()
            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TxtConta1.Focus()

        End Select
    End Sub
    Private Sub TxtConta1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtConta1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox2.Focus()

        End Select
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Dim resultado As String
        ' The returned string goes straight to Mensaje, so "0" shows nothing.
        resultado = funcion.crear_validated_codigo(Me.cmdGrabar, TextBox2, TextBox3, "CODTIPOPAGO", "TIPOPAGO", "NUMTIPOPAGO", EmpCodigo)
        Mensaje(resultado)

    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If TextBox3.Text.Length = 0 Then
            Mensaje("Descripcion no puede quedar en blanco")
        End If
    End Sub
    ''' <summary>
    ''' sender is typed Object, so Cuenta, Tag, Reset and Mask are resolved late, at run time. A
    ''' Cuenta of "0" means an empty account, which clears the description and the Tag. Otherwise
    ''' the account number is looked up with the extra filter appended after the company code. A
    ''' result of 0 means not found, so the box is reset and refocused.
    ''' </summary>
    Private Sub TxtConta1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtConta1.Validated
        If sender.cuenta <> "0" Then
            sender.tag = funcion.Validar_Tabla("CODPLANCUENTA", "PLANCUENTAS", "NUMPLANCUENTA", sender.Cuenta, EmpCodigo & "  and asentable = 1")
            If sender.tag = 0 Then
                Mensaje("La cuenta contable no existe, ingrese otra")
                sender.Reset = True
                sender.Mask = sender.Mask
                sender.Focus()
            Else
                ' A second lookup, by code, reads ASENTABLE. Zero keeps focus in the box. Any
                ' other value fills Label4 with the account description.
                If Val(funcion.Validar_Tabla("ASENTABLE", "PLANCUENTAS", "CODPLANCUENTA", sender.Tag, EmpCodigo)) = 0 Then
                    Mensaje("La cuenta no es imputable, ingrese otra")
                    sender.focus()
                Else
                    Dim Descri As String
                    Descri = funcion.Descripcion_Tabla("DESPLANCUENTA", "PLANCUENTAS", "CODPLANCUENTA", sender.tag, EmpCodigo)
                    Me.Label4.Text = Descri

                End If
            End If

        Else
            Me.Label4.Text = ""
            sender.tag = 0
        End If
    End Sub
    ''' <summary>
    ''' Keeps the checkboxes in step with the hidden flag. An empty text gives Val 0, which checks
    ''' No. Values other than 0 and 1 change neither checkbox.
    ''' </summary>
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If Val(TextBox4.Text) = 0 Then
            No.Checked = True
        End If
        If Val(TextBox4.Text) = 1 Then
            Si.Checked = True
        End If

    End Sub
    ''' <summary>
    ''' Writes the Si.Checked state back into the hidden flag as 1 or 0, which is the text Grabar
    ''' sends.
    ''' </summary>
    Private Sub Si_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Si.CheckedChanged
        If Si.Checked Then
            TextBox4.Text = 1
        Else
            TextBox4.Text = 0
        End If

    End Sub
    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InformeTipoPago()
    End Sub

    ''' <summary>
    ''' Each call creates a new viewer and a new report in the shared variables Ver and reporte,
    ''' fills the report from informe.infTipoPago, and shows it maximized and non-modal, with the
    ''' group tree hidden.
    ''' </summary>
    Sub InformeTipoPago()


        Ver = New VerInformes
        reporte = New Reportes.infTipoPago

        reporte.SetDataSource(informe.infTipoPago)
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub
End Class
