''' <summary>
''' The screen's constructor, Dispose and InitializeComponent (their designer code was lost), built
''' from its WithEvents fields and the code that uses them: the year, the half-year, the branch and
''' employee ranges, the employer numbers (labour ministry and IPS) and the Mostrar button that
''' writes the wages register to the workbook chosen in SaveFileDialog1.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RegistroSueldoJornalesExcel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Private SentEmpleado As New SentEmpleado.Empleado

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdMostrar = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        ' The captions, each at the left of its field.
        Dim fila As Integer = 16
        For Each texto As String In New String() {"Año", "Desde Sucursal", "Hasta Sucursal", "Desde Empleado", "Hasta Empleado", "Semestre (1) (2)", "Número Patronal", "Número Patronal IPS"}
            Me.Controls.Add(New System.Windows.Forms.Label With {.Text = texto, .BackColor = System.Drawing.Color.Transparent, _
                            .Location = New System.Drawing.Point(16, fila + 3), .Size = New System.Drawing.Size(120, 16)})
            fila += 26
        Next
        Me.TextBox1.Location = New System.Drawing.Point(144, 16)
        Me.TextBox1.MaxLength = 4
        Me.TextBox1.Size = New System.Drawing.Size(48, 20)
        Me.TextBox1.TabIndex = 0
        ' The second year field of the lost layout: its Up/Down keys are handled, nothing reads it.
        Me.TextBox2.Location = New System.Drawing.Point(200, 16)
        Me.TextBox2.Size = New System.Drawing.Size(48, 20)
        Me.TextBox2.Visible = False
        Me.TextBox9.Location = New System.Drawing.Point(144, 42)
        Me.TextBox9.Size = New System.Drawing.Size(80, 20)
        Me.TextBox9.TabIndex = 1
        Me.Label22.Location = New System.Drawing.Point(232, 45)
        Me.Label22.Size = New System.Drawing.Size(280, 16)
        Me.TextBox10.Location = New System.Drawing.Point(144, 68)
        Me.TextBox10.Size = New System.Drawing.Size(80, 20)
        Me.TextBox10.TabIndex = 2
        Me.Label21.Location = New System.Drawing.Point(232, 71)
        Me.Label21.Size = New System.Drawing.Size(280, 16)
        Me.TextBox3.Location = New System.Drawing.Point(144, 94)
        Me.TextBox3.Size = New System.Drawing.Size(80, 20)
        Me.TextBox3.TabIndex = 3
        Me.Label12.Location = New System.Drawing.Point(232, 97)
        Me.Label12.Size = New System.Drawing.Size(280, 16)
        Me.TextBox4.Location = New System.Drawing.Point(144, 120)
        Me.TextBox4.Size = New System.Drawing.Size(80, 20)
        Me.TextBox4.TabIndex = 4
        Me.Label13.Location = New System.Drawing.Point(232, 123)
        Me.Label13.Size = New System.Drawing.Size(280, 16)
        Me.TextBox5.Location = New System.Drawing.Point(144, 146)
        Me.TextBox5.MaxLength = 1
        Me.TextBox5.Size = New System.Drawing.Size(24, 20)
        Me.TextBox5.TabIndex = 5
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(144, 172)
        Me.ComboBox1.Size = New System.Drawing.Size(160, 21)
        Me.ComboBox1.TabIndex = 6
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Location = New System.Drawing.Point(144, 198)
        Me.ComboBox2.Size = New System.Drawing.Size(160, 21)
        Me.ComboBox2.TabIndex = 7
        Me.cmdMostrar.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdMostrar.ForeColor = System.Drawing.Color.SteelBlue
        Me.cmdMostrar.Location = New System.Drawing.Point(528, 16)
        Me.cmdMostrar.Size = New System.Drawing.Size(96, 23)
        Me.cmdMostrar.TabIndex = 8
        Me.cmdMostrar.Text = "&Mostrar"
        Me.SaveFileDialog1.Filter = "Libro de Excel (*.xls)|*.xls"
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(640, 240)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdMostrar, Me.TextBox1, Me.TextBox2, Me.TextBox9, Me.Label22, Me.TextBox10, Me.Label21, _
                             Me.TextBox3, Me.Label12, Me.TextBox4, Me.Label13, Me.TextBox5, Me.ComboBox1, Me.ComboBox2})
        Me.KeyPreview = True
        Me.Name = "RegistroSueldoJornalesExcel"
        Me.Text = "Registro de Sueldos y Jornales - Excel"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>The employer numbers of the company's branches, a blank one (code 0, no filter) first.</summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        ComboBox1.DataSource = SentEmpleado.SucursalPatronal(EmpCodigo, 0)
        ComboBox1.DisplayMember = "NUMPATRONAL"
        ComboBox1.ValueMember = "CODSUCURSAL"
    End Sub

    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            ArmarCondicion()
            infSueldosJornalesSemestrales()
        End If
    End Sub

End Class
