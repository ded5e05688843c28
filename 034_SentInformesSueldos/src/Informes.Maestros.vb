''' <summary>
''' The data sets of the master-data reports and simple listings: one table Detalle in a data set
''' INFORME, with the columns that the screens and their reports read.
''' </summary>
Partial Public Class Informes

    ''' <summary>Fills the table Detalle of a new INFORME data set with the rows of the query.</summary>
    Private Function LlenarDetalle(ByVal consulta As String, ByVal ParamArray parametros() As SqlParameter) As DataSet
        Dim ds As New DataSet("INFORME")
        Dim dtDetalle As New DataTable("Detalle")
        ds.Tables.Add(dtDetalle)
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.CommandText = consulta
            cmd.Parameters.Clear()
            cmd.Parameters.AddRange(parametros)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' The branches with their zone, address, telephone and employer numbers: tipo 0 in the order
    ''' of their name, 1 in the order of their number.
    ''' </summary>
    Public Function infSucursal(ByVal tipo As Integer) As DataSet
        Return LlenarDetalle("SELECT RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " & vbCrLf & _
        " ISNULL(RTRIM(Z.DESZONA),'') AS DESZONA, ISNULL(RTRIM(S.DIRECCION),'') AS DIRECCION, ISNULL(RTRIM(S.TELEFONO),'') AS TELEFONO, " & vbCrLf & _
        " ISNULL(RTRIM(S.NUMPATRONAL),'') AS PATRONAL, ISNULL(RTRIM(S.NUMPATRONALIPS),'') AS PATRONALIPS, ISNULL(S.TIPO,0) AS TIPO" & vbCrLf & _
        " FROM SUCURSAL S WITH(NOLOCK) LEFT JOIN ZONA Z WITH(NOLOCK) ON S.CODZONA = Z.CODZONA" & vbCrLf & _
        " ORDER BY " & If(tipo = 1, "S.NUMSUCURSAL", "S.DESSUCURSAL"))
    End Function

    ''' <summary>The salary categories with their minimum salary: tipo 0 by name, 1 by number.</summary>
    Public Function infCategoriaSalarial(ByVal tipo As Integer) As DataSet
        Return LlenarDetalle("SELECT RTRIM(NUMCATEGORIA) AS NUMCATEGORIA, RTRIM(ISNULL(DESCATEGORIA,'')) AS DESCATEGORIA, ISNULL(SALARIOMINIMO,0) AS SALARIOMINIMO" & vbCrLf & _
        " FROM CATEGORIASALARIAL WITH(NOLOCK)" & vbCrLf & _
        " ORDER BY " & If(tipo = 1, "NUMCATEGORIA", "DESCATEGORIA"))
    End Function

    ''' <summary>The pay categories with their amount: tipo 0 by name, 1 by number.</summary>
    Public Function infCategoriaSalario(ByVal tipo As Integer) As DataSet
        Return LlenarDetalle("SELECT RTRIM(NUMCATEGORIA) AS NUMCATEGORIA, RTRIM(ISNULL(DESCATEGORIA,'')) AS DESCATEGORIA, ISNULL(IMPORTE,0) AS IMPORTE" & vbCrLf & _
        " FROM CATEGORIASALARIO WITH(NOLOCK)" & vbCrLf & _
        " ORDER BY " & If(tipo = 1, "NUMCATEGORIA", "DESCATEGORIA"))
    End Function

    ''' <summary>The blood groups: tipo 0 by name, 1 by number.</summary>
    Public Function infGrupoSanguineo(ByVal tipo As Integer) As DataSet
        Return LlenarDetalle("SELECT RTRIM(NUMGRUPOSAN) AS NUMGRUPOSAN, RTRIM(ISNULL(DESGRUPOSAN,'')) AS DESGRUPOSAN" & vbCrLf & _
        " FROM GRUPOSANGUINEO WITH(NOLOCK)" & vbCrLf & _
        " ORDER BY " & If(tipo = 1, "NUMGRUPOSAN", "DESGRUPOSAN"))
    End Function

End Class
