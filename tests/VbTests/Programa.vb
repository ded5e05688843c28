''' <summary>
''' Drives the program as a user does: the login, then the main window's menu. Every screen test
''' logs in through here; the database is the stand-in's, on its own empty database.
''' </summary>
Public Module Programa

    ''' <summary>Logs the seeded user in and opens the main window, once for all the tests.</summary>
    Public Sub Ingresar()
        If MDI IsNot Nothing Then Return
        CargarConfiguracion()
        Dim login As New frmLogin
        login.Show()
        login.txtUsuario.Text = "ADMIN"
        login.txtPassword.Text = "admin"
        login.cmdAceptar.PerformClick()
        Assert.Equal(DialogResult.OK, login.DialogResult)
        login.Close()
        MDI = New MDIPrincipal
        MDI.Show()
    End Sub

    ''' <summary>Opens a screen from the main window's menu and returns it.</summary>
    Public Function Abrir(Of T As Form)(ByVal grupo As String, ByVal titulo As String) As T
        Ingresar()
        Dim menu As ToolStripMenuItem = MDI.MenuPrincipal.Items.Cast(Of ToolStripMenuItem).First(Function(m) m.Text = grupo)
        menu.DropDownItems.Cast(Of ToolStripMenuItem).First(Function(m) m.Text = titulo).PerformClick()
        Application.DoEvents()
        Return MDI.MdiChildren.OfType(Of T).Last()
    End Function

End Module
