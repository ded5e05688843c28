Namespace My
    ''' <summary>The start: the settings, the login, then the main window.</summary>
    Partial Friend Class MyApplication

        Protected Overrides Function OnStartup(ByVal e As ApplicationServices.StartupEventArgs) As Boolean
            CargarConfiguracion()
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
