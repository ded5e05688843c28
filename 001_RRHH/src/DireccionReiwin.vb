' A resizable form for viewing and editing the path stored under the "Reiwin" key of ElriVo.xml,
' which sits in the executable's folder. On load it styles its direct child controls, restores its
' window state and two gradient colours from that file, then puts the stored path in TextBox1. The
' header image drags the window, and the Label and Linea controls resize it; all of these share
' the bandera flag and the valx/valy fields. Accepting writes the text into Principal.REIWIN and
' into the file, and closing saves the window state and colours.
Imports Funcion.Funcion
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class DireccionReiwin
    'area que guarda las variables de posicion del puntero
    Dim bandera As Boolean
    Dim banderaX As Boolean
    Dim banderaY As Boolean
    ''' <summary>
    ''' While moving, valx and valy hold the grab point in form coordinates; tamano overwrites them
    ''' with the requested width and height.
    ''' </summary>
    Dim valx As Integer
    Dim valy As Integer
    Dim alto As Integer
    Dim ancho As Integer
    Dim Color1 As String
    Dim Color2 As String
    'fin del area de las variables para mover y cambiar el tamaño del form

    'minimizar
    Private Sub btnMinimizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub
    'maximizar y normalizar
    Private Sub btnMaximizar1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        encabezado()
    End Sub
    'cerrar
    Private Sub btnCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

    Private Sub btnMaximizar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        encabezado()
    End Sub
    'boton maximizar
    Public Sub encabezado()
        If Me.WindowState = FormWindowState.Normal Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub
    'permite maximizar y normalizar al hacer doble click co imagenencabezado
    Private Sub ImagenEncabezado_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImagenEncabezado.DoubleClick
        encabezado()
    End Sub
    'area donde se mueve la ventana con el imagen encabezado
    Private Sub ImagenEncabezado_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImagenEncabezado.MouseMove
        ' Moves the form so the grab point stays under the cursor. With the image at X 0, a press
        ' at e.X 50 gives valx 50; a move to e.X 60 shifts the form 10 pixels right, which brings
        ' the cursor back to 50 relative to the image.
        If bandera = True Then
            Me.SetBounds(Me.Location.X + e.X - valx, Me.Location.Y + e.Y - valy, Me.Width, Me.Height)
        End If
        ' When no button is held, the grab point is refreshed on every move, so MouseDown finds it
        ' already set.
        If bandera = False Then
            ' Adding an Integer to e.X.ToString makes VB convert the string back to a number, so
            ' this is a numeric sum.
            valx = (e.X.ToString) + Me.ImagenEncabezado.Location.X
            valy = (e.Y.ToString) + Me.ImagenEncabezado.Location.Y
        End If
    End Sub
    'fin del area que se mueve la ventana con el imagen encabezado

    'esta area detecta cuando el boton el mouse esta abajo 
    Private Sub ImagenEncabezado_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImagenEncabezado.MouseDown
        If bandera = False Then
            bandera = True
            Me.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' One handler ends both header moves and edge resizes.
    ''' </summary>
    Private Sub ImagenEncabezado_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImagenEncabezado.MouseUp, Label2.MouseUp, Linea2.MouseUp, Linea3.MouseUp
        bandera = False
    End Sub

    ''' <summary>
    ''' Moving over the bare form also keeps the grab point current, measured against the header
    ''' image's offset.
    ''' </summary>
    Private Sub Madre_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        valx = (e.X.ToString) + Me.ImagenEncabezado.Location.X
        valy = (e.Y.ToString) + Me.ImagenEncabezado.Location.Y
    End Sub
    Private Sub Linea2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Linea2.MouseMove
        ' Only the width follows the cursor; the current height is passed back unchanged.
        tamano((e.X.ToString + Me.Linea2.Location.X), Me.Height)
    End Sub

    Private Sub Linea1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Linea1.MouseLeave
        bandera = False
    End Sub

    Private Sub Label1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseMove
        ' Label1 and Label2 pass both coordinates, so dragging them resizes width and height
        ' together.
        tamano((e.X.ToString + Me.Label1.Location.X), (e.Y.ToString + Me.Label1.Location.Y))
    End Sub


    Private Sub Label1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.MouseLeave
        bandera = False
    End Sub

    Private Sub Label2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label2.MouseMove
        tamano((e.X.ToString + Me.Label2.Location.X), (e.Y.ToString + Me.Label2.Location.Y))
    End Sub
    ''' <summary>
    ''' Sizes arrive as strings and are converted when stored in the Integer fields. A width is
    ''' applied only when it is 250 or more, and a height only when it is 100 or more. For example,
    ''' ex 300 with ey 80 sets the width to 300 and leaves the height as it is. Nothing happens
    ''' unless bandera is set.
    ''' </summary>
    Public Sub tamano(ByVal ex As String, ByVal ey As String)
        If bandera = True Then

            valx = ex
            valy = ey

            If valx < 250 Then
                banderaX = False
            Else
                banderaX = True
            End If

            If valy < 100 Then
                banderaY = False
            Else
                banderaY = True
            End If

            If banderaX = True Then
                Me.SetBounds(Me.Location.X, Me.Location.Y, valx, Me.Height)
            End If
            If banderaY = True Then
                Me.SetBounds(Me.Location.X, Me.Location.Y, Me.Width, valy)
            End If

        End If
    End Sub

    Private Sub Label2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label2.MouseDown
        If bandera = False Then
            bandera = True
            Me.BringToFront()
        End If
    End Sub

    Private Sub Label2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.MouseLeave
        bandera = False
    End Sub
    Private Sub Linea3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Linea3.MouseLeave
        bandera = False
    End Sub

    Private Sub Linea3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Linea3.MouseDown
        If bandera = False Then
            bandera = True
            Me.BringToFront()
        End If
    End Sub

    Private Sub Linea2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linea2.Click

    End Sub

    Private Sub Linea2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Linea2.MouseDown
        If bandera = False Then
            bandera = True
            Me.BringToFront()
        End If

    End Sub

    Private Sub Linea2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Linea2.MouseLeave
        bandera = False
    End Sub

    Private Sub Linea3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Linea3.MouseMove
        ' Only the height follows the cursor; the current width is passed back unchanged.
        tamano(Me.Width, (e.Y.ToString + Me.Linea3.Location.Y))
    End Sub

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Redraw the form background
        Me.Refresh()
        ' Stores the colour names of the last change.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the client area with a diagonal gradient running from TopLeftColor to
    ''' BottomRightColor. Errors from building the brush, such as when the client area has zero
    ''' width or height, are swallowed, so the background is simply left unpainted. The Finally
    ''' block disposes the brush on both paths.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim brush As Brush = Nothing
        Try
            brush = New LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        Catch exc As Exception
        Finally
            If Not brush Is Nothing Then brush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Walks only the direct children of elControl, not nested ones. It attaches Salir to each
    ''' child's KeyPress so Escape closes the form. Font and colour are chosen by exact runtime type
    ''' name, so a subclass with any other name keeps its own look. Each size is the matching
    ''' Principal value plus 0.25 point.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)

        'Metodo para fijar el font a todos los controles 
        Dim oTemp As Control
        Dim funciones As Funcion.Funcion
        funciones = New Funcion.Funcion()
        Dim tamano1 As Single
        Dim tamano2 As Single
        Dim tamano3 As Single
        Dim tamano4 As Single
        tamano1 = Principal.TAMANO1 + 0.25
        tamano2 = Principal.TAMANO2 + 0.25
        tamano3 = Principal.TAMANO3 + 0.25
        tamano4 = Principal.TAMANO4 + 0.25

        For Each oTemp In elControl.Controls
            AddHandler oTemp.KeyPress, AddressOf Salir
            If oTemp.GetType.Name = "TextBox" Or oTemp.GetType.Name = "RadioButton" Or oTemp.GetType.Name = "TxtConta" Or oTemp.GetType.Name = "ComboBox" Then
                oTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", tamano1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ' The three funciones calls on the same Principal setting give the red, green and
                ' blue parts of ForeColor.
                oTemp.ForeColor = Color.FromArgb((funciones.ColorRed(Principal.CONCOLOR1)), (funciones.ColorGreen(Principal.CONCOLOR1)), (funciones.ColorBlue(Principal.CONCOLOR1)))
            End If
            If oTemp.GetType.Name = "Label" Or oTemp.GetType.Name = "GroupBox" Then
                oTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", tamano2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                oTemp.ForeColor = Color.FromArgb((funciones.ColorRed(Principal.CONCOLOR2)), (funciones.ColorGreen(Principal.CONCOLOR2)), (funciones.ColorBlue(Principal.CONCOLOR2)))
            End If
            If oTemp.GetType.Name = "CheckBox" Then
                oTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", tamano4, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                oTemp.ForeColor = Color.FromArgb((funciones.ColorRed(Principal.CONCOLOR4)), (funciones.ColorGreen(Principal.CONCOLOR4)), (funciones.ColorBlue(Principal.CONCOLOR4)))
            End If
            If oTemp.GetType.Name = "Button" Then
                oTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", tamano3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                oTemp.ForeColor = Color.FromArgb((funciones.ColorRed(Principal.CONCOLOR3)), (funciones.ColorGreen(Principal.CONCOLOR3)), (funciones.ColorBlue(Principal.CONCOLOR3)))

            End If
        Next
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Escape's character code, 27, equals Keys.Escape, so the char code can be compared
        ' directly with the enum.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub


    Private Sub Madre_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The order matters. Configuraciones sets the window state and colours before the first
        ' paint, and TraerDireccion fills the box only after Limpiar has emptied it.
        AsignarEventos(Me)
        Configuraciones()
        Limpiar()
        TraerDireccion()
    End Sub

    ''' <summary>
    ''' Writes the maximized flag and both colour names back to ElriVo.xml. Only existing "add"
    ''' nodes with a matching key are changed, and missing keys are never created. This throws if
    ''' the file, configuration/Usuario, or a node's key attribute is missing.
    ''' </summary>
    Private Sub Madre_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

        Dim strPathApp2 As String = ensamblado.Location
        Dim sPath As String = System.IO.Path.GetDirectoryName(strPathApp2)

        Dim customSettingsFile As New System.IO.FileInfo(sPath + "\ElriVo.xml")

        Dim myXml As New System.Xml.XmlDocument
        myXml.XmlResolver = Nothing
        myXml.Load(customSettingsFile.FullName)
        ' The Save below rewrites the whole file each time the form closes.
        For Each item As System.Xml.XmlNode In myXml("configuration")("Usuario")
            If item.Name = "add" Then
                If item.Attributes.GetNamedItem("key").Value = "Madre" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        item.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        item.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If item.Attributes.GetNamedItem("key").Value = "MadreColor1" Then
                    item.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If item.Attributes.GetNamedItem("key").Value = "MadreColor2" Then
                    item.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If
        Next
        myXml.Save(customSettingsFile.FullName)
    End Sub

    ''' <summary>
    ''' Reads the same Usuario section as Madre_Closing. A "Madre" value of "1" maximizes the form,
    ''' and any other value gives Normal. If several nodes have the same key, the last one wins. An
    ''' "add" node without a key or value attribute throws a NullReferenceException.
    ''' </summary>
    Public Sub Configuraciones()
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

        Dim strPathApp2 As String = ensamblado.Location
        Dim sPath As String = System.IO.Path.GetDirectoryName(strPathApp2)

        Dim customSettingsFile As New System.IO.FileInfo(sPath + "\ElriVo.xml")

        Dim myXml As New System.Xml.XmlDocument
        ' With no resolver, the document fetches no external DTDs or entities while loading.
        myXml.XmlResolver = Nothing
        myXml.Load(customSettingsFile.FullName)
        For Each item As System.Xml.XmlNode In myXml("configuration")("Usuario")
            If item.Name = "add" Then
                If item.Attributes.GetNamedItem("key").Value = "Madre" Then
                    If item.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If item.Attributes.GetNamedItem("key").Value = "MadreColor1" Then
                    TopLeftColor.Color = LeerColor(item.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If item.Attributes.GetNamedItem("key").Value = "MadreColor2" Then
                    BottomRightColor.Color = LeerColor(item.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reverses Color.Name. Known colours come back by name, for example "Red". A custom colour's
    ''' Name is its eight-digit hex ARGB value, so "ff336699" parses to alpha 255, red 0x33, green
    ''' 0x66 and blue 0x99. Hex values above 7FFFFFFF parse into negative Integers, which FromArgb
    ''' still reads bit for bit. Any other text is returned as FromName gives it.
    ''' </summary>
    Private Function LeerColor(ByVal nombre As String) As Color
        Dim c As Color = System.Drawing.Color.FromName(nombre)
        Dim v As Integer
        If Not c.IsKnownColor AndAlso nombre.Length = 8 AndAlso Integer.TryParse(nombre, Globalization.NumberStyles.HexNumber, Nothing, v) Then
            c = System.Drawing.Color.FromArgb(v)
        End If
        Return c
    End Function

    Private Sub cmdCambiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

        Dim strPathApp2 As String = ensamblado.Location
        Dim sPath As String = System.IO.Path.GetDirectoryName(strPathApp2)

        Dim customSettingsFile As New System.IO.FileInfo(sPath + "\ElriVo.xml")

        Dim myXml As New System.Xml.XmlDocument
        myXml.XmlResolver = Nothing
        myXml.Load(customSettingsFile.FullName)
        ' Matches keys by their last six characters, so every key ending in "Color1" or "Color2"
        ' gets the current colours, not only the Madre ones. A key shorter than six characters
        ' makes Substring throw; the exception is caught, Fecha keeps the whole key, and that key
        ' can never match.
        For Each item As System.Xml.XmlNode In myXml("configuration")("Usuario")
            If item.Name = "add" Then
                Dim Fecha As String = ""
                Try
                    Fecha = item.Attributes.GetNamedItem("key").Value.ToString
                    Fecha = Fecha.Substring(Len(Fecha) - 6, 6)
                Catch ex As Exception

                End Try
                If Fecha = "Color1" Then
                    item.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If Fecha = "Color2" Then
                    item.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If

            End If
        Next
        myXml.Save(customSettingsFile.FullName)
        Me.Close()
    End Sub

    Private Sub Limpiar()
        TextBox1.Text = ""
    End Sub

    ''' <summary>
    ''' Takes the last "Reiwin" value found and writes the document back unchanged before filling
    ''' the box. When no such key exists, Direccion stays Nothing and the box shows empty text.
    ''' </summary>
    Private Function TraerDireccion() As String
        Dim Direccion As String = Nothing
        Dim Fecha As String = Nothing
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

        Dim strPathApp2 As String = ensamblado.Location
        Dim sPath As String = System.IO.Path.GetDirectoryName(strPathApp2)

        Dim customSettingsFile As New System.IO.FileInfo(sPath + "\ElriVo.xml")

        Dim myXml As New System.Xml.XmlDocument
        myXml.XmlResolver = Nothing
        myXml.Load(customSettingsFile.FullName)
        For Each item As System.Xml.XmlNode In myXml("configuration")("Usuario")
            If item.Name = "add" Then
                If item.Attributes.GetNamedItem("key").Value = "Reiwin" Then
                    Direccion = item.Attributes.GetNamedItem("value").Value
                End If
            End If
        Next
        myXml.Save(customSettingsFile.FullName)
        TextBox1.Text = Direccion
        Return Fecha
    End Function

    Private Sub Madre_Closed(sender As Object, e As System.EventArgs) Handles MyBase.Closed
        ' Releases the form's resources as soon as it has closed.
        Dispose(True)
    End Sub

    Private Sub lblNombre_Click(sender As System.Object, e As System.EventArgs) Handles lblNombre.Click

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles cmdAceptar.Click
        ' Comparing a String with Nothing treats Nothing as "", so both tests reject the same
        ' empty text.
        If TextBox1.Text <> "" Or TextBox1.Text <> Nothing Then
            Dim Direccion As String

            Direccion = TextBox1.Text
            If Direccion <> "" Then
                ' The in-memory value is set before the file write, so it keeps the new path even
                ' if saving fails. The failure only shows the exception text, and the confirmation
                ' message still follows.
                Principal.REIWIN = Direccion
                Try
                    Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

                    Dim strPathApp2 As String = ensamblado.Location
                    Dim sPath As String = System.IO.Path.GetDirectoryName(strPathApp2)

                    Dim customSettingsFile As New System.IO.FileInfo(sPath + "\ElriVo.xml")

                    Dim myXml As New System.Xml.XmlDocument
                    myXml.XmlResolver = Nothing
                    myXml.Load(customSettingsFile.FullName)
                    For Each item As System.Xml.XmlNode In myXml("configuration")("Usuario")
                        If item.Name = "add" Then
                            ' Only an existing "Reiwin" node is updated; if the key is missing,
                            ' nothing is added and the path is not saved.
                            If item.Attributes.GetNamedItem("key").Value = "Reiwin" Then
                                item.Attributes.GetNamedItem("value").Value = Direccion

                            End If
                        End If
                    Next
                    myXml.Save(customSettingsFile.FullName)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
                Principal.mensaje("Direccion Registrada")
            End If
        End If
        ' The form is disposed whether or not anything was saved, including when the text is
        ' empty.
        Me.Dispose()
    End Sub

    Private Sub Button1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmdAceptar.KeyPress
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        ' Any character not found in Principal.StringCadena is dropped. Enter, if that string
        ' allows it, moves focus to cmdAceptar.
        If InStr(Principal.StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = System.Windows.Forms.Keys.Enter Then
                Me.cmdAceptar.Focus()
            End If
        End If
        ' '*' (code 42) replaces the text with whatever SeleccionarCarpetaReiwin returns, and the
        ' star itself is not typed. This works only if StringCadena contains '*', because
        ' otherwise KeyAscii has already been set to 0.
        If KeyAscii = 42 Then
            Me.TextBox1.Text = ImportarPedidos.SeleccionarCarpetaReiwin()
            KeyAscii = 0
        End If

        ' Setting Handled stops the TextBox from inserting the rejected or consumed character.
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        ' Cancelling discards the edited text without touching ElriVo.xml or Principal.REIWIN.
        Me.Dispose()
    End Sub
End Class
