Imports Funcion.fgAgrupar
Imports Funcion.Funciones
Imports Funcion.Entrada
Imports LaMarvin.Windows.Forms

Partial Public Class LiquidacionFinal
    Inherits System.Windows.Forms.Form

#Region " Código generado por el Diseñador de Windows Forms "

#End Region

End Class
