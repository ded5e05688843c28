' Makes CheckBox2 and CheckBox3 act as a single choice with the other boxes: checking either one
' clears the other two. This happens only while cmdGrabar is enabled, so states set while it is
' disabled stay as they are.
Partial Public Class Movimiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clearing the other boxes raises their CheckedChanged events, but these handlers act only
    ''' when a box becomes checked, so the chain stops after one step.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If cmdGrabar.Enabled = True Then
            If CheckBox2.Checked Then
                CheckBox1.Checked = False
                CheckBox3.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the CheckBox2 handler: checking CheckBox3 while CheckBox2 is checked leaves only
    ''' CheckBox3 checked.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        If cmdGrabar.Enabled = True Then
            If CheckBox3.Checked Then
                CheckBox1.Checked = False
                CheckBox2.Checked = False
            End If
        End If
    End Sub

    Private Sub Borrar1_Click(sender As Object, E As EventArgs) Handles Borrar1.Click

    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub Fecha1_TextChanged(sender As Object, e As EventArgs) Handles Fecha1.TextChanged

    End Sub

    Private Sub TxtMoneda5_TextChanged(sender As Object, e As EventArgs) Handles TxtMoneda5.TextChanged

    End Sub

    Private Sub TxtMoneda4_TextChanged(sender As Object, e As EventArgs) Handles TxtMoneda4.TextChanged

    End Sub
End Class
