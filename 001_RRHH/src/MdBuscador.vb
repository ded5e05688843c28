''' <summary>
''' Shows a modal grid search over one table and returns the picked row through this module's public
''' variables, which callers read right after Buscar_Tabla returns. Table and column names go to
''' shared members of Principal, while filters, grouping and the optional extra columns are set on
''' the dialog.
''' </summary>
Module MdBuscador
    ''' <summary>
    ''' Hold the last search result and are overwritten on every call.
    ''' </summary>
    Public Campo_clave_tablas As String
    Public Campo_numero_tablas As String
    Public Campo_descripcion_tablas As String

    Public Campo1_clave As String
    Public Campo2_clave As String
    Public Campo3_clave As String
    Public Campo4_clave As String

    Public Sub Buscar_Tabla(nombre_tabla$, _
        nombre_campo_descripcion$, _
        nombre_campo_codigo$, _
        nombre_campo_numcodigo$, _
        Optional ByVal Titulo_Buscador$ = "", _
        Optional ByVal sentencia_where$ = "", _
        Optional ByVal group_by$ = "", _
        Optional ByVal having$ = "", _
        Optional ByVal opCampo1$ = "", _
        Optional ByVal opCampo1Text$ = "", _
        Optional ByVal opCampo2$ = "", _
        Optional ByVal opCampo2Text$ = "", _
        Optional ByVal opCampo3$ = "", _
        Optional ByVal opCampo3Text$ = "", _
        Optional ByVal opCampo4$ = "", _
        Optional ByVal opCampo4Text$ = "", _
        Optional ByVal PrimerasPalabras$ = "")
        Dim buscar As New BuscadoresGrilla


        ' Assigning the number 0 to these strings stores "0", so a cancelled dialog leaves "0"
        ' rather than the previous result.
        Campo_clave_tablas = 0
        Campo_numero_tablas = 0
        Campo_descripcion_tablas = 0
        Campo1_clave = 0
        Campo2_clave = 0
        Campo3_clave = 0
        Campo4_clave = 0

        ' Set before ShowDialog so the dialog can read them while it loads.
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

        ' Blocks until the user closes the dialog.
        buscar.ShowDialog()

        ' Only an OK result copies values; any other result keeps the "0" reset.
        If buscar.DialogResult = DialogResult.OK Then
            Dim param As parametros = buscar.ResultadoBusqueda

            Campo_clave_tablas = param.CodigoBuscar
            Campo_numero_tablas = param.NumeroBuscar
            Campo_descripcion_tablas = param.DescripcionBuscar

            Campo1_clave = param.Campo1
            Campo2_clave = param.Campo2
            Campo3_clave = param.Campo3
            Campo4_clave = param.Campo4

        End If

        ' A form shown with ShowDialog is not disposed on close, so it is released here after its
        ' result has been read.
        buscar.Dispose()
    End Sub

End Module
