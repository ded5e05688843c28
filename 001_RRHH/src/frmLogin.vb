''' <summary>
''' The login: user, password and company. The user is checked through Funcion.usuarioEncry,
''' with its enabled flag and password expiry, and the login is written to the audit.
''' </summary>
Public Class frmLogin
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtUsuario As New TextBox
    Friend WithEvents txtPassword As New TextBox
    Friend WithEvents cboEmpresa As New ComboBox
    Friend WithEvents cmdAceptar As New Button
    Friend WithEvents cmdCancelar As New Button
    Friend WithEvents lblMensaje As New Label

    Public Sub New()
        Text = "Ingreso al sistema"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(340, 200)
        Dim y As Integer = 15
        For Each par In {New KeyValuePair(Of String, Control)("Usuario", txtUsuario), New KeyValuePair(Of String, Control)("Contraseña", txtPassword), New KeyValuePair(Of String, Control)("Empresa", cboEmpresa)}
            Controls.Add(New Label With {.Text = par.Key, .Location = New Point(15, y + 3), .AutoSize = True})
            par.Value.SetBounds(110, y, 210, 22)
            Controls.Add(par.Value)
            y += 32
        Next
        txtPassword.UseSystemPasswordChar = True
        cboEmpresa.DropDownStyle = ComboBoxStyle.DropDownList
        lblMensaje.SetBounds(15, y, 310, 20)
        lblMensaje.ForeColor = Color.DarkRed
        cmdAceptar.Text = "&Aceptar"
        cmdAceptar.SetBounds(150, y + 30, 80, 28)
        cmdCancelar.Text = "&Cancelar"
        cmdCancelar.SetBounds(240, y + 30, 80, 28)
        cmdCancelar.DialogResult = DialogResult.Cancel
        Controls.AddRange({lblMensaje, cmdAceptar, cmdCancelar})
        AcceptButton = cmdAceptar
        CancelButton = cmdCancelar
    End Sub

    Private Sub frmLogin_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable
        Dim dr As SqlClient.SqlDataReader = New PririVan.Empresa().TodosLasEmpresas()
        dt.Load(dr)
        dr.Close()
        cboEmpresa.DisplayMember = "Descripcion"
        cboEmpresa.ValueMember = "Codigo"
        cboEmpresa.DataSource = dt
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptar.Click
        If txtUsuario.Text.Trim = "" Then
            lblMensaje.Text = "Ingrese el usuario"
            Return
        End If
        If cboEmpresa.SelectedValue Is Nothing Then
            lblMensaje.Text = "Seleccione la empresa"
            Return
        End If
        Dim empresa As Long = CLng(cboEmpresa.SelectedValue)
        Dim usuario As Long, nivel As String
        Dim dr As SqlClient.SqlDataReader = funcion.usuarioEncry(txtUsuario.Text.Trim, txtPassword.Text, empresa)
        Try
            If Not dr.Read() Then
                lblMensaje.Text = "Usuario o contraseña incorrectos"
                Return
            End If
            If CInt(dr("habilitado")) = 0 Then
                lblMensaje.Text = "El usuario no está habilitado"
                Return
            End If
            If CInt(dr("caduca")) = 1 AndAlso CDate(dr("fechacaducidad")) < Today Then
                lblMensaje.Text = "La contraseña ha caducado"
                Return
            End If
            usuario = CLng(dr("codigo"))
            nivel = dr("nivel").ToString
        Finally
            dr.Close()
        End Try
        CargarEmpresa(empresa, usuario)
        UsuDescripcion = txtUsuario.Text.Trim
        Dim auditoria As New VelneLin.Auditoria
        auditoria.InsertarLogin(empresa, "RRHH", Now.ToString("dd/MM/yyyy HH:mm:ss"), usuario, nivel, IpMaquina, "", "RRHH")
        DialogResult = DialogResult.OK
    End Sub

End Class
