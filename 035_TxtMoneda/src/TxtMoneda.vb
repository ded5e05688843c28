''' <summary>
''' Amount box of the screens. It shows the amount with the culture's digit grouping and
''' TxtMonedaDecimales decimals; TxtMonedaBase keeps the same amount as a plain number (no
''' grouping, the culture's decimal sign: what CDec reads back and what the libraries turn into
''' SQL with Replace(".", "") and Replace(",", ".")). TextoSQL writes an amount into the box.
''' </summary>
Public Class TxtMoneda
    Inherits TextBox

    Private mBase As String = "0"
    Private mDecimales As Integer

    Public Sub New()
        MyBase.New()
        TextAlign = HorizontalAlignment.Right
        AddHandler DataBindings.CollectionChanged, AddressOf EnlacesCambiados
    End Sub

    ''' <summary>The designers create the box with their components container.</summary>
    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    ''' <summary>Decimals shown when the amount is formatted.</summary>
    Public Property TxtMonedaDecimales() As Integer
        Get
            Return mDecimales
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            mDecimales = value
        End Set
    End Property

    ''' <summary>
    ''' The amount as a plain number, "0" when the text is not a number. It follows every change
    ''' of the text; set on its own it leaves the text as it is.
    ''' </summary>
    Public Property TxtMonedaBase() As String
        Get
            Return mBase
        End Get
        Set(ByVal value As String)
            Dim importe As Decimal
            If LeerImporte(value, importe) Then
                mBase = CStr(importe)
            Else
                mBase = "0"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows an amount (a number, or its text in the culture's form) with TxtMonedaDecimales
    ''' decimals; anything that is not a number shows 0.
    ''' </summary>
    Public Sub TextoSQL(ByVal valor As Object)
        Dim importe As Decimal
        If Not LeerImporte(valor, importe) Then importe = 0
        Text = Formatear(importe)
    End Sub

    ''' <summary>A Text binding reads the amount back with the culture's grouping.</summary>
    Private Sub EnlacesCambiados(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        Dim enlace As Binding = TryCast(e.Element, Binding)
        If e.Action = CollectionChangeAction.Add AndAlso enlace IsNot Nothing AndAlso enlace.PropertyName = "Text" Then
            AddHandler enlace.Parse, AddressOf LeerEnlace
        End If
    End Sub

    ''' <summary>
    ''' The amount shown ("1.500,50") written back to a numeric column; an empty box writes DBNull.
    ''' </summary>
    Private Sub LeerEnlace(ByVal sender As Object, ByVal e As ConvertEventArgs)
        Dim texto As String = TryCast(e.Value, String)
        If texto Is Nothing OrElse e.DesiredType Is Nothing OrElse e.DesiredType Is GetType(String) OrElse e.DesiredType Is GetType(Object) Then Return
        Dim importe As Decimal
        If texto.Trim = "" Then
            e.Value = DBNull.Value
        ElseIf LeerImporte(texto, importe) Then
            Try
                e.Value = Convert.ChangeType(importe, If(Nullable.GetUnderlyingType(e.DesiredType), e.DesiredType), CultureInfo.CurrentCulture)
            Catch ex As InvalidCastException
            Catch ex As OverflowException
            End Try
        End If
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        TxtMonedaBase = Text
        MyBase.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' The screen's KeyPress handler runs first; then only digits, the sign, the culture's
    ''' decimal and group signs and editing keys reach the box.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled Then Return
        Dim c As Char = e.KeyChar
        If Char.IsControl(c) OrElse Char.IsDigit(c) OrElse c = "-"c Then Return
        Dim formato As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
        If formato.NumberDecimalSeparator.IndexOf(c) >= 0 AndAlso mDecimales > 0 Then Return
        If formato.NumberGroupSeparator.IndexOf(c) >= 0 Then Return
        e.Handled = True
    End Sub

    ''' <summary>
    ''' On leaving, a number typed is rewritten with grouping and the box's decimals, before the
    ''' screen's Validated handler reads it. An empty box stays empty.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        Dim importe As Decimal
        If Text.Trim <> "" AndAlso LeerImporte(Text, importe) Then
            Dim completo As String = Formatear(importe)
            If completo <> Text Then Text = completo
        End If
        MyBase.OnValidating(e)
    End Sub

    Private Function Formatear(ByVal importe As Decimal) As String
        Return Math.Round(importe, Math.Min(mDecimales, 28), MidpointRounding.AwayFromZero).ToString("N" & mDecimales, CultureInfo.CurrentCulture)
    End Function

    Private Shared Function LeerImporte(ByVal valor As Object, ByRef importe As Decimal) As Boolean
        If valor Is Nothing OrElse TypeOf valor Is DBNull Then Return False
        If TypeOf valor Is String Then
            Return Decimal.TryParse(CStr(valor).Trim, NumberStyles.Number, CultureInfo.CurrentCulture, importe)
        End If
        If Not IsNumeric(valor) Then Return False
        importe = CDec(valor)
        Return True
    End Function
End Class
