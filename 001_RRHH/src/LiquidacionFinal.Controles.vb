' Builds the settlement screen's layout in code rather than through designer-serialized
' properties. InitializeComponent creates every control and then hands each one to a small helper
' (Campo, Etiqueta, EnLinea, Imagen, Boton), which sets its position, size, tab order and look and
' adds it to the form. Layout is suspended while this happens and resumed at the end.
Imports Funcion.fgAgrupar
Imports Funcion.Funciones
Imports Funcion.Entrada
Imports LaMarvin.Windows.Forms

Partial Public Class LiquidacionFinal
    Inherits System.Windows.Forms.Form

#Region " Código generado por el Diseñador de Windows Forms "

    ''' <summary>
    ''' The screen's layout (its designer code was lost), built from the WithEvents fields of
    ''' LiquidacionFinal.vb and LiquidacionFinal.Designer.vb and the code that uses them: the
    ''' employee and his dates, seniority and averages, the currency and its rates, the line
    ''' entry (movement, dates, days, daily, taxable, income, discount), the detail grid with its
    ''' net total, and the buttons. TextBox6 only carries the settlement's code in its Tag.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Tool1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.WinPopup1 = New WinPopup.WinPopup
        Me.TopLeftColor = New LaMarvin.Windows.Forms.ColorPicker
        Me.BottomRightColor = New LaMarvin.Windows.Forms.ColorPicker
        Me.cmdPrimero = New System.Windows.Forms.Button
        Me.cmdAnterior = New System.Windows.Forms.Button
        Me.cmdSiguiente = New System.Windows.Forms.Button
        Me.cmdUltimo = New System.Windows.Forms.Button
        Me.cmdBuscar = New System.Windows.Forms.Button
        Me.cmdNuevo = New System.Windows.Forms.Button
        Me.cmdModificar = New System.Windows.Forms.Button
        Me.cmdGrabar = New System.Windows.Forms.Button
        Me.cmdCancelar = New System.Windows.Forms.Button
        Me.cmdEliminar = New System.Windows.Forms.Button
        Me.cmdImprimir = New System.Windows.Forms.Button
        Me.cmdcuenta = New System.Windows.Forms.Button
        Me.cmdforma = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.TextBox15 = New System.Windows.Forms.TextBox
        Me.TextBox16 = New System.Windows.Forms.TextBox
        Me.TextBox17 = New System.Windows.Forms.TextBox
        Me.Fecha1 = New RRHH.Fecha
        Me.Fecha2 = New RRHH.Fecha
        Me.Fecha3 = New RRHH.Fecha
        Me.Fecha4 = New RRHH.Fecha
        Me.Fecha5 = New RRHH.Fecha
        Me.TxtMoneda1 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda2 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda3 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda4 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda5 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda6 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda7 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda8 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda9 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda10 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TxtMoneda11 = New TxtMoneda.TxtMoneda(Me.components)
        Me.Volcar1 = New System.Windows.Forms.PictureBox
        Me.Volcar2 = New System.Windows.Forms.PictureBox
        Me.Borrar1 = New System.Windows.Forms.PictureBox
        Me.Borrar2 = New System.Windows.Forms.PictureBox
        Me.dgDetalle = New System.Windows.Forms.DataGrid
        Me.Label1 = New System.Windows.Forms.Label : Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label : Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label : Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label : Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label : Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label : Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label : Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label : Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label : Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label : Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label : Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label : Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label : Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label : Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label : Me.Label30 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label : Me.Label32 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label : Me.Label34 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label : Me.Label36 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label : Me.Label38 = New System.Windows.Forms.Label
        CType(Me.Volcar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Volcar2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Borrar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Borrar2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgDetalle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Navigation and colours
        '
        Boton(Me.cmdPrimero, "|<", 16, 8, 40, 20)
        Boton(Me.cmdAnterior, "<", 58, 8, 40, 20)
        Boton(Me.cmdSiguiente, ">", 100, 8, 40, 20)
        Boton(Me.cmdUltimo, ">|", 142, 8, 40, 20)
        Boton(Me.cmdBuscar, "&Buscar", 190, 8, 80, 21)
        Me.TopLeftColor.Color = System.Drawing.Color.LightSteelBlue
        Me.TopLeftColor.Location = New System.Drawing.Point(900, 8)
        Me.TopLeftColor.Size = New System.Drawing.Size(12, 12)
        Me.TopLeftColor.Name = "TopLeftColor"
        Me.BottomRightColor.Color = System.Drawing.Color.White
        Me.BottomRightColor.Location = New System.Drawing.Point(916, 8)
        Me.BottomRightColor.Size = New System.Drawing.Size(12, 12)
        Me.BottomRightColor.Name = "BottomRightColor"
        Me.Controls.Add(Me.TopLeftColor)
        Me.Controls.Add(Me.BottomRightColor)
        '
        'The employee and his dates (left column)
        '
        Campo(Me.Label1, "Empleado *", Me.TextBox1, 16, 40, 80, 0)
        Etiqueta(Me.Label2, "", 220, 40, 300)
        Campo(Me.Label31, "Sucursal", Nothing, 16, 66, 0, 0)
        Etiqueta(Me.Label35, "", 130, 66, 300)
        Campo(Me.Label32, "Departamento", Nothing, 16, 92, 0, 0)
        Etiqueta(Me.Label36, "", 130, 92, 300)
        Campo(Me.Label33, "Función", Nothing, 16, 118, 0, 0)
        Etiqueta(Me.Label37, "", 130, 118, 300)
        Campo(Me.Label4, "Fecha Ingreso *", Me.Fecha1, 16, 144, 90, 1)
        Campo(Me.Label3, "Fecha Salida *", Me.Fecha4, 16, 170, 90, 2)
        Campo(Me.Label17, "Fecha Liquidación *", Me.Fecha5, 16, 196, 90, 3)
        Campo(Me.Label18, "Motivo Salida", Me.TextBox16, 16, 222, 300, 4)
        Campo(Me.Label5, "Moneda *", Me.TextBox3, 16, 248, 60, 12)
        Etiqueta(Me.Label6, "", 196, 248, 230)
        Campo(Me.Label7, "Cotización 1", Me.TxtMoneda1, 16, 274, 100, 13)
        Campo(Me.Label8, "Cotización 2", Me.TxtMoneda2, 250, 274, 100, 14)
        Campo(Me.Label27, "Preparó", Me.TextBox4, 16, 300, 110, 15)
        Campo(Me.Label28, "Revisó", Me.TextBox2, 250, 300, 110, 16)
        '
        'Seniority, averages and remarks (right column)
        '
        Campo(Me.Label19, "Antigüedad (años)", Me.TextBox8, 480, 66, 80, 5)
        Campo(Me.Label20, "Meses", Me.TextBox9, 480, 92, 80, 6)
        Campo(Me.Label21, "Días", Me.TextBox10, 480, 118, 80, 7)
        Campo(Me.Label22, "Salario Promedio", Me.TxtMoneda8, 480, 144, 120, 8)
        Campo(Me.Label23, "Promedio Diario", Me.TxtMoneda9, 480, 170, 120, 9)
        Campo(Me.Label24, "Otros", Me.TxtMoneda10, 480, 196, 120, 10)
        Campo(Me.Label25, "Observación 1", Me.TextBox15, 480, 222, 300, 11)
        Campo(Me.Label26, "Observación 2", Me.TextBox17, 480, 248, 300, 17)
        Me.TextBox6.Location = New System.Drawing.Point(480, 40)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Visible = False
        Me.Controls.Add(Me.TextBox6)
        Me.Label30.Visible = False
        Me.Label34.Visible = False
        '
        'A line of the settlement
        '
        Etiqueta(Me.Label10, "Movimiento", 16, 330, 70)
        Etiqueta(Me.Label11, "Descripción", 90, 330, 200)
        Etiqueta(Me.Label12, "Desde", 294, 330, 80)
        Etiqueta(Me.Label13, "Hasta", 378, 330, 80)
        Etiqueta(Me.Label14, "Días", 462, 330, 60)
        Etiqueta(Me.Label15, "Diario", 526, 330, 80)
        Etiqueta(Me.Label38, "Imponible", 610, 330, 90)
        Etiqueta(Me.Label16, "Haber", 704, 330, 90)
        Etiqueta(Me.Label29, "Descuento", 798, 330, 90)
        EnLinea(Me.TextBox7, 16, 70, 18)
        EnLinea(Me.TextBox5, 90, 200, 19)
        EnLinea(Me.Fecha2, 294, 80, 20)
        EnLinea(Me.Fecha3, 378, 80, 21)
        EnLinea(Me.TxtMoneda3, 462, 60, 22)
        EnLinea(Me.TxtMoneda4, 526, 80, 23)
        EnLinea(Me.TxtMoneda11, 610, 90, 24)
        EnLinea(Me.TxtMoneda5, 704, 90, 25)
        EnLinea(Me.TxtMoneda7, 798, 90, 26)
        Imagen(Me.Volcar1, "Volcar1", 892, System.Drawing.Color.SteelBlue, True)
        Imagen(Me.Volcar2, "Volcar2", 892, System.Drawing.Color.LightSteelBlue, False)
        Imagen(Me.Borrar1, "Borrar1", 914, System.Drawing.Color.IndianRed, True)
        Imagen(Me.Borrar2, "Borrar2", 914, System.Drawing.Color.LightCoral, False)
        Me.Tool1.SetToolTip(Me.Volcar1, "Agrega la línea")
        Me.Tool1.SetToolTip(Me.Volcar2, "Agrega la línea")
        Me.Tool1.SetToolTip(Me.Borrar1, "Elimina la línea")
        Me.Tool1.SetToolTip(Me.Borrar2, "Elimina la línea")
        '
        'dgDetalle
        '
        Me.dgDetalle.CaptionVisible = False
        Me.dgDetalle.DataMember = ""
        Me.dgDetalle.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgDetalle.Location = New System.Drawing.Point(16, 374)
        Me.dgDetalle.Name = "dgDetalle"
        Me.dgDetalle.ReadOnly = True
        Me.dgDetalle.Size = New System.Drawing.Size(912, 200)
        Me.dgDetalle.TabIndex = 27
        Me.Controls.Add(Me.dgDetalle)
        Campo(Me.Label9, "Total Neto", Me.TxtMoneda6, 680, 582, 134, 28)
        Me.TxtMoneda6.ReadOnly = True
        '
        'Buttons
        '
        Boton(Me.cmdNuevo, "&Nuevo", 16, 616, 104, 23)
        Boton(Me.cmdModificar, "&Modificar", 124, 616, 104, 23)
        Boton(Me.cmdGrabar, "&Grabar", 232, 616, 104, 23)
        Boton(Me.cmdCancelar, "&Cancelar", 340, 616, 104, 23)
        Boton(Me.cmdEliminar, "&Eliminar", 448, 616, 104, 23)
        Boton(Me.cmdImprimir, "&Imprimir Recibo", 556, 616, 120, 23)
        Boton(Me.cmdcuenta, "M&ovimientos", 680, 616, 120, 23)
        Boton(Me.cmdforma, "&Forma de Pago", 804, 616, 124, 23)
        '
        'WinPopup1
        '
        Me.WinPopup1.Name = "WinPopup1"
        Me.WinPopup1.Visible = False
        Me.Controls.Add(Me.WinPopup1)
        '
        'LiquidacionFinal
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(944, 652)
        Me.KeyPreview = True
        Me.Name = "LiquidacionFinal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Liquidación Final"
        CType(Me.Volcar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Volcar2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Borrar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Borrar2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgDetalle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>A caption at x, y and, when given, its field beside it.</summary>
    Private Sub Campo(ByVal titulo As Label, ByVal texto As String, ByVal campo As Control, ByVal x As Integer, ByVal y As Integer,
                      ByVal ancho As Integer, ByVal orden As Integer)
        ' The caption sits 3 pixels lower than its field and is 112 wide, and the field starts at
        ' x + 114. Campo at (16, 40) thus puts the caption at (16, 43) and the field at (130, 40).
        Etiqueta(titulo, texto, x, y + 3, 112)
        ' With no field the row is caption-only, and its value is shown by a separate Etiqueta
        ' placed at x 130, which is 16 + 114.
        If campo Is Nothing Then Return
        campo.Location = New System.Drawing.Point(x + 114, y)
        campo.Size = New System.Drawing.Size(ancho, 20)
        ' The orden argument fixes the keyboard tab sequence across the fields.
        campo.TabIndex = orden
        Me.Controls.Add(campo)
    End Sub

    Private Sub Etiqueta(ByVal titulo As Label, ByVal texto As String, ByVal x As Integer, ByVal y As Integer, ByVal ancho As Integer)
        titulo.BackColor = System.Drawing.Color.Transparent
        titulo.Location = New System.Drawing.Point(x, y)
        titulo.Size = New System.Drawing.Size(ancho, 16)
        titulo.Text = texto
        Me.Controls.Add(titulo)
    End Sub

    Private Sub EnLinea(ByVal campo As Control, ByVal x As Integer, ByVal ancho As Integer, ByVal orden As Integer)
        ' Every line-entry field sits on the row at y 348, below the headings at 330, so only x
        ' and width vary.
        campo.Location = New System.Drawing.Point(x, 348)
        campo.Size = New System.Drawing.Size(ancho, 20)
        campo.TabIndex = orden
        Me.Controls.Add(campo)
    End Sub

    Private Sub Imagen(ByVal imagen As PictureBox, ByVal nombre As String, ByVal x As Integer, ByVal color As System.Drawing.Color, ByVal visible As Boolean)
        imagen.BackColor = color
        imagen.Cursor = System.Windows.Forms.Cursors.Hand
        imagen.Location = New System.Drawing.Point(x, 348)
        imagen.Name = nombre
        imagen.Size = New System.Drawing.Size(20, 20)
        ' Each pair shares one spot (x 892 or 914), and only the picture passed True shows at
        ' first.
        imagen.Visible = visible
        Me.Controls.Add(imagen)
    End Sub

    Private Sub Boton(ByVal boton As Button, ByVal texto As String, ByVal x As Integer, ByVal y As Integer, ByVal ancho As Integer, ByVal alto As Integer)
        boton.BackColor = System.Drawing.Color.Transparent
        boton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        boton.ForeColor = System.Drawing.Color.SteelBlue
        boton.Location = New System.Drawing.Point(x, y)
        boton.Size = New System.Drawing.Size(ancho, alto)
        ' Buttons are kept out of the Tab cycle, so Tab walks only through the input fields.
        boton.TabStop = False
        boton.Text = texto
        Me.Controls.Add(boton)
    End Sub

#End Region

End Class
