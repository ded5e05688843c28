' Declares part of a Windows Forms form that builds its designer controls in the constructor and
' frees the designer's component container on disposal.
Option Strict Off
Option Explicit On
Imports SentMovimiento.Movimiento
Imports SentLegajo.Legajo
Imports System.Math
Imports SentEmpleado.Empleado
Imports Reportes.rptComprobante
Imports Funcion.Funcion
Imports SentConfiguracion.Configuracion
Imports Reportes.rptCuentaBancaria
Imports SentTipoMovimiento.TipoMovimiento
Imports VelneLin.Auditoria
Imports SentConceptoFijo.ConceptoFijo
Imports sentMonedas.Monedas
Imports SentConfiguracion
Partial Public Class Movimiento
    Inherits System.Windows.Forms.Form
    Dim sentMovimiento As New SentMovimiento.Movimiento
    Dim CargarDatos As Boolean = True
    Dim dtRetencion As New DataTable
    Private control As Decimal = 0

    ''' <summary>
    ''' InitializeComponent runs after base construction, so the designer-created controls exist
    ''' before anything else touches them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The container is released only on an explicit dispose (disposing True), and the base cleanup
    ''' always runs afterward.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
