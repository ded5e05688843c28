Namespace My
    ''' <summary>The start: the settings, the login, then the main window.</summary>
    Partial Friend Class MyApplication

        Protected Overrides Function OnStartup(ByVal e As ApplicationServices.StartupEventArgs) As Boolean
            CargarConfiguracion()
            ' An error that a screen does not catch is shown and the program goes on, as Windows
            ' Forms does by default; Mono would close the program instead.
            AddHandler System.Windows.Forms.Application.ThreadException, Sub(sender, ev) MsgBox(ev.Exception.Message, MsgBoxStyle.Critical)
            Using login As New frmLogin
                If login.ShowDialog() <> DialogResult.OK Then Return False
            End Using
            Return MyBase.OnStartup(e)
        End Function

        Protected Overrides Sub OnCreateMainForm()
            Principal.MDI = New MDIPrincipal
            MainForm = Principal.MDI
        End Sub

    End Class
End Namespace
