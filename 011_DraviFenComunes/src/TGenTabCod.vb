Imports System.Data
Imports System.Data.SqlClient
Imports DraviFen.AccesoDatos

''' <summary>
''' Clase que permite obtener los códigos en una tabla.
''' Utiliza la tabla GEN_TABCOD que debe venir en el sistema.
''' </summary>
Public Class TGenTabCod
    Private gEmpresa As String
    Private gTipo As String
    Private gCodigo As String
    Private gStrconexion As String
    Private oDetails As Collection
    Private gRecordFound As Boolean
    Private gTimeOut As Integer

    Public Property Tipo() As String
        Get
            Return gTipo
        End Get
        Set(ByVal Value As String)
            gTipo = Value
        End Set
    End Property

    Public Property Codigo() As String
        Get
            Return gCodigo
        End Get
        Set(ByVal Value As String)
            gCodigo = Value
        End Set
    End Property

    Public ReadOnly Property RecordFound() As Boolean
        Get
            Return gRecordFound
        End Get
    End Property

    ''' <summary>
    ''' Constructor de la clase.
    ''' </summary>
    ''' <param name="QueryTimeOut">Tiempo de ejecución máximo en SQL.</param>
    Public Sub New(ByVal QueryTimeOut As Integer)
        gTimeOut = QueryTimeOut
        oDetails = New Collection

    End Sub

    ''' <summary>
    ''' Constructor de la clase.
    ''' </summary>
    ''' <param name="Empresa">Código de la empresa.</param>
    ''' <param name="Tipo">Tipo de código.</param>
    ''' <param name="Codigo">Codigo de la tabla.</param>
    ''' <param name="StrConexion">Ruta de la base de datos.</param>
    ''' <param name="QueryTimeOut">Tiempo de ejecución máximo en SQL.</param>
    Public Sub New(ByVal Empresa As String, ByVal Tipo As String, ByVal Codigo As String, ByVal StrConexion As String, ByVal QueryTimeOut As Integer)
        gEmpresa = Empresa
        gTipo = Tipo
        gCodigo = Codigo
        gStrconexion = StrConexion
        gTimeOut = QueryTimeOut
        oDetails = New Collection
    End Sub

    ''' <summary>
    ''' Destruye la clase.
    ''' </summary>
    Public Sub Dispose()
        oDetails = Nothing
    End Sub

    ''' <summary>
    ''' Crea un registro en la GEN_TABCOD.
    ''' </summary>
    ''' <param name="oSql">Objeto SQL</param>
    Public Function Create(ByVal oSql As SQL) As Long
        Try
            Dim plResultadoSql As SQL.Results
            Dim plRegistrosAfectados As Long

            ' Crear el comando sql.
            Dim psSql As String
            psSql = GetSqlInsert()
            plResultadoSql = oSql.Write(psSql, plRegistrosAfectados)

            ' Luego se añaden los detalles.
            If plResultadoSql = SQL.Results.Exito Then
                For Each oRow As TGenTabCodD In oDetails
                    If Not oRow.RecordNull() Then
                        plResultadoSql = oRow.Create(oSql)
                        If plResultadoSql <> SQL.Results.Exito Then
                            Return plResultadoSql
                        End If
                    End If
                Next
            End If

            Return plResultadoSql

        Catch ex As Exception
            Throw ex

        End Try
    End Function


    ''' <summary>
    ''' Indica si un código existe o no en la colección.
    ''' </summary>
    ''' <param name="Key">Clave de la colección.</param>
    Public Function Contains(ByVal Key As String) As Boolean
        If oDetails.Contains(Key) Then
            Contains = True
        Else
            Contains = False
        End If
    End Function

    ''' <summary>
    ''' Añade una linea de detalles a la colección.
    ''' </summary>
    ''' <param name="oLineaDetalle">Objeto Línea de Detalle (TGenTabCodD).</param>
    Public Function DetailsAdd(ByRef oLineaDetalle As TGenTabCodD) As Long
        oDetails.Add(oLineaDetalle)

    End Function

    ''' <summary>
    ''' Añade una línea de detalles a la colección.
    ''' </summary>
    ''' <param name="oLineaDetalle">Objeto Línea de Detalle (TGenTabCodD).</param>
    ''' <param name="Key">Clave de la colección.</param>
    Public Function DetailsAdd(ByRef oLineaDetalle As TGenTabCodD, ByVal Key As String) As Long
        oDetails.Add(oLineaDetalle, Key)

    End Function

    ''' <summary>
    ''' Obtiene una línea de detalles mediante la posición.
    ''' </summary>
    ''' <param name="Index">Posición</param>
    ''' <returns>Línea de detalles.</returns>
    Public Function Details(ByVal Index As Long) As TGenTabCodD
        Return CType(oDetails.Item(Index), TGenTabCodD)
    End Function

    ''' <summary>
    ''' Obtiene una línea de detalles mediante la clave.
    ''' </summary>
    ''' <param name="Key">Clave de la colección.</param>
    ''' <returns>Línea de detalles.</returns>
    Public Function Details(ByVal Key As String) As TGenTabCodD
        Return CType(oDetails.Item(Key), TGenTabCodD)
    End Function

    ''' <summary>
    ''' Indica el total de líneas.
    ''' </summary>
    ''' <returns>Total de líneas.</returns>
    Public Function DetailsCount() As Long
        DetailsCount = oDetails.Count()

    End Function

    ''' <summary>
    ''' Genera un arreglo de datos con la lista de los códigos, dado que 
    ''' puede llenar un mantenedor File/Drop/List.
    ''' </summary>
    ''' <param name="TabLista">Arreglo de datos.</param>
    ''' <param name="Columna">Columna utilizada para desplegar dentro del combo.</param>
    Public Function GetList(ByRef TabLista As String(), ByVal Columna As TGenTabCodD.Cols) As Long
        Try
            Dim i As Long

            ReDim TabLista(oDetails.Count())

            For i = 1 To oDetails.Count()
                TabLista(i) = Details(i).TextValue(Columna)
            Next

            Return SQL.Results.Exito

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Genera un datatable con la lista de los códigos.
    ''' </summary>
    ''' <param name="Tabla">DataTable de la clase DATATABLE.</param>
    ''' <param name="Display">Guarda el valor de la GEN_TABCPD.</param>
    ''' <param name="Value">Guarda el valor del ComboBox.</param>
    Public Function GetList( _
    ByRef Tabla As DataTable, _
    ByVal Display As TGenTabCodD.Cols, _
    ByVal Value As TGenTabCodD.Cols) As Long
        Try
            Dim i As Integer
            Dim DrNew As String()

            ReDim DrNew(1)

            Tabla.Columns.Clear()
            Tabla.Columns.Add("Código", GetType(String))
            Tabla.Columns.Add("RazonSocial", GetType(String))

            For i = 1 To oDetails.Count
                DrNew(0) = Details(i).TextValue(Display)
                DrNew(1) = Details(i).TextValue(Value)
                Tabla.Rows.Add(DrNew)
            Next

            Return SQL.Results.Exito

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Genera un datatable con la lista de los códigos.
    ''' </summary>
    ''' <param name="Tabla">DataTable de la clase DATATABLE.</param>
    ''' <param name="Display">Guarda el valor de la GEN_TABCPD.</param>
    ''' <param name="Value">Guarda el valor del ComboBox.</param>
    Public Function GetList2( _
    ByRef Tabla As DataTable, _
    ByVal Display As TGenTabCodD.Cols, _
    ByVal Value As TGenTabCodD.Cols) As Long
        Try
            Dim i As Integer
            Dim DrNew As String()

            ReDim DrNew(1)

            Tabla.Columns.Clear()
            Tabla.Columns.Add("Descripción", GetType(String))
            Tabla.Columns.Add("valor1", GetType(String))
            Tabla.Rows.Add("", "")

            For i = 1 To oDetails.Count
                DrNew(0) = Details(i).TextValue(Display)
                DrNew(1) = Details(i).TextValue(Value)
                Tabla.Rows.Add(DrNew)
            Next

            Return SQL.Results.Exito

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Duplica las comillas simples de un valor de texto para SQL.
    ''' </summary>
    ''' <param name="Value">Valor de texto.</param>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then
            Return Nothing
        End If
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Obtiene el archivo en SQL para insertar.
    ''' </summary>
    Public Function GetSqlInsert() As String
        Dim tSql As String

        tSql = "insert into Gen_TabCod (empresa,tipo,codigo,nemotecnico,descripcion,texto,texto1,texto2,texto3," & _
               "\texto4,texto5,valor1,valor2,valor3,valor4,valor5) " & _
               "\values ('$EMPRESA$','$TIPO$','$CODIGO$','$NEMOTECNICO$','$DESCRIPCION$','$TEXTO$','$TEXTO1$'," & _
               "\'$TEXTO2$','$TEXTO3$','$TEXTO4$','$TEXTO5$',$VALOR1$,$VALOR2$,$VALOR3$," & _
               "\$VALOR4$,$VALOR5$)"


        tSql = tSql.Replace("$EMPRESA$", SqlText(gEmpresa))
        tSql = tSql.Replace("$TIPO$", SqlText(gTipo))
        tSql = tSql.Replace("$CODIGO$", SqlText(gCodigo))
        tSql = tSql.Replace("$NEMOTECNICO$", SqlText(gCodigo))
        tSql = tSql.Replace("$DESCRIPCION$", "")
        tSql = tSql.Replace("$TEXTO$", "")
        tSql = tSql.Replace("$TEXTO1$", "")
        tSql = tSql.Replace("$TEXTO2$", "")
        tSql = tSql.Replace("$TEXTO3$", "")
        tSql = tSql.Replace("$TEXTO4$", "")
        tSql = tSql.Replace("$TEXTO5$", "")
        tSql = tSql.Replace("$VALOR1$", 0)
        tSql = tSql.Replace("$VALOR2$", 0)
        tSql = tSql.Replace("$VALOR3$", 0)
        tSql = tSql.Replace("$VALOR4$", 0)
        tSql = tSql.Replace("$VALOR5$", 0)

        tSql = tSql.Replace("\", vbCrLf)

        Return tSql

    End Function

    ''' <summary>
    ''' Obtiene el archivo en SQL para seleccionar un registro.
    ''' </summary>
    Private Function GetSqlSelect() As String
        Dim tSql As String

        tSql = "select empresa, tipo, codigo, descripcion, " & _
               "\texto, texto1, texto2, texto3, texto4, texto5," & _
               "\valor1, valor2, valor3, valor4, valor5 " & _
               "\from Gen_Tabcod " & _
               "\where empresa='$EMPRESA$' and tipo='$TIPO$' " & _
               "\and codigo like '$CODIGO$' and valor1<> 0 order by valor1 asc"

        tSql = tSql.Replace("$EMPRESA$", SqlText(gEmpresa))
        tSql = tSql.Replace("$TIPO$", SqlText(gTipo))
        tSql = tSql.Replace("$CODIGO$", SqlText(gCodigo))
        tSql = tSql.Replace("\", vbCrLf)

        Return tSql
    End Function

    ''' <summary>
    ''' Obtiene el archivo en SQL para seleccionar un registro.
    ''' </summary>
    ''' <param name="SqlWhere">Condición en el where.</param>
    Private Function GetSqlSelect(ByVal SqlWhere As String) As String
        Dim tSql As String

        tSql = "select empresa, tipo, codigo, descripcion, " & _
               "\texto, texto1, texto2, texto3, texto4, texto5," & _
               "\valor1, valor2, valor3, valor4, valor5 " & _
               "\from Gen_Tabcod " & _
               "\where empresa='$EMPRESA$' and tipo='$TIPO$' $SQLWHERE$ " & _
               "\and codigo like '$CODIGO$' order by codigo"

        tSql = tSql.Replace("$EMPRESA$", SqlText(gEmpresa))
        tSql = tSql.Replace("$TIPO$", SqlText(gTipo))
        tSql = tSql.Replace("$CODIGO$", SqlText(gCodigo))
        tSql = tSql.Replace("$SQLWHERE$", SqlWhere)
        tSql = tSql.Replace("\", vbCrLf)

        Return tSql
    End Function

    ''' <summary>
    ''' Lee todos los registros de una tabla determinada de la GEN_TABCOD.
    ''' </summary>
    Public Function Read() As Long
        Dim loSql As SQL = Nothing
        Try
            Dim loRowDRead As SqlDataReader = Nothing
            Dim plResultadoSql As SQL.Results
            Dim tSql As String
            Dim loTabCod As TGenTabCodD

            loSql = New SQL(gTimeOut)
            oDetails = New Collection
            loSql.ConnectionOpen(gStrconexion)

            tSql = GetSqlSelect()

            plResultadoSql = loSql.Read(tSql, loRowDRead)
            If Not (plResultadoSql = SQL.Results.Exito) Then
                loSql.ConnectionClose()
                Return plResultadoSql
            End If

            Do While loRowDRead.Read()
                loTabCod = New TGenTabCodD

                Call loTabCod.Load(loRowDRead)
                Call oDetails.Add(loTabCod, loRowDRead("Codigo"))
            Loop

            loSql.ConnectionClose()

            If oDetails.Count() <> 0 Then
                gRecordFound = True
                Return SQL.Results.Exito
            Else
                gRecordFound = False
                Return SQL.Results.SinRegistros
            End If

        Catch ex As Exception
            If loSql IsNot Nothing Then
                loSql.ConnectionClose()
            End If
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Lee todos los registros de una tabla determinada de la GEN_TABCOD.
    ''' </summary>
    ''' <param name="SqlWhere">Condición en el where.</param>
    Public Function Read(ByVal SqlWhere As String) As Long
        Dim loSql As SQL = Nothing
        Try
            Dim loRowDRead As SqlDataReader = Nothing
            Dim plResultadoSql As SQL.Results
            Dim tSql As String
            Dim loTabCod As TGenTabCodD

            loSql = New SQL(gTimeOut)
            oDetails = New Collection
            loSql.ConnectionOpen(gStrconexion)

            tSql = GetSqlSelect(SqlWhere)

            plResultadoSql = loSql.Read(tSql, loRowDRead)
            If Not (plResultadoSql = SQL.Results.Exito) Then
                loSql.ConnectionClose()
                Return plResultadoSql
            End If

            Do While loRowDRead.Read()
                loTabCod = New TGenTabCodD

                Call loTabCod.Load(loRowDRead)
                Call oDetails.Add(loTabCod, loRowDRead("Codigo"))
            Loop

            loSql.ConnectionClose()

            If oDetails.Count() <> 0 Then
                gRecordFound = True
                Return SQL.Results.Exito
            Else
                gRecordFound = False
                Return SQL.Results.SinRegistros
            End If

        Catch ex As Exception
            If loSql IsNot Nothing Then
                loSql.ConnectionClose()
            End If

            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Actualiza los datos a los detalles.
    ''' </summary>
    ''' <param name="oSql">Objeto SQL.</param>
    Public Function Save(ByVal oSql As SQL) As Long
        Try
            Dim plResultadoSql As SQL.Results
            Dim loTabCodD As TGenTabCodD

            ' Actualizar los detalles.
            For Each loTabCodD In oDetails
                With loTabCodD
                    If .RecordFound And .RecordModified And Not .RecordNull Then
                        plResultadoSql = .Save(oSql)
                        If plResultadoSql <> SQL.Results.Exito Then
                            Return plResultadoSql
                        End If
                    ElseIf Not .RecordFound And Not .RecordNull Then
                        plResultadoSql = .Create(oSql)
                        If plResultadoSql <> SQL.Results.Exito Then
                            Return plResultadoSql
                        End If
                    End If
                End With
            Next

            Return plResultadoSql

        Catch ex As Exception
            Throw ex
        End Try


    End Function

End Class
