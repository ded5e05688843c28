''' <summary>
''' A dialog that sends an old and a new amount, together with the caller-set CodigoFijo, to
''' SentConceptosFijos.ActualizarImporte. On load both amount boxes are emptied. The update button
''' asks for a Yes/No confirmation and then runs Procesar, which validates both boxes before calling
''' the update and reports the Boolean result through Mensaje. The key handlers accept only
''' characters found in StringCadena and move focus from TxtMoneda1 to TxtMoneda3 to cmdActualizar.
''' </summary>
Public Class ConceptosFijosActualizarImportes
    Dim Color1, Color2 As String
    Dim SentConceptosFijos As New SentConceptoFijo.ConceptosFijos
    ''' <summary>
    ''' Defaults to 0, so the caller must assign it before the form is shown, or the update runs
    ''' against code 0.
    ''' </summary>
    Public CodigoFijo As Long
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub
    Private Sub ConceptosFijosActualizarImportes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TxtMoneda3.Text = ""
        Me.TxtMoneda1.Text = ""
        Me.TxtMoneda1.TxtMonedaBase = 0
        Me.TxtMoneda3.TxtMonedaBase = 0

        Me.TxtMoneda3.Focus()
    End Sub

    Private Sub cmdActualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualizar.Click
        Dim Dialogo As MsgBoxResult
        Dialogo = MsgBox("Esta seguro que desea Actualizar los Importes..", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Actualizar Importes")
        If Dialogo = MsgBoxResult.Yes Then
            Call Procesar()
        End If
    End Sub
    Private Sub Procesar()
        ' The checks run in order (old amount empty, old not numeric, new empty, new not numeric),
        ' and the first failure focuses that box and exits, so ActualizarImporte is reached only
        ' when both boxes hold numeric text.
        If Me.TxtMoneda1.Text = "" Then
            Call Mensaje("Ingrese el Importe.. que desea actualizar", Nothing)
            Me.TxtMoneda1.Focus()
            Exit Sub
        ElseIf Not IsNumeric(Me.TxtMoneda1.Text) Then
            Call Mensaje("Ingrese un importe válido", Nothing)
            Me.TxtMoneda1.Focus()
            Exit Sub
        ElseIf Me.TxtMoneda3.Text = "" Then
            Call Mensaje("Ingrese el nuevo Importe", Nothing)
            Me.TxtMoneda3.Focus()
            Exit Sub
        ElseIf Not IsNumeric(Me.TxtMoneda3.Text) Then
            Call Mensaje("Ingrese un importe válido", Nothing)
            Me.TxtMoneda3.Focus()
            Exit Sub
        End If

        ' Both amounts are passed as their raw text, and any result other than True shows the
        ' failure message.
        If SentConceptosFijos.ActualizarImporte(Me.CodigoFijo, Me.TxtMoneda1.Text, Me.TxtMoneda3.Text) = True Then
            Call Mensaje("Importes Actualizados..", Nothing)
        Else
            Call Mensaje("Verifique.. NO es posible actualizar...", Nothing)
        End If
    End Sub

    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' InStr returns 0 when the typed character is not in StringCadena. KeyAscii is then
        ' zeroed, and e.Handled discards the key. Enter arrives as character 13, which equals
        ' Keys.Enter, so the focus jump happens only if StringCadena contains that character.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then Me.TxtMoneda3.Focus()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then Me.cmdActualizar.Focus()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        ' Space, Right and Left match empty cases and keep their normal behaviour. Up and Down
        ' both move to the other box, and marking them handled stops the default caret movement.
        Select Case e.KeyCode
            Case Keys.Space
            Case Keys.Right
            Case Keys.Left
            Case Keys.Up
                Me.TxtMoneda3.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TxtMoneda3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Space
            Case Keys.Right
            Case Keys.Left
            Case Keys.Up
                Me.TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down
                Me.TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Closes the form just as cmdCancelar does, without updating anything.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
