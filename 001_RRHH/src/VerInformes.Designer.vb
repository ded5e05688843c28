Partial Class VerInformes
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MyCrystalReportViewer1 As myCrystalReportViewer
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(VerInformes))
        Me.MyCrystalReportViewer1 = New myCrystalReportViewer
        Me.SuspendLayout()
        '
        'MyCrystalReportViewer1
        '
        Me.MyCrystalReportViewer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MyCrystalReportViewer1.DisplayGroupTree = True
        Me.MyCrystalReportViewer1.DisplayStatusbar = True
        Me.MyCrystalReportViewer1.DisplayToolbar = True
        Me.MyCrystalReportViewer1.Location = New System.Drawing.Point(0, 0)
        Me.MyCrystalReportViewer1.Name = "MyCrystalReportViewer1"
        Me.MyCrystalReportViewer1.ReportSource = Nothing
        Me.MyCrystalReportViewer1.Size = New System.Drawing.Size(584, 448)
        Me.MyCrystalReportViewer1.TabIndex = 0
        '
        'VerInformes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 446)
        Me.Controls.Add(Me.MyCrystalReportViewer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "VerInformes"
        Me.Text = "Visualizador de Informes"
        Me.ResumeLayout(False)

    End Sub

End Class
