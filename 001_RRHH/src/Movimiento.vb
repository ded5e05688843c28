' Holds the field state of a Windows Forms data-entry form. Several DataTables appear alongside
' five DataGrid controls, and each grid area has its own Integer state and line counter. Row codes
' are kept in either Long or String fields, so comparing one kind with the other needs a
' conversion. The designer region declares every control as Friend WithEvents, which lets event
' handlers bind through Handles clauses. Every field here is reached only through the class, so
' any method in any part of the partial class can read or reset it.
#Region "Imports"
Imports WinPopup
Imports Reportes
Imports System.Management
Imports System.Drawing.Printing
Imports BD.BD
Imports TextConta
#End Region

Partial Public Class Movimiento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These DataTables start as Nothing, because a DataTable field is a reference type with no
    ''' initializer. Any method that reads one must first make sure it was filled, or it will hit a
    ''' NullReferenceException.
    ''' </summary>
    Dim dtCodigo As DataTable
    Dim dtDescripcion As DataTable
    Dim dtDetalle As DataTable
    Dim dtpanel As DataTable
    Dim dtPrestamo As DataTable
    Dim dtCompras As DataTable
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Each Integer pair (estadoDetalle/linea, estadopanel/lineapanel,
    ''' estadoprestamo/lineaprestamo, EstadoCompra/LineaCompra, EstadoRetencion/LineaRetencion)
    ''' begins at 0. Because these are class fields and not locals, their values carry over between
    ''' event handlers until some code resets them.
    ''' </summary>
    Dim estadoDetalle As Integer
    Dim linea As Integer
    ''' <summary>
    ''' newRow1 is one DataRow reference shared by the whole form. i is a class-level counter, so
    ''' two loops that both use i must not nest or call one another, or the inner loop will
    ''' overwrite the outer index.
    ''' </summary>
    Dim newRow1 As DataRow
    Dim i As Integer
    Dim estadopanel As Integer
    Dim lineapanel As Integer
    Dim estadoprestamo As Integer
    Dim EstadoCompra As Integer
    Dim EstadoRetencion As Integer
    Dim lineaprestamo As Integer
    Dim LineaCompra As Integer
    Dim LineaRetencion As Integer
    ''' <summary>
    ''' The Long codes here and the pair CODAFECT/CODEMPL below sit apart from the String codes on
    ''' the next line. Matching a Long code against a String code needs an explicit conversion.
    ''' </summary>
    Dim CODAFECTADA As Long
    Dim CODEMPLEADO As Long
    ''' <summary>
    ''' In Visual Basic the single As String clause applies to every name in the list, so all seven
    ''' of these codes are Strings and start as Nothing.
    ''' </summary>
    Dim CODVENTA, NUMEROCUOTA, TIPO, CODPRESTAMO, NROCUOTA, CODCOMPRA, CODRETEN As String
    Dim CODAFECT, CODEMPL As Long
    Dim canDecimales As Integer
    ''' <summary>
    ''' Decimal stores base-ten values exactly, so an amount such as 0.1 + 0.2 adds up to exactly
    ''' 0.3, which Double would not give. Use it for these amounts and percentages.
    ''' </summary>
    Dim dias As Decimal
    Dim importe As Decimal
    Dim porcentaje As Decimal
    Dim impor As Decimal
    Dim tipoliquidacion As Integer
    ''' <summary>
    ''' As with the String list above, the one As Decimal clause makes all three names Decimal.
    ''' </summary>
    Dim horas, horasempl, salariominimo As Decimal
    ''' <summary>
    ''' This Boolean starts as False until some code sets it.
    ''' </summary>
    Dim actualizaDetalle As Boolean
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The form keeps its designer-managed non-visual components in this IContainer.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handlers attach with Handles clauses. Friend makes each control reachable
    ''' from other code in the same assembly.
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
    Friend WithEvents TextBox1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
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
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' This uses the older Windows Forms DataGrid rather than DataGridView. dgpanel, dgprestamo, dg
    ''' and dgRetencion follow the same pattern.
    ''' </summary>
    Friend WithEvents dgDetalle As System.Windows.Forms.DataGrid
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda3 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda4 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda5 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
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
    Friend WithEvents dgpanel As System.Windows.Forms.DataGrid
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda7 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda8 As TxtMoneda.TxtMoneda
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents volcar4 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents cmdcerrar As System.Windows.Forms.Button
    Friend WithEvents borrar4 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TxtMoneda9 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda10 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents dgprestamo As System.Windows.Forms.DataGrid
    Friend WithEvents volcar5 As System.Windows.Forms.PictureBox
    Friend WithEvents borrar5 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdcerrarprestamo As System.Windows.Forms.Button
    Friend WithEvents WinPopup1 As WinPopup.WinPopup
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TxtMoneda12 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents dg As System.Windows.Forms.DataGrid
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TxtMoneda11 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents dgRetencion As System.Windows.Forms.DataGrid
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The three CheckBoxes start unchecked unless designer code sets otherwise.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

#End Region
End Class
