''' <summary>
''' Account box: the account number is typed as digits and shown through Mask, where each "#"
''' takes a digit and each "&amp;" separates two levels of the chart of accounts (shown as "."):
''' with "#&amp;##&amp;##" the digits 10102 show as 1.01.02. Cuenta is the number without the
''' separators ("0" when empty) and NivelCuenta the level it reaches.
''' </summary>
Public Class TxtConta
    Inherits TextBox

    Private Const SeparadorNivel As Char = "."c

    Private mMask As String = ""
    Private mReset As Boolean
    Private mNivelCuenta As Integer

    ''' <summary>
    ''' The layout of the account number. Setting it while Reset is True empties the box, as the
    ''' screens do with Reset = True : Mask = Mask.
    ''' </summary>
    Public Property Mask() As String
        Get
            Return mMask
        End Get
        Set(ByVal value As String)
            mMask = If(value, "")
            If mReset Then
                mReset = False
                Text = ""
            ElseIf Text <> "" Then
                SetText(Text)
            End If
        End Set
    End Property

    ''' <summary>When True, the next setting of Mask empties the box.</summary>
    Public Property Reset() As Boolean
        Get
            Return mReset
        End Get
        Set(ByVal value As Boolean)
            mReset = value
        End Set
    End Property

    ''' <summary>The account number's digits, "0" when the box holds none. Setting it shows it.</summary>
    Public Property Cuenta() As String
        Get
            Dim digitos As String = SoloDigitos(Text)
            If digitos = "" Then Return "0"
            Return digitos
        End Get
        Set(ByVal value As String)
            SetText(value)
        End Set
    End Property

    ''' <summary>The level of the chart of accounts that the digits typed reach.</summary>
    Public Property NivelCuenta() As Integer
        Get
            Return mNivelCuenta
        End Get
        Set(ByVal value As Integer)
            mNivelCuenta = value
        End Set
    End Property

    ''' <summary>Shows an account number (its digits) through the mask.</summary>
    Public Sub SetText(ByVal valor As Object)
        Text = Formatear(SoloDigitos(CStr(If(valor, ""))))
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        mNivelCuenta = Nivel(SoloDigitos(Text))
        MyBase.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' The screen's KeyPress handler runs first; a digit typed at the end of the box is then laid
    ''' into the mask, so the level separators appear as the number is typed.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled OrElse Not Char.IsDigit(e.KeyChar) OrElse mMask = "" Then Return
        If SelectionStart <> TextLength OrElse SelectionLength > 0 Then Return
        Dim digitos As String = SoloDigitos(Text)
        If digitos.Length >= Posiciones() Then
            e.Handled = True
            Return
        End If
        Text = Formatear(digitos & e.KeyChar)
        SelectionStart = TextLength
        e.Handled = True
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        If Text <> "" Then
            Dim completa As String = Formatear(SoloDigitos(Text))
            If completa <> Text Then Text = completa
        End If
        MyBase.OnValidating(e)
    End Sub

    Private Function Posiciones() As Integer
        Dim n As Integer
        For Each c As Char In mMask
            If c = "#"c Then n += 1
        Next
        Return n
    End Function

    ''' <summary>Lays the digits into the mask; digits beyond the mask are kept at the end.</summary>
    Private Function Formatear(ByVal digitos As String) As String
        If mMask = "" Then Return digitos
        Dim sb As New StringBuilder
        Dim i As Integer
        For Each c As Char In mMask
            If i >= digitos.Length Then Exit For
            If c = "#"c Then
                sb.Append(digitos(i))
                i += 1
            ElseIf c = "&"c Then
                sb.Append(SeparadorNivel)
            Else
                sb.Append(c)
            End If
        Next
        If i < digitos.Length Then sb.Append(digitos.Substring(i))
        Return sb.ToString
    End Function

    ''' <summary>Number of levels of the mask that the digits reach (1 for the first group).</summary>
    Private Function Nivel(ByVal digitos As String) As Integer
        If digitos = "" Then Return 0
        Dim nivelActual As Integer = 1
        Dim usados As Integer
        For Each c As Char In mMask
            If usados >= digitos.Length Then Exit For
            If c = "#"c Then
                usados += 1
            ElseIf c = "&"c Then
                nivelActual += 1
            End If
        Next
        Return nivelActual
    End Function

    Private Shared Function SoloDigitos(ByVal texto As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In If(texto, "")
            If Char.IsDigit(c) Then sb.Append(c)
        Next
        Return sb.ToString
    End Function
End Class
