''' <summary>
''' Displays a report form. Callers hand it a DataSet and a report name through write-only
''' properties, which simply store them in fields. On load, the form wires its KeyPress event to
''' Salir, so pressing Escape asks for confirmation and closes the form on Yes.
''' </summary>
Public Class VerInformes
    Inherits System.Windows.Forms.Form

    Dim mvarDataSetInforme As DataSet
    Dim NombreDelInforme As String

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


    Friend WriteOnly Property DataSetInforme() As DataSet
        Set(ByVal value As DataSet)
            mvarDataSetInforme = value
        End Set
    End Property

    Friend WriteOnly Property NombreInforme() As String
        Set(ByVal value As String)
            NombreDelInforme = value
        End Set
    End Property

    Private Sub VerInformes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The handler is attached here with AddHandler rather than a Handles clause, so Escape
        ' handling begins only once the form has loaded.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            If MsgBox("¿Desea Cerrar el informe?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Informes") = MsgBoxResult.Yes Then
                Me.Close()
            End If
        End If
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' 27 is the Escape character code. Any other key is ignored, and answering No leaves the
        ' report open.
        If KeyAscii = 27 Then
            If MsgBox("¿Desea Cerrar el informe?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Informes") = MsgBoxResult.Yes Then
                Me.Close()
            End If

        End If

    End Sub


End Class
