''' <summary>
''' The folder of the clock-import (REIWIN) files: DireccionReiwin lets the user pick it when "*"
''' is typed in its address box.
''' </summary>
Public Module ImportarPedidos

    ''' <summary>The folder the user picks, or "" when the dialog is cancelled.</summary>
    Public Function SeleccionarCarpetaReiwin() As String
        Using dialogo As New FolderBrowserDialog
            dialogo.Description = "Seleccione la carpeta de los archivos del reloj"
            If dialogo.ShowDialog() = DialogResult.OK Then Return dialogo.SelectedPath
        End Using
        Return ""
    End Function

End Module
