''' <summary>
''' Opens and closes the program's connections to its database. The connection string is the
''' setting "ConexionBD" of ElriVo.xml (configuration/Usuario/add) beside the program; without it
''' the database on this machine (127.0.0.1, port 1433) is used.
''' </summary>
Public Class ABD

    Public Const CadenaPorDefecto As String = "Data Source=127.0.0.1,1433;Initial Catalog=RRHH;User ID=sa;Password=rrhh"

    Public Shared Function CadenaConexion() As String
        Dim archivo As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ElriVo.xml")
        If IO.File.Exists(archivo) Then
            Dim doc As New Xml.XmlDocument
            doc.Load(archivo)
            Dim nodo As Xml.XmlNode = doc.SelectSingleNode("configuration/Usuario/add[@key='ConexionBD']")
            If nodo IsNot Nothing Then Return nodo.Attributes("value").Value
        End If
        Return CadenaPorDefecto
    End Function

    Public Function Abrir() As SqlConnection
        Dim cn As New SqlConnection(CadenaConexion())
        cn.Open()
        Return cn
    End Function

    Public Function Abrir(ByRef cn As SqlConnection) As SqlConnection
        If cn Is Nothing Then cn = New SqlConnection
        If cn.State <> ConnectionState.Closed Then cn.Close()
        cn.ConnectionString = CadenaConexion()
        cn.Open()
        Return cn
    End Function

    Public Sub Cerrar(ByRef cn As SqlConnection)
        If cn IsNot Nothing AndAlso cn.State <> ConnectionState.Closed Then cn.Close()
    End Sub

End Class
