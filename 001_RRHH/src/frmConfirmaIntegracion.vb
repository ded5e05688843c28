''' <summary>
''' Dialog that ImportarMovimientos opens when some employees' hours already have movements: it
''' lists those rows under the warning in lblAtencion and returns Yes ("Continuar") or No
''' ("Cancelar") through ShowDialog.
''' </summary>
Public Class frmConfirmaIntegracion
    Inherits System.Windows.Forms.Form

    ' Public because the caller reaches it late-bound, through a variable of type Object.
    Public WithEvents lblAtencion As System.Windows.Forms.Label
    Friend WithEvents dgDatos As System.Windows.Forms.DataGridView
    Friend WithEvents cmdSi As System.Windows.Forms.Button
    Friend WithEvents cmdNo As System.Windows.Forms.Button

    Public Sub New(ByVal datos As DataTable)
        MyBase.New()
        InitializeComponent()
        dgDatos.DataSource = datos
    End Sub

    Private Sub InitializeComponent()
        Me.lblAtencion = New System.Windows.Forms.Label
        Me.dgDatos = New System.Windows.Forms.DataGridView
        Me.cmdSi = New System.Windows.Forms.Button
        Me.cmdNo = New System.Windows.Forms.Button
        CType(Me.dgDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblAtencion
        '
        Me.lblAtencion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAtencion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblAtencion.ForeColor = System.Drawing.Color.DarkRed
        Me.lblAtencion.Location = New System.Drawing.Point(8, 8)
        Me.lblAtencion.Name = "lblAtencion"
        Me.lblAtencion.Size = New System.Drawing.Size(584, 40)
        Me.lblAtencion.Text = "Atención"
        '
        'dgDatos
        '
        Me.dgDatos.AllowUserToAddRows = False
        Me.dgDatos.AllowUserToDeleteRows = False
        Me.dgDatos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgDatos.Location = New System.Drawing.Point(8, 52)
        Me.dgDatos.Name = "dgDatos"
        Me.dgDatos.ReadOnly = True
        Me.dgDatos.RowHeadersVisible = False
        Me.dgDatos.Size = New System.Drawing.Size(584, 268)
        Me.dgDatos.TabIndex = 2
        '
        'cmdSi
        '
        Me.cmdSi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSi.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.cmdSi.Location = New System.Drawing.Point(436, 328)
        Me.cmdSi.Name = "cmdSi"
        Me.cmdSi.Size = New System.Drawing.Size(75, 25)
        Me.cmdSi.TabIndex = 0
        Me.cmdSi.Text = "Continuar"
        '
        'cmdNo
        '
        Me.cmdNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.cmdNo.Location = New System.Drawing.Point(517, 328)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Size = New System.Drawing.Size(75, 25)
        Me.cmdNo.TabIndex = 1
        Me.cmdNo.Text = "Cancelar"
        '
        'frmConfirmaIntegracion
        '
        Me.AcceptButton = Me.cmdSi
        Me.CancelButton = Me.cmdNo
        Me.ClientSize = New System.Drawing.Size(600, 361)
        Me.Controls.Add(Me.lblAtencion)
        Me.Controls.Add(Me.dgDatos)
        Me.Controls.Add(Me.cmdSi)
        Me.Controls.Add(Me.cmdNo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfirmaIntegracion"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Confirmar integración"
        CType(Me.dgDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
End Class
