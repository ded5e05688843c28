''' <summary>
''' Date box of the screens. The user types the date day first (dd/mm/aaaa, d/m/aa or ddmmaaaa);
''' FechaCadena gives it back as dd/MM/yyyy, the form the SQL strings expect under the server's
''' DATEFORMAT dmy, and FechaDate as a Date. Text that is not a date gives "" in FechaCadena and
''' a message in Mensaje, which the screens show on Validated or when "*" is pressed.
''' </summary>
Public Class Fecha
    Inherits TextBox

    ''' <summary>Value of FechaDate while the box holds no valid date.</summary>
    Private Shared ReadOnly SinFecha As New Date(1900, 1, 1)

    Private Shared ReadOnly FormatoDiaMesAnio As New System.Text.RegularExpressions.Regex(
        "^(\d{1,2})[/\-.](\d{1,2})[/\-.](\d{4}|\d{2})(?:[ T].*)?$")
    Private Shared ReadOnly FormatoSoloDigitos As New System.Text.RegularExpressions.Regex(
        "^(\d{2})(\d{2})(\d{4}|\d{2})$")

    Private mSeparador As String = "/"

    Public Sub New()
        MyBase.New()
        AddHandler DataBindings.CollectionChanged, AddressOf EnlacesCambiados
    End Sub

    ''' <summary>
    ''' Character shown between day, month and year when the box rewrites a date it accepts.
    ''' </summary>
    Public Property Separador() As String
        Get
            Return mSeparador
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then value = "/"
            mSeparador = value
            If LeerFecha(MyBase.Text, Nothing) Then
                MyBase.Text = Formatear(FechaDate)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The date as dd/MM/yyyy for the SQL strings, or "" when the text is not a date.
    ''' </summary>
    Public ReadOnly Property FechaCadena() As String
        Get
            Dim valor As Date
            If LeerFecha(Text, valor) Then
                Return valor.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The date typed, or 01/01/1900 when the text is not a date. Setting it writes the date
    ''' into the box.
    ''' </summary>
    Public Property FechaDate() As Date
        Get
            Dim valor As Date
            If LeerFecha(Text, valor) Then Return valor
            Return SinFecha
        End Get
        Set(ByVal value As Date)
            MyBase.Text = Formatear(value)
        End Set
    End Property

    ''' <summary>
    ''' Validation message: "" when the box is empty or holds a valid date.
    ''' </summary>
    Public ReadOnly Property Mensaje() As String
        Get
            If Text.Trim = "" OrElse LeerFecha(Text, Nothing) Then Return ""
            Return "La fecha " & Text.Trim & " no es válida, ingrésela como dd/mm/aaaa"
        End Get
    End Property

    ''' <summary>
    ''' A date given with a time part (as a bound DATETIME column or CStr of a Date gives it) is
    ''' kept as the date alone.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            Dim valor As Date
            If value IsNot Nothing AndAlso LeerFecha(value, valor) Then
                value = Formatear(valor)
            End If
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The screen's own KeyPress handler runs first (Enter, "*"); then only digits, the date
    ''' separators and editing keys reach the box.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled Then Return
        Dim c As Char = e.KeyChar
        If Char.IsControl(c) OrElse Char.IsDigit(c) Then Return
        If c = "/"c OrElse c = "-"c OrElse c = "."c OrElse mSeparador.IndexOf(c) >= 0 Then Return
        e.Handled = True
    End Sub

    ''' <summary>
    ''' On leaving, a valid date is rewritten in full (1/3/24 becomes 01/03/2024) before the
    ''' screen's Validated handler reads it.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        Dim valor As Date
        If LeerFecha(MyBase.Text, valor) Then
            Dim completa As String = Formatear(valor)
            If completa <> MyBase.Text Then MyBase.Text = completa
        End If
        MyBase.OnValidating(e)
    End Sub

    ''' <summary>A Text binding reads the date back day first, whatever the culture.</summary>
    Private Sub EnlacesCambiados(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        Dim enlace As Binding = TryCast(e.Element, Binding)
        If e.Action = System.ComponentModel.CollectionChangeAction.Add AndAlso enlace IsNot Nothing AndAlso enlace.PropertyName = "Text" Then
            AddHandler enlace.Parse, AddressOf LeerEnlace
        End If
    End Sub

    ''' <summary>The date typed written back to a date column; an empty box writes DBNull.</summary>
    Private Sub LeerEnlace(ByVal sender As Object, ByVal e As ConvertEventArgs)
        Dim texto As String = TryCast(e.Value, String)
        If texto Is Nothing OrElse (e.DesiredType IsNot GetType(Date) AndAlso e.DesiredType IsNot GetType(Date?)) Then Return
        Dim valor As Date
        If texto.Trim = "" Then
            e.Value = DBNull.Value
        ElseIf LeerFecha(texto, valor) Then
            e.Value = valor
        End If
    End Sub

    Private Function Formatear(ByVal valor As Date) As String
        Return valor.ToString("dd", System.Globalization.CultureInfo.InvariantCulture) & mSeparador &
               valor.ToString("MM", System.Globalization.CultureInfo.InvariantCulture) & mSeparador &
               valor.ToString("yyyy", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Reads day, month and year in that order, whatever the culture. Two-digit years follow
    ''' the culture's calendar (24 is 2024). Years outside SQL Server's DATETIME range fail.
    ''' </summary>
    Private Shared Function LeerFecha(ByVal texto As String, ByRef valor As Date) As Boolean
        If texto Is Nothing Then Return False
        texto = texto.Trim
        Dim m As System.Text.RegularExpressions.Match = FormatoDiaMesAnio.Match(texto)
        If Not m.Success Then m = FormatoSoloDigitos.Match(texto)
        If Not m.Success Then Return False

        Dim dia As Integer = CInt(m.Groups(1).Value)
        Dim mes As Integer = CInt(m.Groups(2).Value)
        Dim anio As Integer = CInt(m.Groups(3).Value)
        If m.Groups(3).Value.Length = 2 Then
            anio = System.Globalization.CultureInfo.CurrentCulture.Calendar.ToFourDigitYear(anio)
        End If
        If anio < 1753 OrElse mes < 1 OrElse mes > 12 OrElse dia < 1 Then Return False
        If dia > Date.DaysInMonth(anio, mes) Then Return False
        valor = New Date(anio, mes, dia)
        Return True
    End Function
End Class
