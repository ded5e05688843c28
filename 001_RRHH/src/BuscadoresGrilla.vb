''' <summary>
''' Search dialog that Buscar_Tabla opens. It lists the rows of the table named in
''' Principal.NombretablaBus (code, number and description columns from Principal.CodigoBus,
''' NumCodigoBus and DescripcionBus, plus up to four opCampo columns), filtered by sentencia_where
''' and the company, and narrows them as the user types. Enter or a double click on a row closes
''' it with DialogResult.OK and the row in ResultadoBusqueda; Esc closes it with Cancel.
''' </summary>
Public Class BuscadoresGrilla
    Inherits System.Windows.Forms.Form

    Public Property Titulo_Buscador As String = ""
    Public Property sentencia_where As String = ""
    Public Property group_by As String = ""
    Public Property having As String = ""
    Public Property opCampo1 As String = ""
    Public Property opCampo2 As String = ""
    Public Property opCampo3 As String = ""
    Public Property opCampo4 As String = ""
    Public Property opCampo1Text As String = ""
    Public Property opCampo2Text As String = ""
    Public Property opCampo3Text As String = ""
    Public Property opCampo4Text As String = ""
    ''' <summary>Text the search box starts with, so the list opens already narrowed.</summary>
    Public Property PrimerasPalabras As String = ""

    Private mResultado As parametros
    Private mVista As DataView
    ''' <summary>A fixed condition on the rows listed, in DataView filter syntax ("" for none).</summary>
    Protected FiltroFijo As String = ""

    Friend WithEvents lblBuscar As System.Windows.Forms.Label
    Friend WithEvents txtBuscar As System.Windows.Forms.TextBox
    Friend WithEvents dgBuscar As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAceptar As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblBuscar = New System.Windows.Forms.Label
        Me.txtBuscar = New System.Windows.Forms.TextBox
        Me.dgBuscar = New System.Windows.Forms.DataGridView
        Me.cmdAceptar = New System.Windows.Forms.Button
        Me.cmdCancelar = New System.Windows.Forms.Button
        CType(Me.dgBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblBuscar
        '
        Me.lblBuscar.AutoSize = True
        Me.lblBuscar.Location = New System.Drawing.Point(8, 12)
        Me.lblBuscar.Name = "lblBuscar"
        Me.lblBuscar.Text = "Buscar"
        '
        'txtBuscar
        '
        Me.txtBuscar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBuscar.Location = New System.Drawing.Point(60, 9)
        Me.txtBuscar.Name = "txtBuscar"
        Me.txtBuscar.Size = New System.Drawing.Size(492, 20)
        Me.txtBuscar.TabIndex = 0
        '
        'dgBuscar
        '
        Me.dgBuscar.AllowUserToAddRows = False
        Me.dgBuscar.AllowUserToDeleteRows = False
        Me.dgBuscar.AllowUserToResizeRows = False
        Me.dgBuscar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgBuscar.AutoGenerateColumns = False
        Me.dgBuscar.Location = New System.Drawing.Point(8, 38)
        Me.dgBuscar.MultiSelect = False
        Me.dgBuscar.Name = "dgBuscar"
        Me.dgBuscar.ReadOnly = True
        Me.dgBuscar.RowHeadersVisible = False
        Me.dgBuscar.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgBuscar.Size = New System.Drawing.Size(544, 300)
        Me.dgBuscar.TabIndex = 1
        '
        'cmdAceptar
        '
        Me.cmdAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAceptar.Location = New System.Drawing.Point(396, 346)
        Me.cmdAceptar.Name = "cmdAceptar"
        Me.cmdAceptar.Size = New System.Drawing.Size(75, 25)
        Me.cmdAceptar.TabIndex = 2
        Me.cmdAceptar.Text = "Aceptar"
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelar.Location = New System.Drawing.Point(477, 346)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancelar.TabIndex = 3
        Me.cmdCancelar.Text = "Cancelar"
        '
        'BuscadoresGrilla
        '
        Me.CancelButton = Me.cmdCancelar
        Me.ClientSize = New System.Drawing.Size(560, 379)
        Me.Controls.Add(Me.lblBuscar)
        Me.Controls.Add(Me.txtBuscar)
        Me.Controls.Add(Me.dgBuscar)
        Me.Controls.Add(Me.cmdAceptar)
        Me.Controls.Add(Me.cmdCancelar)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BuscadoresGrilla"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Buscar"
        CType(Me.dgBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>The row chosen; Nothing until the dialog closes with OK.</summary>
    Public ReadOnly Property ResultadoBusqueda() As parametros
        Get
            Return mResultado
        End Get
    End Property

    ''' <summary>
    ''' The rows to list, with the columns CODIGO, NUMCODIGO, DESCRIPCION and CAMPO1..4 for each
    ''' opCampo given.
    ''' </summary>
    Protected Overridable Function LeerDatos() As DataTable
        Dim funciones As New Funcion.Funcion
        Return funciones.CargarBuscadorGrilla(Principal.NombretablaBus, Principal.CodigoBus, Principal.NumCodigoBus,
                                              Principal.DescripcionBus, CStr(Principal.EmpCodigo), 0, CondicionWhere(),
                                              group_by, having, "", opCampo1, opCampo2, opCampo3, opCampo4)
    End Function

    ''' <summary>
    ''' The WHERE text handed to CargarBuscadorGrilla, which appends the company code to it (and
    ''' uses "CODEMPRESA =" when it is empty).
    ''' </summary>
    Protected Overridable Function CondicionWhere() As String
        Return sentencia_where
    End Function

    ''' <summary>The search result for a row of the list.</summary>
    Protected Overridable Function ArmarResultado(ByVal fila As DataRowView) As parametros
        Dim resultado As New parametros
        resultado.CodigoBuscar = Valor(fila, "CODIGO")
        resultado.NumeroBuscar = Valor(fila, "NUMCODIGO")
        resultado.DescripcionBuscar = Valor(fila, "DESCRIPCION")
        resultado.Campo1 = Valor(fila, "CAMPO1")
        resultado.Campo2 = Valor(fila, "CAMPO2")
        resultado.Campo3 = Valor(fila, "CAMPO3")
        resultado.Campo4 = Valor(fila, "CAMPO4")
        Return resultado
    End Function

    Protected Shared Function Valor(ByVal fila As DataRowView, ByVal columna As String) As String
        If Not fila.DataView.Table.Columns.Contains(columna) Then Return ""
        Dim dato As Object = fila(columna)
        If dato Is Nothing OrElse TypeOf dato Is DBNull Then Return ""
        Return CStr(dato).Trim
    End Function

    Private Sub BuscadoresGrilla_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Titulo_Buscador <> "" Then Me.Text = Titulo_Buscador

        Dim tabla As DataTable = LeerDatos()
        If tabla Is Nothing Then tabla = New DataTable
        mVista = New DataView(tabla)

        dgBuscar.Columns.Clear()
        AgregarColumna(tabla, "NUMCODIGO", "Código", 90)
        AgregarColumna(tabla, "DESCRIPCION", "Descripción", 260)
        AgregarColumna(tabla, "CAMPO1", If(opCampo1Text <> "", opCampo1Text, opCampo1), 120)
        AgregarColumna(tabla, "CAMPO2", If(opCampo2Text <> "", opCampo2Text, opCampo2), 120)
        AgregarColumna(tabla, "CAMPO3", If(opCampo3Text <> "", opCampo3Text, opCampo3), 120)
        AgregarColumna(tabla, "CAMPO4", If(opCampo4Text <> "", opCampo4Text, opCampo4), 120)
        dgBuscar.DataSource = mVista

        txtBuscar.Text = PrimerasPalabras
        Filtrar()
        txtBuscar.SelectionStart = txtBuscar.TextLength
    End Sub

    Private Sub AgregarColumna(ByVal tabla As DataTable, ByVal columna As String, ByVal titulo As String, ByVal ancho As Integer)
        If Not tabla.Columns.Contains(columna) Then Return
        Dim c As New System.Windows.Forms.DataGridViewTextBoxColumn
        c.DataPropertyName = columna
        c.Name = columna
        c.HeaderText = titulo
        c.Width = ancho
        dgBuscar.Columns.Add(c)
    End Sub

    ''' <summary>Keeps the rows whose number, description or extra columns contain the text typed.</summary>
    Private Sub Filtrar()
        If mVista Is Nothing Then Return
        Dim partes As New List(Of String)
        Dim buscado As String = txtBuscar.Text.Trim
        If buscado <> "" Then
            Dim patron As String = "'*" & EscaparLike(buscado) & "*'"
            Dim alguna As New List(Of String)
            For Each columna As String In New String() {"NUMCODIGO", "DESCRIPCION", "CAMPO1", "CAMPO2", "CAMPO3", "CAMPO4"}
                If mVista.Table.Columns.Contains(columna) Then
                    alguna.Add("CONVERT([" & columna & "], 'System.String') LIKE " & patron)
                End If
            Next
            If alguna.Count > 0 Then partes.Add("(" & String.Join(" OR ", alguna) & ")")
        End If
        If FiltroFijo <> "" Then partes.Add("(" & FiltroFijo & ")")
        mVista.RowFilter = String.Join(" AND ", partes)
    End Sub

    Private Shared Function EscaparLike(ByVal texto As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In texto
            Select Case c
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(c).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString
    End Function

    Private Sub txtBuscar_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBuscar.TextChanged
        Filtrar()
    End Sub

    Private Sub Aceptar()
        If dgBuscar.CurrentRow Is Nothing Then Return
        Dim fila As DataRowView = TryCast(dgBuscar.CurrentRow.DataBoundItem, DataRowView)
        If fila Is Nothing Then Return
        mResultado = ArmarResultado(fila)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Aceptar()
    End Sub

    Private Sub dgBuscar_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgBuscar.CellDoubleClick
        If e.RowIndex >= 0 Then Aceptar()
    End Sub

    ''' <summary>
    ''' Enter takes the current row; the arrow keys move through the list while the search box has
    ''' the focus.
    ''' </summary>
    Private Sub BuscadoresGrilla_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Enter
                Aceptar()
                e.Handled = True
                e.SuppressKeyPress = True
            Case System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Up
                If txtBuscar.Focused AndAlso mVista IsNot Nothing AndAlso mVista.Count > 0 Then
                    Dim fila As Integer = If(dgBuscar.CurrentRow Is Nothing, 0, dgBuscar.CurrentRow.Index)
                    fila += If(e.KeyCode = System.Windows.Forms.Keys.Down, 1, -1)
                    fila = Math.Max(0, Math.Min(mVista.Count - 1, fila))
                    dgBuscar.CurrentCell = dgBuscar.Rows(fila).Cells(0)
                    e.Handled = True
                End If
        End Select
    End Sub
End Class
