''' <summary>
''' Filter form for the bank-account listing. It validates the Desde/Hasta pairs, turns them into an
''' SQL condition fragment, and opens the Crystal report. It also keeps window state and gradient
''' colours in an XML file.
''' </summary>
Public Class RangoListadoCuenta
#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

#Region " Propiedades Privadas "
    ''' <summary>
    ''' Holds only "AND ..." fragments built by ArmarCondicion, so it is meaningful only when
    ''' appended after an existing condition. An empty string means no range or account filter.
    ''' </summary>
    Private condicion As String ' Almacena la condición para el Listado
    Private Color1 As String ' Almacena el color 1 del Control ColorPiker
    Private Color2 As String ' Almacena el color 2 del Control ColorPiker
    ''' <summary>
    ''' Set by DecimalMoneda each time a report is built.
    ''' </summary>
    Private canDecimales As Integer ' Almacena la cantidas de decimales del Importe
    Private porcentaje As Decimal
    Private importe As Decimal
    Private tipo As Integer = 0

#End Region
#Region " Métodos Privados "
    ' ********************************[ ColorChanged ]********************************
    ' Descripcion: Refresca el color
    ' ********************************************************************************
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Repaints the background with the new picker colours.
        Me.Refresh()
        ' The names of the last change are kept.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub
    ' ********************************[ OnPaintBackground ]********************************
    ' Descripcion: Coloca el color de fonde
    ' *************************************************************************************
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush
        Dim rect As System.Drawing.Rectangle
        Try
            rect = Me.ClientRectangle
            ' Create a brush for drawing the gradient blend.
            b = New System.Drawing.Drawing2D.LinearGradientBrush(rect, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, rect)
        Catch
        Finally
            ' A new brush is made on every paint, so it is released here whether or not
            ' FillRectangle succeeded.
            If b IsNot Nothing Then b.Dispose()
        End Try
    End Sub
    ' ********************************[ Resize ]********************************
    ' Descripcion: Redibuja el color
    ' **************************************************************************
    Private Sub _Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' The gradient is sized to ClientRectangle, so the whole form is repainted after a resize.
        Me.Refresh()
    End Sub
    ' ********************************[ Configuraciones ]********************************
    ' Descripcion: Configura en el Formulario los cambios guardados en el Archivo XML
    ' **********************************************************************************
    Private Sub Configuraciones()
        ' Reads ElriVo.xml from the folder of the running assembly. A missing or malformed file
        ' makes Load throw, and nothing here catches it.
        Dim assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim _AssemInfo As String = assem.Location
        Dim AssemInfo As String = System.IO.Path.GetDirectoryName(_AssemInfo)
        Dim archivo As New System.IO.FileInfo((AssemInfo + "\ElriVo.xml"))
        Dim documento As New Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim Info As Xml.XmlNode
        ' Only configuration/Usuario/add entries are read. If either element is absent, Item
        ' returns Nothing and the loop throws.
        For Each Info In documento.Item("configuration").Item("Usuario")
            If Info.Name = "add" Then
                ' Keys are the form Name, then Name with "Color1" or "Color2" appended, for
                ' example "RangoListadoCuentaColor1". A value of "1" maximizes the window, and any
                ' other value restores the normal state.
                If Info.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Info.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Info.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Colours are stored by name, the same Color.Name text that ColorChanged keeps
                    ' in Color1 and Color2.
                    TopLeftColor.Color = ColorDesdeNombre(Info.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Info.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(Info.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ' ********************************[ Closing ]********************************
    ' Descripcion: Actualiza los propiedades del formulario en el Archivo Xml
    ' ****************************************************************************
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Writes back only to add entries that already exist. A key missing from the file is never
        ' created, so that setting is not remembered.
        Dim assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim _AssemInfo As String = assem.Location
        Dim AssemInfo As String = System.IO.Path.GetDirectoryName(_AssemInfo)
        Dim archivo As New System.IO.FileInfo((AssemInfo + "\ElriVo.xml"))
        Dim documento As New Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim Info As Xml.XmlNode
        For Each Info In documento.Item("configuration").Item("Usuario")
            If Info.Name = "add" Then
                If Info.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' A minimized window is saved as "0" and comes back in the normal state.
                    If Me.WindowState = FormWindowState.Maximized Then
                        Info.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Info.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Info.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' The colours that the pickers show now are written.
                    Info.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If Info.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Info.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        ' The whole file is rewritten on every close, even when nothing changed.
        documento.Save(archivo.FullName)
    End Sub
    ' ********************************[ Salir ]********************************
    ' Descripcion: Cierra el formulario al presionar la Tecla Esc.
    ' *************************************************************************
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Receives keys first because the designer sets KeyPreview to True. Asc of the Esc
        ' character is 27, equal to Keys.Escape.
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Escape Then Me.Close()
    End Sub
    ' ********************************[ Limpiar ]********************************
    ' Descripcion: Limpiar
    ' ***************************************************************************
    Private Sub Limpiar()
        condicion = ""
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label21.Text = ""
        Label22.Text = ""
        Label24.Text = ""
        Label26.Text = ""
        ' Fecha1 stays empty after a reset. Only Fecha2 gets a default below.
        Fecha1.ResetText()
        Fecha2.ResetText()
        RadioButton1.Checked = True
        ' The string is built in day/month/year order and parsed by CDate under the current
        ' culture, so it depends on a day-first short date format. For a month of 30 days, month
        ' 4, the text is "30/4/" followed by the year, which gives the last day of the current
        ' month.
        Fecha2.Text = CDate(Date.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
    End Sub
    ' ********************************[ Texto ]********************************
    ' Descripcion: Asigna el Texto de los controles
    ' *************************************************************************
    Private Sub Texto()
        Label20.Text = "Desde Sucursal"
        Label19.Text = "Hasta Sucursal"
        Label1.Text = "Desde Departamento"
        Label3.Text = "Hasta Departamento"
        Label10.Text = "Desde División"
        Label12.Text = "Hasta División"
        Label5.Text = "Desde Empleado"
        Label7.Text = "Hasta Empleado"
        Label25.Text = "Desde Forma Pago"
        Label23.Text = "Hasta Forma Pago"
        Label14.Text = "Desde Fecha Ing."
        Label9.Text = "Hasta Fecha Ing."
        RadioButton1.Text = "Todos"
        RadioButton2.Text = "C/ Nro. Cuenta"
        RadioButton3.Text = "S/ Nro. Cuenta"
        GroupBox1.Text = "Opciones"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        Tool.SetToolTip(cmdMostrar, "Muestra el Informe")
        Tool.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        ' Texto must run only once, as it does from Load. Calling it again would attach Salir a
        ' second time.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ' ********************************[ Load ]********************************
    ' Descripcion: Carga en el Formulario
    ' ********************************************************************************
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Limpiar runs before Texto so the designer placeholder texts are cleared before captions
        ' are set. Configuraciones runs last so the saved window state and colours override the
        ' designer defaults.
        AsignarEventos(Me)
        Limpiar()
        Texto()
        Configuraciones()
    End Sub
    ' ********************************[ cmdGenerar_Click ]********************************
    ' Descripcion: Realiza la validación y la confección de la condición 
    ' de búsqueda para el Informe de Listado de Cuenta
    ' ************************************************************************************
    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        ' The condition is rebuilt only after validation passes, and before the report reads it.
        If Validaciones() = True Then
            ArmarCondicion()
            InfListadoCuenta()
        End If
    End Sub
    ' ********************************[ cmdLimpiar_Click ]********************************
    ' Descripcion: Lilma los datos del formulario
    ' ************************************************************************************
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ' ********************************[ Fecha1_KeyPress ]********************************
    ' ***********************************************************************************
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then Fecha2.Focus()
        ' 42 is the character code of '*', the key this form uses to open a lookup or show a
        ' control's message. Keys.Enter is 13, the same as the carriage return that Enter produces
        ' in KeyPress.
        If tecla = 42 Then Mensaje(Fecha1.Mensaje)
    End Sub

    ' ********************************[ Fecha2_KeyPress ]********************************
    ' ***********************************************************************************
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then TextBox10.Focus()
        If tecla = 42 Then Mensaje(Fecha2.Mensaje)
    End Sub
    ' ********************************[ TextBox10_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        ' Characters absent from StringCadena are discarded. Enter and '*' must be in StringCadena
        ' to reach the branches below.
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = Keys.Enter Then TextBox9.Focus()
            If tecla = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A zero key leaves the box and its label as they were.
                If Campo_clave_tablas <> 0 Then
                    ' Tag keeps the lookup key and Text the visible number. Validaciones and
                    ' ArmarCondicion read only Text, so a number typed by hand is filtered the
                    ' same as one picked with '*'.
                    TextBox10.Tag = Campo_clave_tablas
                    TextBox10.Text = Campo_numero_tablas
                    Label22.Text = Campo_descripcion_tablas
                End If
                ' Clearing tecla makes e.Handled true below, so the '*' never lands in the box.
                tecla = 0
            End If
        End If
        ' Handled stops a rejected or consumed character from reaching the text box.
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ TextBox9_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = Keys.Enter Then TextBox1.Focus()
            If tecla = 42 Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox9.Tag = Campo_clave_tablas
                    TextBox9.Text = Campo_numero_tablas
                    Label21.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ TextBox1_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = Keys.Enter Then TextBox2.Focus()
            If tecla = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ TextBox2_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = Keys.Enter Then TextBox5.Focus()
            If tecla = 42 Then
                Buscar_Tabla("DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "Buscar Departamento de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ TextBox5_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = Keys.Enter Then TextBox6.Focus()
            If tecla = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = Campo_numero_tablas
                    Label11.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ TextBox6_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = Keys.Enter Then TextBox11.Focus()
            If tecla = 42 Then
                Buscar_Tabla("DIVISIONEMPRESA", "DESDIVISION", "CODDIVISION", "NUMDIVISION", "Buscar División de la Empresa", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ TextBox11_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox11_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress
        ' Unlike the other range boxes, there is no StringCadena filter here. Every character
        ' except '*' reaches the text.
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then TextBox12.Focus()
        If tecla = 42 Then
            MdBuscador.Buscar_Tabla("TIPOPAGO", "DESTIPOPAGO", "CODTIPOPAGO", "NUMTIPOPAGO", "Buscar Formas de Pago", "", "", "", "", "", "", "", "", "", "", "", "")
            ' A zero key swallows the '*' and leaves the box and label unchanged.
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            ' The visible number is read back by key rather than taken from Campo_numero_tablas.
            TextBox11.Text = funcion.Descripcion_Tabla("NUMTIPOPAGO", "TIPOPAGO", "CODTIPOPAGO", Val(Campo_clave_tablas), EmpCodigo)
            Label24.Text = funcion.Descripcion_Tabla("DESTIPOPAGO", "TIPOPAGO", "CODTIPOPAGO", Val(Campo_clave_tablas), EmpCodigo)
            ' A "0" result is shown as a blank description.
            If Label24.Text = "0" Then Label24.Text = ""
            e.Handled = True
        End If
        ' Asc only gives 0 here for a NUL character.
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ TextBox12_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Enter Then TextBox3.Focus()
        If tecla = 42 Then
            MdBuscador.Buscar_Tabla("TIPOPAGO", "DESTIPOPAGO", "CODTIPOPAGO", "NUMTIPOPAGO", "Buscar Formas de Pago", "", "", "", "", "", "", "", "", "", "", "", "")
            If Val(Campo_clave_tablas) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            TextBox12.Text = funcion.Descripcion_Tabla("NUMTIPOPAGO", "TIPOPAGO", "CODTIPOPAGO", Val(Campo_clave_tablas), EmpCodigo)
            Label26.Text = funcion.Descripcion_Tabla("DESTIPOPAGO", "TIPOPAGO", "CODTIPOPAGO", Val(Campo_clave_tablas), EmpCodigo)
            If Label26.Text = "0" Then Label26.Text = ""
            e.Handled = True
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ TextBox3_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = Keys.Enter Then TextBox4.Focus()
            If tecla = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    ' The label shows surname and name trimmed and joined by one space, built in
                    ' SQL.
                    Label6.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ TextBox4_KeyPress ]********************************
    ' Descripcion: Realiza la búsqueda de las Tablas Auxiliares
    ' **************************************************************************************
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = Keys.Enter Then cmdMostrar.Focus()
            If tecla = 42 Then
                Buscar_Tabla("EMPLEADO", "APELLIDO", "CODEMPLEADO", "NUMEMPLEADO", "Buscar Empleado", "", "", "", "NOMBRE", "Nombre", "DOCUMENTOIDENTIDAD", "DNI", "NUMEROIPS", "Número IPS", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = Campo_numero_tablas
                    Label8.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) + ' ' + RTRIM(NOMBRE)", "EMPLEADO", "CODEMPLEADO", Val(Campo_clave_tablas), EmpCodigo)
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        ' Arrow keys follow the same chain as Enter: Fecha1, Fecha2, TextBox10, TextBox9,
        ' TextBox1, TextBox2, TextBox5, TextBox6, TextBox11, TextBox12, TextBox3, TextBox4, then
        ' cmdMostrar. Up from Fecha1 wraps to TextBox4.
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub Texbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox11.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub TextBox11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox11.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox12.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub TextBox12_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox12.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox11.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox12.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ KeyDown ]********************************
    ' Descripcion: Permite al Utilizar las Direcciones del Teclado Desplazarse
    ' entre los Controles del Formulario
    ' ***************************************************************************
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                cmdMostrar.Focus()
                e.Handled = True
        End Select
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, muestra el mensaje que 
    ' contiene la descripción del Control
    ' *****************************************************************************
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        ' Runs each time focus leaves the date, showing that control's message.
        Mensaje(Fecha1.Mensaje)
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, muestra el mensaje que 
    ' contiene la descripción del Control
    ' *****************************************************************************
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Runs each time focus leaves the box, so a number typed by hand is also looked up without
        ' pressing '*'.
        Mensaje(funcion.descripcion_rango(TextBox1, Label2, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Label4, "NUMDEPARTAMENTO", "DEPARTAMENTOEMPRESA", "DESDEPARTAMENTO", EmpCodigo))
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.descripcion_rango(TextBox5, Label11, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Mensaje(funcion.descripcion_rango(TextBox6, Label13, "NUMDIVISION", "DIVISIONEMPRESA", "DESDIVISION", EmpCodigo))
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox11_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.Validated
        Mensaje(funcion.descripcion_rango(TextBox11, Label24, "NUMTIPOPAGO", "TIPOPAGO", "DESTIPOPAGO", EmpCodigo))
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox12_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Validated
        Mensaje(funcion.descripcion_rango(TextBox12, Label26, "NUMTIPOPAGO", "TIPOPAGO", "DESTIPOPAGO", EmpCodigo))
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label6, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label8, "NUMEMPLEADO", "EMPLEADO", "APELLIDO +' '+ NOMBRE", EmpCodigo))
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Label21, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    ' ********************************[ Validated ]********************************
    ' Descripcion: Cuando el control a perdido el foco, busca la descripción
    ' de la Tabla Auxiliar. Y Muestra el mensaje que contiene la descripción 
    ' del Control
    ' *****************************************************************************
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Label22, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub

#End Region
#Region " Métodos Públicos "
    ' ********************************[ Validaciones ]********************************
    ' Descripcion: Se valida que el Desde no sea mayor que el Hasta en los controles
    ' Y se valida que las Fechas sean correctas
    ' ********************************************************************************
    Public Function Validaciones() As Boolean
        ' Validación de las Sucursales
        If TextBox10.Text.Length <> Nothing And TextBox9.Text.Length <> Nothing Then
            ' Length <> Nothing is Length <> 0, so a range is checked only when both ends are
            ' filled. The values are compared as text, not as numbers: a Desde of "9" and a Hasta
            ' of "10" are rejected, because "10" sorts before "9". The quoted comparisons in
            ' ArmarCondicion order the values the same way.
            If TextBox9.Text < TextBox10.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox9.Focus()
                Return False
            End If
        End If
        ' Validación de Departamentos 
        If TextBox1.Text.Length <> Nothing And TextBox2.Text.Length <> Nothing Then
            If TextBox2.Text < TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox2.Focus()
                Return False
            End If
        End If
        ' Validación de Divisiones 
        If TextBox5.Text.Length <> Nothing And TextBox6.Text.Length <> Nothing Then
            If TextBox6.Text < TextBox5.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox6.Focus()
                Return False
            End If
        End If
        ' Validación de Forma de Pago
        If TextBox11.Text.Length <> Nothing And TextBox12.Text.Length <> Nothing Then
            If TextBox12.Text < TextBox11.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox12.Focus()
                Return False
            End If
        End If
        ' Validación de Empleados
        If TextBox3.Text.Length <> Nothing And TextBox4.Text.Length <> Nothing Then
            If TextBox4.Text < TextBox3.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....")
                TextBox4.Focus()
                Return False
            End If
        End If
        ' Validación de Fechas 
        If Fecha2.FechaDate < Fecha1.FechaDate Then
            Mensaje("La fecha debe ser mayor")
            Fecha2.Focus()
            Return False
        Else
            ' An empty Hasta date is filled with the last day of the current month, the same
            ' default Limpiar sets.
            If Fecha2.FechaCadena.Trim = "" Then
                Fecha2.Text = CDate(Date.DaysInMonth(Now.Year, Now.Month) & "/" & Now.Month.ToString & "/" & Now.Year.ToString).ToShortDateString
            End If
        End If
        Return True
    End Function
    ' ********************************[ TextoSql ]********************************
    ' Descripcion: Duplica las comillas simples del valor para la condición
    ' ****************************************************************************
    Private Function TextoSql(ByVal valor As String) As String
        ' Doubles each single quote so the value stays inside its SQL literal. For example,
        ' O'BRIEN becomes O''BRIEN.
        Return Replace(valor, "'", "''")
    End Function
    ' ********************************[ ArmarCondicion ]********************************
    ' Descripcion: Arma la Condicion para la busqueda de acuerdo al rango
    ' Seleccionado en la Pantalla
    ' **********************************************************************************
    Private Sub ArmarCondicion()
        ' Cleared on every run so clauses from an earlier click are not repeated.
        condicion = ""
        ' Sucursales
        If TextBox10.Text.Length <> Nothing And TextBox9.Text.Length <> Nothing Then
            ' Every clause starts with "AND " and uses the aliases SS, D, DI, T and E, so these
            ' must match the query that receives condicion. Both ends give an inclusive range. For
            ' example, Desde "1" and Hasta "3" give AND SS.NUMSUCURSAL >= '1' AND SS.NUMSUCURSAL
            ' <= '3'.
            condicion &= "AND SS.NUMSUCURSAL >= '" & TextoSql(TextBox10.Text) & "' AND SS.NUMSUCURSAL <= '" & TextoSql(TextBox9.Text) & "' "
        End If
        If TextBox10.Text.Length <> Nothing And TextBox9.Text.Length = Nothing Then
            condicion &= "AND SS.NUMSUCURSAL >= '" & TextoSql(TextBox10.Text) & "'"
        End If
        If TextBox10.Text.Length = Nothing And TextBox9.Text.Length <> Nothing Then
            condicion &= "AND SS.NUMSUCURSAL <= '" & TextoSql(TextBox9.Text) & "' "
        End If
        ' Departamentos 
        If TextBox1.Text.Length <> Nothing And TextBox2.Text.Length <> Nothing Then
            condicion &= "AND D.NUMDEPARTAMENTO >= '" & TextoSql(TextBox1.Text) & "' AND D.NUMDEPARTAMENTO <= '" & TextoSql(TextBox2.Text) & "' "
        End If
        If TextBox1.Text.Length <> Nothing And TextBox2.Text.Length = Nothing Then
            condicion &= "AND D.NUMDEPARTAMENTO >= '" & TextoSql(TextBox1.Text) & "'"
        End If
        If TextBox1.Text.Length = Nothing And TextBox2.Text.Length <> Nothing Then
            condicion &= "AND D.NUMDEPARTAMENTO <= '" & TextoSql(TextBox2.Text) & "' "
        End If
        ' Divisiones
        If TextBox5.Text.Length <> Nothing And TextBox6.Text.Length <> Nothing Then
            condicion &= "AND DI.NUMDIVISION >= '" & TextoSql(TextBox5.Text) & "' AND DI.NUMDIVISION <= '" & TextoSql(TextBox6.Text) & "' "
        End If
        If TextBox5.Text.Length <> Nothing And TextBox6.Text.Length = Nothing Then
            condicion &= "AND DI.NUMDIVISION >= '" & TextoSql(TextBox5.Text) & "'"
        End If
        If TextBox5.Text.Length = Nothing And TextBox6.Text.Length <> Nothing Then
            condicion &= "AND DI.NUMDIVISION <= '" & TextoSql(TextBox6.Text) & "' "
        End If
        ' Formas de Pago
        If TextBox11.Text.Length <> Nothing And TextBox12.Text.Length <> Nothing Then
            condicion &= "AND T.NUMTIPOPAGO >= '" & TextoSql(TextBox11.Text) & "' AND T.NUMTIPOPAGO <= '" & TextoSql(TextBox12.Text) & "' "
        End If
        If TextBox11.Text.Length <> Nothing And TextBox12.Text.Length = Nothing Then
            condicion &= "AND T.NUMTIPOPAGO >= '" & TextoSql(TextBox11.Text) & "'"
        End If
        If TextBox11.Text.Length = Nothing And TextBox12.Text.Length <> Nothing Then
            condicion &= "AND T.NUMTIPOPAGO <= '" & TextoSql(TextBox12.Text) & "' "
        End If
        ' Empleados
        If TextBox3.Text.Length <> Nothing And TextBox4.Text.Length <> Nothing Then
            condicion &= "AND E.NUMEMPLEADO >= '" & TextoSql(TextBox3.Text) & "' AND E.NUMEMPLEADO <= '" & TextoSql(TextBox4.Text) & "' "
        End If
        If TextBox3.Text.Length <> Nothing And TextBox4.Text.Length = Nothing Then
            condicion &= "AND E.NUMEMPLEADO >= '" & TextoSql(TextBox3.Text) & "'"
        End If
        If TextBox3.Text.Length = Nothing And TextBox4.Text.Length <> Nothing Then
            condicion &= "AND E.NUMEMPLEADO <= '" & TextoSql(TextBox4.Text) & "' "
        End If
        If RadioButton2.Checked = True Then
            condicion &= "AND E.NROCUENTA IS NOT NULL AND E.NROCUENTA <> '' "
        ElseIf RadioButton3.Checked = True Then
            condicion &= "AND (E.NROCUENTA IS  NULL OR E.NROCUENTA = '') "
        End If
    End Sub
    ' ********************************[ DecimalMoneda ]********************************
    ' Descripcion: Obtiene la Cantidad de Decimales de acuerdo con la Moneda Nacional
    ' **********************************************************************************
    Private Sub DecimalMoneda()
        ' A currency whose DECIMALES is 0 prints amounts with no decimals. Otherwise the general
        ' amount decimal count is used.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo) = 0 Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub
    ' ********************************[ InfListadoCuenta ]********************************
    ' Descripcion: Arma el InfListadoCuenta con los datos de los controles
    ' ************************************************************************************
    Private Sub InfListadoCuenta()
        ' A new viewer and report are created on every click, and Show is not modal, so several
        ' listings can be open at once.
        Ver = New VerInformes
        reporte = New Reportes.infListadoCuenta
        ' Must run before SetDataSource, because canDecimales is passed in that call.
        DecimalMoneda()
        ' Each range end reaches the report as its number, two spaces and its description. For
        ' example, "3" with "VENTAS" gives "3  VENTAS", and an empty end gives just the two
        ' spaces. canDecimales must already be set by DecimalMoneda.
        reporte.SetDataSource(informe.InfListadoCuenta(Fecha1.FechaCadena, Fecha2.FechaCadena, TextBox10.Text & "  " & Label22.Text, TextBox9.Text & "  " & Label21.Text, TextBox1.Text & "  " & Label2.Text, TextBox2.Text & "  " & Label4.Text, TextBox5.Text & "  " & Label11.Text, TextBox6.Text & "  " & Label13.Text, TextBox3.Text & "  " & Label6.Text, TextBox4.Text & "  " & Label8.Text, TextBox11.Text & "  " & Label24.Text, TextBox12.Text & "  " & Label26.Text, canDecimales, condicion, EmpCodigo))
        ' Hides the group tree panel so the report uses the whole viewer.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub
#End Region

End Class
