''' <summary>
''' Holds shared values as public fields with no methods, so callers read and write them directly;
''' numeric fields start at zero, while the string fields and the DataTable start as Nothing until
''' some caller assigns them.
''' </summary>
Public Class parametros
    Public Nivel As Integer
    Public CodUsurio As Integer
    Public CodEmpresa As Integer
    Public CodSucursal As Integer
    Public Usuario As String
    Public Empresa As String
    Public Sucursal As String
    Public CodBuscar As String
    Public CodBuscarCuenta As Int64
    Public NumBuscarCuenta As Int64
    Public NumBuscar As String
    Public TotalImporte As Decimal
    Public TotalImpuesto As Decimal
    Public TotalGrabada As Decimal
    Public MagicIVATable As System.Data.DataTable
    Public CodigoBuscar As String
    Public NumeroBuscar As String
    Public DescripcionBuscar As String
    Public Campo1 As String
    Public Campo2 As String
    Public Campo3 As String
    Public Campo4 As String
End Class
