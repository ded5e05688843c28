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
        Vigilar()
    End Sub

    ''' <summary>
    ''' A dialog that no test answers (a MsgBox of an unexpected error, say) would hang the run: one
    ''' left open for five seconds is closed, so that its test fails instead.
    ''' </summary>
    Private Vigilando As Boolean

    Public Sub Vigilar()
        If Vigilando Then Return
        Vigilando = True
        Dim vistos As New Dictionary(Of Form, Date)
        Dim t As New Timer With {.Interval = 1000}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                                   If Not vistos.ContainsKey(d) Then
                                       vistos(d) = Now
                                   ElseIf Now - vistos(d) > TimeSpan.FromSeconds(5) Then
                                       Dim texto As Reflection.FieldInfo = d.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       Console.WriteLine("Dialog left unanswered, closed: " & d.Text & " " & If(texto Is Nothing, "", CStr(texto.GetValue(d))))
                                       d.DialogResult = DialogResult.Cancel
                                   End If
                               Next
                           End Sub
        t.Start()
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
        Dim t As Timer = NuevoReloj(100)
        AddHandler t.Tick, Sub()
                               Dim d As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
                               If d Is Nothing Then Return
                               t.Stop()
                               accion(d)
                           End Sub
        t.Start()
    End Sub

    Private ReadOnly Pendientes As New List(Of Timer)

    Public Sub CancelarRespuestas()
        For Each r As Timer In Pendientes
            r.Stop()
        Next
        Pendientes.Clear()
    End Sub

    ''' <summary>A timer for answering a dialog, stopped when the next test starts.</summary>
    Public Function NuevoReloj(ByVal intervalo As Integer) As Timer
        Dim t As New Timer With {.Interval = intervalo}
        Pendientes.Add(t)
        Return t
    End Function

    ''' <summary>Answers the next modal dialog (a MsgBox, frmMensaje) as its button would (Yes, No, OK...).</summary>
    Public Sub Responder(ByVal respuesta As DialogResult)
        AlAbrirseDialogo(Sub(d) d.DialogResult = respuesta)
    End Sub

End Module

''' <summary>
''' The base of the tests that drive the program: a dialog answer that an earlier test set up and never used must
''' not answer this test's dialogs.
''' </summary>
Public MustInherit Class Prueba
    Protected Sub New()
        CancelarRespuestas()
        Vigilar()
    End Sub
End Class
