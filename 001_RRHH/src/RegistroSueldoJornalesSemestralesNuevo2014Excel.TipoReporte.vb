' Right-clicking the show button asks for the report type and stores the answer in Tipo.
Imports BD.Deducciones
Imports BD.Retenciones
Imports BD.Retenciones.Retencion
Imports BD.Calculos
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class RegistroSueldoJornalesSemestralesNuevo2014Excel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 1 means half-year; 0 otherwise, including before any right-click.
    ''' </summary>
    Dim Tipo As Integer
    Private Sub cmdMostrar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMostrar.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim TextoTipo As String = InputBox("Ingrese el tipo de reporte" & vbCrLf & "1 Anual" & vbCrLf & "2 Semestral")
            ' Any answer except exactly "2", including the empty text from Cancel, gives 0.
            If TextoTipo = "2" Then
                Tipo = 1
            Else
                Tipo = 0
            End If
        End If
    End Sub
End Class
