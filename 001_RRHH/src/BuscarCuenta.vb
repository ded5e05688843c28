''' <summary>
''' Search dialog for the chart of accounts. The caller hands it the accounts with Cargar_Datos
''' (the reader of Funcion.BuscarCuenta: CodCuenta, NumCuenta, DesCuenta, SubCuenta); the account
''' chosen comes back in ResultadoBusqueda.CodBuscarCuenta and NumBuscarCuenta.
''' </summary>
Public Class BuscarCuenta
    Inherits BuscadoresGrilla

    Private mCuentas As New DataTable
    Private mCondicion As String = ""

    ''' <summary>
    ''' Condition on the accounts listed, as the SQL tail the callers pass ("  and asentable = 1").
    ''' It applies to the rows handed to Cargar_Datos when they carry the columns it names.
    ''' </summary>
    Public Sub CargarConoSinAsentables(ByVal condicion As String)
        mCondicion = If(condicion, "")
        AplicarCondicion()
    End Sub

    ''' <summary>Reads the accounts to list; the reader is closed afterwards.</summary>
    Public Sub Cargar_Datos(ByVal cuentas As IDataReader)
        mCuentas = New DataTable
        If cuentas IsNot Nothing Then
            Try
                mCuentas.Load(cuentas)
            Finally
                cuentas.Close()
            End Try
        End If
        Renombrar("CodCuenta", "CODIGO")
        Renombrar("NumCuenta", "NUMCODIGO")
        Renombrar("DesCuenta", "DESCRIPCION")
        Renombrar("SubCuenta", "CAMPO1")
        opCampo1Text = "Subcuenta"
        AplicarCondicion()
    End Sub

    Private Sub Renombrar(ByVal nombre As String, ByVal nuevo As String)
        If mCuentas.Columns.Contains(nombre) Then mCuentas.Columns(nombre).ColumnName = nuevo
    End Sub

    ''' <summary>
    ''' Turns the SQL tail into a row filter ("1 = 1 and asentable = 1") when every column it
    ''' names is among the rows read; otherwise every row read is listed.
    ''' </summary>
    Private Sub AplicarCondicion()
        FiltroFijo = ""
        If mCondicion.Trim = "" Then Return
        Dim filtro As String = "1 = 1 " & mCondicion
        ' The filter is tried on an empty row of the same columns, so that a column it names and the
        ' rows lack shows up here rather than when the list is drawn.
        Dim prueba As New DataTable
        For Each columna As DataColumn In mCuentas.Columns
            prueba.Columns.Add(columna.ColumnName, columna.DataType)
        Next
        prueba.Rows.Add(prueba.NewRow)
        Try
            prueba.Select(filtro)
            FiltroFijo = filtro
        Catch ex As InvalidExpressionException
        End Try
    End Sub

    Protected Overrides Function LeerDatos() As DataTable
        Return mCuentas
    End Function

    Protected Overrides Function ArmarResultado(ByVal fila As DataRowView) As parametros
        Dim resultado As New parametros
        resultado.CodBuscarCuenta = CLng(Val(Valor(fila, "CODIGO")))
        resultado.NumBuscarCuenta = CLng(Val(Valor(fila, "NUMCODIGO")))
        resultado.DescripcionBuscar = Valor(fila, "DESCRIPCION")
        Return resultado
    End Function
End Class
