' Declares the state of a Windows Forms window: per-instance helper objects, DataTables, scalar
' working fields and designer-declared controls. Field initializers run before the constructor
' body, so the helper objects created with New already exist when InitializeComponent is called.
' Dispose releases the components container only on an explicit dispose, then always hands over to
' the base Form.
Imports System.Data.SqlClient
Imports Funcion.Funciones
Imports SentMovimiento.Movimiento
Imports MireVia.Generacion

Partial Public Class LiquidacionFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each form instance creates its own helper objects here. They are instance fields, not
    ''' Shared, so two open copies of the form never share them.
    ''' </summary>
    Private SentLiquidacion As New SentLiquidacionFinal.LiquidacionFinal
    Private SentMovimiento As New SentMovimiento.Movimiento
    Private SentGenerar As New MireVia.Generacion
    ''' <summary>
    ''' Dim at class level declares a Private field like the ones around it. It starts True, while
    ''' the other Boolean here starts False.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    Private dtCodigo As DataTable
    Private dtDescripcion As DataTable
    Private dtDetalle As DataTable
    Private dtEliminar As DataTable
    Private Color1 As String
    Private Color2 As String
    Private estadoDetalle As Integer
    Private linea As Integer
    ''' <summary>
    ''' Holds Nothing until code assigns a row to it, so reading a member before that raises a
    ''' NullReferenceException.
    ''' </summary>
    Private newRow1 As DataRow
    Private i As Integer
    Private CODAFECTADA As Long
    Private CODEMPLEADO As Long
    Private CODVENTA As String
    Private NUMEROCUOTA As String
    Private TIPO As String
    Private CODAFECT As Long
    Private CODEMPL As Long
    Private CODPRESTAMO As String
    Private NROCUOTA As String
    Private canDecimales As Integer
    ''' <summary>
    ''' In Visual Basic the As clause covers both names, so dias and importe are each Decimal and
    ''' start at 0.
    ''' </summary>
    Private dias, importe As Decimal
    Private control As Decimal = 0
    Private porcentaje As Decimal
    Private impor As Decimal
    Private tipoliquidacion As Integer
    Private horas As Decimal
    Private horasempl As Decimal
    Private salariominimo As Decimal
    Private actualizaDetalle As Boolean
    Private CodLiquidacionEmpleado As Long = 0

    Private SentFormaPago As New SentLiquidacionFormaPago.LiquidacionFormaPago
    Private detFormaPago As DataTable
    Private modificaPagos As Integer = 0

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive these controls' events. Assigning a
    ''' different control to one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents TxtMoneda1 As TxtMoneda.TxtMoneda
    Friend WithEvents Tool1 As System.Windows.Forms.ToolTip
    Friend WithEvents Borrar2 As System.Windows.Forms.PictureBox
    Friend WithEvents Volcar2 As System.Windows.Forms.PictureBox
    Friend WithEvents BottomRightColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents TopLeftColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents cmdBuscar As System.Windows.Forms.Button
    Friend WithEvents cmdUltimo As System.Windows.Forms.Button
    Friend WithEvents cmdSiguiente As System.Windows.Forms.Button
    Friend WithEvents cmdAnterior As System.Windows.Forms.Button
    Friend WithEvents cmdPrimero As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Volcar1 As System.Windows.Forms.PictureBox
    Friend WithEvents Borrar1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdModificar As System.Windows.Forms.Button
    Friend WithEvents cmdNuevo As System.Windows.Forms.Button
    Friend WithEvents cmdGrabar As System.Windows.Forms.Button
    Friend WithEvents cmdEliminar As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents TxtMoneda2 As TxtMoneda.TxtMoneda
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents dgDetalle As System.Windows.Forms.DataGrid
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda3 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda4 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda5 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Fecha1 As Fecha
    Friend WithEvents Fecha2 As Fecha
    Friend WithEvents Fecha3 As Fecha
    Friend WithEvents TxtMoneda6 As TxtMoneda.TxtMoneda
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents WinPopup1 As WinPopup.WinPopup
    Friend WithEvents TxtMoneda7 As TxtMoneda.TxtMoneda
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' InitializeComponent must run first, because until it assigns them, the WithEvents control
    ''' fields are Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call. During finalization, other managed
        ' objects such as the container may already be finalized, so they are left alone and only
        ' the base call runs.
        If disposing Then
            ' The container can still be Nothing if it was never created, and this guard avoids a
            ' NullReferenceException in that case.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Form call runs on both paths, so the window's own resources are released
        ' whether or not disposing is True.
        MyBase.Dispose(disposing)
    End Sub
End Class
