Imports BD.Datos
Imports System.Data.SqlClient
Imports Funciones.FuncionFechaHora
Imports Funciones.FuncionNumerosLetras
Imports Reportes
Imports CrystalDecisions.ReportSource
Imports Funciones.Numerico
Imports Funciones.FuncionParametrosSQL
Imports Funciones.FuncionConversionDatos
Imports Funciones.FuncionTextoComboBox
Imports Microsoft.Office.Interop

Partial Public Class RangoPagoComplementoBancoFamiliar
    Inherits System.Windows.Forms.Form
    Dim condicion As String
    Dim Color1 As String
    Dim Color2 As String
    Dim canDecimales As Integer
    Dim porcentaje As Decimal
    Dim importe As Decimal
    Dim tipo As Integer
    Dim dtBanco As DataTable
    ''' <summary>
    ''' Created as soon as the form object is constructed, before InitializeComponent runs, so it
    ''' already exists when the designer controls are built.
    ''' </summary>
    Dim archivo As New RichTextBox
    Dim i As Integer
    Dim codmoneda As Long
    Dim cotizacion1 As String
    Dim cotizacion2 As String

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, handlers declared with Handles stay attached
    ''' to whatever instance the field currently holds.
    ''' </summary>
    Friend WithEvents Fecha2 As RRHH.Fecha
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Fecha1 As RRHH.Fecha
    Friend WithEvents cmdGenerar As System.Windows.Forms.Button
    Friend WithEvents TopLeftColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents BottomRightColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents Tool1 As System.Windows.Forms.ToolTip
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Fecha3 As RRHH.Fecha
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Fecha4 As RRHH.Fecha
    Friend WithEvents cmdcontrol As System.Windows.Forms.Button
    Friend WithEvents cmdlimpiar As System.Windows.Forms.Button
    Friend WithEvents cmdbanco As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        'Llamada requerida por el Diseñador de Windows Forms.
        InitializeComponent()
        'Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not when the finalizer
        ' calls this with False.
        If disposing Then
            ' The container can be Nothing when the designer created no components that need it.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form always frees its own resources.
        MyBase.Dispose(disposing)
    End Sub
End Class
