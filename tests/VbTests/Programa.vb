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

    ''' <summary>
    ''' Answers the next modal dialog (a search, a MsgBox, frmMensaje) that a click opens: starts a
    ''' timer before the click, and when the dialog is up runs accion on it.
    ''' </summary>
    Public Sub AlAbrirseDialogo(ByVal accion As Action(Of Form))
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim d As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
                               If d Is Nothing Then Return
                               t.Stop()
                               accion(d)
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Answers the next modal dialog (a MsgBox, frmMensaje) as its button would (Yes, No, OK...).</summary>
    Public Sub Responder(ByVal respuesta As DialogResult)
        AlAbrirseDialogo(Sub(d) d.DialogResult = respuesta)
    End Sub

End Module
