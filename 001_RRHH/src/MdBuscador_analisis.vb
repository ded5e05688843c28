''' <summary>
''' Opens a modal grid search dialog over one table and returns the chosen row through the module's
''' public fields, which callers read after Buscar_Tabla1 returns. The table and field names go into
''' shared fields on Principal, and the filter, grouping, optional column and title settings go into
''' the dialog's properties. Every field is reset before each search, so a cancelled search leaves
''' the reset value rather than the previous result.
''' </summary>
Module MdBuscador_analisis
    Public Campo_clave_tablas1 As String
    Public Campo_numero_tablas1 As String
    Public Campo_descripcion_tablas1 As String
    Public Campo1_clave As String
    Public Campo2_clave As String
    Public Campo3_clave As String
    Public Campo4_clave As String
    Public Sub Buscar_Tabla1(ByVal nombre_tabla As String, ByVal nombre_campo_descripcion As String, ByVal nombre_campo_codigo As String, ByVal nombre_campo_numcodigo As String, Optional ByVal Titulo_Buscador As String = "", Optional ByVal sentencia_where As String = "", Optional ByVal group_by As String = "", Optional ByVal having As String = "", Optional ByVal opCampo1 As String = "", Optional ByVal opCampo1Text As String = "", Optional ByVal opCampo2 As String = "", Optional ByVal opCampo2Text As String = "", Optional ByVal opCampo3 As String = "", Optional ByVal opCampo3Text As String = "", Optional ByVal opCampo4 As String = "", Optional ByVal opCampo4Text As String = "", Optional ByVal PrimerasPalabras As String = "")
        Dim buscar As BuscadoresGrilla_analisis
        buscar = New BuscadoresGrilla_analisis
        ' The fields are String, so the integer 0 is stored as "0" by implicit conversion, and "0"
        ' is what callers see when nothing was chosen.
        Campo_clave_tablas1 = 0
        Campo_numero_tablas1 = 0
        Campo_descripcion_tablas1 = 0
        Campo1_clave = 0
        Campo2_clave = 0
        Campo3_clave = 0
        Campo4_clave = 0
        ' These shared fields are set before ShowDialog so they are in place while the dialog is
        ' open.
        Principal.CodigoBus = nombre_campo_codigo
        Principal.NumCodigoBus = nombre_campo_numcodigo
        Principal.DescripcionBus = nombre_campo_descripcion
        Principal.NombretablaBus = nombre_tabla
        buscar.Titulo_Buscador = Titulo_Buscador
        buscar.sentencia_where = sentencia_where
        buscar.group_by = group_by
        buscar.having = having
        buscar.opCampo1 = opCampo1
        buscar.opCampo2 = opCampo2
        buscar.opCampo3 = opCampo3
        buscar.opCampo4 = opCampo4
        buscar.opCampo1Text = opCampo1Text
        buscar.opCampo2Text = opCampo2Text
        buscar.opCampo3Text = opCampo3Text
        buscar.opCampo4Text = opCampo4Text
        buscar.PrimerasPalabras = PrimerasPalabras
        buscar.ShowDialog()
        ' Only an OK result copies the selected row; any other close keeps the "0" values set
        ' above.
        If buscar.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim param As parametros = buscar.ResultadoBusqueda
            Campo_clave_tablas1 = param.CodigoBuscar
            Campo_numero_tablas1 = param.NumeroBuscar
            Campo_descripcion_tablas1 = param.DescripcionBuscar
            Campo1_clave = param.Campo1
            Campo2_clave = param.Campo2
            Campo3_clave = param.Campo3
            Campo4_clave = param.Campo4
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here,
        ' after its result has been read.
        buscar.Dispose()

    End Sub

End Module
