' Lets a right-click on the show button pick the report type through an input box, storing the
' choice in Tipo.
Partial Public Class RegistroSueldoJornalesExcel
    Inherits System.Windows.Forms.Form

    Dim Tipo As Integer
    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim tiporep As String = InputBox("Ingrese el tipo de reporte" + vbCrLf + "1 Anual" + vbCrLf + "2 Semestral")
            ' Only an exact "2" selects semester (Tipo = 1); any other entry, including "1" or
            ' Cancel, sets annual (0).
            If tiporep = "2" Then
                Tipo = 1
            Else
                Tipo = 0
            End If
        End If
    End Sub
End Class
