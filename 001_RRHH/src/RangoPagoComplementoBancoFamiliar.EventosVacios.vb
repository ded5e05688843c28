' Part of a form class that handles TextBox1's text-change and validation events with empty
' bodies.
Imports System.ComponentModel

Partial Public Class RangoPagoComplementoBancoFamiliar
    Inherits System.Windows.Forms.Form

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Since e.Cancel is never set, validation never keeps focus in TextBox1.
    ''' </summary>
    Private Sub TextBox1_Validating(sender As Object, e As CancelEventArgs) Handles TextBox1.Validating

    End Sub

End Class
